Imports System.Reflection
Imports Microsoft.Office.Tools.Excel

''' <summary>
''' The DXF jobs run behind the licence check: on the start-up's Ribbon1, with the job's sheet
''' brought up and its name set as the handler sets it, the steps of Exec* in order, skipping
''' only ChekLicense, with the row counters set as Exec* sets them.
''' </summary>
Friend Module Jobs
    ''' <summary>Per job: sheet number, list row counter and its start, output row counter and its start, row step.</summary>
    Private ReadOnly Steps As New Dictionary(Of String, Object()) From {
        {"画層変換", {1, "iRowLay", 15, Nothing, 0, "AnsPath_Lay"}},
        {"材料出力", {2, "iRowMat", 16, "iRowMatOut", 39, "AnsPath_Mat"}},
        {"修正箇所", {3, "iRowRev", 10, Nothing, 0, "AnsPath_Rev"}},
        {"延長距離", {4, "iRowDis", 16, "iRowDisOut", 39, "AnsPath_Dis"}},
        {"寸法上書", {5, "iRowInp", 11, Nothing, 0, "AnsPath_Inp"}}}

    ''' <summary>Per job: the sheet's input cells, emptied before a test fills them.</summary>
    Private ReadOnly Inputs As New Dictionary(Of String, String()) From {
        {"画層変換", {"B5:C12", "B16:B35"}},
        {"材料出力", {"C6:K6", "C13:E13", "B17:B36"}},
        {"修正箇所", {"C6:E7", "B11:B30", "E11:E30"}},
        {"延長距離", {"B5:B6", "F5", "C13:E13", "B17:B36"}},
        {"寸法上書", {"C8:E8", "B12:B31"}}}

    Friend Function Blank(ByVal job As String) As Microsoft.Office.Interop.Excel.Worksheet
        Dim ws = Sheet(job)
        For Each address As String In Inputs(job)
            ws.Range(address).Value = ""
        Next
        Return ws
    End Function

    Friend Sub Invoke(ByVal name As String, ParamArray args As Object())
        Try
            GetType(Ribbon1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(TheRibbon, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Sub

    Friend Sub SetField(ByVal name As String, ByVal value As Object)
        GetType(Ribbon1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(TheRibbon, value)
    End Sub

    ''' <summary>Runs the job; returns the message boxes it showed.</summary>
    Friend Function Run(ByVal job As String) As List(Of String)
        Dim s As Object() = Steps(job)
        Return Answering(
            Sub()
                SetField("iPss", job)
                CType(Opened.Items(CInt(s(0))), WorksheetBase).Select()
                Invoke("CleanCells")
                Invoke("IniSet")
                Invoke("InMain")
                If CInt(Field(TheRibbon, "iErr")) <> 0 Then Return
                SetField(CStr(s(1)), s(2))
                If s(3) IsNot Nothing Then SetField(CStr(s(3)), s(4))
                For i As Integer = 1 To 20
                    SetField(CStr(s(1)), CInt(s(2)) + i)
                    Invoke(CStr(s(5)), CInt(s(2)) + i)
                Next
            End Sub)
    End Function

    Friend ReadOnly Property Errors As Integer
        Get
            Return CInt(Field(TheRibbon, "iErr"))
        End Get
    End Property

    ''' <summary>A DXF text: header (and the header pairs given), LAYER table of the given layers, BLOCKS with the blocks given, the entities.</summary>
    Friend Function Dxf(ByVal layers As String(), ByVal entities As String, Optional ByVal version As String = "AC1021", Optional ByVal header As String = "", Optional ByVal blocks As String = "") As String
        Dim b As New Text.StringBuilder()
        Dim add = Sub(code As Integer, value As String) b.Append(code.ToString().PadLeft(3)).Append(vbLf).Append(value).Append(vbLf)
        add(0, "SECTION") : add(2, "HEADER")
        add(9, "$ACADVER") : add(1, version)
        add(9, "$HANDSEED") : add(5, "100")
        b.Append(header)
        add(0, "ENDSEC")
        add(0, "SECTION") : add(2, "TABLES")
        add(0, "TABLE") : add(2, "LAYER") : add(5, "2") : add(70, layers.Length.ToString())
        For i As Integer = 0 To layers.Length - 1
            add(0, "LAYER") : add(5, (16 + i).ToString("X")) : add(2, layers(i)) : add(70, "0") : add(62, "7") : add(6, "CONTINUOUS")
        Next
        add(0, "ENDTAB") : add(0, "ENDSEC")
        add(0, "SECTION") : add(2, "BLOCKS") : b.Append(blocks) : add(0, "ENDSEC")
        add(0, "SECTION") : add(2, "ENTITIES")
        b.Append(entities)
        add(0, "ENDSEC") : add(0, "EOF")
        Return b.ToString()
    End Function

    ''' <summary>The DXF text without its section of that name.</summary>
    Friend Function Without(ByVal dxf As String, ByVal section As String) As String
        Dim start As Integer = dxf.IndexOf(Pairs(0, "SECTION", 2, section))
        Return dxf.Remove(start, dxf.IndexOf(Pairs(0, "ENDSEC"), start) + Pairs(0, "ENDSEC").Length - start)
    End Function

    ''' <summary>A BLOCK record with handle h, its entities and its ENDBLK; with markers False, no subclass markers.</summary>
    Friend Function Block(ByVal name As String, ByVal h As Integer, ByVal entities As String, Optional ByVal markers As Boolean = True) As String
        Dim marker = Function(m As String) If(markers, Pairs(100, m), "")
        Return Pairs(0, "BLOCK", 5, h.ToString("X")) & marker("AcDbEntity") & Pairs(8, "0") & marker("AcDbBlockBegin") &
               Pairs(2, name, 70, "0", 10, "0.0", 20, "0.0", 30, "0.0", 3, name) & entities &
               Pairs(0, "ENDBLK", 5, (h + 1).ToString("X")) & marker("AcDbEntity") & Pairs(8, "0") & marker("AcDbBlockEnd")
    End Function

    ''' <summary>Group code and value pairs, as "code", "value", ...</summary>
    Friend Function Pairs(ParamArray items As Object()) As String
        Dim b As New Text.StringBuilder()
        For i As Integer = 0 To items.Length - 1 Step 2
            b.Append(CInt(items(i)).ToString().PadLeft(3)).Append(vbLf).Append(CStr(items(i + 1))).Append(vbLf)
        Next
        Return b.ToString()
    End Function
End Module
