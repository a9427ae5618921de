' Converts layer names in the DXF files listed on the active worksheet, and also drives a second
' per-row job that writes "_AMat" output files. For each row, the path in column 2 is checked and
' RdHeader reads the header into shared fields such as ACADVER. The layer names already in the
' file are then collected, and ChangeLay renames table entries and entity layer references while
' the file is copied pair by pair to a new file. The routines share sPath, sAnsPath, Buff1 and
' Buff2, so RdHeader must run before the version check, and the layer check must run before the
' copy. Messages go to column 4 and output paths to column 5, and each failure adds one to iErr.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    '各行のバッファー
    Private Sub AnsPath_Lay(ByVal iRow As Integer)
        Dim oWS As Excel.Worksheet
        ' Indexed from 1 to nlLay in step with sNLay and sCNLay; a 1 means that entry's target
        ' name already exists, so ChangeLay leaves that layer table entry unrenamed.
        Dim iDCNLay(MaxLay_Lay) As Integer
        Dim iFlg As Integer

        Try
            oWS = Globals.ThisWorkbook.Application.ActiveSheet
            ' Column 5 is cleared first, so a row that stops early never shows an output path from
            ' an earlier run.
            oWS.Cells(iRow, 5).Value = ""
            sPath = oWS.Cells(iRow, 2).Value

            If Trim(sPath) = "" Then
                Exit Sub
            End If
            If IO.File.Exists(sPath) = False Then
                oWS.Cells(iRow, 4).Value = "DXFファイルが見つかりません。"
                oWS.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If

            ' The last four characters are dropped as the extension, so "plan.dxf" becomes
            ' "plan_ALay.DXF" beside the source file.
            sAnsPath = Strings.Left(sPath, Len(sPath) - 4) & "_ALay.DXF"

            ' Sets ACADVER from the header, and the version test below depends on it.
            Call RdHeader()

            '画層名チェック-------------------------------------------

            If ACADVER >= 1021 Then
                ' Must finish before the copy loop, because ChangeLay reads the flags it fills in
                ' iDCNLay.
                Call CheckLay_8(iDCNLay)
            Else
                oWS.Cells(iRow, 4).Value = "このDXFのバージョンは処理できません。"
                oWS.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If

            '画層変換-------------------------------------------------
            '上書きにすると、落ちる！！！！
            If ACADVER >= 1021 Then
                Using SR8 As New StreamReader(sPath), SW8 As New StreamWriter(sAnsPath, False)
                    iFlg = 0

                    ' The copy ends at the EOF marker, or at the end of the file when the marker is
                    ' missing or padded.
                    Do
                        ' The file is read as group code and value line pairs, so Buff1 is always
                        ' a code and Buff2 its value as long as the pairing is never broken.
                        Buff1 = SR8.ReadLine()
                        Buff2 = SR8.ReadLine()
                        ' Bf2 is passed ByRef, so a renamed value replaces Buff2 before it is
                        ' written, while iFlg carries the in-layer-table state from one pair to
                        ' the next.
                        Call ChangeLay(iFlg, Buff1, Buff2, iDCNLay)
                        SW8.WriteLine(Buff1)
                        SW8.WriteLine(Buff2)

                    Loop Until Buff2 = "EOF" Or SR8.EndOfStream

                    SR8.Close()
                    SW8.Close()
                End Using

            ElseIf ACADVER = 1018 Or ACADVER = 1015 Or ACADVER = 1009 Then
                Dim SRJIS As New StreamReader(sPath, System.Text.Encoding.GetEncoding("shift_jis"))
                Dim SWJIS As New StreamWriter(sAnsPath, False, System.Text.Encoding.GetEncoding("shift_jis"))

                iFlg = 0

                Do
                    Buff1 = SRJIS.ReadLine()
                    Buff2 = SRJIS.ReadLine()

                    Call ChangeLay(iFlg, Buff1, Buff2, iDCNLay)
                    SWJIS.WriteLine(Buff1)
                    SWJIS.WriteLine(Buff2)

                Loop Until Buff2 = "EOF"

                SRJIS.Close()
                SWJIS.Close()
            End If


            ' Reached only when the copy finishes without an exception, so column 5 shows an
            ' output path only for converted files.
            oWS.Cells(iRow, 5).Value = sAnsPath

        Catch ex As Exception
            MessageBox.Show("[画層変換]処理で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1
        End Try
    End Sub
    Private Sub CheckLay_8(ByRef iDCNLay() As Integer)

        Dim i As Integer
        Dim ijj As Integer

        Dim RR As Integer
        Dim RR1 As Integer

        ' RR is the current upper bound of sLNam, and RR1 is the count of names stored from index
        ' 1.
        RR = 100
        Dim sLNam(100) As String
        Dim SR8 As New StreamReader(sPath)

        Call ClaI1(iDCNLay, nlLay, 0)
        RR1 = 0

        Do
            Buff1 = SR8.ReadLine()
            Buff2 = SR8.ReadLine()

            ' The first "  0"/"LAYER" pair starts the first layer record; the inner loop then
            ' gathers each group 2 name up to ENDTAB.
            If Buff1 = "  0" And Buff2 = "LAYER" Then

                Do
                    Buff1 = SR8.ReadLine()
                    Buff2 = SR8.ReadLine()

                    If Buff1 = "  2" Then
                        RR1 = RR1 + 1
                        ' The array grows in steps of 100: the 101st name raises the bound to 200,
                        ' and Preserve keeps the names already stored.
                        If RR1 > RR Then
                            RR = RR + 100
                            ReDim Preserve sLNam(RR)
                        End If
                        sLNam(RR1) = Trim(Buff2)
                    End If


                Loop Until Buff1 = "  0" And Buff2 = "ENDTAB"

                ' Only the first layer table is read; the rest of the file is not scanned.
                Exit Do

            End If

        Loop Until Buff1 = "  0" And Buff2 = "EOF" Or SR8.EndOfStream

        SR8.Close()

        '変換前後の同じリスト
        For i = 1 To RR1
            For ijj = 1 To nlLay
                ' This match ignores case, so a target that differs from an existing layer only in
                ' case is counted as present.
                If UCase(sCNLay(ijj)) = UCase(sLNam(i)) Then
                    iDCNLay(ijj) = 1
                End If
            Next
        Next

    End Sub
    Private Sub CheckLay_J(ByRef iDCNLay() As Integer)

        Dim i As Integer
        Dim ijj As Integer

        Dim RR As Integer
        Dim RR1 As Integer

        RR = 100
        Dim sLNam(100) As String
        Dim SRJIS As New StreamReader(sPath, System.Text.Encoding.GetEncoding("shift_jis"))

        Call ClaI1(iDCNLay, nlLay, 0)
        RR1 = 0

        Do
            Buff1 = SRJIS.ReadLine()
            Buff2 = SRJIS.ReadLine()

            If Buff1 = "  0" And Buff2 = "LAYER" Then

                Do
                    Buff1 = SRJIS.ReadLine()
                    Buff2 = SRJIS.ReadLine()

                    If Buff1 = "  2" Then
                        RR1 = RR1 + 1
                        If RR1 > RR Then
                            RR = RR + 100
                            ReDim Preserve sLNam(RR)
                        End If
                        sLNam(RR1) = Trim(Buff2)
                    End If


                Loop Until Buff1 = "  0" And Buff2 = "ENDTAB"

                Exit Do

            End If
        Loop Until Buff1 = "  0" And Buff2 = "EOF"

        SRJIS.Close()

        '変換前後の同じリスト
        For i = 1 To RR1
            For ijj = 1 To nlLay

                If UCase(sCNLay(ijj)) = UCase(sLNam(i)) Then
                    iDCNLay(ijj) = 1
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Fills the shared header fields by scanning pairs until the first "  0"/"ENDSEC", which
    ''' closes the header section.
    ''' </summary>
    Private Sub RdHeader()

        Dim SR8 As New StreamReader(sPath)

        '追加matと共通
        ' A file that ends before any ENDSEC, or whose group codes are not right-aligned, is not
        ' one the jobs can read.
        Do
            Buff1 = SR8.ReadLine()
            Buff2 = SR8.ReadLine()
            If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()

            If UCase(Trim(Buff2)) = "$ACADVER" Then
                Buff1 = SR8.ReadLine()
                Buff2 = SR8.ReadLine()
                Buff2 = UCase(Trim(Buff2))
                ' Keeps the last four characters of the version string, so "AC1021" gives 1021,
                ' the value the callers compare against.
                ACADVER = Val(Strings.Right(Buff2, 4))
            ElseIf UCase(Trim(Buff2)) = "$AUNIT" Then
                Buff1 = SR8.ReadLine()
                Buff2 = SR8.ReadLine()
                AUNIT = Val(Buff2)
            ElseIf UCase(Trim(Buff2)) = "$HANDSEED" Then
                Buff1 = SR8.ReadLine()
                Buff2 = SR8.ReadLine()
                ' The value is hexadecimal text, so "2A3" becomes &H2A3 = 675.
                HANDSEED = Val("&H" & Buff2)


            ElseIf UCase(Trim(Buff2)) = "$DIMLFAC" Then
                Buff1 = SR8.ReadLine()
                Buff2 = SR8.ReadLine()
                DIMLFAC = Val(Buff2)

            ElseIf UCase(Trim(Buff2)) = "$DIMSCALE" Then
                Buff1 = SR8.ReadLine()
                Buff2 = SR8.ReadLine()
                DIMSCALE = Val(Buff2)

            ElseIf UCase(Trim(Buff2)) = "$TEXTSIZE" Then
                Buff1 = SR8.ReadLine()
                Buff2 = SR8.ReadLine()
                TEXTSIZE = Val(Buff2)

            End If

        Loop Until Buff1 = "  0" And Buff2 = "ENDSEC"

        SR8.Close()

        'matoudasu =============================
        If iPss = "修正箇所" Then
            ' In this mode the header of sOldPath is also read, filling oACADVER and oHANDSEED in
            ' the same way as for the current file.
            Dim SRo As New StreamReader(sOldPath)
            '追加matと共通
            Do
                Buff1 = SRo.ReadLine()
                Buff2 = SRo.ReadLine()
                If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()

                If UCase(Trim(Buff2)) = "$ACADVER" Then
                    Buff1 = SRo.ReadLine()
                    Buff2 = SRo.ReadLine()
                    Buff2 = UCase(Trim(Buff2))
                    oACADVER = Val(Strings.Right(Buff2, 4))
                ElseIf UCase(Trim(Buff2)) = "$HANDSEED" Then
                    Buff1 = SRo.ReadLine()
                    Buff2 = SRo.ReadLine()
                    oHANDSEED = Val("&H" & Buff2)

                End If

            Loop Until Buff1 = "  0" And Buff2 = "ENDSEC"

            SRo.Close()
        End If

    End Sub
    ''' <summary>
    ''' iDCNLay is an array, so the flags it sets stay in the caller's array across calls for the
    ''' whole file.
    ''' </summary>
    Private Sub ChangeLay(ByRef iFlg As Integer, ByVal Bf1 As String, ByRef Bf2 As String, ByVal iDCNLay() As Integer)
        Dim i As Integer
        Dim j As Integer
        'iFlg =1　LAYER TABLESecに入っている
        If Bf1 = "  2" And Bf2 = "LAYER" Then
            ' A group 2 value of "LAYER" is the table name, and every pair from here until ENDTAB
            ' belongs to the layer table.
            iFlg = 1
        ElseIf Bf1 = "  0" And Bf2 = "ENDTAB" Then
            iFlg = 0
        End If

        If iFlg = 1 Then
            If Bf1 = "  2" Then
                For i = 1 To nlLay
                    ' The loop goes on after a match, so renames chain: with sNLay {"A","B"} and
                    ' sCNLay {"B","C"}, "A" becomes "B" at i=1 and then "C" at i=2.
                    If Trim(Bf2) = sNLay(i) Then
                        If iDCNLay(i) = 0 Then
                            Bf2 = sCNLay(i)
                            ' After the first table entry is renamed to a target, later rules with
                            ' the same target are flagged so that target is not produced twice.
                            For j = i + 1 To nlLay
                                If sCNLay(j) = sCNLay(i) Then
                                    iDCNLay(j) = 1
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        ElseIf Bf1 = "  8" Then
            ' Outside the layer table, group 8 is an object's layer reference; it is renamed
            ' without checking the flags, so objects follow their layer's new name.
            For i = 1 To nlLay
                If Trim(Bf2) = sNLay(i) Then
                    Bf2 = sCNLay(i)
                End If
            Next
        End If
    End Sub

    Private Sub ExecMat()
        Dim i As Integer

        ' The steps must run in this order: a nonzero iLicense or iErr stops the job before any
        ' row is processed.
        Call CleanCells()
        Call IniSet()
        Call ChekLicense()

        If iLicense <> 0 Then
            iErr = iErr + 1
            Exit Sub
        End If

        Call InMain()
        If iErr Then Exit Sub
        iRowMat = 16
        iRowMatOut = 39

        ' iRowMat is increased before each call, so rows 17 to 16 + MaxDxfFile are processed, and
        ' a failed row does not stop the rows after it.
        For i = 1 To MaxDxfFile
            iRowMat = iRowMat + 1
            Call AnsPath_Mat(iRowMat)

        Next
    End Sub
    Private Sub AnsPath_Mat(ByVal iRow As Integer)
        Dim oWS As Excel.Worksheet

        Try
            oWS = Globals.ThisWorkbook.Application.ActiveSheet
            oWS.Cells(iRow, 5).Value = ""
            sPath = oWS.Cells(iRow, 2).Value

            If Trim(sPath) = "" Then
                Exit Sub
            End If
            If IO.File.Exists(sPath) = False Then
                oWS.Cells(iRow, 4).Value = "DXFファイルが見つかりません。"
                oWS.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If

            ' Working file name, deleted after a successful run; it ends in "_W.DXF", while the
            ' output ends in "_AMat.DXF".
            sWPath = Strings.Left(sPath, Len(sPath) - 4) & "_W.DXF"

            sAnsPath = Strings.Left(sPath, Len(sPath) - 4) & "_AMat.DXF"
            ' The output list starts at row 40 and gets one line for each existing source file,
            ' even if the file later fails.
            iRowMatOut = iRowMatOut + 1
            oWS.Cells(iRowMatOut, 2).Value = sPath

            ' The header is read before ChangeofColors and the version test, so both see this
            ' file's values.
            Call RdHeader()

            '色：７を指定している物を変換-------------------
            Call ChangeofColors("     7")

            '画層名チェック及び追加や変換-------------------
            If ACADVER >= 1021 Then
                Call AddLayer8()
            Else
                oWS.Cells(iRow, 4).Value = "このDXFのバージョンは処理できません。"
                oWS.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If

            If ACADVER >= 1021 Then
                Call CompEnt8_Mat()
            ElseIf ACADVER = 1018 Or ACADVER = 1015 Or ACADVER = 1009 Then
                Call CompEntJ_Mat()
            End If


            oWS.Cells(iRow, 5).Value = sAnsPath
            ' Reached only after both steps succeed, so on an error the working file stays on
            ' disk.
            If IO.File.Exists(sWPath) = True Then
                IO.File.Delete(sWPath)
            End If

        Catch ex As Exception
            MessageBox.Show("[材料出力]処理で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1
        End Try
    End Sub
End Class
