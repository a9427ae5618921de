' Copies each entry of a DXF file's LAYER table under a new handle, a name with "IDXF" added and a
' new colour, strips formatting codes from a string and splits it into words, and runs a
' setup-then-output sequence for the ribbon. AddLayer8 and AddLayerJ read the file at sWPath
' twice. One pass writes everything from the LAYER table onward to a second temporary file, with
' each entry followed by its copy. The other pass writes the part before the table, with $HANDSEED
' advanced, to a first temporary file. The class field HANDSEED carries the last handle used from
' the copy pass to the header pass, so the passes must run in that order before mergeFile_8 or
' mergeFile_J joins the halves back into sWPath. GetMat relies on StReplace keeping the text
' length while it blanks codes and separators.
Option Explicit On

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Adds a copy of every LAYER table entry with a new handle, the name plus "IDXF" and colour
    ''' sColor(1), then moves $HANDSEED past the new handles. Lines are read as pairs: a group code
    ''' right-aligned in three characters, then its value. All tests are exact string matches. The
    ''' file must hold a "  2"/"LAYER" pair and an ENDTAB after it; the copy ends at a final
    ''' "  0"/"EOF" or at the end of the file.
    ''' </summary>
    Private Sub AddLayer8()
        ' 前提：LAYERのエントリーは｢8」の位置に必ずあること
        Dim MaxTable As Integer = 2000     ' 初期設定 2000
        Dim MaxEntry As Integer = 200
        Dim Ix As Integer
        Dim iIndex As Integer
        Dim posEnd As Integer
        Dim posStart As Integer
        Dim aBuff1() As String
        Dim aBuff2() As String
        Dim IStart() As Integer
        Dim IEnd() As Integer
        ReDim aBuff1(MaxTable)
        ReDim aBuff2(MaxTable)
        ReDim IStart(MaxEntry)
        ReDim IEnd(MaxEntry)
        ' Left(..., Len - 4) drops a four-character extension, so PLAN.DXF gives PLAN1.DXF and
        ' PLAN2.DXF as the two halves.
        sW1Path = Left(sWPath, Len(sWPath) - 4) & "1.DXF"
        sW2Path = Left(sWPath, Len(sWPath) - 4) & "2.DXF"
        ' Two readers walk the same file independently: cReader_1 feeds the second half and
        ' cReader_0 later writes the first half. The readers use the StreamReader default, UTF-8
        ' with byte-order-mark detection, and the writers write UTF-8.
        Dim cReader_0 As System.IO.StreamReader = New System.IO.StreamReader(sWPath)
        Dim cReader_1 As System.IO.StreamReader = New System.IO.StreamReader(sWPath)
        Dim cWriter_1 As System.IO.StreamWriter = New System.IO.StreamWriter(sW1Path, False)
        Dim cWriter_2 As System.IO.StreamWriter = New System.IO.StreamWriter(sW2Path, False)

        ' エンドセクションポイントの検索　S2に書き込む
        Do
            ' The "  2"/"LAYER" pair is consumed here and not stored, because cReader_0 writes it
            ' into the first half. Storage starts with the pair after it.
            Buff1 = cReader_1.ReadLine
            Buff2 = cReader_1.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "LAYER"

        iIndex = 0
        ' aBuff1 and aBuff2 hold the table from index 1 up to and including the "  0"/"ENDTAB"
        ' pair at iIndex. Index 0 is unused.
        Do
            iIndex += 1
            ' Past 2000 pairs both arrays grow by 200 slots at a time, keeping their contents.
            If iIndex > MaxTable Then
                MaxTable += 200
                ReDim Preserve aBuff1(MaxTable)
                ReDim Preserve aBuff2(MaxTable)
            End If
            aBuff1(iIndex) = cReader_1.ReadLine()
            aBuff2(iIndex) = cReader_1.ReadLine()
        Loop Until aBuff1(iIndex) = "  0" And aBuff2(iIndex) = "ENDTAB"
        ' Pairs before the first entry, the table's own group codes, go straight to the second
        ' half. posStart stops on the entry's "  0"/"LAYER" pair.
        For Ix = 1 To iIndex
            If aBuff1(Ix) = "  0" And aBuff2(Ix) = "LAYER" Then
                posStart = Ix
                Exit For
            End If
            cWriter_2.WriteLine(aBuff1(Ix))
            cWriter_2.WriteLine(aBuff2(Ix))
        Next Ix

        Dim iNumEntries As Integer
        iNumEntries = 0
        ' Each pass records one entry as the span from its "  0" pair to the pair before the next
        ' "  0". Example: header pairs 1 to 4, entries at 5 and 21 and ENDTAB at 37 give spans
        ' 5–20 and 21–36. posStart then reaches 37 = iIndex and the loop stops. Any "  0" code
        ' starts a new span, not only "LAYER".
        Do
            For Ix = posStart + 1 To iIndex
                If aBuff1(Ix) = "  0" Then
                    posEnd = Ix - 1
                    Exit For
                End If
            Next Ix
            iNumEntries += 1
            If iNumEntries > MaxEntry Then
                ' The entry lists grow by 20 slots past the first 200.
                MaxEntry += 20
                ReDim Preserve IStart(MaxEntry)
                ReDim Preserve IEnd(MaxEntry)
            End If
            IStart(iNumEntries) = posStart
            IEnd(iNumEntries) = posEnd
            posStart = posEnd + 1
        Loop Until posStart >= iIndex
        ' エントリーセット毎ループ
        For Iy As Integer = 1 To iNumEntries
            ' Each entry is written twice in a row: first as read, then as its copy.
            posStart = IStart(Iy)
            posEnd = IEnd(Iy)
            For Ix = posStart To posEnd
                If aBuff1(Ix) = "  2" Then
                    TrimLayerName(aBuff2(Ix))
                End If
                cWriter_2.WriteLine(aBuff1(Ix))
                cWriter_2.WriteLine(aBuff2(Ix))
            Next Ix


            ' One new handle per copy. HANDSEED keeps the last handle used, and the header pass
            ' below writes the value after it.
            HANDSEED = HANDSEED + 1
            ' エントリー内ループ------------ 終了
            For Ix = posStart To posEnd
                ' This pass edits aBuff2 in place, which is why the entry was written out first.
                ' Hex gives upper-case digits with no leading zeros, e.g. HANDSEED 499 gives
                ' "1F3".
                If aBuff1(Ix) = "  5" Then
                    aBuff2(Ix) = Hex(HANDSEED)
                ElseIf aBuff1(Ix) = "  2" Then
                    ' The copy's name is the value TrimLayerName leaves, plus "IDXF".
                    TrimLayerName(aBuff2(Ix))
                    aBuff2(Ix) += "IDXF"
                ElseIf aBuff1(Ix) = " 62" Then
                    ' In DXF a negative layer colour marks a layer that is off, so only values of
                    ' zero or more are replaced. Val("-7") is -7 and keeps its value.
                    If Val(aBuff2(Ix)) >= 0 Then
                        aBuff2(Ix) = sColor(1)
                    End If
                End If
                cWriter_2.WriteLine(aBuff1(Ix))
                cWriter_2.WriteLine(aBuff2(Ix))
            Next Ix

        Next Iy

        '  エンドタブル-----
        cWriter_2.WriteLine(aBuff1(iIndex))
        cWriter_2.WriteLine(aBuff2(iIndex))

        '=========== ヘッダー処理 ==============================
        ' 残りを書き込む

        '  エンドフアイル-----
        Do
            ' The rest of the file after ENDTAB goes to the second half pair by pair. Each value
            ' under group code "  8", an entity's layer, passes through TrimLayerName. The loop
            ' ends at the "  0"/"EOF" pair or when the reader runs out of lines.
            Buff1 = cReader_1.ReadLine
            Buff2 = cReader_1.ReadLine
            If Buff1 = "  8" Then
                TrimLayerName(Buff2)
            End If
            cWriter_2.WriteLine(Buff1)
            cWriter_2.WriteLine(Buff2)
        Loop Until Buff1 = "  0" And Buff2 = "EOF" Or cReader_1.EndOfStream

        cReader_1.Close()
        ' Closing cWriter_2 flushes the second half, which mergeFile_8 reads later.
        cWriter_2.Close()

        ' ファイル最後まで------
        Do While cReader_0.Peek <> -1

            ' 1行読み込み
            Buff1 = cReader_0.ReadLine
            Buff2 = cReader_0.ReadLine

            ' 1行書き込み
            cWriter_1.WriteLine(Buff1)
            cWriter_1.WriteLine(Buff2)


            ' エンドセクションとヘッダーセクションのコード毎処理

            If Buff1 = "  2" And Buff2 = "LAYER" Then
                ' The pair is written before this exit, so it ends the first half. cReader_1 began
                ' after the same pair, so joining the halves gives back the file with no pair lost
                ' or repeated.
                Exit Do
            ElseIf Buff2 = "$HANDSEED" Then
                ' The pair after "$HANDSEED" holds its value, which is replaced with the handle
                ' after the copies' handles. Example: HANDSEED 100 and three entries give copies
                ' 65, 66 and 67 (hex of 101–103), and the header gets 68.
                Buff1 = cReader_0.ReadLine
                Buff2 = cReader_0.ReadLine
                HANDSEED = HANDSEED + 1
                Buff2 = Hex(HANDSEED)
                cWriter_1.WriteLine(Buff1)
                cWriter_1.WriteLine(Buff2)

            End If
        Loop
        cReader_0.Close()
        cWriter_1.Close()

        ' sWPath is removed and rebuilt by mergeFile_8 as the first half followed by the second.
        ' The two halves are deleted afterwards.
        If System.IO.File.Exists(sWPath) Then
            System.IO.File.Delete(sWPath)
        End If
        mergeFile_8(sW1Path, sW2Path, sWPath)

        If System.IO.File.Exists(sW1Path) Then
            System.IO.File.Delete(sW1Path)
        End If
        If System.IO.File.Exists(sW2Path) Then
            System.IO.File.Delete(sW2Path)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as AddLayer8, but every stream uses Shift_JIS so Japanese names keep their bytes,
    ''' and the halves are joined by mergeFile_J.
    ''' </summary>
    Private Sub AddLayerJ()
        ' 前提：LAYERのエントリーは｢8」の位置に必ずあること
        Dim MaxTable As Integer = 2000     ' 初期設定 2000
        Dim MaxEntry As Integer = 200
        Dim Ix As Integer
        Dim iIndex As Integer
        Dim posEnd As Integer
        Dim posStart As Integer
        Dim aBuff1() As String
        Dim aBuff2() As String
        Dim IStart() As Integer
        Dim IEnd() As Integer
        ReDim aBuff1(MaxTable)
        ReDim aBuff2(MaxTable)
        ReDim IStart(MaxEntry)
        ReDim IEnd(MaxEntry)
        sW1Path = Left(sWPath, Len(sWPath) - 4) & "1.DXF"
        sW2Path = Left(sWPath, Len(sWPath) - 4) & "2.DXF"
        ' One Encoding instance serves all four streams, so both halves and the merged file share
        ' one code page.
        Dim enc = System.Text.Encoding.GetEncoding("shift_jis")
        Dim cReader_0 As System.IO.StreamReader = New System.IO.StreamReader(sWPath, enc)
        Dim cReader_1 As System.IO.StreamReader = New System.IO.StreamReader(sWPath, enc)
        Dim cWriter_1 As System.IO.StreamWriter = New System.IO.StreamWriter(sW1Path, False, enc)
        Dim cWriter_2 As System.IO.StreamWriter = New System.IO.StreamWriter(sW2Path, False, enc)

        ' エンドセクションポイントの検索　S2に書き込む
        Do
            Buff1 = cReader_1.ReadLine
            Buff2 = cReader_1.ReadLine
        Loop Until Buff1 = "  2" And Buff2 = "LAYER"

        iIndex = 0
        Do
            iIndex += 1
            If iIndex > MaxTable Then
                MaxTable += 200
                ReDim Preserve aBuff1(MaxTable)
                ReDim Preserve aBuff2(MaxTable)
            End If
            aBuff1(iIndex) = cReader_1.ReadLine()
            aBuff2(iIndex) = cReader_1.ReadLine()
        Loop Until aBuff1(iIndex) = "  0" And aBuff2(iIndex) = "ENDTAB"
        For Ix = 1 To iIndex
            If aBuff1(Ix) = "  0" And aBuff2(Ix) = "LAYER" Then
                posStart = Ix
                Exit For
            End If
            cWriter_2.WriteLine(aBuff1(Ix))
            cWriter_2.WriteLine(aBuff2(Ix))
        Next Ix

        Dim iNumEntries As Integer
        iNumEntries = 0
        Do
            For Ix = posStart + 1 To iIndex
                If aBuff1(Ix) = "  0" Then
                    posEnd = Ix - 1
                    Exit For
                End If
            Next Ix
            iNumEntries += 1
            If iNumEntries > MaxEntry Then
                MaxEntry += 20
                ReDim Preserve IStart(MaxEntry)
                ReDim Preserve IEnd(MaxEntry)
            End If
            IStart(iNumEntries) = posStart
            IEnd(iNumEntries) = posEnd
            posStart = posEnd + 1
        Loop Until posStart >= iIndex
        ' エントリーセット毎ループ
        For Iy As Integer = 1 To iNumEntries
            posStart = IStart(Iy)
            posEnd = IEnd(Iy)
            For Ix = posStart To posEnd
                If aBuff1(Ix) = "  2" Then
                    TrimLayerName(aBuff2(Ix))
                End If
                cWriter_2.WriteLine(aBuff1(Ix))
                cWriter_2.WriteLine(aBuff2(Ix))
            Next Ix


            ' As in AddLayer8, each copy takes the next handle, and $HANDSEED below gets the value
            ' after the last one.
            HANDSEED = HANDSEED + 1
            ' エントリー内ループ------------ 終了
            For Ix = posStart To posEnd
                If aBuff1(Ix) = "  5" Then
                    aBuff2(Ix) = Hex(HANDSEED)
                ElseIf aBuff1(Ix) = "  2" Then
                    TrimLayerName(aBuff2(Ix))
                    aBuff2(Ix) += "IDXF"
                ElseIf aBuff1(Ix) = " 62" Then
                    If Val(aBuff2(Ix)) >= 0 Then
                        aBuff2(Ix) = sColor(1)
                    End If
                End If
                cWriter_2.WriteLine(aBuff1(Ix))
                cWriter_2.WriteLine(aBuff2(Ix))
            Next Ix

        Next Iy

        '  エンドタブル-----
        cWriter_2.WriteLine(aBuff1(iIndex))
        cWriter_2.WriteLine(aBuff2(iIndex))

        '=========== ヘッダー処理 ==============================
        ' 残りを書き込む

        '  エンドフアイル-----
        Do
            ' This loop has no end-of-stream test, so it ends only at a "  0"/"EOF" pair.
            Buff1 = cReader_1.ReadLine
            Buff2 = cReader_1.ReadLine
            If Buff1 = "  8" Then
                TrimLayerName(Buff2)
            End If
            cWriter_2.WriteLine(Buff1)
            cWriter_2.WriteLine(Buff2)
        Loop Until Buff1 = "  0" And Buff2 = "EOF"

        cReader_1.Close()
        cWriter_2.Close()

        ' ファイル最後まで------
        Do While cReader_0.Peek <> -1

            ' 1行読み込み
            Buff1 = cReader_0.ReadLine
            Buff2 = cReader_0.ReadLine

            ' 1行書き込み
            cWriter_1.WriteLine(Buff1)
            cWriter_1.WriteLine(Buff2)


            ' エンドセクションとヘッダーセクションのコード毎処理

            If Buff1 = "  2" And Buff2 = "LAYER" Then
                Exit Do
            ElseIf Buff2 = "$HANDSEED" Then
                Buff1 = cReader_0.ReadLine
                Buff2 = cReader_0.ReadLine
                HANDSEED = HANDSEED + 1
                Buff2 = Hex(HANDSEED)
                cWriter_1.WriteLine(Buff1)
                cWriter_1.WriteLine(Buff2)

            End If
        Loop
        cReader_0.Close()
        cWriter_1.Close()
        If System.IO.File.Exists(sWPath) Then
            System.IO.File.Delete(sWPath)

        End If
        mergeFile_J(sW1Path, sW2Path, sWPath)
        If System.IO.File.Exists(sW1Path) Then
            System.IO.File.Delete(sW1Path)

        End If
        If System.IO.File.Exists(sW2Path) Then
            System.IO.File.Delete(sW2Path)

        End If


    End Sub

    ''' <summary>
    ''' Writes FileA and then FileB into FileC, line by line, with the default UTF-8 writer. sw
    ''' records whether FileA was copied: if so FileB is appended, otherwise FileB alone overwrites
    ''' FileC. If neither file exists, FileC is not touched. WriteLine ends every line, the last
    ''' included, with the platform line ending.
    ''' </summary>
    Private Sub mergeFile_8(ByVal FileA As String, _
                           ByVal FileB As String, _
                           ByVal FileC As String)
        ' ２つのファイルを１つにマージ
        ' FileA, FileB:入力ファイル　FileC：出力ファイル
        Dim sReadWork As String

        Dim sw As Integer   ' FileA読込フラグ　0:FileA処理前 ; 1:FileA処理済
        sw = 0
        ' ファイルAが存在するとき========================================
        If System.IO.File.Exists(FileA) Then

            Dim sr As New System.IO.StreamReader(FileA)
            ' 書込み用カレントのファイル作成（新規作成、書込み専用）
            Dim sw1 As New System.IO.StreamWriter(FileC)
            ' FileA読み込み　書込み -----------------------
            Do While sr.Peek() <> -1
                ' 1行読み込み
                sReadWork = sr.ReadLine()
                sw1.WriteLine(sReadWork)
            Loop
            sw = 1
            ' ファイルAのクローズ
            sr.Close()
            sw1.Close()
        End If

        ' ファイルＢが存在するとき ==================================
        If System.IO.File.Exists(FileB) Then

            Dim sr As New System.IO.StreamReader(FileB)
            If sw = 1 Then ' ファイルAを処理ずみの時
                Dim sw1 As New System.IO.StreamWriter(FileC, True)
                Do While sr.Peek() <> -1
                    ' 1行読み込み
                    sReadWork = sr.ReadLine()
                    sw1.WriteLine(sReadWork)
                Loop
                sw1.Close()
            Else        ' ファイルAを処理していないとき
                Dim sw1 As New System.IO.StreamWriter(FileC)
                Do While sr.Peek() <> -1
                    ' 1行読み込み
                    sReadWork = sr.ReadLine()
                    sw1.WriteLine(sReadWork)
                Loop
                sw1.Close()
            End If
            sr.Close()
        End If
    End Sub
    ''' <summary>
    ''' Shift_JIS twin of mergeFile_8, with the same A-then-B order and the same handling when a
    ''' file does not exist.
    ''' </summary>
    Private Sub mergeFile_J(ByVal FileA As String, _
                           ByVal FileB As String, _
                           ByVal FileC As String)
        ' ２つのファイルを１つにマージ
        ' FileA, FileB:入力ファイル　FileC：出力ファイル
        Dim sReadWork As String

        Dim sw As Integer   ' FileA読込フラグ　0:FileA処理前 ; 1:FileA処理済
        sw = 0
        ' ファイルAが存在するとき========================================
        If System.IO.File.Exists(FileA) Then

            Dim sr As New System.IO.StreamReader(FileA, System.Text.Encoding.GetEncoding("shift_jis"))
            ' 書込み用カレントのファイル作成（新規作成、書込み専用）
            Dim sw1 As New System.IO.StreamWriter(FileC, False, System.Text.Encoding.GetEncoding("shift_jis"))
            ' FileA読み込み　書込み -----------------------
            Do While sr.Peek() <> -1
                ' 1行読み込み
                sReadWork = sr.ReadLine()
                sw1.WriteLine(sReadWork)
            Loop
            sw = 1
            ' ファイルAのクローズ
            sr.Close()
            sw1.Close()
        End If

        ' ファイルＢが存在するとき ==================================
        If System.IO.File.Exists(FileB) Then

            Dim sr As New System.IO.StreamReader(FileB, System.Text.Encoding.GetEncoding("shift_jis"))
            If sw = 1 Then ' ファイルAを処理ずみの時
                Dim sw1 As New System.IO.StreamWriter(FileC, True, System.Text.Encoding.GetEncoding("shift_jis"))
                Do While sr.Peek() <> -1
                    ' 1行読み込み
                    sReadWork = sr.ReadLine()
                    sw1.WriteLine(sReadWork)
                Loop
                sw1.Close()
            Else        ' ファイルAを処理していないとき
                Dim sw1 As New System.IO.StreamWriter(FileC, False, System.Text.Encoding.GetEncoding("shift_jis"))
                Do While sr.Peek() <> -1
                    ' 1行読み込み
                    sReadWork = sr.ReadLine()
                    sw1.WriteLine(sReadWork)
                Loop
                sw1.Close()
            End If
            sr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Cleans sText in place and splits it into words. nPart gets the word count, 0 to 10, and
    ''' sItem(1) to sItem(nPart) get the words, so sItem needs an upper bound of at least 10. Text
    ''' holding none of sKwd(1) to sKwd(nKwd) is only trimmed, with nPart 0.
    ''' </summary>
    Private Sub GetMat(ByRef sText As String, ByRef nPart As Integer, ByRef sItem() As String)
        ' \\で始まるコマンド以降の文字列を削除します
        ' ｛などは無視します。
        ' 但し\Uで始まる文字コードは無視します（スペースに置き換え）
        Dim BitNow() As Integer
        Dim BitEnd() As Integer
        ' BitNow and BitEnd hold the first and last character position of each word, indexes 1 to
        ' 10.
        ReDim BitNow(10)
        ReDim BitEnd(10)
        Dim ix As Integer
        Dim Yx As Integer
        Dim Iz As Integer
        Dim nMax As Integer
        Dim nFlag As Integer
        Dim sCode() As String
        Dim nC1 As Integer
        Dim nC2 As Integer
        ' sCode holds one character per slot from index 1. It is enlarged when the cleaned text is
        ' longer than 256.
        nMax = 256    ' 初期文字数の最大
        ReDim sCode(nMax)
        Try
            If sText = "" Then
                nPart = 0
                ClaS1(sItem, 10, "")
                Exit Sub
            End If
            ' 置き換え処理
            nPart = 0
            sText = Trim(sText)
            ' コマンドキーワード判定------
            For Iz = 1 To nKwd
                ' Iz passes nKwd only when no keyword matched, and also when nKwd is 0 and the
                ' loop never runs.
                If InStr(sText, sKwd(Iz)) <> 0 Then Exit For
            Next Iz
            If Iz > nKwd Then Exit Sub
            ' -----------------------------
            StReplace(sText, "\\", "￡")  ' ￡は未使用により使用(1A)
            StReplace(sText, "\{", " ")
            StReplace(sText, "\}", " ")
            StReplace(sText, "{", " ")
            StReplace(sText, "}", " ")
            StReplace(sText, "\O", " ")
            StReplace(sText, "\o", " ")
            StReplace(sText, "\L", " ")
            StReplace(sText, "\l", " ")
            StReplace(sText, "\~", " ")
            StReplace(sText, "\P", " ")
            StReplace(sText, "%%c", "φ")
            StReplace(sText, "%%d", "°")
            StReplace(sText, "%%p", "±")
            StReplace(sText, "%%o", " ")
            StReplace(sText, "%%u", " ")
            ' Because the length is kept, "%%%" is written back as "%%%", and the text stays as it
            ' was.
            StReplace(sText, "%%%", "%")
            StReplace(sText, "\U+2205", "φ")
            StReplace(sText, "\U+00B0", "°")
            StReplace(sText, "\U+00B1", "±")
            StReplace(sText, "\U+03C6", "φ")
            StReplace(sText, "\U+00D7", "×")
            ' Runs after the listed \U+ codes, so any other code only has its "\U" blanked and its
            ' "+" and digits stay, e.g. "\U+1234" becomes "  +1234".
            StReplace(sText, "\U", " ")
            ' -------------------------------------------------------------
            ' ｜ 1行上書き編集
            ' | （１）\から；までの文字列を削除
            ' PART_1:消去対象文字列が存在するか、検索。存在すればnC1
            ' PART_2:消去対象文字列=MID(sText,nC1,nC2 - nC1+1)
            ' PART_3:スペースに非可逆に置き換え　（改行も同じ）
            ' PART_2,3の処理を繰り返す(1000を限度）
            ' ｜
            ' -------------------------------------------------------------
            Yx = 0
            Do
                Yx = Yx + 1
                ' nC1 is the first "\" in the text and nC2 the first ";" after it. When no ";"
                ' follows the "\", the text does not change, so only the 1000-pass cap ends the
                ' loop.
                nC1 = InStr(sText, "\")
                If nC1 <> 0 Then
                    ' The search from nC1 includes the "\" itself, so a ";" found lies after it.
                    nC2 = InStr(nC1, sText, ";")
                    ' Example: "\A1;SS400" turns "\A1;" into four spaces, giving "    SS400".
                    ' Every other copy of the same span is blanked in the same call.
                    If nC2 > nC1 Then
                        '＊ この時点で同時にコントロールコードも削除
                        StReplace(sText, Mid(sText, nC1, nC2 - nC1 + 1), " ")
                    End If
                End If
            Loop Until nC1 = 0 Or Yx = 1000
            ' ----------------------------------------------------------------------
            StReplace(sText, "(", " ")
            ' Brackets, hyphens, "×", "Ｘ", "ｘ", "X" and "x" all become spaces, so "100x50-6"
            ' splits into "100", "50" and "6". An X inside a word is blanked too.
            StReplace(sText, ")", " ")
            StReplace(sText, "（", " ")
            StReplace(sText, "）", " ")
            StReplace(sText, "-", " ")
            StReplace(sText, "－", " ")
            StReplace(sText, "×", " ")
            StReplace(sText, "Ｘ", " ")
            StReplace(sText, "ｘ", " ")
            StReplace(sText, "X", " ")
            StReplace(sText, "x", " ")
            ' Each "￡￡" kept from the start returns as "\\", two characters, since the length is
            ' kept.
            StReplace(sText, "￡￡", "\")
            ' sText変数に代入し１文字ずつ解析
            Iz = Len(sText)
            ' An empty cleaned text leaves nPart at the 0 set above.
            If Iz = 0 Then Exit Sub
            If Iz > nMax Then
                ReDim sCode(Iz)
            End If
            ClaS1(sCode, Iz, " ")
            For ix = 1 To Iz
                sCode(ix) = Mid(sText, ix, 1)
            Next ix


            If sCode(1) = " " Or sCode(1) = "　" Then
                nFlag = 1     ' 前回のコードはｽﾍﾟｰｽ状態
                nPart = 0
            Else
                nFlag = 0
                nPart = 1
                BitNow(1) = 1
            End If

            ' nFlag holds the state, 0 inside a word and 1 in spaces, and ix is the last position
            ' handled. Example "A BC": word 1 runs 1–1 and ends at the space at 2, and word 2 runs
            ' 3–4 to the end, giving "A" and "BC".
            ix = 1
            Do      ' フラグ値での分岐 nFlag   0:文字列　１：スペース
                If nFlag = 1 Then         '（スペースの時）
                    For Yx = ix + 1 To Iz
                        ' 次の文字が発見されるまでループ
                        If sCode(Yx) <> " " And sCode(Yx) <> "　" Then
                            ' 次の文字に到達
                            nPart = nPart + 1
                            ' Word counting stops after the tenth word, the upper bound of BitNow
                            ' and BitEnd; later words are dropped.
                            If nPart > 10 Then nPart = 10 : GoTo EXITBIT
                            ' A word that is only the last character starts and ends at Iz.
                            If Yx = Iz Then
                                ' sText の最後の文字だった時
                                BitNow(nPart) = Iz
                                BitEnd(nPart) = Iz
                                GoTo EXITBIT
                            End If
                            BitNow(nPart) = Yx
                            nFlag = 0       ' 次の文字の処理へ
                            ix = Yx
                            Continue Do     ' フラグ毎処理へ戻る
                        End If
                    Next Yx
                    ' sText処理済
                    Exit Do
                Else                    ' スペースの発見（文字列の時）
                    For Yx = ix + 1 To Iz
                        ' A space ends the word before the end of the text does, so a trailing
                        ' space is not part of the last word.
                        If sCode(Yx) = " " Or sCode(Yx) = "　" Then
                            ' スペース発見
                            BitEnd(nPart) = Yx - 1
                            nFlag = 1
                            ix = Yx
                            Continue Do
                        End If
                        If Yx = Iz Then
                            ' 文字列のまま終る時
                            BitEnd(nPart) = Iz
                            Exit For
                        End If
                    Next Yx
                End If
                ' Reached when a word runs to the end of the text, which ends the scan.
                Exit Do
            Loop
EXITBIT:
            ' Each word is cut from the cleaned sText by its start and end. Only sItem(1) to
            ' sItem(nPart) are written here.
            For ix = 1 To nPart
                sItem(ix) = Mid(sText, BitNow(ix), BitEnd(ix) - BitNow(ix) + 1)
            Next ix
            Exit Sub

        Catch ex As Exception
            ' Any exception is shown in a message box. sText, nPart and sItem stay as far as they
            ' got.
            MessageBox.Show("Sub GetMatで予期しないエラーが発生しました。" _
                            + "[" + ex.Message + "]")
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites each occurrence of sS1, left to right, with Len(sS1) copies of the first
    ''' character of sS2, so the length stays the same when sS2 is not empty. Example: "10%%d",
    ''' "%%d", "°": the match at 3 gives "10" &amp; "°°°" &amp; Right(sText, 5-3-3+1 = 0 characters)
    ''' = "10°°°".
    ''' </summary>
    Private Sub StReplace(ByRef sText As String, ByVal sS1 As String, ByVal sS2 As String)
        'sText(文字列)の中のsS1位置をsS2に置き換えます
        'sText:対象文字列
        'sS1  :置き換えられる文字列
        'sS2  :置き換える文字列
        Dim sOut As String
        Dim ix As Integer
        Dim Iz As Integer
        ' Iz is taken once. It stays right across matches only because each match is overwritten
        ' by a run of the same length.
        Iz = Len(sText)
        Dim jx As Integer
        Dim iLen As Integer
        iLen = Len(sS1)
        Dim iPos As Integer = 1
        Do
            ix = InStr(iPos, sText, sS1)
            If ix <> 0 Then
                sOut = Left(sText, ix - 1)
                For jx = 1 To iLen
                    sOut = sOut & Left(sS2, 1)
                Next
                sText = sOut & Right(sText, Iz - iLen - ix + 1)
                ' The search resumes after the written run, so a run that again contains sS1 is
                ' not matched a second time.
                iPos = ix + iLen
            End If
        Loop Until ix = 0
    End Sub

    ''' <summary>
    ''' Runs CleanCells, IniSet and ChekLicense in that order. A non-zero iLicense adds one to iErr
    ''' and stops before InMain. After InMain any iErr stops it. Otherwise AnsPath_Rev is called
    ''' once for each count from 1 to MaxDxfFile.
    ''' </summary>
    Private Sub ExecRev()
        CleanCells()
        IniSet()
        ChekLicense()
        If iLicense <> 0 Then
            iErr = iErr + 1
            Exit Sub
        End If
        InMain()
        If iErr <> 0 Then Exit Sub
        ' iRowRev is raised before each call, so the rows written are 11 to 10 + MaxDxfFile.
        iRowRev = 10
        For ix As Integer = 1 To MaxDxfFile
            iRowRev = iRowRev + 1
            ' ファイル名出力
            AnsPath_Rev(iRowRev)
        Next ix
    End Sub

End Class
