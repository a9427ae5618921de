Imports System.Reflection
Imports Microsoft.Office.Tools.Ribbon
Imports OfficeStandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The workbook opened once through the host's start-up (the sheets' Globals are write-once),
''' the ribbon it created, a fresh current directory per test, and the message boxes answered.
''' </summary>
Friend Module Workbook
    Private _host As Host

    Friend ReadOnly Property Opened As Host
        Get
            If _host Is Nothing Then
                Dim dir As String = Path.GetDirectoryName(New Uri(GetType(Workbook).Assembly.CodeBase).LocalPath)
                _host = Host.Open(GetType(Ribbon1).Assembly, Path.Combine(dir, "iDXFOrg.xlsx"))
            End If
            Return _host
        End Get
    End Property

    Friend ReadOnly Property TheRibbon As Ribbon1
        Get
            Return Opened.Ribbons.OfType(Of Ribbon1)().Single()
        End Get
    End Property

    Friend Function Sheet(ByVal name As String) As Microsoft.Office.Interop.Excel.Worksheet
        Return Opened.Sheet(name)
    End Function

    Friend Sub Click(ByVal label As String)
        TheRibbon.Tabs.SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items).OfType(Of RibbonButton)().Single(Function(b) b.Label = label).PerformClick()
    End Sub

    ''' <summary>A new empty folder, made the current directory.</summary>
    Friend Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "idxf-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Directory.SetCurrentDirectory(dir)
        Return dir
    End Function

    Friend Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>
    ''' Runs body and answers each message box that it shows with the next of answers (OK when
    ''' they run out); returns the boxes' texts in order.
    ''' </summary>
    Friend Function Answering(ByVal body As Action, ParamArray answers As String()) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim pending As New Queue(Of String)(answers)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.GetType().Name <> "MessageBoxForm" OrElse Not f.Visible OrElse Not handled.Add(f) Then Continue For
                    seen.Add(CStr(Field(f, "msgbox_text")))
                    Dim answer As String = If(pending.Count > 0, pending.Dequeue(), "OK")
                    f.Controls.OfType(Of Button)().Single(Function(b) b.Text = answer).PerformClick()
                Next
            End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Dispose()
        End Try
        Return seen
    End Function
End Module
