' Rewrites a DXF drawing, read as text in pairs of lines (a group code, then its value), so that
' dimensions take their colour and linetype from their block. Dimensions whose text has been typed
' over are moved to a layer with an "IDXF" suffix and given colour 256 (ByLayer). CompBlk8_Inp
' copies sWPath into sW1Path through the header, tables and blocks, and stops after the ENTITIES
' section header. CompEnt8_Inp reads sWPath again and writes the entities and the rest of the file
' to sW2Path, so its output starts where sW1Path stops. Both share the fields Buff1 and Buff2 and
' split a loaded section into row ranges, one per record. CleanCells resets the active worksheet
' for the current mode.
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' All tests compare raw lines, leading spaces included, so "   256" and "     0" must match
    ''' the file's padding exactly. The method assumes every read pair is a code followed by its
    ''' value.
    ''' </summary>
    Private Sub CompBlk8_Inp() ' V 1.42C

        Dim i, j, jj As Integer
        Dim i8, j8, jjj As Integer
        ' Tbl1/Tbl2 start with room for imax pairs and grow by 1000, the block ranges grow by 100,
        ' and the per-block entity flags (jmax8) grow by 10.
        Dim imax As Integer = 10000
        Dim jmax As Integer = 10000
        Dim Tbl1(imax) As String
        Dim Tbl2(imax) As String

        Dim iStartRow(jmax) As Integer
        Dim iEndRow(jmax) As Integer
        Dim j8flg(jmax) As Integer

        Dim DimStFlg As Integer

        Dim iLine As Integer
        Dim jmax8 As Integer = 100
        Dim iLtype(100) As Integer
        Dim iColor(100) As Integer
        Dim j8sum As Integer
        Dim io As System.IO.StreamReader = _
            New System.IO.StreamReader(sWPath)
        Dim ioN As System.IO.StreamWriter = _
            New System.IO.StreamWriter(sW1Path, False)


        '入力ファイルを内部テーブルにロード
        Do
            Buff1 = io.ReadLine
            Buff2 = io.ReadLine
            ioN.WriteLine(Buff1)
            ioN.WriteLine(Buff2)
            ' A header variable's name pair is followed by its value pair, so the next pair is
            ' read and its value is written as 0 (ByBlock), whatever it held before.
            If (Buff2 = "$DIMCLRD") Or (Buff2 = "$DIMCLRE") Or (Buff2 = "$DIMCLRT") Then
                Buff1 = io.ReadLine
                Buff2 = io.ReadLine
                Buff2 = "     0" ' Rev 1.36 delete dimclr
                ioN.WriteLine(Buff1)
                ioN.WriteLine(Buff2)
            End If

        Loop Until (Buff1 = "  0" And Buff2 = "ENDSEC")

        Do
            Buff1 = io.ReadLine
            Buff2 = io.ReadLine
            ' DimStFlg stays 1 from the table named DIMSTYLE to that table's 0 ENDTAB, so codes
            ' 176–178 in other tables are left alone.
            If Buff1 = "  2" And Buff2 = "DIMSTYLE" Then
                DimStFlg = 1
            End If
            If DimStFlg = 1 And Buff1 = "  0" And Buff2 = "ENDTAB" Then
                DimStFlg = 0
            End If

            If DimStFlg = 1 Then
                ' Inside that range, colour codes 176, 177 and 178 with value 256 (ByLayer) become
                ' 0 (ByBlock). Any other value is copied unchanged.
                If Buff1 = "176" And Buff2 = "   256" Then
                    Buff2 = "     0"
                End If
                If Buff1 = "177" And Buff2 = "   256" Then
                    Buff2 = "     0"
                End If
                If Buff1 = "178" And Buff2 = "   256" Then
                    Buff2 = "     0"
                End If
            End If

            ioN.WriteLine(Buff1)
            ioN.WriteLine(Buff2)

        Loop Until (Buff1 = "  2" And Buff2 = "BLOCKS")

        i = 0
        ' Read
        Do

            i = i + 1
            If i > imax Then
                imax = imax + 1000
                ReDim Preserve Tbl1(imax)
                ReDim Preserve Tbl2(imax)
            End If

            Tbl1(i) = io.ReadLine
            Tbl2(i) = io.ReadLine

        Loop Until (Tbl1(i) = "  0" And Tbl2(i) = "ENDSEC")

        iLine = 0

        ' The ranges cover rows 1 to i-1 with no gaps. Example: BLOCK at rows 1 and 9, ENDSEC at
        ' 15 gives ranges 1–8 and 9–14, then j = 15 ends the loop.
        j = 1
        Do
            ' A block runs from its start row to the row before the next BLOCK record or the final
            ' ENDSEC, the last pair of its ENDBLK record, with or without subclass markers.
            For jj = j + 1 To i
                If Tbl1(jj) = "  0" And (Tbl2(jj) = "BLOCK" Or Tbl2(jj) = "ENDSEC") Then
                    j8 = jj - 1
                    Exit For
                End If
            Next
            iLine = iLine + 1

            If iLine > jmax Then
                jmax = jmax + 100
                ReDim Preserve iStartRow(jmax)
                ReDim Preserve iEndRow(jmax)
                ReDim Preserve j8flg(jmax)
            End If
            iStartRow(iLine) = j
            iEndRow(iLine) = j8
            j = j8 + 1
        Loop Until j >= i

        'j8flgチェック
        For jjj = 1 To iLine

            j = iStartRow(jjj)
            j8 = iEndRow(jjj)

            j8flg(jjj) = 0

            For jj = j To j8

                ' The block's own name, its first code 2, marks a dimension block when it contains
                ' "*D"; a code 2 of an entity inside the block does not.
                If Tbl1(jj) = "  2" Then
                    If InStr(Tbl2(jj), "*D") <> 0 Then j8flg(jjj) = 1
                    Exit For
                End If

            Next

        Next jjj

        For jjj = 1 To iLine
            j = iStartRow(jjj)
            j8 = iEndRow(jjj)
            If j8flg(jjj) = 1 Then
                i8 = 0
                ' Each layer code starts a new entity slot; iLtype and iColor record whether that
                ' entity already has a linetype or a colour, so missing pairs can be added later.
                For jj = j To j8
                    If Tbl1(jj) = "  8" Then
                        i8 = i8 + 1
                        If i8 > jmax8 Then
                            jmax8 = jmax8 + 10
                            ReDim Preserve iLtype(jmax8)
                            ReDim Preserve iColor(jmax8)
                        End If
                        iLtype(i8) = 0
                        iColor(i8) = 0
                    ElseIf Tbl1(jj) = "  6" Then
                        iLtype(i8) = 1
                    ElseIf Tbl1(jj) = " 62" Then
                        iColor(i8) = 1
                    End If
                Next
                ' j8sum counts the layer codes in the block. The first belongs to the BLOCK record
                ' and the last to ENDBLK, so insertion below skips those two.
                j8sum = i8
                ' The flags were recorded before this pass, so they show whether a pair was
                ' present, not its old value.
                For jj = j To j8
                    If Tbl1(jj) = "  6" Then
                        Tbl2(jj) = "ByBlock"
                    ElseIf Tbl1(jj) = " 62" Then
                        Tbl2(jj) = "     0"
                    End If
                Next
                i8 = 0
                For jj = j To j8
                    ioN.WriteLine(Tbl1(jj))
                    ioN.WriteLine(Tbl2(jj))

                    If Tbl1(jj) = "  8" Then
                        i8 = i8 + 1
                        ' Example: BLOCK, LINE with a 62, TEXT with neither, ENDBLK gives j8sum =
                        ' 4. Only "6 ByBlock" is added after the LINE's layer pair, both pairs
                        ' after the TEXT's, and nothing for slots 1 and 4.
                        If i8 = 1 Or i8 = j8sum Then
                        Else
                            ' Each WriteLine holds an embedded vbCrLf, so one call writes a whole
                            ' code/value pair.
                            If iLtype(i8) = 0 Then ioN.WriteLine("  6" & vbCrLf & "ByBlock")
                            If iColor(i8) = 0 Then ioN.WriteLine(" 62" & vbCrLf & "     0")
                        End If
                    End If
                Next
            Else
                For jj = j To j8
                    ioN.WriteLine(Tbl1(jj))
                    ioN.WriteLine(Tbl2(jj))
                Next
            End If
        Next

        ioN.WriteLine("  0" & vbCrLf & "ENDSEC")

        ' Copies the next SECTION pair and the pair naming ENTITIES, then closes. The entities are
        ' not written to sW1Path.
        Do
            Buff1 = io.ReadLine
            Buff2 = io.ReadLine
            ioN.WriteLine(Buff1)
            ioN.WriteLine(Buff2)
        Loop Until (Buff1 = "  2" And Buff2 = "ENTITIES")

        io.Close()
        ioN.Close()
    End Sub
    ''' <summary>
    ''' Reads sWPath from its start, skips ahead to the ENTITIES section and writes that section
    ''' onward to sW2Path. The section is loaded first so each DIMENSION can be scanned before any
    ''' of it is written.
    ''' </summary>
    Private Sub CompEnt8_Inp() ' Rev 1.42

        Dim i, j, jj As Integer
        Dim j8, jjj As Integer
        Dim i8flg, i62 As Integer
        Dim imax As Integer = 200000
        Dim jmax As Integer = 10000
        Dim Tbl1(imax) As String
        Dim Tbl2(imax) As String
        Dim iStartRow(jmax) As Integer
        Dim iEndRow(jmax) As Integer
        Dim iLine As Integer
        Dim io As System.IO.StreamReader = _
                New System.IO.StreamReader(sWPath)
        Dim ioN As System.IO.StreamWriter = _
                New System.IO.StreamWriter(sW2Path, False)

        '入力ファイルを内部テーブルにロード

        Do
            Buff1 = io.ReadLine
            Buff2 = io.ReadLine

        Loop Until (Buff1 = "  2" And Buff2 = "ENTITIES")

        i = 0
        ' Read
        Do

            i = i + 1
            If i > imax Then
                imax = imax + 10000
                ReDim Preserve Tbl1(imax)
                ReDim Preserve Tbl2(imax)
            End If

            Tbl1(i) = io.ReadLine
            Tbl2(i) = io.ReadLine

        Loop Until (Tbl1(i) = "  0" And Tbl2(i) = "ENDSEC")

        iLine = 0

        j = 1
        ' Every code 0 begins a new range, so each range is a single record, and the final range
        ' ends just before the ENDSEC at row i.
        Do
            For jj = j + 1 To i
                If Tbl1(jj) = "  0" Then
                    j8 = jj - 1
                    Exit For
                End If
            Next
            iLine = iLine + 1

            If iLine > jmax Then
                jmax = jmax + 1000
                ReDim Preserve iStartRow(jmax)
                ReDim Preserve iEndRow(jmax)
            End If
            iStartRow(iLine) = j
            iEndRow(iLine) = j8
            j = j8 + 1
        Loop Until j >= i

        For jjj = 1 To iLine

            j = iStartRow(jjj)
            j8 = iEndRow(jjj)

            ' Only records whose first pair is 0 DIMENSION are examined. All others are copied
            ' unchanged.
            If (Tbl1(j) = "  0") And (Tbl2(j) = "DIMENSION") Then
                i8flg = 0

                For jj = j To j8
                    ' Code 1 is the dimension text. An empty value or one containing "<>" still
                    ' shows the measured value; any other text counts as an override.
                    If Tbl1(jj) = "  1" And Tbl2(jj) <> "" And InStr(Tbl2(jj), "<>") = 0 Then
                        i8flg = 1
                        Exit For
                    End If
                Next

                If i8flg = 0 Then
                    For jj = j To j8
                        ioN.WriteLine(Tbl1(jj))
                        ioN.WriteLine(Tbl2(jj))
                    Next
                Else
                    ' For an overridden dimension, every colour pair becomes 256 (ByLayer). Each
                    ' layer pair gets "IDXF" appended after TrimLayerName is called on it.
                    i62 = 0
                    For jj = j To j8
                        If Tbl1(jj) = " 62" Then
                            Tbl2(jj) = "   256"
                            i62 = 1
                        ElseIf Tbl1(jj) = "  8" Then
                            TrimLayerName(Tbl2(jj))
                            Tbl2(jj) += "IDXF"
                        End If
                    Next

                    For jj = j To j8
                        ioN.WriteLine(Tbl1(jj))
                        ioN.WriteLine(Tbl2(jj))
                        ' i62 covers the whole record: a colour pair is added after the layer pair
                        ' only when the dimension had no code 62 at all.
                        If i62 = 0 And Tbl1(jj) = "  8" Then
                            ioN.WriteLine(" 62" & vbCrLf & "   256")
                        End If
                    Next

                End If
            Else
                For jj = j To j8

                    ioN.WriteLine(Tbl1(jj))
                    ioN.WriteLine(Tbl2(jj))

                Next
            End If
        Next

        ' The ENDSEC stored at row i is not written by the loop above, so it is written here.
        ioN.WriteLine("  0" & vbCrLf & "ENDSEC")

        ' Copies the remaining sections until the 0 EOF pair, or until the stream ends if that
        ' pair is missing.
        Do
            Buff1 = io.ReadLine
            Buff2 = io.ReadLine
            ioN.WriteLine(Buff1)
            ioN.WriteLine(Buff2)
        Loop Until (Buff1 = "  0" And Buff2 = "EOF") Or io.EndOfStream

        io.Close()
        ioN.Close()

    End Sub
    ''' <summary>
    ''' Clears the input and result areas of the active sheet according to the mode in iPss. Each
    ''' mode exits early when its row counter is 0, and each keeps only the shapes whose names begin
    ''' with "Pi".
    ''' </summary>
    Private Sub CleanCells()
        Dim xlSheet1 As Excel.Worksheet
        Dim xlSheet2 As Excel.Worksheet
        Dim xlSheet3 As Excel.Worksheet
        Dim xlSheet4 As Excel.Worksheet
        Dim xlSheet5 As Excel.Worksheet
        Dim shapes1 As Excel.Shapes
        Dim shape1 As Excel.Shape
        Dim shape2 As Excel.Shape
        Dim shape3 As Excel.Shape
        Dim shape4 As Excel.Shape
        Dim shape5 As Excel.Shape

        If iPss = "画層変換" Then
            If iRowLay = 0 Then Exit Sub
            xlSheet1 = Globals.ThisWorkbook.Application.ActiveSheet
            ' Input cells are set back to black and result columns are emptied, undoing the
            ' colours and messages a previous run may have left.
            xlSheet1.Range("B5:C12").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet1.Range("B16:B35").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet1.Range("D5:D12").Value = ""
            xlSheet1.Range("D16:D35").Value = ""

            xlSheet1.Range("E16:E35").Value = ""
            xlSheet1.Range("E16:E35").Font.Color = RGB(0, 0, 0) ' Rev1.34

            shapes1 = xlSheet1.Shapes

            ' Every shape whose name does not begin with "Pi" is deleted.
            For Each shape1 In shapes1
                If Left(shape1.Name, 2) <> "Pi" Then shape1.Delete()
            Next

        ElseIf iPss = "材料出力" Then
            If iRowMat = 0 Then Exit Sub
            xlSheet2 = Globals.ThisWorkbook.Application.ActiveSheet
            xlSheet2.Range("C6:K6").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet2.Range("C13:E13").Font.Color = RGB(0, 0, 0)
            xlSheet2.Range("B17:B36").Font.Color = RGB(0, 0, 0) ' Rev1.34 
            xlSheet2.Range("L6:L6").Value = ""
            xlSheet2.Range("F13:F13").Value = ""
            xlSheet2.Range("D17:D36").Value = ""

            xlSheet2.Range("E17:E36").Value = ""
            xlSheet2.Range("E17:E36").Font.Color = RGB(0, 0, 0) ' Rev1.34

            ' Output rows start at 40. Str adds a leading sign space, which Trim removes: for
            ' iRowMatOut = 55 the range is "B40:L55".
            If iRowMatOut >= 40 Then
                xlSheet2.Range("B40:L" & Trim(Str(iRowMatOut))).Value = ""
            End If

            shapes1 = xlSheet2.Shapes
            For Each shape2 In shapes1
                If Left(shape2.Name, 2) = "Pi" Then
                    ' do nothing
                Else
                    shape2.Delete()
                End If
            Next

        ElseIf iPss = "修正箇所" Then
            If iRowRev = 0 Then Exit Sub
            xlSheet3 = Globals.ThisWorkbook.Application.ActiveSheet
            xlSheet3.Range("C6:E7").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet3.Range("B11:B30").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet3.Range("E11:E30").Font.Color = RGB(0, 0, 0) ' Rev1.34

            xlSheet3.Range("F6:F7").Value = ""
            xlSheet3.Range("D11:D30").Value = ""

            xlSheet3.Range("G11:G30").Value = ""
            xlSheet3.Range("G11:G30").Font.Color = RGB(0, 0, 0) ' Rev1.34

            shapes1 = xlSheet3.Shapes
            For Each shape3 In shapes1
                If Left(shape3.Name, 2) <> "Pi" Then shape3.Delete()
            Next

        ElseIf iPss = "延長距離" Then
            If iRowDis = 0 Then Exit Sub
            xlSheet4 = Globals.ThisWorkbook.Application.ActiveSheet
            xlSheet4.Range("B5:B6").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet4.Range("C13:E13").Font.Color = RGB(0, 0, 0)
            xlSheet4.Range("B17:B36").Font.Color = RGB(0, 0, 0) ' Rev1.34

            xlSheet4.Range("F5:F5").Font.Color = RGB(0, 0, 0)

            xlSheet4.Range("C5:C6").Value = ""
            xlSheet4.Range("F13:F13").Value = ""
            xlSheet4.Range("D17:D36").Value = ""

            xlSheet4.Range("G5:G5").Value = ""

            xlSheet4.Range("E17:E36").Value = ""
            xlSheet4.Range("E17:E36").Font.Color = RGB(0, 0, 0) ' Rev1.34

            ' Both counters are cleared from row 40 onward, so whichever is larger decides how
            ' many rows are emptied.
            If iRowDis >= 40 Then
                xlSheet4.Range("B40:G" & Trim(Str(iRowDis))).Value = ""
            End If

            If iRowDisOut >= 40 Then
                xlSheet4.Range("B40:G" & Trim(Str(iRowDisOut))).Value = ""
            End If

            shapes1 = xlSheet4.Shapes
            For Each shape4 In shapes1
                If Left(shape4.Name, 2) <> "Pi" Then shape4.Delete()
            Next

        ElseIf iPss = "寸法上書" Then
            If iRowInp = 0 Then Exit Sub
            xlSheet5 = Globals.ThisWorkbook.Application.ActiveSheet
            xlSheet5.Range("C8:E8").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet5.Range("B12:B31").Font.Color = RGB(0, 0, 0) ' Rev1.34
            xlSheet5.Range("F8:F8").Value = ""
            xlSheet5.Range("D12:D31").Value = ""

            xlSheet5.Range("E12:E31").Value = ""
            xlSheet5.Range("E12:E31").Font.Color = RGB(0, 0, 0) ' Rev1.34

            shapes1 = xlSheet5.Shapes

            For Each shape5 In shapes1
                If Left(shape5.Name, 2) <> "Pi" Then shape5.Delete()
            Next

        End If

        Exit Sub ' V 1.21

    End Sub

End Class
