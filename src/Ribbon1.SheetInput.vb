' Checks and loads the settings on the active worksheet for the processing mode named in iPss,
' which selects one of five fixed cell layouts. InMain reads layer names, keywords, a distance and
' DXF file names from those cells and reports bad cells through OutCellErr. It fills shared arrays
' such as sNLay, sCNLay, sKwd and sNdLay, and stores the next output row for the mode. For each
' colour field, InColor first puts the RGB values into the shared iRed, iGreen and iBlue.
' SetDxfColor then reads those three and returns the nearest palette index, so the two calls must
' run in that order, with iErr checked between steps.
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Math
Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' The counters nlLay, nKwd and ndLay are only increased here, never reset. Entries are
    ''' therefore added after whatever those counters and their arrays hold on entry.
    ''' </summary>
    Private Sub InMain()
        'メイン入力
        '*********************************************************************
        '機能：本体シートよりデータを入力する
        '戻値：なし(iErr)
        '*********************************************************************

        Dim xlsWs As Excel.Worksheet
        Dim iW1 As Integer
        Dim iW3 As Integer
        Dim iCnt As Integer
        Dim sWk(2) As String
        Dim sWk1 As String
        Dim IRow As Integer
        Dim Jx As Integer
        Dim Ix As Integer

        xlsWs = Globals.ThisWorkbook.Application.ActiveSheet
        Call ClaS1(sWk, 2, "")

        ' sWk1 receives the padded palette index from each SetDxfColor call and is then copied
        ' into sColor(1) or sColor(2).
        sWk1 = ""
        If iPss = "画層変換" Then
            ' Rows 5 to MaxLay_Lay+4 hold the name before conversion in column 2 and the name
            ' after in column 3. Both are trimmed and uppercased, so every comparison below
            ' ignores case.
            For iW1 = 1 To MaxLay_Lay        'Layer変換
                IRow = iW1 + 4
                sWk(1) = UCase(Trim(xlsWs.Cells(IRow, 2).Value))
                sWk(2) = UCase(Trim(xlsWs.Cells(IRow, 3).Value))
                ' The forbidden-name branches come before the storing branch, so a row naming 0,
                ' DEFPOINTS or LAYER is never added. The name 0 is rejected only in column 2.
                If sWk(1) = "" And sWk(2) = "" Then      '空行
                ElseIf sWk(1) = "0" Then         '画層名=0
                    Call OutCellErr(IRow, 2, 4, "画層名 0 は指定できません。")
                ElseIf sWk(1) = "DEFPOINTS" Then
                    Call OutCellErr(IRow, 2, 4, "画層名 DEFPOINTS は指定できません。")
                ElseIf sWk(2) = "DEFPOINTS" Then
                    Call OutCellErr(IRow, 3, 4, "画層名 DEFPOINTS は指定できません。")
                ElseIf sWk(1) = "LAYER" Then
                    Call OutCellErr(IRow, 2, 4, "画層名 LAYER は指定できません。")
                ElseIf sWk(2) = "LAYER" Then
                    Call OutCellErr(IRow, 3, 4, "画層名 LAYER は指定できません。")
                ElseIf sWk(1) <> "" And sWk(2) <> "" Then   '画層名入力
                    If sWk(1) = sWk(2) Then
                        Call OutCellErr(IRow, 3, 4, "変更前後の画層名は変えて下さい。")
                    End If
                    ' Only names stored from earlier rows are searched. If rows 5 and 8 both hold
                    ' WALL in column 2, only row 8 is flagged.
                    For Ix = 1 To nlLay
                        If UCase(sWk(1)) = sNLay(Ix) Then
                            Call OutCellErr(IRow, 2, 4, "この画層名は既に設定されています。")
                        End If
                    Next
                    nlLay = nlLay + 1
                    sNLay(nlLay) = UCase(sWk(1))
                    sCNLay(nlLay) = UCase(sWk(2))
                ElseIf sWk(1) = "" Then
                    Call OutCellErr(IRow, 2, 4, "変換する画層名を入力してください。")
                ElseIf sWk(2) = "" Then
                    Call OutCellErr(IRow, 3, 4, "変換後の画層名を入力してください。")
                End If
            Next
            ' An empty table has no single cell to mark, so the error is counted here directly and
            ' shown in a message box.
            If nlLay = 0 Then
                iErr = iErr + 1
                MessageBox.Show("画層名を指定して下さい。")
            End If

            iCnt = 0
            ' File names start at row 16. Only the last four characters are tested, ignoring case:
            ' plan.dxf passes and plan.dwg is flagged. Only valid names are counted, so a list of
            ' only bad names also gets the missing-file message.
            For iW3 = 1 To MaxDxfFile
                IRow = iW3 + 15
                sWk(1) = Trim(xlsWs.Cells(IRow, 2).Value)
                If Not sWk(1) = "" Then
                    If Not UCase(Right(sWk(1), 4)) = ".DXF" Then
                        Call OutCellErr(IRow, 2, 4, "DXFファイルを入力してください。")
                    Else
                        iCnt = iCnt + 1
                    End If
                End If
            Next iW3
            If iCnt = 0 Then
                iErr = iErr + 1
                MessageBox.Show("DXFファイルを指定して下さい。")
            End If
            iRowLay = 35      '次回印字開始行

        ElseIf iPss = "材料出力" Then
            ' Keywords sit on row 6 in columns 3 to MaxKwd_Mat+2. They are not uppercased, so
            ' Steel and STEEL count as two different keywords.
            For iW1 = 1 To MaxKwd_Mat        'キーワード
                Jx = iW1 + 2
                sWk(1) = Trim(xlsWs.Cells(6, Jx).Value)
                If Not sWk(1) = "" Then     'キーワード入力
                    For Ix = 1 To nKwd
                        If sWk(1) = sKwd(Ix) Then
                            Call OutCellErr(6, Jx, 12, "このキーワードは既に設定されています。")
                        End If
                    Next
                    nKwd = nKwd + 1
                    sKwd(nKwd) = sWk(1)
                End If
            Next
            Call InColor(13, 3)     '色入力
            ' InColor leaves blank or rejected components at zero. A fully blank colour block
            ' therefore reads as black and is flagged here.
            If iRed = 0 And iGreen = 0 And iBlue = 0 Then
                Call OutCellErr(13, 3, 6, "色は黒以外を指定して下さい。")
            End If
            ' Any nonzero iErr stops the mode here, whichever earlier step raised it, such as a
            ' duplicate keyword. The file list is then not checked and iRowMat is not set.
            If iErr <> 0 Then Exit Sub
            Call SetDxfColor(sWk1)
            If iErr <> 0 Then Exit Sub
            sColor(1) = sWk1

            iCnt = 0
            For iW3 = 1 To MaxDxfFile
                ' In this layout the file list begins at row 17.
                IRow = iW3 + 16
                sWk(1) = Trim(xlsWs.Cells(IRow, 2).Value)
                If Not sWk(1) = "" Then
                    If Not UCase(Right(sWk(1), 4)) = ".DXF" Then
                        Call OutCellErr(IRow, 2, 4, "DXFファイルを入力してください。")
                    Else
                        iCnt = iCnt + 1
                    End If
                End If
            Next iW3

            If iCnt = 0 Then
                iErr = iErr + 1
                MessageBox.Show("DXFファイルを指定して下さい。")
            End If
            iRowMat = 36
        ElseIf iPss = "修正箇所" Then   '修正箇所
            Call InColor(6, 3)     '削除図形色入力
            If iRed = 0 And iGreen = 0 And iBlue = 0 Then
                Call OutCellErr(6, 3, 6, "色は黒以外を指定して下さい。")
            End If
            If iErr <> 0 Then Exit Sub
            Call SetDxfColor(sWk1)
            If iErr <> 0 Then Exit Sub
            sColor(1) = sWk1

            ' The second colour is read only if the first one produced no error, because the Exit
            ' Sub lines above return first.
            Call InColor(7, 3)     '追加図形色入力
            If iRed = 0 And iGreen = 0 And iBlue = 0 Then
                Call OutCellErr(7, 3, 6, "色は黒以外を指定して下さい。")
            End If
            If iErr <> 0 Then Exit Sub
            Call SetDxfColor(sWk1)
            If iErr <> 0 Then Exit Sub
            sColor(2) = sWk1

            ' The comparison uses the padded palette indexes. Two different RGB entries that map
            ' to the same index are therefore rejected.
            If sColor(1) = sColor(2) Then
                Call OutCellErr(7, 3, 6, "削除図形色と追加図形色は変えて下さい。")
            End If

            iCnt = 0
            ' Old and new file names are paired on each row from 11 onward, in columns 2 and 5.
            For iW3 = 1 To MaxDxfFile       '旧新DXFファイル名（11行～）
                ' Jx is reused to hold iErr as it stood before this row's checks. The row is
                ' counted only if iErr is unchanged after them.
                Jx = iErr
                IRow = iW3 + 10
                sWk(1) = Trim(xlsWs.Cells(IRow, 2).Value)
                sWk(2) = Trim(xlsWs.Cells(IRow, 5).Value)
                If Not sWk(1) = "" And Not sWk(2) = "" Then
                    If Not UCase(Right(sWk(1), 4)) = ".DXF" Then
                        Call OutCellErr(IRow, 2, 4, "DXFファイルを入力してください。")
                    End If
                    If Not UCase(Right(sWk(2), 4)) = ".DXF" Then
                        Call OutCellErr(IRow, 5, 4, "DXFファイルを入力してください。")
                    End If

                    ' The names are compared ignoring case, so OLD.DXF and old.dxf are treated as
                    ' the same file.
                    If UCase(sWk(1)) = UCase(sWk(2)) Then
                        Call OutCellErr(IRow, 5, 4, "比較するDXFファイル名が同じです。")
                    End If

                    If iErr = Jx Then       '正常
                        iCnt = iCnt + 1
                    End If
                ElseIf sWk(1) = "" And sWk(2) = "" Then     '空行
                Else
                    Call OutCellErr(IRow, 5, 4, "DXFファイル名は新旧とも指定して下さい。")
                End If
            Next iW3
            If iCnt = 0 Then
                iErr = iErr + 1
                MessageBox.Show("DXFファイルを指定して下さい。")
            End If
            iRowRev = 30      '次回印字開始行

        ElseIf iPss = "延長距離" Then '延長距離
            ' Layer names are read from column 2, rows 5 to MaxLay_Lay+4. They are stored
            ' uppercased and checked against earlier rows ignoring case.
            For iW1 = 1 To MaxLay_Dis        '画層名
                IRow = iW1 + 4
                sWk(1) = Trim(xlsWs.Cells(IRow, 2).Value)
                If sWk(1) = "" Then      '空行
                ElseIf UCase(sWk(1)) = "DEFPOINTS" Then
                    Call OutCellErr(IRow, 2, 3, "画層名DEFPOINTSは指定できません。")
                ElseIf Not sWk(1) = "" Then       '画層名入力
                    For Ix = 1 To ndLay
                        If UCase(sWk(1)) = sNdLay(Ix) Then
                            Call OutCellErr(IRow, 2, 3, "この画層名は既に設定されています。")
                        End If
                    Next
                    ndLay = ndLay + 1
                    sNdLay(ndLay) = UCase(sWk(1))
                Else
                    Call OutCellErr(IRow, 2, 3, "画層名を入力してください。")
                End If
            Next
            If ndLay = 0 Then
                iErr = iErr + 1
                MessageBox.Show("画層名を指定して下さい。")
            End If

            ' Row 5, column 6 holds the distance. A blank cell leaves Htd unchanged, and a
            ' non-numeric entry is flagged instead of converted.
            sWk(1) = CStr(xlsWs.Cells(5, 6).Value)
            If Not sWk(1) = "" Then       '延長距離入力
                If IsNumeric(sWk(1)) Then
                    Htd = Val(sWk(1))
                Else
                    Call OutCellErr(5, 6, 7, "数値を入力して下さい。")
                End If

            End If

            Call InColor(13, 3)     '色入力
            If iRed = 0 And iGreen = 0 And iBlue = 0 Then
                Call OutCellErr(13, 3, 6, "色は黒以外を指定して下さい。")
            End If
            If iErr <> 0 Then Exit Sub
            Call SetDxfColor(sWk1)
            If iErr <> 0 Then Exit Sub
            sColor(1) = sWk1

            iCnt = 0
            For iW3 = 1 To MaxDxfFile
                ' As in the 材料出力 layout, the file list begins at row 17.
                IRow = iW3 + 16
                sWk(1) = Trim(xlsWs.Cells(IRow, 2).Value)
                If Not sWk(1) = "" Then
                    If Not UCase(Right(sWk(1), 4)) = ".DXF" Then
                        Call OutCellErr(IRow, 2, 4, "DXFファイルを入力してください。")
                    Else
                        iCnt = iCnt + 1
                    End If
                End If
            Next iW3
            If iCnt = 0 Then
                iErr = iErr + 1
                MessageBox.Show("DXFファイルを指定して下さい。")
            End If
            iRowDis = 36
        ElseIf iPss = "寸法上書" Then '寸法上書
            ' The overwrite colour is on row 8, and the file list below starts at row 12.
            Call InColor(8, 3)     '上書色入力
            If iRed = 0 And iGreen = 0 And iBlue = 0 Then
                Call OutCellErr(8, 3, 6, "色は黒以外を指定して下さい。")
            End If
            If iErr <> 0 Then Exit Sub
            Call SetDxfColor(sWk1)
            If iErr <> 0 Then Exit Sub
            sColor(1) = sWk1

            iCnt = 0
            For iW3 = 1 To MaxDxfFile
                IRow = iW3 + 11
                sWk(1) = Trim(xlsWs.Cells(IRow, 2).Value)
                If Not sWk(1) = "" Then
                    If Not UCase(Right(sWk(1), 4)) = ".DXF" Then
                        Call OutCellErr(IRow, 2, 4, "DXFファイルを入力してください。")
                    Else
                        iCnt = iCnt + 1
                    End If
                End If
            Next iW3
            If iCnt = 0 Then
                iErr = iErr + 1
                MessageBox.Show("DXFファイルを指定して下さい。")
            End If
            iRowInp = 31      '次回印字開始行

        End If
    End Sub
    ''' <summary>
    ''' Reads red, green and blue from three adjacent cells starting at jCol on row iRow. The
    ''' results go into the shared iRed, iGreen and iBlue.
    ''' </summary>
    Private Sub InColor(ByVal iRow As Integer, ByVal jCol As Integer)
        ' 色入力(iRow:行番号, jCol:開始列番号)

        Dim xlsWs As Excel.Worksheet
        Dim strWk As String = ""
        Dim Jx As Integer
        Dim Ix As Integer
        Dim Kx As Integer

        Try
            xlsWs = Globals.ThisWorkbook.Application.ActiveSheet
            ' The components are reset before reading. A blank or rejected cell therefore leaves
            ' zero, never a value from an earlier call.
            iRed = 0 : iGreen = 0 : iBlue = 0
            ' Kx is the column just after blue. It is passed as the third argument of every
            ' OutCellErr call in this method.
            Kx = jCol + 3
            For Jx = 1 To 3
                Ix = jCol + Jx - 1
                strWk = Trim(CStr(xlsWs.Cells(iRow, Ix).Value))
                If Not strWk = "" Then
                    If IsNumeric(strWk) Then
                        ' The valid range is 0 to 255 inclusive. For example, 300 is flagged and
                        ' that component stays 0.
                        If Val(strWk) < 0 Or Val(strWk) > 255 Then
                            Call OutCellErr(iRow, Ix, Kx, _
                             "0～255の値を指定して下さい。")
                        Else
                            If Jx = 1 Then
                                iRed = Val(strWk)
                            ElseIf Jx = 2 Then
                                iGreen = Val(strWk)
                            Else
                                iBlue = Val(strWk)
                            End If
                        End If
                    Else
                        Call OutCellErr(iRow, Ix, Kx, "数値を入力して下さい。 ")
                    End If
                End If
            Next Jx
        Catch ex As Exception
            ' Any exception counts as one error, and the components keep whatever was read before
            ' the failure.
            MessageBox.Show("色番号の入力で予期しないエラーが発生しました。[" & _
             ex.Message & "]")
            iErr = iErr + 1
        End Try

    End Sub

    ''' <summary>
    ''' Returns through SColorWk the index from 1 to 255 whose Rdxf, Gdxf and Bdxf entry is nearest
    ''' to iRed, iGreen and iBlue. On failure it only raises iErr.
    ''' </summary>
    Private Sub SetDxfColor(ByRef SColorWk As String)
        'ＤＸＦファイルで使用する色番号を求める,256色のRGB値から最もCRTに近い色番号

        Dim ix As Integer
        Dim rWk As Double
        Dim gWk As Double
        Dim bWk As Double
        Dim lnWk As Integer
        Dim dDist(255) As Double
        Dim dMinDist As Double
        Dim iNearest As Integer

        Try
            ' Index 0 is skipped, so dDist(0) stays 0 and is never compared. Distance is
            ' straight-line in RGB space: target (255,0,0) against entry (255,0,0) gives 0.
            For ix = 1 To 255
                rWk = Rdxf(ix) - iRed
                gWk = Gdxf(ix) - iGreen
                bWk = Bdxf(ix) - iBlue
                dDist(ix) = Math.Sqrt((rWk ^ 2 + gWk ^ 2 + bWk ^ 2))
            Next ix

            iNearest = 0
            ' The start value is about 441.7 + 100. That is above the largest distance between two
            ' colours with components in 0–255, so the first such entry replaces it.
            dMinDist = Math.Sqrt(3 * 255 ^ 2) + 100
            For ix = 1 To 255
                ' Because the test uses >=, a tie goes to the later index. If entries 3 and 9 are
                ' equally near, 9 is chosen.
                If dMinDist >= dDist(ix) Then
                    dMinDist = dDist(ix)
                    iNearest = ix
                End If
            Next ix

            ' Zero remains only if no entry came within the starting bound.
            If iNearest = 0 Then
                MessageBox.Show("DXFファイルで使用する色番号が定まりません。")
                iErr = iErr + 1
                Exit Sub
            Else
                ' Pads to width six. For example, 7 becomes "     7" and 255 becomes "   255".
                ' Only lengths 1-3 can occur, since iNearest is at most 255.
                SColorWk = Trim(Str(iNearest))
                lnWk = Len(SColorWk)
                If lnWk = 1 Then
                    SColorWk = "     " & SColorWk
                ElseIf lnWk = 2 Then
                    SColorWk = "    " & SColorWk
                ElseIf lnWk = 3 Then
                    SColorWk = "   " & SColorWk
                ElseIf lnWk = 4 Then
                    SColorWk = "  " & SColorWk
                ElseIf lnWk = 5 Then
                    SColorWk = " " & SColorWk
                End If
            End If
        Catch ex As Exception
            ' On an exception, SColorWk keeps its previous value. Callers test iErr right after
            ' the call and exit before using it.
            MessageBox.Show("DXFファイルで使用する色番号の設定で" & _
             "予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1
        End Try

    End Sub
End Class
