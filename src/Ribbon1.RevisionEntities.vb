' Compares the ENTITIES section of a new DXF file (sPath) with an old one (sOldPath), writes a
' merged revision file, and drives per-row processing from an Excel worksheet. CompEnt8_Rev loads
' both sections into parallel code/value arrays and splits them into entities. It then pairs
' entities by their handle (group code 5), writes unchanged entities as they are, puts changed and
' new entities on "_ADD" layers and puts vanished entities on "_DEL" layers, using NofDigit to set
' the numeric tolerance. ExecDis walks the worksheet rows and calls AnsPath_Dis, which derives
' output and work paths from each row's file, runs the processing steps in a fixed order and
' reports results or errors in columns 4 and 5. CompFile_Rev writes a line-by-line difference
' listing of the two files.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms

Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' Both files are read as alternating lines, a group code then its value, so each array index
    ''' holds one pair. The arrays are 1-based; pair buffers grow by 10000 and per-entity tables by
    ''' 1000 when full. The output receives, in this order: matched entities, entities only in the
    ''' new file, entities only in the old file, then the rest of the new file after ENDSEC. Nothing
    ''' before the ENTITIES contents is written.
    ''' </summary>
    Private Sub CompEnt8_Rev()
        Dim LENum As Integer
        Dim iPairMax As Integer = 200000
        Dim EntNum As Integer
        Dim Varbuf1(200000), Varbuf2(200000) As String
        Dim j As Integer
        Dim xStart(10000) As Integer
        Dim xEnd(10000) As Integer
        Dim l As Integer
        Dim n As Integer
        Dim o As Integer
        Dim xEnt(10000), xold(10000) As Integer
        Dim oPairMax As Integer = 200000
        Dim oEntNum As Integer
        Dim oldBuf1(200000), oldBuf2(200000) As String
        Dim p As Integer
        Dim xoStart(10000) As Integer
        Dim xoEnd(10000) As Integer
        Dim sHandle(10000) As String
        Dim oHandle(10000) As String
        Dim u As Integer
        Dim v As Integer
        Dim sValue1, sValue2 As Double
        Dim Keta As Integer
        Dim sLtype1, sLayer1, sLtScale1, sColorNo1, sLweight1 As String
        Dim sLtype2, sLayer2, sLtScale2, sColorNo2, sLweight2 As String
        Dim JoinTxt1, JoinTxt2 As String
        Dim err As Integer
        Dim ie As Integer
        Dim nDecVal As Integer
        Dim iNum As Integer = 10000
        Dim oNum As Integer = 10000

        Dim streamRdr1 As New System.IO.StreamReader(sPath)
        Dim streamRdr2 As New System.IO.StreamReader(sOldPath)
        Dim streamWr As New System.IO.StreamWriter(sEntPath, False)

        ' Skips the new file up to the "  2"/"ENTITIES" pair that opens the section, so the next
        ' pair read belongs to the first entity; reading two lines per step keeps codes and values
        ' aligned.
        Do
            Buff1 = streamRdr1.ReadLine()
            Buff2 = streamRdr1.ReadLine()
        Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"

        iBug = 0
        If iBug = 1 Then
            Do
                Buff1 = streamRdr1.ReadLine
                Buff2 = streamRdr1.ReadLine
                streamWr.WriteLine(Buff1)
                streamWr.WriteLine(Buff2)
            Loop Until Buff1 = "  0" And Buff2 = "EOF"
            streamRdr1.Close()
            streamWr.Close()
            Exit Sub
        End If

        ' Collects every pair up to and including the "  0"/"ENDSEC" pair, so LENum ends as the
        ' index of that ENDSEC pair.
        LENum = 0
        Do
            LENum = LENum + 1
            If LENum > iPairMax Then
                iPairMax = iPairMax + 10000
                ReDim Preserve Varbuf1(iPairMax), Varbuf2(iPairMax)
            End If
            Varbuf1(LENum) = streamRdr1.ReadLine
            Varbuf2(LENum) = streamRdr1.ReadLine
        Loop Until Varbuf1(LENum) = "  0" And Varbuf2(LENum) = "ENDSEC"

        ' Each entity runs from its "  0" pair to the pair before the next "  0" code. Because
        ' ENDSEC also has code "  0", the last entity ends at LENum - 1 and the loop stops when j
        ' reaches LENum. Example: codes 0,5,8,0,5,0(ENDSEC) at indexes 1..6 give entities 1..3 and
        ' 4..5.
        EntNum = 0
        j = 1
        Do
            For n = j + 1 To LENum
                If Varbuf1(n) = "  0" Then
                    l = n - 1
                    Exit For
                End If
            Next n
            EntNum = EntNum + 1
            If EntNum > iNum Then
                iNum = iNum + 1000
                ReDim Preserve xStart(iNum), xEnd(iNum), sHandle(iNum), xEnt(iNum)
            End If
            xStart(EntNum) = j
            xEnd(EntNum) = l
            j = l + 1
        Loop While j < LENum

        ' Takes the first code-5 value in each entity as its handle. An entity without one keeps
        ' Nothing, which VB string comparison treats as equal to any other missing handle, so such
        ' entities pair with each other.
        For n = 1 To EntNum
            For o = xStart(n) To xEnd(n)
                If Varbuf1(o) = "  5" Then
                    sHandle(n) = Varbuf2(o)
                    Exit For
                End If
            Next o
        Next n

        ' An old file without an ENTITIES section is an error.
        Do
            Buff1 = streamRdr2.ReadLine
            Buff2 = streamRdr2.ReadLine
            If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
        Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"

        ' The old section is loaded and split exactly like the new one, reusing LENum, j and l,
        ' with ranges in xoStart/xoEnd and handles in oHandle.
        LENum = 0
        Do
            LENum = LENum + 1
            If LENum > oPairMax Then
                oPairMax = oPairMax + 10000
                ReDim Preserve oldBuf1(oPairMax), oldBuf2(oPairMax)
            End If
            oldBuf1(LENum) = streamRdr2.ReadLine
            oldBuf2(LENum) = streamRdr2.ReadLine
        Loop Until oldBuf1(LENum) = "  0" And oldBuf2(LENum) = "ENDSEC"

        oEntNum = 0
        j = 1
        Do
            For n = j + 1 To LENum
                If oldBuf1(n) = "  0" Then
                    l = n - 1
                    Exit For
                End If
            Next n
            oEntNum = oEntNum + 1
            If oEntNum > oNum Then
                oNum = oNum + 1000
                ReDim Preserve xoStart(oNum), xoEnd(oNum), oHandle(oNum), xold(oNum)
            End If
            xoStart(oEntNum) = j
            xoEnd(oEntNum) = l
            j = l + 1
        Loop While j < LENum

        For n = 1 To oEntNum
            For o = xoStart(n) To xoEnd(n)
                If oldBuf1(o) = "  5" Then
                    oHandle(n) = oldBuf2(o)
                    Exit For
                End If
            Next o
        Next n

        ' After this pass, xEnt(n) is 0 for each new entity whose handle also occurs in the old
        ' file; only entries still equal to 1 are written later as additions. Both matching passes
        ' are plain nested scans, so cost grows with EntNum × oEntNum.
        ClaI1(xEnt, EntNum, 1)
        For n = 1 To EntNum
            For o = 1 To oEntNum
                If sHandle(n) = oHandle(o) Then
                    xEnt(n) = 0
                    Exit For
                End If
            Next o
        Next n

        ' Mirror pass for the old file: xold(o) becomes 0 when the old handle exists in the new
        ' file, and only entries still equal to -1 are written later as deletions.
        ClaI1(xold, oEntNum, -1)
        For o = 1 To oEntNum
            For n = 1 To EntNum
                If oHandle(o) = sHandle(n) Then
                    xold(o) = 0
                    Exit For
                End If
            Next n
        Next o
        'Add,Del
        For n = 1 To EntNum
            ' A matched entity is compared with its old counterpart in three stages: decimal
            ' values, code-1 text, then linetype/layer/scale/color/lineweight. The first
            ' difference sets err = 1 and jumps to NoCheck.
            If xEnt(n) = 0 Then
                j = xStart(n) : l = xEnd(n)
                ' p ends at the index of the old entity with the same handle; the matching pass
                ' above guarantees that one exists.
                For p = 1 To oEntNum
                    If sHandle(n) = oHandle(p) Then
                        Exit For
                    End If
                Next p
                err = 0
                v = xoStart(p) : u = xoEnd(p)
                nDecVal = 0
                For o = j To l
                    ' The k-th value in the new entity that is numeric and contains "." is paired
                    ' with the k-th such value in the old entity, counted by nDecVal and ie. VB's
                    ' And evaluates both sides here, and the InStr position acts as true whenever
                    ' it is nonzero.
                    If IsNumeric(Varbuf2(o)) And InStr(Varbuf2(o), ".") Then
                        nDecVal = nDecVal + 1
                        ie = 0
                        For p = v To u
                            If IsNumeric(oldBuf2(p)) And InStr(oldBuf2(p), ".") Then
                                ie = ie + 1
                                ' The pair is compared only if the group codes also agree. If the
                                ' old entity has fewer decimal values, or the code at that count
                                ' differs, the scan runs out and err is set below.
                                If ie = nDecVal And Varbuf1(o) = oldBuf1(p) Then
                                    GoTo DoCheck
                                End If
                            End If
                        Next p
                        err = 1
                        GoTo NoCheck
DoCheck:

                        ' At DoCheck, p still points at the matched old pair, because GoTo left
                        ' the loop before p advanced.
                        sValue1 = Val(Varbuf2(o))
                        sValue2 = Val(oldBuf2(p))
                        NofDigit(sValue1, Keta)
                        ' The tolerance is 1.1 × 10^(Keta − 15), so it widens with the number of
                        ' integer digits in the new value. Example: 123.456 gives Keta 3 and a
                        ' bound of 1.1e-12; 12345.6 gives Keta 5 and 1.1e-10.
                        If Math.Abs(sValue1 - sValue2) > 1.1 / 10 ^ (16 - Keta - 1) Then
                            err = 1
                            GoTo NoCheck
                        End If
                    End If
                Next o
                ' Concatenates all code-1 (text) values of each entity in order, so any change in
                ' text content counts as a difference. Varbuf1(o) = 1 compares the code string
                ' numerically, so "  1" matches despite its padding.
                JoinTxt1 = "" : JoinTxt2 = ""
                For o = j To l
                    If Varbuf1(o) = 1 Then
                        JoinTxt1 = JoinTxt1 & Varbuf2(o)
                    End If
                Next o
                For p = v To u
                    If oldBuf1(p) = 1 Then
                        JoinTxt2 = JoinTxt2 & oldBuf2(p)
                    End If
                Next p
                If JoinTxt1 <> JoinTxt2 Then
                    err = 1
                    GoTo NoCheck
                End If
                ' The five properties come from DXF codes 6 (linetype), 8 (layer), 48 (linetype
                ' scale), 62 (color number) and 370 (lineweight); when a code repeats, its last
                ' value wins.
                sLtype1 = "" : sLayer1 = "" : sLtScale1 = "" : sColorNo1 = "" : sLweight1 = ""
                sLtype2 = "" : sLayer2 = "" : sLtScale2 = "" : sColorNo2 = "" : sLweight2 = ""
                For o = j To l
                    If Varbuf1(o) = 6 Then
                        sLtype1 = Varbuf2(o)
                    ElseIf Varbuf1(o) = 8 Then
                        sLayer1 = Varbuf2(o)
                    ElseIf Varbuf1(o) = 48 Then
                        sLtScale1 = Varbuf2(o)
                    ElseIf Varbuf1(o) = 62 Then
                        sColorNo1 = Varbuf2(o)
                        ' Blanking negative color numbers makes any negative color compare equal
                        ' to any other negative color and to a missing code 62.
                        If Val(sColorNo1) < 0 Then
                            sColorNo1 = ""
                        End If
                    ElseIf Varbuf1(o) = 370 Then
                        sLweight1 = Varbuf2(o)
                    End If
                Next o
                For p = v To u
                    If oldBuf1(p) = 6 Then
                        sLtype2 = oldBuf2(p)
                    ElseIf oldBuf1(p) = 8 Then
                        sLayer2 = oldBuf2(p)
                    ElseIf oldBuf1(p) = 48 Then
                        sLtScale2 = oldBuf2(p)
                    ElseIf oldBuf1(p) = 62 Then
                        sColorNo2 = oldBuf2(p)
                        If Val(sColorNo2) < 0 Then
                            sColorNo2 = ""
                        End If
                    ElseIf oldBuf1(p) = 370 Then
                        sLweight2 = oldBuf2(p)
                    End If
                Next p
                ' The five strings are joined without separators before comparing.
                If (sLtype1 & sLayer1 & sLtScale1 & sColorNo1 & sLweight1) <> (sLtype2 & sLayer2 & sLtScale2 & sColorNo2 & sLweight2) Then
                    err = 1 : GoTo NoCheck
                End If
NoCheck:
                ' Unchanged entities keep their handle, get the layer as returned by TrimLayerName
                ' and get color "   256". Changed ones get the next HANDSEED value as a
                ' hexadecimal handle and a layer with "_ADD" appended. The old version of a
                ' changed entity is never written as a deletion, because its xold entry is already
                ' 0.
                If err = 0 Then
                    For o = j To l
                        If Varbuf1(o) = "  8" Then
                            Call TrimLayerName(Varbuf2(o))
                        ElseIf Varbuf1(o) = " 62" Then
                            Varbuf2(o) = "   256"
                        End If
                        streamWr.WriteLine(Varbuf1(o))
                        streamWr.WriteLine(Varbuf2(o))
                    Next o
                Else
                    For o = j To l
                        If Varbuf1(o) = "  5" Then
                            ' HANDSEED is incremented before use, so each issued handle is one
                            ' above the previous one. The deletion pass below draws from the same
                            ' counter, so the order of the passes decides which handle each entity
                            ' receives.
                            HANDSEED = HANDSEED + 1
                            Varbuf2(o) = Hex(HANDSEED)
                        ElseIf Varbuf1(o) = " 62" Then
                            Varbuf2(o) = "   256"
                        ElseIf Varbuf1(o) = "  8" Then
                            Call TrimLayerName(Varbuf2(o))
                            Varbuf2(o) = Varbuf2(o) & "_ADD"
                        End If
                        streamWr.WriteLine(Varbuf1(o))
                        streamWr.WriteLine(Varbuf2(o))
                    Next o
                End If
            End If
        Next n

        ' Entities only in the new file go to "_ADD" layers with color 256, but unlike changed
        ' ones they keep their original handles.
        For n = 1 To EntNum
            If xEnt(n) = 1 Then
                j = xStart(n) : l = xEnd(n)
                For o = j To l
                    If Varbuf1(o) = " 62" Then
                        Varbuf2(o) = "   256"
                    ElseIf Varbuf1(o) = "  8" Then
                        Call TrimLayerName(Varbuf2(o))
                        Varbuf2(o) = Varbuf2(o) & "_ADD"
                    End If
                    streamWr.WriteLine(Varbuf1(o))
                    streamWr.WriteLine(Varbuf2(o))
                Next o
            End If
        Next n

        ' Entities only in the old file get a fresh handle from HANDSEED, color 256 and a "_DEL"
        ' layer. Any code-2 name found in row 2 of ConVDNam is replaced by the row-1 entry of the
        ' first match among entries 1 to onBlk_Rev.
        For n = 1 To oEntNum
            If xold(n) = -1 Then
                j = xoStart(n) : l = xoEnd(n)
                For o = j To l
                    If oldBuf1(o) = "  5" Then
                        HANDSEED = HANDSEED + 1
                        oldBuf2(o) = Hex(HANDSEED)
                    ElseIf oldBuf1(o) = " 62" Then
                        oldBuf2(o) = "   256"
                    ElseIf oldBuf1(o) = "  8" Then
                        Call TrimLayerName(oldBuf2(o))
                        oldBuf2(o) = oldBuf2(o) & "_DEL"
                    ElseIf oldBuf1(o) = "  2" Then
                        For p = 1 To onBlk_Rev
                            If oldBuf2(o) = ConVDNam(2, p) Then
                                oldBuf2(o) = ConVDNam(1, p)
                                Exit For
                            End If
                        Next p
                    End If
                    streamWr.WriteLine(oldBuf1(o))
                    streamWr.WriteLine(oldBuf2(o))
                Next o
            End If
        Next n
        ' The readers stopped at ENDSEC without writing it, so it is written here. streamRdr1 is
        ' already past ENDSEC, which lets the next loop copy the rest of the new file up to EOF,
        ' or to the end of the file when the marker is missing or padded.
        streamWr.WriteLine("  0" & vbCrLf & "ENDSEC")

        Do
            Buff1 = streamRdr1.ReadLine
            Buff2 = streamRdr1.ReadLine()
            streamWr.WriteLine(Buff1)
            streamWr.WriteLine(Buff2)
        Loop Until Buff1 = "  0" And Buff2 = "EOF" Or streamRdr1.EndOfStream

        streamRdr1.Close()
        streamRdr2.Close()
        streamWr.Close()

    End Sub
    ''' <summary>
    ''' Returns in Keta the number of digits before the decimal point of Val. The value goes through
    ''' Decimal and Str, and Trim drops the leading space Str gives positive numbers. Example:
    ''' 123.456 becomes "123.456" with "." at position 4, so Keta is 3; -12.5 gives position 4, then
    ''' the minus sign is removed to give 2. Without a decimal point the whole length counts, so 42
    ''' gives 2.
    ''' </summary>
    Private Sub NofDigit(Val As Double, ByRef Keta As Integer)
        Dim sVal As Decimal
        Dim sBuf As String
        sVal = Val
        sBuf = Trim(Str(sVal))
        Keta = InStr(sBuf, ".")
        If Keta = 0 Then
            Keta = Len(sBuf)
        Else
            Keta = Keta - 1
        End If
        If Val < 0 Then
            Keta = Keta - 1
        End If
    End Sub

    ''' <summary>
    ''' Writes sAnsPath as a listing of the new file, prefixing each line with "Def: " when it
    ''' differs from the line at the same position in the old file and with "   : " when equal.
    ''' Lines are matched by position only, so one inserted line marks everything after it. The
    ''' listing stops after the first "EOF" line in either file.
    ''' </summary>
    Private Sub CompFile_Rev(ByVal iRow)
        Dim iDx As Integer
        Dim MainWs As Excel.Worksheet
        Dim Buff1 As String
        Dim Buff2 As String
        Dim streamRdr1 As System.IO.StreamReader
        Dim streamRdr2 As System.IO.StreamReader
        Dim streamWr As System.IO.StreamWriter

        MainWs = Globals.ThisWorkbook.Application.ActiveSheet

        If iBug = 0 Then
            Exit Sub
        End If

        ' From version 1021 on, the files are read and written with the StreamReader/StreamWriter
        ' default UTF-8 encoding. Versions 1009, 1015 and 1018 use Shift_JIS, and any other
        ' version only gets an error message in column 4 of row iRow.
        If ACADVER >= 1021 Then
            streamRdr1 = New System.IO.StreamReader(sPath)
            streamRdr2 = New System.IO.StreamReader(sOldPath)
            streamWr = New System.IO.StreamWriter(sAnsPath, False)
            iDx = 0
            Do
                Buff1 = streamRdr1.ReadLine
                Buff2 = streamRdr2.ReadLine
                If Buff1 <> Buff2 Then
                    iDx = iDx + 1
                    streamWr.WriteLine("Def: " & Buff1)
                Else
                    streamWr.WriteLine("   : " & Buff1)
                End If
            Loop Until Buff1 = "EOF" Or Buff2 = "EOF"

            streamRdr1.Close()
            streamRdr2.Close()
            streamWr.Close()

        ElseIf ACADVER = 1018 Or ACADVER = 1015 Or ACADVER = 1009 Then '2004 or 2000
            streamRdr1 = New System.IO.StreamReader(sPath, System.Text.Encoding.GetEncoding("shift_jis"))
            streamRdr2 = New System.IO.StreamReader(sOldPath, System.Text.Encoding.GetEncoding("shift_jis"))
            streamWr = New System.IO.StreamWriter(sAnsPath, False, System.Text.Encoding.GetEncoding("shift_jis"))
            iDx = 0
            Do
                Buff1 = streamRdr1.ReadLine
                Buff2 = streamRdr2.ReadLine
                If Buff1 <> Buff2 Then
                    iDx = iDx + 1
                    streamWr.WriteLine("Def: " & Buff1)
                Else
                    streamWr.WriteLine("   : " & Buff1)
                End If
            Loop Until Buff1 = "EOF" Or Buff2 = "EOF"
            streamRdr1.Close()
            streamRdr2.Close()
            streamWr.Close()
        Else
            MainWs.Cells(iRow, 4).Value = "このDXFファイルのバージョンは処理できません。"
            MainWs.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs setup, the license check and InMain in that order. It stops, with iErr nonzero, if the
    ''' license check sets iLicense or InMain reports errors through iErr. It then processes
    ''' MaxDxfFile consecutive worksheet rows starting at row 17, because iRowDis is incremented
    ''' before each call.
    ''' </summary>
    Private Sub ExecDis()

        Dim iDx As Integer

        CleanCells()
        IniSet()
        ChekLicense()
        If iLicense Then
            iErr = iErr + 1
            Exit Sub
        End If
        InMain()
        If iErr Then
            Exit Sub
        End If

        iRowDis = 16
        iRowDisOut = 39

        For iDx = 1 To MaxDxfFile
            iRowDis = iRowDis + 1
            AnsPath_Dis(iRowDis)
        Next
    End Sub

    ''' <summary>
    ''' Handles one worksheet row: column 2 holds the input DXF path, column 4 receives error text
    ''' in dark red and column 5 the result path. Column 5 is cleared first, so a failed run leaves
    ''' it empty. Blank path cells are skipped without counting an error, and any exception from the
    ''' called routines is shown in a message box and counted in iErr.
    ''' </summary>
    Private Sub AnsPath_Dis(ByVal iRow As Integer)
        Dim MainWs As Excel.Worksheet

        Try
            MainWs = Globals.ThisWorkbook.Application.ActiveSheet
            MainWs.Cells(iRow, 5).Value = ""

            sPath = MainWs.Cells(iRow, 2).Value
            If Trim(sPath) = "" Then
                Exit Sub
            End If
            If Not System.IO.File.Exists(sPath) Then
                MainWs.Cells(iRow, 4).Value = "DXFファイルが見つかりません。"
                MainWs.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If
            ' The derived paths replace the last four characters of the input path; for "plan.dxf"
            ' this gives "plan_W.DXF", "plan_ADis.DXF", "plan_W1.DXF" and "plan_W2.DXF".
            sWPath = Left(sPath, Len(sPath) - 4) & "_W.DXF"
            sAnsPath = Left(sPath, Len(sPath) - 4) & "_ADis.DXF"
            sW1Path = Left(sWPath, Len(sWPath) - 4) & "1.DXF"
            sW2Path = Left(sWPath, Len(sWPath) - 4) & "2.DXF"

            Call RdHeader()
            Call ChangeofColors("     7")

            ' Only files with ACADVER of 1021 or higher are processed; older versions get an error
            ' message, count toward iErr and leave column 5 empty.
            If ACADVER >= 1021 Then
                Call AddLayer8()
            Else
                MainWs.Cells(iRow, 4).Value = "このDXFのバージョンは処理できません。"
                MainWs.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If

            If ACADVER >= 1021 Then
                CompEnt8_Dis()
            End If

            MainWs.Cells(iRow, 5).Value = sAnsPath

            ' The three work files are deleted only after a successful run; if an exception occurs
            ' earlier, the Catch block skips these deletions and the files stay on disk.
            If System.IO.File.Exists(sW1Path) Then
                System.IO.File.Delete(sW1Path)
            End If
            If System.IO.File.Exists(sW2Path) Then
                System.IO.File.Delete(sW2Path)
            End If
            If System.IO.File.Exists(sWPath) Then
                System.IO.File.Delete(sWPath)
            End If
        Catch ex As Exception
            MessageBox.Show("[延長距離]処理で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1
        End Try
    End Sub
End Class
