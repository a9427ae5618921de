' Compares a new DXF drawing with an older one for each worksheet row and, when they differ,
' builds a revision DXF next to the new file. AnsPath_Rev reads both paths from the active sheet
' and checks the files and header values. It then calls CompA8_Rev to find whether the LAYER
' table, BLOCKS section or ENTITIES section differ. Only on a difference does it run the part
' writers, join the four part files through two work files into the _ARev file, and delete the
' intermediates. Paths, the Buff1/Buff2 line pair, HANDSEED and the error count iErr are class
' fields shared by all these steps, so the row's paths must be set before any part method runs.
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' Handles one sheet row: column 2 holds the new DXF path, column 5 the old one, column 4 gets
    ''' error text and column 7 the result. Each failure path adds one to iErr and leaves column 7
    ''' empty.
    ''' </summary>
    Private Sub AnsPath_Rev(ByVal iRow As Integer)
        Dim xlSht As Microsoft.Office.Interop.Excel.Worksheet
        Dim iDef As Integer
        Try

            xlSht = Globals.ThisWorkbook.Application.ActiveSheet

            ' Cleared first so that a row which stops early or throws never keeps a result from an
            ' earlier run.
            xlSht.Cells(iRow, 7).Value = ""

            sPath = xlSht.Cells(iRow, 2).Value
            sOldPath = xlSht.Cells(iRow, 5).Value

            ' A blank new path skips the row without counting an error; a blank or missing old
            ' path is caught by the existence check below.
            If Trim(sPath) = "" Then
                Exit Sub
            End If
            If System.IO.File.Exists(sPath) = False Or System.IO.File.Exists(sOldPath) = False Then
                xlSht.Cells(iRow, 4).Value = "DXFファイルが見つかりません。"
                xlSht.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If
            ' Each derived name replaces the last four characters of the new path, its extension:
            ' for C:\d\A.dxf the header part is C:\d\A_HED.DXF and the answer is C:\d\A_ARev.DXF,
            ' so every output lands beside the new file.
            sHedPath = Left(sPath, Len(sPath) - 4) & "_HED.DXF"
            sLayPath = Left(sPath, Len(sPath) - 4) & "_LAY.DXF"
            sBlkPath = Left(sPath, Len(sPath) - 4) & "_BLK.DXF"
            sEntPath = Left(sPath, Len(sPath) - 4) & "_ENT.DXF"
            sAnsPath = Left(sPath, Len(sPath) - 4) & "_ARev.DXF"

            sW1Path = Left(sPath, Len(sPath) - 4) & "_W1.DXF"
            sW2Path = Left(sPath, Len(sPath) - 4) & "_W2.DXF"

            ' The version and handle seed checks below read ACADVER, HANDSEED and their old-file
            ' counterparts after this call.
            Call RdHeader()

            iBug = 0
            If iBug <> 0 Then
                CompFile_Rev(iRow)
                Exit Sub
            End If

            If ACADVER <> oACADVER Then
                Call OutCellErr(iRow, 5, 4, "新旧のDXFファイルのVer.が違います。")
                iErr = iErr + 1
                Exit Sub
            End If
            ' The newer drawing must have a handle seed at least as large as the older one; a
            ' smaller value is reported as the two files being given in reverse order.
            If HANDSEED < oHANDSEED Then
                Call OutCellErr(iRow, 5, 4, "新旧のDXFファイルの指定が逆です。")
                iErr = iErr + 1
                Exit Sub
            End If

            ' Only versions from 1021 up are compared; any lower version is rejected with a
            ' message in column 4.
            If ACADVER >= 1021 Then
                Call CompA8_Rev(iDef)

                ' The part writers run only when a difference was found; with none, the jump skips
                ' merging and cleanup because no part files were written.
                If iDef <> 0 Then
                    Call CompLay8_Rev()
                    Call CompBlk8_Rev()
                    Call CompEnt8_Rev()

                    ' Runs after the other three writers and copies the new file's opening up to
                    ' the LAYER table marker, so the header part ends where the layer part is
                    ' joined on.
                    Call CompHed8_Rev()
                Else
                    GoTo Rev_Result
                End If
            Else
                xlSht.Cells(iRow, 4).Value = "このDXFファイルのバージョンは処理できません。"
                xlSht.Cells(iRow, 4).Font.color = RGB(192, 0, 0)
                iErr = iErr + 1
                Exit Sub
            End If

            ' Work files are removed before the merge chain starts, and again afterwards.
            If System.IO.File.Exists(sW1Path) Then
                System.IO.File.Delete(sW1Path)
            End If
            If System.IO.File.Exists(sW2Path) Then
                System.IO.File.Delete(sW2Path)
            End If

            If ACADVER >= 1021 Then
                ' Joins in fixed order: header and layer into W1, W1 and blocks into W2, W2 and
                ' entities into the answer file; another order would misplace sections in the
                ' result.
                Call mergeFile_8(sHedPath, sLayPath, sW1Path)
                Call mergeFile_8(sW1Path, sBlkPath, sW2Path)
                Call mergeFile_8(sW2Path, sEntPath, sAnsPath)
            End If

            ' After merging, only the answer file is left; the two work files and four part files
            ' are deleted.
            If System.IO.File.Exists(sW1Path) Then
                System.IO.File.Delete(sW1Path)
            End If
            If System.IO.File.Exists(sW2Path) Then
                System.IO.File.Delete(sW2Path)
            End If
            If System.IO.File.Exists(sHedPath) Then
                System.IO.File.Delete(sHedPath)
            End If
            If System.IO.File.Exists(sLayPath) Then
                System.IO.File.Delete(sLayPath)
            End If
            If System.IO.File.Exists(sBlkPath) Then
                System.IO.File.Delete(sBlkPath)
            End If
            If System.IO.File.Exists(sEntPath) Then
                System.IO.File.Delete(sEntPath)
            End If

Rev_Result:
            If ACADVER = 1009 Then
                If System.IO.File.Exists(sAnsPath) Then
                    System.IO.File.Delete(sAnsPath)
                End If
                If iDef <> 0 Then
                    xlSht.Cells(iRow, 7).Value = "NG 修正あり"
                Else
                    xlSht.Cells(iRow, 7).Value = "OK 修正なし"
                End If
            Else
                ' A difference puts the answer file path after a filled square in column 7; no
                ' difference gives an open square with the no-change text.
                If iDef <> 0 Then
                    xlSht.Cells(iRow, 7).Value = "■　" & sAnsPath
                Else
                    xlSht.Cells(iRow, 7).Value = "□　修正なし"
                End If
            End If

        Catch ex As Exception
            ' Any exception reaches here, including the end-of-stream error CompA8_Rev throws when
            ' a section name is absent; the row gets a message box and one more iErr, and column 7
            ' stays empty.
            MessageBox.Show("[修正箇所]処理で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1
        End Try

    End Sub

    ''' <summary>
    ''' Compares new and old files pair by pair (group code line, value line) in the LAYER table,
    ''' the BLOCKS section and the ENTITIES section. The header is skipped, so HANDSEED changes
    ''' alone leave iDef at 0. A file that ends before the LAYER or ENTITIES name it looks for
    ''' stops the job for this pair with an error; the BLOCKS name must be there.
    ''' </summary>
    Private Sub CompA8_Rev(ByRef iDef As Integer)
        Dim FileS As StreamReader
        Dim FileO As StreamReader

        Dim BufO1, BufO2 As String

        ' Both files are read with the reader's default encoding.
        FileS = New StreamReader(sPath)
        FileO = New StreamReader(sOldPath)

        iDef = 0
        ' Each step reads two lines, a group code and then its value, so both readers advance in
        ' code/value pairs.
        Do
            Buff1 = FileS.ReadLine()
            Buff2 = FileS.ReadLine()
            If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
        Loop Until Buff1 = "  2" And Buff2 = "LAYER"

        Do
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If BufO1 Is Nothing Then Throw New IO.EndOfStreamException()
        Loop Until BufO1 = "  2" And BufO2 = "LAYER"

        ' Lockstep compare: the first pair that differs in either line sets iDef to 1 and jumps to
        ' closing, skipping the later sections. For example, if the new file has one more layer,
        ' the old file reaches the pair 0/ENDTAB while the new file reads 0/LAYER, so the values
        ' differ and iDef becomes 1.
        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If Buff1 <> BufO1 Or Buff2 <> BufO2 Then
                iDef = 1
                GoTo comp_Exit
            End If
        Loop Until (Buff1 = "  0" And Buff2 = "ENDTAB") Or (BufO1 = "  0" And BufO2 = "ENDTAB")

        ' Each file is scanned on its own to the BLOCKS marker, so content between the layer table
        ' end and the BLOCKS section is not compared.
        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "BLOCKS"

        Do
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
        Loop Until BufO1 = "  2" And BufO2 = "BLOCKS"

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If Buff1 <> BufO1 Or Buff2 <> BufO2 Then
                iDef = 1
                GoTo comp_Exit
            End If
        Loop Until (Buff1 = "  0" And Buff2 = "ENDSEC") Or (BufO1 = "  0" And BufO2 = "ENDSEC")

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
            If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()
        Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"

        Do
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If BufO1 Is Nothing Then Throw New IO.EndOfStreamException()
        Loop Until BufO1 = "  2" And BufO2 = "ENTITIES"

        ' The entity compare leaves the loop on a difference instead of jumping, but both routes
        ' reach the same closing code.
        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If Buff1 <> BufO1 Or Buff2 <> BufO2 Then
                iDef = 1
                Exit Do
            End If
        Loop Until (Buff1 = "  0" And Buff2 = "ENDSEC") Or (BufO1 = "  0" And BufO2 = "ENDSEC")

' Both readers are closed here on each path that reaches the label.
comp_Exit:
        FileS.Close()
        FileO.Close()
    End Sub

    ''' <summary>
    ''' Same pairwise walk as CompA8_Rev over the LAYER table, BLOCKS section and ENTITIES section,
    ''' setting iDef to 1 on the first differing pair, but both files are decoded as Shift-JIS.
    ''' </summary>
    Private Sub CompA12J_Rev(ByRef iDef As Integer)
        Dim FileS As StreamReader
        Dim FileO As StreamReader

        Dim BufO1, BufO2 As String

        FileS = New StreamReader(sPath, System.Text.Encoding.GetEncoding("shift_jis"))
        FileO = New StreamReader(sOldPath, System.Text.Encoding.GetEncoding("shift_jis"))

        iDef = 0
        Do
            Buff1 = FileS.ReadLine()
            Buff2 = FileS.ReadLine()
        Loop Until Buff1 = "  2" And Buff2 = "LAYER"

        Do
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
        Loop Until BufO1 = "  2" And BufO2 = "LAYER"

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If Buff1 <> BufO1 Or Buff2 <> BufO2 Then
                iDef = 1
                GoTo comp_Exit
            End If
        Loop Until (Buff1 = "  0" And Buff2 = "ENDTAB") Or (BufO1 = "  0" And BufO2 = "ENDTAB")

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "BLOCKS"

        Do
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
        Loop Until BufO1 = "  2" And BufO2 = "BLOCKS"

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If Buff1 <> BufO1 Or Buff2 <> BufO2 Then
                iDef = 1
                GoTo comp_Exit
            End If
        Loop Until (Buff1 = "  0" And Buff2 = "ENDSEC") Or (BufO1 = "  0" And BufO2 = "ENDSEC")

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "ENTITIES"

        Do
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
        Loop Until BufO1 = "  2" And BufO2 = "ENTITIES"

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine
            BufO1 = FileO.ReadLine
            BufO2 = FileO.ReadLine
            If Buff1 <> BufO1 Or Buff2 <> BufO2 Then
                iDef = 1
                Exit Do
            End If
        Loop Until (Buff1 = "  0" And Buff2 = "ENDSEC") Or (BufO1 = "  0" And BufO2 = "ENDSEC")

comp_Exit:
        FileS.Close()
        FileO.Close()
    End Sub

    ''' <summary>
    ''' Writes the header part file: a copy of the new file from its first line through the pair
    ''' naming the LAYER table, with some values rewritten on the way. It relies on sPath and
    ''' sHedPath being set for the row, and it changes the shared HANDSEED field.
    ''' </summary>
    Private Sub CompHed8_Rev()
        Dim FileS As StreamReader
        Dim FileT As StreamWriter

        Dim iDims As Integer

        FileS = New StreamReader(sPath)
        FileT = New StreamWriter(sHedPath, False)

        iDims = 0

        Do
            Buff1 = FileS.ReadLine
            Buff2 = FileS.ReadLine

            ' iDims marks the span from the DIMSTYLE table name to its ENDTAB. Inside that span,
            ' the value 256 for group codes 176, 177 and 178 is rewritten as 0, keeping the same
            ' six-character width.
            If Buff1 = "  2" And Buff2 = "DIMSTYLE" Then
                iDims = 1
            End If
            If iDims = 1 Then
                If Buff1 = "  0" And Buff2 = "ENDTAB" Then
                    iDims = 0
                End If
            End If
            If iDims = 1 Then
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

            FileT.WriteLine(Buff1)
            FileT.WriteLine(Buff2)

            ' After a variable name is written, its code/value pair is consumed here, so the value
            ' is replaced before the loop sees it. HANDSEED is raised by one and written in
            ' uppercase hex: a stored 255 becomes 256 and is written as 100.
            If Buff2 = "$HANDSEED" Then
                Buff1 = FileS.ReadLine()
                Buff2 = FileS.ReadLine()
                HANDSEED = HANDSEED + 1
                Buff2 = Hex(HANDSEED)
                FileT.WriteLine(Buff1)
                FileT.WriteLine(Buff2)
            ElseIf Buff2 = "$DIMCLRD" Or Buff2 = "$DIMCLRE" Or Buff2 = "$DIMCLRT" Then
                Buff1 = FileS.ReadLine()
                Buff2 = FileS.ReadLine()
                Buff2 = "     0"
                FileT.WriteLine(Buff1)
                FileT.WriteLine(Buff2)
            End If
        Loop Until Buff1 = "  2" And Buff2 = "LAYER"

        FileS.Close()
        FileT.Close()
    End Sub

End Class
