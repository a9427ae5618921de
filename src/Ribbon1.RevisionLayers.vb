' Builds a revision-marking LAYER table for a DXF drawing by comparing the layer records of a
' target file with those of an earlier source file, and writes the result to a temporary file.
' CompLay8_Rev reads each file's LAYER table into paired group-code/value arrays, splits the table
' into per-layer records and pairs records by layer name. Every target layer, and every source
' layer absent from the target, is written three times: as is, as a _DEL copy in sColor(1) and as
' an _ADD copy in sColor(2), with each copy taking fresh handles from the shared HANDSEED counter.
' It then copies the rest of the target's tables up to the BLOCKS marker, resetting some DIMSTYLE
' colours. The paths, Buff1/Buff2, sColor and HANDSEED are class-level state that the method reads
' and updates.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' The most DXF files a sheet lists, and the number of list rows each job reads.
    ''' </summary>
    Private Const MaxDxfFile As Integer = 20
    '保存色指定

    ' レイヤー情報追加　Ver.8.0 Rev.2　対応　2014/10/13
    Private Sub CompLay8_Rev()
        ' Index variables are reused across phases: fp counts line pairs, jj and BLay count layer
        ' records, and gg/hh and bj/bc hold the first and last pair index of one record.
        Dim fp, jj, gg, hh, i, ii As Integer
        Dim m, n As Integer
        Dim bj, bc As Integer
        ' JLa/JLe and BLa/BLe hold each record's first and last pair index in the target and
        ' source arrays; KLa and k_Move flag, per record, whether its name was found in the other
        ' file.
        Dim JLa(), JLe() As Integer
        Dim KLa() As Integer
        Dim k_Move() As Integer

        ' LAA1/LAA2 (target) and BLA1/BLA2 (source) hold the group code and value of each DXF pair
        ' from index 1; when full they grow by 200 pairs, and the record arrays grow by 20, so
        ' table size is not capped.
        Dim LAA1M As Integer = 2000
        Dim LAA1(LAA1M) As String, LAA2(LAA1M) As String
        Dim LayCnt As Integer = 200
        ReDim JLa(LayCnt), JLe(LayCnt), KLa(LayCnt)
        ReDim k_Move(LayCnt)
        Dim sNewLayName(LayCnt) As String
        Dim BLA1M As Integer = 2000
        Dim BLA1(BLA1M) As String, BLA2(BLA1M) As String
        Dim BLayCnt As Integer = 200
        Dim BLa(BLayCnt) As Integer, BLe(BLayCnt) As Integer
        Dim sOldLayName(BLayCnt) As String
        Dim BLay As Integer

        ' Flg is true while the current record's name is DEFPOINTS, which keeps that layer's
        ' colour from being forced to 7.
        Dim Flg As Boolean = False
        Dim sLayName As String = ""

        Dim sr As System.IO.StreamReader = Nothing   '対象ファイル
        Dim br As System.IO.StreamReader = Nothing   '比較元ファイル
        Dim aOut As System.IO.StreamWriter = Nothing      '一時ファイル（レイヤー情報）

        '対象ファイル読込
        sr = New System.IO.StreamReader(sPath)
        '比較元ファイル読込
        br = New System.IO.StreamReader(sOldPath)
        '一時ファイルオープン
        aOut = New System.IO.StreamWriter(sLayPath, False)

        '****テーブル部分のみ****
        Do   'テーブルブロック内か？
            ' Pairs are read two lines at a time, code then value; DXF codes are right-aligned to
            ' three characters, so matches compare exact strings such as "  2". Reading stops once
            ' the LAYER table header has been consumed.
            Buff1 = sr.ReadLine
            Buff2 = sr.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "LAYER"

        fp = 0
        Do
            fp = fp + 1
            If fp > LAA1M Then
                LAA1M = LAA1M + 200
                ReDim Preserve LAA1(LAA1M), LAA2(LAA1M)
            End If
            ' Stores the whole table body, including the closing 0/ENDTAB pair at index fp, which
            ' the record split below relies on as its final boundary.
            LAA1(fp) = sr.ReadLine
            LAA2(fp) = sr.ReadLine

        Loop Until LAA1(fp) = "  0" And LAA2(fp) = "ENDTAB"

        'レイヤーテーブル内LAYER検索
        For ii = 1 To fp
            ' Pairs before the first 0/LAYER record, such as the table's own header groups, are
            ' later copied unchanged from index 1 to JLa(1)-1.
            If LAA1(ii) = "  0" And LAA2(ii) = "LAYER" Then
                gg = ii
                Exit For
            End If
        Next ii

        jj = 0
        Do
            'レイヤーストラクチャ位置検索
            For ii = gg + 1 To fp
                ' A record runs from its 0/LAYER pair to the pair just before the next group 0.
                ' Example: records starting at 5 and 17 give JLa=5 and JLe=16; the last record
                ' ends at fp-1, before ENDTAB, and gg then reaches fp, which ends the loop.
                If LAA1(ii) = "  0" Then
                    hh = ii - 1
                    Exit For
                End If
            Next ii

            jj = jj + 1
            If jj > LayCnt Then
                LayCnt = LayCnt + 20
                ReDim Preserve JLa(LayCnt), JLe(LayCnt), sNewLayName(LayCnt), KLa(LayCnt)
            End If
            JLa(jj) = gg
            JLe(jj) = hh

            gg = hh + 1
        Loop Until gg >= fp

        'レイヤー名処理

        For ii = 1 To jj
            For i = JLa(ii) To JLe(ii)
                ' The group-2 value, the layer name, is the key used to pair target and source
                ' records below; handles differ between separately saved drawings.
                If LAA1(i) = "  2" Then
                    sNewLayName(ii) = LAA2(i)
                    Exit For
                End If
            Next i
        Next ii

        '****テーブル部分のみ****
        Do   'テーブルブロック内か？
            ' The source file is parsed the same way, filling the B-prefixed arrays.
            Buff1 = br.ReadLine
            Buff2 = br.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "LAYER"

        fp = 0
        Do
            fp = fp + 1
            If fp > BLA1M Then
                BLA1M = BLA1M + 200
                ReDim Preserve BLA1(BLA1M), BLA2(BLA1M)
            End If
            BLA1(fp) = br.ReadLine
            BLA2(fp) = br.ReadLine

        Loop Until BLA1(fp) = "  0" And BLA2(fp) = "ENDTAB"

        'レイヤーテーブル内LAYER検索
        For ii = 1 To fp
            If BLA1(ii) = "  0" And BLA2(ii) = "LAYER" Then
                gg = ii
                Exit For
            End If
        Next ii

        BLay = 0
        Do
            'レイヤーストラクチャ位置検索
            For ii = gg + 1 To fp
                If BLA1(ii) = "  0" Then
                    hh = ii - 1
                    Exit For
                End If
            Next ii

            BLay = BLay + 1
            If BLay > BLayCnt Then
                BLayCnt = BLayCnt + 20
                ReDim Preserve BLa(BLayCnt), BLe(BLayCnt), sOldLayName(BLayCnt), k_Move(BLayCnt)
            End If
            BLa(BLay) = gg
            BLe(BLay) = hh

            gg = hh + 1
        Loop Until gg >= fp

        'レイヤー名処理

        For ii = 1 To BLay
            For i = BLa(ii) To BLe(ii)
                If BLA1(i) = "  2" Then
                    sOldLayName(ii) = BLA2(i)
                    Exit For
                End If
            Next i
        Next ii


        'レイヤーの位置決め
        ClaI1(KLa, jj, 1)
        ' KLa(ii) becomes 0 when the target name also appears in the source. Only 0 is tested
        ' below, so any other value marks a layer that exists only in the target.
        For ii = 1 To jj
            For m = 1 To BLay
                If sNewLayName(ii) = sOldLayName(m) Then '比較元と対象ファイルのレイヤー名が一致したとき
                    KLa(ii) = 0
                    Exit For
                End If

            Next m
        Next ii

        ClaI1(k_Move, BLay, -1)
        ' This is the reverse check: source names found in the target are set to 0, and only
        ' entries still at -1 are later written as extra layers.
        For m = 1 To BLay
            For ii = 1 To jj
                If sOldLayName(m) = sNewLayName(ii) Then '比較元と対象ファイルのレイヤー名が一致したとき
                    k_Move(m) = 0
                    Exit For
                End If

            Next ii
        Next m

        'レイヤーインデックス比較処理
        For ii = 1 To jj
            gg = JLa(ii)
            hh = JLe(ii)
            If KLa(ii) = 0 Then '一致レイヤー名有
                'レイヤーストラクチャ内レイヤー名比較一致検索
                For m = 1 To BLay
                    ' Because KLa(ii)=0 guarantees a match, the loop exits with m on the matching
                    ' source record before m is used for BLa/BLe.
                    If sNewLayName(ii) = sOldLayName(m) Then
                        Exit For
                    End If
                Next m
                i = 0
                bj = BLa(m)
                bc = BLe(m)
                ' A record is treated as changed if it has a different number of pairs, or if any
                ' code or value differs position by position, handle included. Example: target
                ' 5..16 against source 30..40 differ in length and are flagged at once.
                If hh - gg <> bc - bj Then
                    i = 1
                Else
                    'レイヤーストラクチャ内インデックス比較
                    For n = gg To hh
                        ' m now maps a target pair to its counterpart: with gg=5 and bj=30, n=7 is
                        ' compared against source pair 32.
                        m = n - gg + bj
                        If LAA1(n) <> BLA1(m) Or LAA2(n) <> BLA2(m) Then
                            i = 1
                            Exit For
                        End If
                    Next n
                End If
                If i <> 0 Then
                    For n = gg To hh
                        ' Changed layers get the _ADD colour sColor(2); only non-negative colour
                        ' values are replaced, so a negative value, which DXF uses for a layer
                        ' that is off, stays as it is.
                        If LAA1(n) = " 62" Then
                            If Val(LAA2(n)) >= 0 Then
                                LAA2(n) = sColor(2)
                            End If
                        End If
                    Next n
                Else
                    For n = gg To hh
                        ' Unchanged layers are set to colour 7, and DEFPOINTS, matched
                        ' case-insensitively, keeps its colour. Flg is set from the group-2 pair,
                        ' so it takes effect only when that pair precedes group 62 in the record.
                        If LAA1(n) = "  2" And UCase(LAA2(n)) = "DEFPOINTS" Then
                            Flg = True
                        End If
                        If LAA1(n) = "  2" And UCase(LAA2(n)) <> "DEFPOINTS" Then
                            Flg = False
                        End If
                        If Flg = False And LAA1(n) = " 62" Then
                            If Val(Trim(LAA2(n))) >= 0 Then
                                LAA2(n) = "     7"
                            End If
                        End If

                    Next n
                End If
            Else
                ' Target records whose name has no match in the source are recoloured
                ' like unchanged ones.
                For n = gg To hh
                    If LAA1(n) = "  2" And UCase(LAA2(n)) = "DEFPOINTS" Then
                        Flg = True
                    End If
                    If LAA1(n) = "  2" And UCase(LAA2(n)) <> "DEFPOINTS" Then
                        Flg = False
                    End If
                    If Flg = False And LAA1(n) = " 62" Then
                        If Val(Trim(LAA2(n))) >= 0 Then
                            LAA2(n) = "     7"
                        End If
                    End If

                Next n
            End If
        Next ii

        '追加レイヤー
        For m = 1 To BLay
            ' Every source record is recoloured here, but only source-only ones (k_Move = -1) are
            ' written later, so the changes to matched records never reach the output.
            gg = BLa(m)
            hh = BLe(m)
            For n = gg To hh
                If BLA1(n) = "  2" And UCase(BLA2(n)) = "DEFPOINTS" Then
                    Flg = True
                End If
                If BLA1(n) = "  2" And UCase(BLA2(n)) <> "DEFPOINTS" Then
                    Flg = False
                End If
                If Flg = False And BLA1(n) = " 62" Then
                    If Val(Trim(BLA2(n))) >= 0 Then
                        BLA2(n) = "     7"
                    End If
                End If
            Next n
        Next m
        '       追加レイヤー　　 End
        '
        '        レイヤーコピー

        For ii = 1 To JLa(1) - 1
            ' Writes the table header pairs that precede the first layer record, unchanged.
            aOut.WriteLine(LAA1(ii))
            aOut.WriteLine(LAA2(ii))
        Next ii

        For ii = 1 To jj
            gg = JLa(ii)
            hh = JLe(ii)
            For n = gg To hh  '01-07-18
                ' The first pass writes the target record as read, except that the name goes
                ' through TrimLayerName; sLayName holds the result as the base for the copy names.
                If LAA1(n) = "  2" Then
                    Call TrimLayerName(LAA2(n))
                    sLayName = LAA2(n)
                End If
                aOut.WriteLine(LAA1(n))
                aOut.WriteLine(LAA2(n))
            Next n
            For n = gg To hh
                If LAA1(n) = "  5" Then
                    ' The _DEL copy gets a new handle, the hex form of the incremented HANDSEED.
                    ' With HANDSEED at 496, this copy gets 1F1 and the _ADD copy gets 1F2.
                    HANDSEED = HANDSEED + 1
                    LAA2(n) = Hex(HANDSEED)
                Else
                    If LAA1(n) = "  2" Then
                        LAA2(n) = sLayName & "_DEL"
                    Else
                        If LAA1(n) = " 62" Then
                            If Val(LAA2(n)) >= 0 Then
                                LAA2(n) = sColor(1)
                            End If
                        End If
                    End If
                End If
                aOut.WriteLine(LAA1(n))
                aOut.WriteLine(LAA2(n))
            Next n
            ' The _ADD pass edits the arrays already changed by the _DEL pass. Handle and name are
            ' fully rewritten, and the colour is replaced only if the value left by the _DEL pass
            ' is non-negative.
            For n = gg To hh
                If LAA1(n) = "  5" Then
                    HANDSEED = HANDSEED + 1
                    LAA2(n) = Hex(HANDSEED)
                Else
                    If LAA1(n) = "  2" Then
                        LAA2(n) = sLayName & "_ADD"
                    Else
                        If LAA1(n) = " 62" Then
                            If Val(LAA2(n)) >= 0 Then
                                LAA2(n) = sColor(2)
                            End If
                        End If
                    End If
                End If
                aOut.WriteLine(LAA1(n))
                aOut.WriteLine(LAA2(n))
            Next n
        Next ii
        For m = 1 To BLay
            ' Source records whose name also occurs in the target were set to 0 above and
            ' are skipped, so they are not written twice.
            If k_Move(m) = -1 Then
                gg = BLa(m)
                hh = BLe(m)
                For n = gg To hh   '01-07-18
                    ' Layers found only in the source are emitted in the same three forms, after
                    ' all target layers, and use the same HANDSEED sequence.
                    If BLA1(n) = "  2" Then
                        Call TrimLayerName(BLA2(n))
                        sLayName = BLA2(n)

                    End If
                    aOut.WriteLine(BLA1(n))
                    aOut.WriteLine(BLA2(n))
                Next n
                For n = gg To hh
                    If BLA1(n) = "  5" Then
                        HANDSEED = HANDSEED + 1
                        BLA2(n) = Hex(HANDSEED)
                    Else
                        If BLA1(n) = "  2" Then

                            BLA2(n) = sLayName & "_DEL"
                        Else
                            If BLA1(n) = " 62" Then
                                If Val(BLA2(n)) >= 0 Then
                                    BLA2(n) = sColor(1)
                                End If
                            End If
                        End If
                    End If
                    aOut.WriteLine(BLA1(n))
                    aOut.WriteLine(BLA2(n))
                Next n
                For n = gg To hh
                    If BLA1(n) = "  5" Then
                        HANDSEED = HANDSEED + 1
                        BLA2(n) = Hex(HANDSEED)
                    Else
                        If BLA1(n) = "  2" Then
                            BLA2(n) = sLayName & "_ADD"
                        Else
                            If BLA1(n) = " 62" Then
                                If Val(BLA2(n)) >= 0 Then
                                    BLA2(n) = sColor(2)
                                End If
                            End If
                        End If
                    End If
                    aOut.WriteLine(BLA1(n))
                    aOut.WriteLine(BLA2(n))
                Next n
            End If
        Next m
        ' The embedded vbCrLf writes the closing 0/ENDTAB as two lines, replacing the one read
        ' into LAA1/LAA2, which the copy loops never output.
        aOut.WriteLine("  0" & vbCrLf & "ENDTAB") '              Rev.3.45 2017/04/10
        '
        '       「DIMSTYLE」レコード処理
        '                                                        Rev.3.45 2017/04/10
        i = 0
        Do
            ' Reading continues in the target right after its LAYER ENDTAB and copies pairs
            ' through to the 2/BLOCKS pair. i is 1 only between the DIMSTYLE header and that
            ' table's ENDTAB.
            Buff1 = sr.ReadLine
            Buff2 = sr.ReadLine
            If Buff1 = "  2" And Buff2 = "DIMSTYLE" Then
                i = 1
            End If
            If i = 1 Then
                If Buff1 = "  0" And Buff2 = "ENDTAB" Then
                    i = 0
                End If
            End If
            If i = 1 Then
                ' In DIMSTYLE records, codes 176, 177 and 178 are the dimension line, extension
                ' line and text colours. A value of 256 (ByLayer) is changed to 0 (ByBlock),
                ' keeping the fixed-width value format.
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
            aOut.WriteLine(Buff1)
            aOut.WriteLine(Buff2)
        Loop Until Buff1 = "  2" And Buff2 = "BLOCKS"
        '       「DIMSTYLE」レコート処理  End

        sr.Close()
        br.Close()
        aOut.Close()
    End Sub

End Class
