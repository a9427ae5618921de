' Ribbon button handlers that work on whichever of five named worksheets is active: 画層変換, 材料出力,
' 修正箇所, 延長距離 and 寸法上書. Resetting pairs each working sheet (Sheet1 to Sheet5) with a template sheet
' (Sheet6 to Sheet10), copies the template's cells and shapes back, and zeroes that sheet's row
' and file counters. The file buttons append chosen DXF paths under a fixed header row and advance
' those counters, which are shared across handlers and capped at MaxDxfFile, so resetting is what
' lets a list start again from its first row. The color buttons keep the last non-black choice in
' gColor and write its RGB parts into a fixed row. ExecLay runs its setup, license check and main
' step in order, then passes each file row of 画層変換 to AnsPath_Lay.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Restores the active working sheet from its template in three selection steps: the first name
    ''' test maps the sheet to Sheet1 to Sheet5 and rejects any other sheet before anything changes,
    ''' the second selects the matching template, and the third reselects the working sheet for the
    ''' paste. ActiveSheet follows the selection, so these blocks must stay in this order and keep
    ''' the same name-to-sheet pairs.
    ''' </summary>
    Private Sub ButtonReset_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonReset.Click
        Dim oSheet As Excel.Worksheet
        Dim oRange As Excel.Range
        ' cwsPic holds the template's shapes and cwsPic1 the working sheet's shapes after pasting;
        ' the two are walked in step by position.
        Dim cwsPic, cwsPic1 As Excel.Shapes

        Dim mWsh As Excel.Worksheet
        Dim L As Integer

        Try
            oSheet = Globals.ThisWorkbook.Application.ActiveSheet
            ' iPss is shared state: later branches of this handler read it, and the other handlers
            ' overwrite it from the active sheet name.
            iPss = oSheet.Name

            If iPss = "画層変換" Then
                Globals.Sheet1.Select()
            Else
                If iPss = "材料出力" Then
                    Globals.Sheet2.Select()
                Else
                    If iPss = "修正箇所" Then
                        Globals.Sheet3.Select()
                    Else
                        If iPss = "延長距離" Then
                            Globals.Sheet4.Select()
                        Else
                            If iPss = "寸法上書" Then
                                Globals.Sheet5.Select()
                            Else
                                MessageBox.Show(" [画層変換]、[材料出力]、[修正箇所]、[延長距離]または[寸法上書]シートを選択して下さい。 ")
                                Exit Sub
                            End If


                        End If
                    End If

                End If

            End If
            ' The working sheet is cleared before the template is pasted over the same range, and
            ' its shapes are removed, so the template's shapes pasted below are the only ones.
            ' Clearing, unlike deleting, shifts no cell from outside the range into it.
            oSheet.Range("A1:L40").Clear()
            For Each o As Excel.Shape In oSheet.Shapes
                o.Delete()
            Next

            If iPss = "画層変換" Then
                Globals.Sheet6.Select()
            Else
                If iPss = "材料出力" Then
                    Globals.Sheet7.Select()
                Else
                    If iPss = "修正箇所" Then
                        Globals.Sheet8.Select()
                    Else
                        If iPss = "延長距離" Then
                            Globals.Sheet9.Select()
                        Else
                            If iPss = "寸法上書" Then
                                Globals.Sheet10.Select()
                            End If

                        End If
                    End If

                End If

            End If

            ' The template was just selected, so ActiveSheet is the template here; the copied
            ' A1:L40 stays on the clipboard until the paste below.
            mWsh = Globals.ThisWorkbook.Application.ActiveSheet
            oRange = mWsh.Range("A1:L40")
            oRange.Copy()

            ' The template's shapes are kept so that each one can be copied on its own after the
            ' cell paste.
            cwsPic = mWsh.Shapes

            If iPss = "画層変換" Then
                Globals.Sheet1.Select()
            Else
                If iPss = "材料出力" Then
                    Globals.Sheet2.Select()
                Else
                    If iPss = "修正箇所" Then
                        Globals.Sheet3.Select()
                    Else
                        If iPss = "延長距離" Then
                            Globals.Sheet4.Select()
                        Else
                            If iPss = "寸法上書" Then
                                Globals.Sheet5.Select()
                            End If
                        End If
                    End If
                End If
            End If

            ' The working sheet was reselected above, so this is the same sheet that was cleared.
            oSheet = Globals.ThisWorkbook.Application.ActiveSheet
            oRange = oSheet.Range("A1:L40")
            ' xlPasteAll with no operation replaces everything in the working range with the
            ' template's contents and formats rather than combining the two.
            oRange.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone)

            ' These widths and heights are shared by all five sheets; each branch below then
            ' changes only the rows and columns that its own sheet needs.
            oRange = oSheet.Range("A1:L40")
            oRange.ColumnWidth = 8.38
            oRange.RowHeight = 13.5
            oRange = oSheet.Range("A1:A1")
            oRange.ColumnWidth = 2
            oRange = oSheet.Range("B1:B1")
            oRange.ColumnWidth = 20
            oRange = oSheet.Range("A2:A2")
            oRange.RowHeight = 60

            ' Zeroing the counters makes ButtonFile_Click write the next paths starting at the
            ' first row under the header; on 修正箇所 the counters for both the new and the old file
            ' lists are zeroed.
            If iPss = "画層変換" Then
                iRowLay = 0
                nFileLay = 0
                oRange = oSheet.Range("C1:C1")
                oRange.ColumnWidth = 20
                oRange = oSheet.Range("E1:F1")
                oRange.ColumnWidth = 20
                oRange = oSheet.Range("A4:A4")
                oRange.RowHeight = 35
                oRange = oSheet.Range("A15: A15")
                oRange.RowHeight = 35
            ElseIf iPss = "材料出力" Then
                iRowMat = 0
                nFileMat = 0
                oRange = oSheet.Range("A16: A16")
                oRange.RowHeight = 35
            ElseIf iPss = "修正箇所" Then
                iRowRev = 0
                iRowRevOld = 0
                nFileRev = 0
                nFileRevOld = 0
                oRange = oSheet.Range("F1:F1")
                oRange.ColumnWidth = 20
                oRange = oSheet.Range("G1:G1")
                oRange.ColumnWidth = 20
                oRange = oSheet.Range("A6:A7")
                oRange.RowHeight = 30
                oRange = oSheet.Range("A10: A10")
                oRange.RowHeight = 35
            ElseIf iPss = "延長距離" Then
                iRowDis = 0
                nFileDis = 0
                oRange = oSheet.Range("F1:F1")
                oRange.ColumnWidth = 20
                oRange = oSheet.Range("A16: A16")
                oRange.RowHeight = 35
            ElseIf iPss = "寸法上書" Then
                iRowInp = 0
                nFileInp = 0
                oRange = oSheet.Range("F1:F1")
                oRange.ColumnWidth = 20
                oRange = oSheet.Range("A11: A11")
                oRange.RowHeight = 35
            End If

            ' L is increased before each store, so positions go into indices 1 upward and index 0
            ' is left unused.
            Dim LeftPoint(5), TopPoint(5) As Single

            L = 0
            ' Each template shape is copied and pasted onto the working sheet one at a time, and
            ' its Left and Top are recorded so the second loop can set them on the pasted copy.
            For Each o As Excel.Shape In cwsPic
                L = L + 1
                o.Copy()
                With o
                    LeftPoint(L) = o.Left
                    TopPoint(L) = o.Top
                End With
                oSheet.Paste()
            Next

            cwsPic1 = oSheet.Shapes
            L = 0
            ' Positions are matched by order, so the third shape in the working sheet receives
            ' LeftPoint(3) and TopPoint(3); this depends on the sheet holding only the pasted
            ' shapes, which the deletion above ensures.
            For Each o As Excel.Shape In cwsPic1
                L = L + 1
                With o
                    .Left = LeftPoint(L)
                    .Top = TopPoint(L)
                End With
            Next

            ' Leaves the working sheet active with a single-cell selection.
            oSheet.Range("A1").Select()

        Catch ex As Exception
            MessageBox.Show("シートのリセットで予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub
    ''' <summary>
    ''' Appends the chosen paths to column B below a header row that differs per sheet (15, 16, 10,
    ''' 16, 11), continuing after paths already listed. For example, on 画層変換 with nFileLay = 2 and
    ''' three files chosen, the paths go to rows 18, 19 and 20 and nFileLay becomes 5.
    ''' </summary>
    Private Sub ButtonFile_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonFile.Click
        Dim oSheet As Excel.Worksheet
        Dim dgOpenDialog As New System.Windows.Forms.OpenFileDialog()
        Dim iFiles As Integer
        Dim dlgResult As DialogResult

        Dim L As Integer
        Dim M As Integer
        Dim N As Integer
        Dim O As Integer
        Dim P As Integer

        Try

            oSheet = Globals.ThisWorkbook.Application.ActiveSheet
            iPss = oSheet.Name

            ' The Then branch is empty, so only the five listed sheet names go on past this test.
            If iPss = "画層変換" Or iPss = "材料出力" Or iPss = "修正箇所" Or iPss = "延長距離" Or iPss = "寸法上書" Then
            Else
                MessageBox.Show(" [画層変換]、[材料出力]、[修正箇所]、[延長距離]または[寸法上書]シートを選択して下さい。 ")
                Return
            End If

            With dgOpenDialog
                .Title = "処理図面の選択"
                .CheckFileExists = True
                .RestoreDirectory = True
                .Filter = "DXFfイル|*.DXF"
                .Multiselect = True
            End With

            ' Cancelling returns before the sheet or any counter is touched.
            dlgResult = dgOpenDialog.ShowDialog()

            If dlgResult <> DialogResult.OK Then
                Return
            End If

            ' FileNames is zero-based, so UBound plus one is the number of chosen files.
            iFiles = UBound(dgOpenDialog.FileNames) + 1
            If iFiles = 0 Then
                Return
            End If

            If iPss = "画層変換" Then
                ' A selection that would push the total past MaxDxfFile is refused as a whole, so
                ' no paths from it are written.
                If nFileLay + iFiles > MaxDxfFile Then
                    MessageBox.Show("ファイル数は、" & Str(MaxDxfFile) & "以下しか選択できません。")
                    Return
                End If
                For L = 1 To iFiles
                    oSheet.Cells(15 + nFileLay + L, 2).Value = dgOpenDialog.FileNames(L - 1)
                Next
                nFileLay = nFileLay + iFiles
                iRowLay = 15 + iFiles
            ElseIf iPss = "材料出力" Then
                If nFileMat + iFiles > MaxDxfFile Then
                    MessageBox.Show("ファイル数は、" & Str(MaxDxfFile) & "以下しか選択できません。")
                    Return
                End If
                For M = 1 To iFiles
                    oSheet.Cells(16 + nFileMat + M, 2).Value = dgOpenDialog.FileNames(M - 1)
                Next
                nFileMat = nFileMat + iFiles
                iRowMat = 16 + iFiles
            ElseIf iPss = "修正箇所" Then
                If nFileRev + iFiles > MaxDxfFile Then
                    MessageBox.Show("ファイル数は、" & Str(MaxDxfFile) & "以下しか選択できません。")
                    Return
                End If
                For N = 1 To iFiles
                    oSheet.Cells(10 + nFileRev + N, 2).Value = dgOpenDialog.FileNames(N - 1)
                Next
                nFileRev = nFileRev + iFiles
                iRowRev = 10 + iFiles
            ElseIf iPss = "延長距離" Then
                If nFileDis + iFiles > MaxDxfFile Then
                    MessageBox.Show("ファイル数は、" & Str(MaxDxfFile) & "以下しか選択できません。")
                    Return
                End If
                For O = 1 To iFiles
                    oSheet.Cells(16 + nFileDis + O, 2).Value = dgOpenDialog.FileNames(O - 1)
                Next
                nFileDis = nFileDis + iFiles
                iRowDis = 16 + iFiles
            ElseIf iPss = "寸法上書" Then
                If nFileInp + iFiles > MaxDxfFile Then
                    MessageBox.Show("ファイル数は、" & Str(MaxDxfFile) & "以下しか選択できません。")
                    Return
                End If
                For P = 1 To iFiles
                    oSheet.Cells(11 + nFileInp + P, 2).Value = dgOpenDialog.FileNames(P - 1)
                Next
                nFileInp = nFileInp + iFiles
                iRowInp = 11 + iFiles
            End If

        Catch ex As Exception
            MessageBox.Show("処理図面名の読み込みで予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub
    ''' <summary>
    ''' Works only on 修正箇所 and lists the chosen files in column E from row 11 on, counted by
    ''' nFileRevOld and kept apart from the column B list counted by nFileRev. For example, with
    ''' nFileRevOld = 0 and four files chosen, the paths fill E11 to E14 and iRowRevOld becomes 14.
    ''' </summary>
    Private Sub ButtonFileOld_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonFileOld.Click
        Dim oSheet As Excel.Worksheet
        Dim dgOpenDialog As New System.Windows.Forms.OpenFileDialog()
        Dim iFiles As Integer
        Dim dlgResult As DialogResult

        Dim L As Integer

        Try

            oSheet = Globals.ThisWorkbook.Application.ActiveSheet
            iPss = oSheet.Name

            If iPss = "修正箇所" Then
            Else
                MessageBox.Show(" [修正箇所]シートを選択して下さい。 ")
                Return
            End If

            With dgOpenDialog
                .Title = "処理図面の選択"
                .CheckFileExists = True
                .RestoreDirectory = True
                .Filter = "DXFfイル|*.DXF"
                .Multiselect = True
            End With

            dlgResult = dgOpenDialog.ShowDialog()

            If dlgResult = DialogResult.OK Then
            Else
                Return
            End If

            iFiles = UBound(dgOpenDialog.FileNames) + 1
            If iFiles = 0 Then
                Return
            End If

            If nFileRevOld + iFiles > MaxDxfFile Then
                MessageBox.Show("ファイル数は、" & Str(MaxDxfFile) & "以下しか選択できません。")
                Return
            End If
            For L = 1 To iFiles
                oSheet.Cells(10 + nFileRevOld + L, 5).Value = dgOpenDialog.FileNames(L - 1)
            Next
            nFileRevOld = nFileRevOld + iFiles
            iRowRevOld = 10 + iFiles
            ' Keeps iRowRev at least as large as iRowRevOld, so it reaches whichever of the two
            ' columns has the larger value.
            If iRowRevOld > iRowRev Then
                iRowRev = iRowRevOld
            End If

        Catch ex As Exception
            MessageBox.Show("旧版図面名の読み込みで予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub
    ''' <summary>
    ''' Writes the chosen color's red, green and blue parts to columns C, D and E: row 13 on 材料出力
    ''' and 延長距離, row 8 on 寸法上書. The dialog opens at gColor, the same value that ButtonCDel_Click
    ''' and ButtonCAdd_Click read and set.
    ''' </summary>
    Private Sub ButtonCE_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonCE.Click
        Dim ColorDlg As New Windows.Forms.ColorDialog
        Dim oSheet As Excel.Worksheet
        Dim iRow As Integer

        Try
            oSheet = Globals.ThisWorkbook.Application.ActiveSheet
            iPss = oSheet.Name
            If iPss = "材料出力" Or iPss = "延長距離" Or iPss = "寸法上書" Then
            Else
                MessageBox.Show(" [材料出力]、[延長距離]または[寸法上書]シートを選択して下さい。 ")
                Return
            End If

            With ColorDlg
                .Color = gColor
                .AllowFullOpen = True
                .SolidColorOnly = False
            End With

            If ColorDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Return
            End If

            ' gColor is stored before the black test, so a rejected black choice is still the
            ' starting color of the next dialog.
            gColor = ColorDlg.Color
            If gColor.R = 0 And gColor.G = 0 And gColor.B = 0 Then
                MessageBox.Show("黒以外の色を選択してください。")
                Return
            End If

            ' The name check above lets only these three sheets reach here, so one branch always
            ' runs and iRow is set before the writes.
            If iPss = "材料出力" Then
                iRowMat = 13
                iRow = 13
            ElseIf iPss = "延長距離" Then
                iRowDis = 13
                iRow = 13
            ElseIf iPss = "寸法上書" Then
                iRowInp = 8
                iRow = 8
            End If
            oSheet.Cells(iRow, 3).Value = gColor.R
            oSheet.Cells(iRow, 4).Value = gColor.G
            oSheet.Cells(iRow, 5).Value = gColor.B

        Catch ex As Exception
            MessageBox.Show("処理済図形色の選択で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub
    ''' <summary>
    ''' Follows the same dialog flow as ButtonCE_Click but only on 修正箇所, writing the color to row 6
    ''' and setting iRowRev to that row.
    ''' </summary>
    Private Sub ButtonCDel_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonCDel.Click
        Dim ColorDlg As New Windows.Forms.ColorDialog
        Dim oSheet As Excel.Worksheet

        Try
            oSheet = Globals.ThisWorkbook.Application.ActiveSheet
            iPss = oSheet.Name
            If iPss = "修正箇所" Then
            Else
                MessageBox.Show(" [修正箇所]シートを選択して下さい。 ")
                Return
            End If

            With ColorDlg
                .Color = gColor
                .AllowFullOpen = True
                .SolidColorOnly = False
            End With

            If ColorDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Return
            End If

            gColor = ColorDlg.Color
            If gColor.R = 0 And gColor.G = 0 And gColor.B = 0 Then
                MessageBox.Show("黒以外の色を選択してください。")
                Return
            End If

            iRowRev = 6
            oSheet.Cells(iRowRev, 3).Value = gColor.R
            oSheet.Cells(iRowRev, 4).Value = gColor.G
            oSheet.Cells(iRowRev, 5).Value = gColor.B

        Catch ex As Exception
            MessageBox.Show("削除図形色の選択で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub
    ''' <summary>
    ''' Writes to row 7 of 修正箇所, one row below the color that ButtonCDel_Click writes, so the two
    ''' colors stay in separate rows.
    ''' </summary>
    Private Sub ButtonCAdd_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonCAdd.Click
        Dim ColorDlg As New Windows.Forms.ColorDialog
        Dim oSheet As Excel.Worksheet

        Try
            oSheet = Globals.ThisWorkbook.Application.ActiveSheet
            iPss = oSheet.Name
            If iPss = "修正箇所" Then
            Else
                MessageBox.Show(" [修正箇所]シートを選択して下さい。 ")
                Return
            End If

            With ColorDlg
                .Color = gColor
                .AllowFullOpen = True
                .SolidColorOnly = False
            End With

            If ColorDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Return
            End If

            gColor = ColorDlg.Color
            If gColor.R = 0 And gColor.G = 0 And gColor.B = 0 Then
                MessageBox.Show("黒以外の色を選択してください。")
                Return
            End If

            iRowRev = 7
            oSheet.Cells(iRowRev, 3).Value = gColor.R
            oSheet.Cells(iRowRev, 4).Value = gColor.G
            oSheet.Cells(iRowRev, 5).Value = gColor.B

        Catch ex As Exception
            MessageBox.Show("追加図形色の選択で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub
    ''' <summary>
    ''' Only selects Sheet11; it makes no sheet-name check and changes no shared state.
    ''' </summary>
    Private Sub ButtonAct_Click(sender As System.Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonAct.Click
        Globals.Sheet11.Select()

    End Sub

    ''' <summary>
    ''' Calls CleanCells, IniSet and ChekLicense in that order, and returns with iErr increased by
    ''' one if iLicense is nonzero, so InMain runs only after a zero license result. A nonzero iErr
    ''' after InMain stops the method before any row is processed.
    ''' </summary>
    Private Sub ExecLay()
        Dim I As Integer

        CleanCells()
        IniSet()
        ChekLicense()
        If iLicense <> 0 Then
            iErr = iErr + 1
            Exit Sub
        End If
        InMain()
        If iErr <> 0 Then Exit Sub

        iRowLay = 15
        ' Every row from 16 to 15 + MaxDxfFile is passed, whether or not a path was written to it;
        ' if MaxDxfFile were 3, AnsPath_Lay would receive rows 16, 17 and 18.
        For I = 1 To MaxDxfFile
            iRowLay = iRowLay + 1
            AnsPath_Lay(iRowLay)
        Next I
        Exit Sub

    End Sub
End Class
