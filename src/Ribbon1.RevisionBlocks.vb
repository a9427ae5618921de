' Merges the BLOCKS sections of two DXF drawings, a new one read from sPath and an old one from
' sOldPath, into the block file at sBlkPath so that revisions can be marked. CompBlk8_Rev buffers
' each section as parallel arrays of group codes and values, cuts it into blocks, and pairs new
' blocks with old ones by their group 5 handle. Blocks whose names contain "*" are copied as they
' are, except that those containing "*D" are forced to ByBlock linetype and color. Unchanged named
' blocks get the same ByBlock treatment, while changed or new ones are recoloured ByLayer with
' their layers tagged _ADD. Old blocks that no new block matches are written back tagged _DEL
' under handles taken from HANDSEED, and the rest of the new file is then copied through its
' ENTITIES header.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Math
Imports System.IO

Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' Each input file is read as strict two-line pairs, a group code and then its value. All
    ''' matching compares the group code text exactly, so codes must be right-aligned to three
    ''' characters, as in "  0" or " 62".
    ''' </summary>
    Private Sub CompBlk8_Rev()

        ' ss holds the group codes and sgr the values of the new file's BLOCKS section, indexed in
        ' parallel from 1; element 0 is never filled.
        Dim ss(), sgr() As String
        ' The same parallel code/value buffers for the old file's BLOCKS section.
        Dim ss2(), sgr2() As String

        ' Handle (group 5) and name (first group 2) of each old block, indexed by old block
        ' number.
        Dim sOldHandle() As String

        Dim iFlg As Integer

        Dim ii As Integer
        Dim j As Integer, iTmp As Integer
        Dim nOldBlk, nNewBlk As Integer

        Dim iBStart, iBEnd As Integer
        Dim iNofGap As Integer
        Dim iTtl_End As Integer
        Dim iBuf As Integer
        Dim iEndPnt, iNofMax As Integer

        Dim dbuf1, dbuf2 As Double
        Dim ibuf1 As Integer
        Dim iNdigCVal As Integer

        Dim sOldName() As String

        ' Per new block, ibpVP is 1 when no old block shares its handle and 0 when one does.
        Dim ibpVP() As Integer
        ' Per new block, iNofVP classifies the block name: 0 if unstarred, 1 if it contains "*", 2
        ' if it contains "*D".
        Dim iNofVP() As Integer

        Dim i, k, l As Integer
        Dim iNofMaxAGrp As Integer
        Dim iaBEndPnt() As Integer

        ' First and last pair index of each new block within ss/sgr.
        Dim iStartS() As Integer
        ' First and last pair index of each old block within ss2/sgr2.
        Dim iStartP() As Integer, iEndP() As Integer

        Dim iMaxGrp, iMaxGrp2 As Integer
        ' Per group 8 occurrence inside one block, iLtype and iColor are 1 when that entity
        ' already carries its own group 6 or group 62.
        Dim iLtype(), iColor() As Integer
        ' Per old block, iNofSet_CW stays -1 when no new block shares its handle and becomes 0
        ' when one does; iBYC counts the group 8 pairs seen so far in a block.
        Dim iNofSet_CW() As Integer, iBYC As Integer

        Dim sNewHandle() As String
        Dim sNewName() As String

        '** so far preparing for max ******
        iMaxGrp = 10000
        iMaxGrp2 = 10000
        ' The buffers start at 10000 pairs and grow by 1000 whenever buffering runs past the end,
        ' so the section size has no fixed limit.
        ReDim ss(iMaxGrp), sgr(iMaxGrp)
        ReDim ss2(iMaxGrp2), sgr2(iMaxGrp2)

        iNofMaxAGrp = 1000
        iNofMax = 1000

        ReDim iStartS(iNofMaxAGrp), iaBEndPnt(iNofMaxAGrp), ibpVP(iNofMaxAGrp), iNofVP(iNofMaxAGrp)

        ReDim iStartP(iNofMax), iEndP(iNofMax), iNofSet_CW(iNofMax)
        ReDim sNewHandle(iNofMaxAGrp), sOldHandle(iNofMax), sNewName(iNofMaxAGrp), sOldName(iNofMax)

        iNofGap = 100
        ReDim iLtype(iNofGap), iColor(iNofGap)


        Dim sr1, sr2 As StreamReader
        sr1 = New StreamReader(sPath)
        sr2 = New StreamReader(sOldPath)

        ' False means the block file is overwritten rather than appended to.
        Dim sw1 As New StreamWriter(sBlkPath, False)

        ' Skips the new file's pairs up to and including the "  2"/"BLOCKS" section name, so
        ' buffering starts with the section's first pair.
        Do
            Buff1 = sr1.ReadLine
            Buff2 = sr1.ReadLine
            If Buff1 = "  2" And Buff2 = "BLOCKS" Then Exit Do
        Loop

        iBug = 0
        If iBug = 1 Then
            Do
                Buff1 = sr1.ReadLine
                Buff2 = sr1.ReadLine
                sw1.WriteLine(Buff1)
                sw1.WriteLine(Buff2)
                If Buff1 = "  2" And Buff2 = "ENTITIES" Then Exit Do
            Loop
            sr1.Close()
            sw1.Close()
            Exit Sub
        End If

        iTtl_End = 0

        ' Buffers pairs until "  0"/"ENDSEC"; that closing pair is stored too and sits at index
        ' iTtl_End.
        Do
            iTtl_End = iTtl_End + 1
            If iTtl_End > iMaxGrp Then
                iMaxGrp = iMaxGrp + 1000
                ReDim Preserve ss(iMaxGrp), sgr(iMaxGrp)
            End If
            ss(iTtl_End) = sr1.ReadLine
            sgr(iTtl_End) = sr1.ReadLine
            If ss(iTtl_End) = "  0" And sgr(iTtl_End) = "ENDSEC" Then Exit Do
        Loop

        nNewBlk = 0
        iTmp = 1
        ' Splits the buffered section into blocks. Each block runs from the pair after the
        ' previous block's end up to the pair before the next BLOCK record or the final ENDSEC,
        ' with or without subclass markers, and the first block starts at pair 1.
        Do
            ' The search starts one pair past the block's own start, so the block's leading BLOCK
            ' record does not end it.
            For i = iTmp + 1 To iTtl_End
                If ss(i) = "  0" And (sgr(i) = "BLOCK" Or sgr(i) = "ENDSEC") Then
                    iEndPnt = i - 1
                    Exit For
                End If
            Next

            '** so far preparing for max ******
            nNewBlk = nNewBlk + 1
            If nNewBlk > iNofMaxAGrp Then
                iNofMaxAGrp = iNofMaxAGrp + 100
                ReDim Preserve iStartS(iNofMaxAGrp), iaBEndPnt(iNofMaxAGrp), sNewHandle(iNofMaxAGrp)
                ReDim Preserve ibpVP(iNofMaxAGrp), iNofVP(iNofMaxAGrp), sNewName(iNofMaxAGrp)
            End If

            iStartS(nNewBlk) = iTmp
            iaBEndPnt(nNewBlk) = iEndPnt
            ' Example: with ENDSEC at pair 40 and a second BLOCK at pair 15, the blocks are 1–14
            ' and 15–39. After the second block iTmp becomes 40, which equals iTtl_End, so the
            ' loop stops.
            iTmp = iEndPnt + 1
        Loop Until iTmp >= iTtl_End

        ' The handle is taken from a group 5 that precedes the first group 2. The scan stops at
        ' that first group 2, so group 2 values of entities inside the block cannot replace the
        ' name.
        For i = 1 To nNewBlk
            For j = iStartS(i) To iaBEndPnt(i)
                If ss(j) = "  5" Then
                    sNewHandle(i) = sgr(j)
                ElseIf ss(j) = "  2" Then
                    sNewName(i) = sgr(j)
                    Exit For
                End If
            Next
        Next

        ' Repeats the skip, buffering and splitting for the old file, filling ss2/sgr2 and the
        ' old-block arrays.
        Do
            Buff1 = sr2.ReadLine
            Buff2 = sr2.ReadLine
            If Buff1 = "  2" And Buff2 = "BLOCKS" Then Exit Do
        Loop

        iTtl_End = 0

        Do
            iTtl_End = iTtl_End + 1
            If iTtl_End > iMaxGrp2 Then
                iMaxGrp2 = iMaxGrp2 + 1000
                ReDim Preserve ss2(iMaxGrp2), sgr2(iMaxGrp2)
            End If

            ss2(iTtl_End) = sr2.ReadLine
            sgr2(iTtl_End) = sr2.ReadLine

            If ss2(iTtl_End) = "  0" And sgr2(iTtl_End) = "ENDSEC" Then Exit Do

        Loop

        nOldBlk = 0
        iTmp = 1
        Do
            For i = iTmp + 1 To iTtl_End
                If ss2(i) = "  0" And (sgr2(i) = "BLOCK" Or sgr2(i) = "ENDSEC") Then
                    iEndPnt = i - 1
                    Exit For
                End If
            Next

            '** so far preparing for max ******
            nOldBlk = nOldBlk + 1
            If nOldBlk > iNofMax Then
                iNofMax = iNofMax + 100
                ReDim Preserve iStartP(iNofMax), iEndP(iNofMax)
                ReDim Preserve sOldHandle(iNofMax), iNofSet_CW(iNofMax)
                ' ConVDNam is grown in step with the other old-block arrays, because it is indexed
                ' by old block number.
                ReDim Preserve sOldName(iNofMax), ConVDNam(2, iNofMax)
            End If

            iStartP(nOldBlk) = iTmp
            iEndP(nOldBlk) = iEndPnt
            iTmp = iEndPnt + 1

        Loop Until iTmp >= iTtl_End

        For i = 1 To nOldBlk
            For j = iStartP(i) To iEndP(i)
                If ss2(j) = "  5" Then
                    sOldHandle(i) = sgr2(j)
                ElseIf ss2(j) = "  2" Then
                    sOldName(i) = sgr2(j)
                    Exit For
                End If
            Next
        Next
        ' onBlk_Rev exposes the old block count, which is the valid index range of ConVDNam.
        onBlk_Rev = nOldBlk

        ' For each old "*D" block, ConVDNam(2) keeps its old name and ConVDNam(1) the name of the
        ' new block with the same handle. ConVDNam(1) stays empty when no handle matches, and both
        ' stay empty for other names.
        For ii = 1 To nOldBlk
            ConVDNam(1, ii) = ""
            ConVDNam(2, ii) = ""
            If InStr(sOldName(ii), "*D") <> 0 Then   '*--> *D
                ConVDNam(2, ii) = sOldName(ii)
                For k = 1 To nNewBlk
                    If sNewHandle(k) = sOldHandle(ii) Then
                        ConVDNam(1, ii) = sNewName(k)
                        Exit For
                    End If
                Next
            End If
        Next

        ' After the following loop, ibpVP(k) is 0 only for new blocks whose handle also exists in
        ' the old file. The last loop over the new blocks writes those whose entry is 1, tagged _ADD.
        ClaI1(ibpVP, nNewBlk, 1)

        For k = 1 To nNewBlk
            For l = 1 To nOldBlk
                If sNewHandle(k) = sOldHandle(l) Then
                    ibpVP(k) = 0
                    Exit For
                End If
            Next
        Next

        ' Called with -1, just as ibpVP was given 1 above; the loop below then sets 0 for each old
        ' block whose handle appears among the new blocks.
        ClaI1(iNofSet_CW, nOldBlk, -1)

        For l = 1 To nOldBlk
            For k = 1 To nNewBlk
                If sOldHandle(l) = sNewHandle(k) Then
                    iNofSet_CW(l) = 0
                    Exit For
                End If
            Next
        Next

        ' iNofVP marks 0 for no starred name, 1 for a name containing "*" and 2 for one containing
        ' "*D". The second scan overrides the first. Only the block name, the first group 2 in the
        ' range, counts; a group 2 of an entity inside the block does not.
        For k = 1 To nNewBlk
            iTmp = iStartS(k)
            iEndPnt = iaBEndPnt(k)
            iNofVP(k) = 0

            ' Only the first group 2 in each scan is examined, so the "*D" test in the second scan
            ' can raise a 1 to a 2 but never lowers it.
            For i = iTmp To iEndPnt
                If ss(i) = "  2" Then
                    If InStr(sgr(i), "*") <> 0 Then iNofVP(k) = 1
                    Exit For
                End If
            Next

            For i = iTmp To iEndPnt
                If ss(i) = "  2" Then
                    If InStr(sgr(i), "*D") <> 0 Then iNofVP(k) = 2
                    Exit For
                End If
            Next

        Next


        ' Blocks named with "*" but not "*D" are copied unchanged, whether or not their handle
        ' matched.
        For k = 1 To nNewBlk
            If iNofVP(k) = 1 Then
                iTmp = iStartS(k)
                iEndPnt = iaBEndPnt(k)
                For i = iTmp To iEndPnt
                    sw1.WriteLine(ss(i))
                    sw1.WriteLine(sgr(i))
                Next
            End If
        Next


        ' "*D" blocks: the first pass records, for each group 8 occurrence, whether a 6 or 62
        ' follows it; any 6 or 62 before the first group 8 is recorded at index 0.
        For k = 1 To nNewBlk
            If iNofVP(k) = 2 Then
                iTmp = iStartS(k)
                iEndPnt = iaBEndPnt(k)
                iBYC = 0
                For i = iTmp To iEndPnt
                    If ss(i) = "  8" Then
                        iBYC = iBYC + 1
                        If iBYC > iNofGap Then
                            iNofGap = iNofGap + 10
                            ReDim Preserve iLtype(iNofGap), iColor(iNofGap)
                        End If
                        iLtype(iBYC) = 0
                        iColor(iBYC) = 0
                    ElseIf ss(i) = "  6" Then
                        iLtype(iBYC) = 1
                    ElseIf ss(i) = " 62" Then
                        iColor(iBYC) = 1
                    End If
                Next
                iBuf = iBYC

                ' The second pass rewrites every existing linetype to ByBlock and every color to
                ' 0, which is ByBlock color in DXF.
                For i = iTmp To iEndPnt
                    If ss(i) = "  6" Then
                        sgr(i) = "ByBlock"
                    ElseIf ss(i) = " 62" Then
                        sgr(i) = "     0"

                    End If
                Next

                '전체가 Use가 된 블록을 위해서...

                iBYC = 0

                ' While writing, a missing 6 or 62 is inserted after each group 8 except the first
                ' and the last (iBuf), which in a DXF block belong to the BLOCK and ENDBLK
                ' records. Example: with four occurrences, where the second has a 62 but no 6 and
                ' the third has neither, only 6 ByBlock is added after the second and both are
                ' added after the third.
                For i = iTmp To iEndPnt
                    sw1.WriteLine(ss(i))
                    sw1.WriteLine(sgr(i))
                    If ss(i) = "  8" Then
                        iBYC = iBYC + 1
                        If iBYC = 1 Or iBYC = iBuf Then
                        Else
                            If iLtype(iBYC) = 0 Then
                                ' The embedded vbCrLf makes one WriteLine produce a full
                                ' code/value pair, two lines, which keeps the output aligned in
                                ' pairs.
                                sw1.WriteLine("  6" + vbCrLf + "ByBlock")
                            End If

                            If iColor(iBYC) = 0 Then
                                sw1.WriteLine(" 62" + vbCrLf + "     0")
                            End If
                        End If

                    End If
                Next
            End If
        Next

        For k = 1 To nNewBlk
            ' Unstarred blocks present in both files are compared pair by pair against their old
            ' counterpart.
            If iNofVP(k) = 0 AndAlso ibpVP(k) = 0 Then
                iTmp = iStartS(k)
                iEndPnt = iaBEndPnt(k)

                ' ibpVP(k) is 0 here, so a matching handle exists and l is left on that old block
                ' when the loop exits.
                For l = 1 To nOldBlk
                    If sNewHandle(k) = sOldHandle(l) Then Exit For
                Next

                iFlg = 0
                iBStart = iStartP(l)
                iBEnd = iEndP(l)
                ' A different pair count alone marks the block as changed.
                If iEndPnt - iTmp <> iBEnd - iBStart Then
                    iFlg = 1
                Else
                    For i = iTmp To iEndPnt
                        ibuf1 = i - iTmp + iBStart
                        If ss(i) <> ss2(ibuf1) Then
                            iFlg = 1
                            Exit For
                        ElseIf IsNumeric(sgr(i)) And IsNumeric(sgr2(ibuf1)) And InStr(sgr(i), ".") <> 0 Then
                            dbuf1 = Val(sgr(i))
                            dbuf2 = Val(sgr2(ibuf1))
                            NofDigit(dbuf1, iNdigCVal)
                            ' A difference within the tolerance falls into the empty branch and
                            ' leaves iFlg at 0.
                            If Not Abs(dbuf1 - dbuf2) > 1.1 / (10 ^ (16 - iNdigCVal - 1)) Then
                            Else
                                iFlg = 1
                                Exit For
                            End If
                        ElseIf sgr(i) <> sgr2(ibuf1) Then
                            iFlg = 1
                            Exit For

                        End If
                    Next
                End If

                ' An identical block gets the same ByBlock rewrite and insertion as the "*D"
                ' blocks above.
                If iFlg = 0 Then
                    iBYC = 0

                    For i = iTmp To iEndPnt
                        If ss(i) = "  8" Then
                            iBYC = iBYC + 1
                            If iBYC > iNofGap Then
                                iNofGap = iNofGap + 10
                                ReDim Preserve iLtype(iNofGap), iColor(iNofGap)
                            End If
                            iLtype(iBYC) = 0
                            iColor(iBYC) = 0
                        ElseIf ss(i) = "  6" Then
                            iLtype(iBYC) = 1
                        ElseIf ss(i) = " 62" Then
                            iColor(iBYC) = 1
                        End If
                    Next
                    iBuf = iBYC

                    For i = iTmp To iEndPnt
                        If ss(i) = "  6" Then
                            sgr(i) = "ByBlock"
                        ElseIf ss(i) = " 62" Then
                            sgr(i) = "     0"

                        End If
                    Next

                    '전체가 Use가 된 블록을 위해서...

                    iBYC = 0

                    For i = iTmp To iEndPnt
                        sw1.WriteLine(ss(i))
                        sw1.WriteLine(sgr(i))
                        If ss(i) = "  8" Then
                            iBYC = iBYC + 1
                            If iBYC = 1 Or iBYC = iBuf Then
                            Else
                                If iLtype(iBYC) = 0 Then
                                    sw1.WriteLine("  6" + vbCrLf + "ByBlock")
                                End If

                                If iColor(iBYC) = 0 Then
                                    sw1.WriteLine(" 62" + vbCrLf + "     0")
                                End If
                            End If

                        End If
                    Next
                Else
                    ' A changed block keeps its handles, but each color becomes 256 (ByLayer) and
                    ' each layer name is passed through TrimLayerName and suffixed _ADD.
                    For i = iTmp To iEndPnt

                        If ss(i) = " 62" Then
                            sgr(i) = "   256"
                        End If

                        If ss(i) = "  8" Then
                            TrimLayerName(sgr(i))
                            sgr(i) = sgr(i) + "_ADD"
                        End If
                        sw1.WriteLine(ss(i))
                        sw1.WriteLine(sgr(i))
                    Next
                End If
            End If

        Next

        For k = 1 To nNewBlk
            ' Unstarred blocks whose handle is absent from the old file get the same ByLayer and
            ' _ADD tagging.
            If iNofVP(k) = 0 AndAlso ibpVP(k) = 1 Then
                iTmp = iStartS(k)
                iEndPnt = iaBEndPnt(k)
                For i = iTmp To iEndPnt
                    If ss(i) = " 62" Then sgr(i) = "   256"
                    If ss(i) = "  8" Then
                        TrimLayerName(sgr(i))
                        sgr(i) = sgr(i) + "_ADD"
                    End If
                    sw1.WriteLine(ss(i))
                    sw1.WriteLine(sgr(i))
                Next
            End If
        Next

        '***
        ' Appending the DEL under ent least

        For l = 1 To nOldBlk
            ' Old blocks still marked -1 have a handle that no new block uses, and unless their
            ' own name is starred they are written back tagged _DEL.
            If InStr(sOldName(l), "*") = 0 AndAlso iNofSet_CW(l) = -1 Then
                ' Each group 5 is replaced by the next HANDSEED value in hexadecimal, so the
                ' written-back block does not reuse its old handle. The color becomes 256 and the
                ' layer is suffixed _DEL.
                iTmp = iStartP(l)
                iEndPnt = iEndP(l)
                For i = iTmp To iEndPnt

                    If ss2(i) = "  5" Then
                        HANDSEED = HANDSEED + 1
                        sgr2(i) = Hex(HANDSEED)
                    ElseIf ss2(i) = " 62" Then
                        sgr2(i) = "   256"
                    ElseIf ss2(i) = "  8" Then
                        TrimLayerName(sgr2(i))
                        sgr2(i) = sgr2(i) + "_DEL"
                    End If

                    sw1.WriteLine(ss2(i))
                    sw1.WriteLine(sgr2(i))

                Next
            End If
        Next

        '************************************************

        sw1.WriteLine("  0" + vbCrLf + "ENDSEC")
        ' After closing the merged BLOCKS section, the new file is copied on through the ENTITIES
        ' section header, which it must have. Output ends there.
        Do
            Buff1 = sr1.ReadLine
            Buff2 = sr1.ReadLine
            ' Reaching the end of the new file before the ENTITIES header raises
            ' EndOfStreamException, so the closes below are not reached.
            If Buff1 Is Nothing Then Throw New IO.EndOfStreamException()

            sw1.WriteLine(Buff1)
            sw1.WriteLine(Buff2)
            If Buff1 = "  2" And Buff2 = "ENTITIES" Then Exit Do
        Loop

        ' Output is closed right after the ENTITIES section name; the entities themselves are not
        ' copied here.
        sr1.Close()
        sr2.Close()
        sw1.Close()

    End Sub

End Class
