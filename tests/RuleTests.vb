''' <summary>The rules the DXF jobs rest on: InMain's checks, the version check, colours, material texts.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Writes a drawing with layers 0 and WALL and one LINE on WALL; the version goes into
    ''' $ACADVER, so a caller can pass an older code to reach the version check.
    ''' </summary>
    Private Shared Function Drawing(ByVal dir As String, ByVal name As String, Optional ByVal version As String = "AC1021") As String
        Dim p As String = Path.Combine(dir, name)
        File.WriteAllText(p, Dxf({"0", "WALL"}, Pairs(0, "LINE", 5, "20", 8, "WALL", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0"), version))
        Return p
    End Function

    <Fact>
    Public Sub LayerSheetMistakesAreMarkedAndStopTheJob()
        Dim dir As String = NewFolder()
        Dim ws = Blank("画層変換")
        ' Rows 5 to 9 each trip one rule: renaming layer 0, a target differing only in letter
        ' case, a source repeating B in another case, and a missing target; row 7 is the only
        ' valid pair, so D7 stays empty.
        ws.Cells(5, 2).Value = "0" : ws.Cells(5, 3).Value = "X"
        ws.Cells(6, 2).Value = "A" : ws.Cells(6, 3).Value = "a"
        ws.Cells(7, 2).Value = "B" : ws.Cells(7, 3).Value = "C"
        ws.Cells(8, 2).Value = "b" : ws.Cells(8, 3).Value = "D"
        ws.Cells(9, 2).Value = "E"
        ' A list entry that is not a DXF file is marked in D16 and its name turned dark red
        ' (192,0,0); the valid A.DXF on row 17 is still not copied.
        ws.Cells(16, 2).Value = Path.Combine(dir, "plan.txt")
        ws.Cells(17, 2).Value = Drawing(dir, "A.DXF")

        ' Run returns right after InMain when iErr is not zero, so no box is shown; the marks in
        ' rows 5, 6, 8, 9 and 16 give an error count of five.
        Assert.Empty(Run("画層変換"))

        Assert.Equal("NG 画層名 0 は指定できません。", ws.Cells(5, 4).Value)
        Assert.Equal("NG 変更前後の画層名は変えて下さい。", ws.Cells(6, 4).Value)
        Assert.Null(ws.Cells(7, 4).Value)
        Assert.Equal("NG この画層名は既に設定されています。", ws.Cells(8, 4).Value)
        Assert.Equal("NG 変換後の画層名を入力してください。", ws.Cells(9, 4).Value)
        Assert.Equal("NG DXFファイルを入力してください。", ws.Cells(16, 4).Value)
        Assert.Equal(RGB(192, 0, 0), ws.Cells(16, 2).Font.Color)
        Assert.Equal(5, Errors)
        Assert.Equal({"A.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub RepeatedKeywordAndBlackColourAreRefused()
        Dim dir As String = NewFolder()
        Dim ws = Blank("材料出力")
        ' The repeated keyword is marked in L6, the column just past the keyword range C6:K6.
        ws.Cells(6, 3).Value = "PL" : ws.Cells(6, 5).Value = "PL"
        ' 0,0,0 is black and is refused with a mark in F13, which alone keeps the drawing from
        ' being written.
        ws.Cells(13, 3).Value = 0 : ws.Cells(13, 4).Value = 0 : ws.Cells(13, 5).Value = 0
        ws.Cells(17, 2).Value = Drawing(dir, "A.DXF")

        Assert.Empty(Run("材料出力"))

        Assert.Equal("NG このキーワードは既に設定されています。", ws.Cells(6, 12).Value)
        Assert.Equal("NG 色は黒以外を指定して下さい。", ws.Cells(13, 6).Value)
        Assert.Equal({"A.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub RevisionPairsMustDifferAndColoursMustDiffer()
        Dim dir As String = NewFolder()
        Dim ws = Blank("修正箇所")
        ' The delete colour 255,0,0 and add colour 250,0,0 differ in RGB yet are refused as the
        ' same, so the comparison is not on the raw values; the mark goes on the second row, F7.
        ws.Cells(6, 3).Value = 255 : ws.Cells(6, 4).Value = 0 : ws.Cells(6, 5).Value = 0
        ws.Cells(7, 3).Value = 250 : ws.Cells(7, 4).Value = 0 : ws.Cells(7, 5).Value = 0
        ' Row 11's new and old names differ only in case and count as the same file; row 12 has a
        ' new name but no old one.
        ws.Cells(11, 2).Value = Drawing(dir, "A.DXF") : ws.Cells(11, 5).Value = Path.Combine(dir, "a.dxf")
        ws.Cells(12, 2).Value = Path.Combine(dir, "A.DXF")

        ' With no pair left valid, one box asks for a drawing and no output file appears.
        Dim boxes = Run("修正箇所")

        Assert.Equal("NG 削除図形色と追加図形色は変えて下さい。", ws.Cells(7, 6).Value)
        Assert.Equal("NG 比較するDXFファイル名が同じです。", ws.Cells(11, 4).Value)
        Assert.Equal("NG DXFファイル名は新旧とも指定して下さい。", ws.Cells(12, 4).Value)
        Assert.Equal({"DXFファイルを指定して下さい。"}, boxes)
        Assert.Equal({"A.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub DistanceSheetRefusesDefpointsAndATextHeightThatIsNoNumber()
        Dim dir As String = NewFolder()
        Dim ws = Blank("延長距離")
        ' DEFPOINTS is refused as a layer name, the text height in F5 is no number, and 300,0,0
        ' draws the same mark as black.
        ws.Cells(5, 2).Value = "DEFPOINTS"
        ws.Cells(5, 6).Value = "high"
        ws.Cells(13, 3).Value = 300 : ws.Cells(13, 4).Value = 0 : ws.Cells(13, 5).Value = 0

        ' No drawing is listed, yet the single box asks for a layer name, since the only layer
        ' given was refused.
        Dim boxes = Run("延長距離")

        Assert.Equal("NG 画層名DEFPOINTSは指定できません。", ws.Cells(5, 3).Value)
        Assert.Equal("NG 数値を入力して下さい。", ws.Cells(5, 7).Value)
        Assert.Equal("NG 色は黒以外を指定して下さい。", ws.Cells(13, 6).Value)
        Assert.Equal({"画層名を指定して下さい。"}, boxes)
    End Sub

    <Fact>
    Public Sub DistanceRerunClearsTheEarlierList()
        Dim dir As String = NewFolder()
        Dim ws = Blank("延長距離")
        ws.Cells(5, 2).Value = "WALL"
        ws.Cells(13, 3).Value = 0 : ws.Cells(13, 4).Value = 255 : ws.Cells(13, 5).Value = 0
        ' The first run fills the output list with a LINE on row 43; after B.DXF is taken off the
        ' list, the second run writes A's LINE on row 41 and leaves B43:E43 empty, so each run
        ' clears the list the previous one left.
        ws.Cells(17, 2).Value = Drawing(dir, "A.DXF")
        ws.Cells(18, 2).Value = Drawing(dir, "B.DXF")
        Assert.Empty(Run("延長距離"))
        Assert.Equal("LINE", ws.Cells(43, 4).Value)

        ws.Cells(18, 2).Value = ""
        Assert.Empty(Run("延長距離"))

        Assert.Equal("LINE", ws.Cells(41, 4).Value)
        Assert.Equal({Nothing, Nothing, Nothing, Nothing}, {2, 3, 4, 5}.Select(Function(c) ws.Cells(43, c).Value))
    End Sub

    <Fact>
    Public Sub DrawingsBeforeAutoCad2007AreNotProcessed()
        Dim dir As String = NewFolder()
        Dim ws = Blank("画層変換")
        ws.Cells(5, 2).Value = "WALL" : ws.Cells(5, 3).Value = "KABE"
        ' AC1015 is older than the AC1021 the other drawings carry; the drawing is refused with a
        ' message in D16, counted as one error, and nothing goes to E16 or the folder.
        ws.Cells(16, 2).Value = Drawing(dir, "OLD.DXF", "AC1015")

        Assert.Empty(Run("画層変換"))

        Assert.Equal("このDXFのバージョンは処理できません。", ws.Cells(16, 4).Value)
        Assert.Null(ws.Cells(16, 5).Value)
        Assert.Equal(1, Errors)
        Assert.Equal({"OLD.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub ColourNumberIsTheNearestAndTheHigherOnATie()
        ' SetDxfColor reads iRed, iGreen and iBlue and writes the colour number into its one
        ' argument, right-aligned in six characters; reflection copies that ByRef result back into
        ' args, which is why args is checked after the call.
        Invoke("IniSet")
        ' Each case pairs an RGB triple with the expected number, e.g. 255,0,0 gives "    10".
        For Each c In {({255, 0, 0}, "    10"), ({255, 255, 255}, "   255"), ({130, 126, 128}, "     8"), ({0, 0, 250}, "   170")}
            SetField("iRed", c.Item1(0)) : SetField("iGreen", c.Item1(1)) : SetField("iBlue", c.Item1(2))
            Dim args As Object() = {""}
            Invoke("SetDxfColor", args)
            Assert.Equal(c.Item2, args(0))
        Next
    End Sub

    <Fact>
    Public Sub MaterialTextIsSplitIntoItemsOnlyWhenAKeywordIsInIt()
        Invoke("IniSet")
        ' The keywords PL and H sit in slots 1 and 2 of sKwd with nKwd 2; slot 0 is left empty.
        SetField("nKwd", 2)
        SetField("sKwd", {"", "PL", "H", "", "", "", "", "", "", ""})
        ' The cases cover hyphen, ×, lower-case x, full-width space and bracket separators, MTEXT
        ' font codes in braces being dropped, stray closing brackets, a cap of ten items (the
        ' eleventh number is lost), and text with no keyword giving a count of zero.
        For Each c In {("PL-9×200×300", {"PL", "9", "200", "300"}),
                       ("{\fMS Gothic;H-300x150}", {"H", "300", "150"}),
                       ("2　PL(12)", {"2", "PL", "12"}),
                       ("PL-9×200))", {"PL", "9", "200"}),
                       ("PL 1 2 3 4 5 6 7 8 9 10 11", {"PL", "1", "2", "3", "4", "5", "6", "7", "8", "9"}),
                       ("%%c20 L=500", New String() {})}
            ' The item array starts full of old values so only the returned count decides what is
            ' compared; items begin at index 1, hence Skip(1).
            Dim items As String() = Enumerable.Repeat("old", 11).ToArray()
            Dim args As Object() = {c.Item1, 0, items}
            Assert.Empty(Answering(Sub() Invoke("GetMat", args)))
            Assert.Equal(c.Item2, CType(args(2), String()).Skip(1).Take(CInt(args(1))))
        Next
    End Sub

    <Fact>
    Public Sub LayerJobCopiesDrawingsWhoseEndMarkerIsPaddedOrMissing()
        Dim dir As String = NewFolder()
        Dim d = Dxf({"0", "WALL"}, Pairs(0, "LINE", 5, "20", 8, "WALL", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0"))
        ' A.DXF pads its end marker with spaces; B.DXF has no LAYER table and no end marker. Both
        ' are still copied with WALL renamed KABE, and each copy ends as its source did.
        File.WriteAllText(Path.Combine(dir, "A.DXF"), d.Replace(Pairs(0, "EOF"), Pairs(0, "EOF  ")))
        File.WriteAllText(Path.Combine(dir, "B.DXF"), Without(d, "TABLES").Replace(Pairs(0, "EOF"), ""))
        Dim ws = Blank("画層変換")
        ws.Cells(5, 2).Value = "WALL" : ws.Cells(5, 3).Value = "KABE"
        ws.Cells(16, 2).Value = Path.Combine(dir, "A.DXF")
        ws.Cells(17, 2).Value = Path.Combine(dir, "B.DXF")

        Assert.Empty(Run("画層変換"))

        Assert.Equal(0, Errors)
        Dim a = File.ReadAllText(Path.Combine(dir, "A_ALay.DXF"))
        Assert.Contains(Pairs(8, "KABE"), a)
        Assert.EndsWith(Pairs(0, "ENDSEC", 0, "EOF  "), a)
        Assert.EndsWith(Pairs(8, "KABE", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0", 0, "ENDSEC"), File.ReadAllText(Path.Combine(dir, "B_ALay.DXF")))
    End Sub

    <Fact>
    Public Sub MaterialJobReportsDrawingsItCannotReadAndKeepsLayerNamesInBounds()
        Dim dir As String = NewFolder()
        ' One TEXT holding the keyword PL, placed in drawings the job cannot read: A lacks TABLES,
        ' B lacks ENTITIES, C has its group codes stripped of padding, D is an older version
        ' without TABLES.
        Dim text = Pairs(0, "TEXT", 5, "20", 8, "NOTE", 10, "0.0", 20, "0.0", 30, "0.0", 40, "2.5", 1, "PL-9")
        Dim full = Dxf({"0", "NOTE"}, text)
        File.WriteAllText(Path.Combine(dir, "A.DXF"), Without(full, "TABLES"))
        File.WriteAllText(Path.Combine(dir, "B.DXF"), Without(full, "ENTITIES"))
        File.WriteAllText(Path.Combine(dir, "C.DXF"), String.Join(vbLf, full.Split(CChar(vbLf)).Select(Function(l, i) If(i Mod 2 = 0, l.Trim(), l))))
        File.WriteAllText(Path.Combine(dir, "D.DXF"), Without(Dxf({"0", "NOTE"}, text, "AC1018"), "TABLES"))
        ' E renames NOTE to 253 characters; in the output the name is cut to 251 and IDXF added,
        ' 255 in all, in both the LAYER table and the TEXT.
        File.WriteAllText(Path.Combine(dir, "E.DXF"), full.Replace("NOTE", New String("L"c, 253)).Replace(Pairs(0, "EOF"), Pairs(0, "EOF  ")))
        Dim ws = Blank("材料出力")
        ws.Cells(6, 3).Value = "PL"
        ws.Cells(13, 3).Value = 0 : ws.Cells(13, 4).Value = 0 : ws.Cells(13, 5).Value = 255
        For Each n In {"A", "B", "C", "D", "E"}
            ws.Cells(17 + Asc(n) - Asc("A"), 2).Value = Path.Combine(dir, n & ".DXF")
        Next

        Dim boxes = Run("材料出力")

        ' A to D each give one unexpected-error box and one error, while E on row 21 is still
        ' processed and its output path lands in E21.
        Assert.Equal(4, boxes.Count)
        Assert.All(boxes, Sub(b) Assert.StartsWith("[材料出力]処理で予期しないエラーが発生しました。", b))
        Assert.Equal(4, Errors)
        Assert.Equal(Path.Combine(dir, "E_AMat.DXF"), ws.Cells(21, 5).Value)
        Dim d = File.ReadAllText(Path.Combine(dir, "E_AMat.DXF"))
        Assert.Contains(Pairs(2, New String("L"c, 251) & "IDXF", 70, "0"), d)
        Assert.Contains(Pairs(0, "TEXT", 5, "20", 8, New String("L"c, 251) & "IDXF"), d)
    End Sub

    <Fact>
    Public Sub DistanceLabelsTakeEachDrawingsTextSizeAndClosePolylinesFlaggedClosed()
        Dim dir As String = NewFolder()
        ' A closed 4 by 3 LWPOLYLINE: flag 129 is 128 plus the closed bit 1, so the side from
        ' (0,3) back to (0,0) counts too, giving lengths 4, 3, 4, 3 in rows 41 to 44.
        Dim square = Pairs(0, "LWPOLYLINE", 5, "20", 8, "PIPE", 90, "4", 70, "129", 10, "0.0", 20, "0.0", 10, "4.0", 20, "0.0", 10, "4.0", 20, "3.0", 10, "0.0", 20, "3.0")
        File.WriteAllText(Path.Combine(dir, "A.DXF"), Dxf({"0", "PIPE"}, square, header:=Pairs(9, "$TEXTSIZE", 40, "3.5")))
        File.WriteAllText(Path.Combine(dir, "B.DXF"), Dxf({"0", "PIPE"}, Pairs(0, "LINE", 5, "20", 8, "PIPE", 10, "0.0", 20, "0.0", 30, "0.0", 11, "0.0", 21, "7.0", 31, "0.0"), header:=Pairs(9, "$TEXTSIZE", 40, "5.0")).Replace(Pairs(0, "EOF"), Pairs(0, "EOF  ")))
        Dim ws = Blank("延長距離")
        ws.Cells(5, 2).Value = "PIPE"
        ws.Cells(13, 3).Value = 0 : ws.Cells(13, 4).Value = 255 : ws.Cells(13, 5).Value = 0
        ws.Cells(17, 2).Value = Path.Combine(dir, "A.DXF")
        ws.Cells(18, 2).Value = Path.Combine(dir, "B.DXF")

        Assert.Empty(Run("延長距離"))

        Assert.Equal({4.0, 3, 4, 3}, Enumerable.Range(41, 4).Select(Function(r) CDbl(ws.Cells(r, 5).Value)))
        ' Each output's label height (group 40) comes from that drawing's own $TEXTSIZE, 3.5 for A
        ' and 5.0 for B, the latter written as 5.
        Assert.Contains(Pairs(40, "3.5", 1, "4"), File.ReadAllText(Path.Combine(dir, "A_ADis.DXF")))
        Assert.Contains(Pairs(40, "5", 1, "1"), File.ReadAllText(Path.Combine(dir, "B_ADis.DXF")))
    End Sub

    <Fact>
    Public Sub DimensionJobMakesOnlyDimensionBlocksByBlock()
        Dim dir As String = NewFolder()
        ' Each LINE carries its own linetype DASHED and colour 3, so a change to ByBlock shows.
        Dim line = Function(h As String) Pairs(0, "LINE", 5, h, 8, "0", 6, "DASHED", 62, "3", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0")
        ' A DIMENSION taking its geometry from block *D1; it appears in ENTITIES and also inside
        ' the ordinary block DOOR.
        Dim dimension = Pairs(0, "DIMENSION", 5, "43", 8, "0", 2, "*D1", 10, "0.0", 20, "0.0", 30, "0.0", 1, "<>", 70, "32")
        Dim ws = Blank("寸法上書")
        ws.Cells(8, 3).Value = 255 : ws.Cells(8, 4).Value = 255 : ws.Cells(8, 5).Value = 0
        For Each markers In {True, False}
            Dim name As String = Path.Combine(dir, If(markers, "A", "B") & ".DXF")
            File.WriteAllText(name, Dxf({"0"}, dimension.Replace("43", "50"), blocks:=Block("*D1", &H30, line("32"), markers) & Block("DOOR", &H40, line("42") & dimension, markers)).Replace(Pairs(0, "EOF"), Pairs(0, "EOF  ")))
            ws.Cells(If(markers, 12, 13), 2).Value = name
        Next

        Assert.Empty(Run("寸法上書"))

        For Each n In {"A", "B"}
            Dim a = File.ReadAllText(Path.Combine(dir, n & "_AInp.DXF"))
            ' Only the line in the dimension's block becomes linetype ByBlock and colour 0; the
            ' line in DOOR keeps DASHED and 3.
            Assert.Contains(Pairs(0, "LINE", 5, "32", 8, "0", 6, "ByBlock", 62, "     0"), a)
            Assert.Contains(Pairs(0, "LINE", 5, "42", 8, "0", 6, "DASHED", 62, "3"), a)
        Next
    End Sub

    <Fact>
    Public Sub RevisionJobPairsLayersAndBlocksByNameAndReportsDrawingsItCannotRead()
        Dim dir As String = NewFolder()
        Dim line = Pairs(0, "LINE", 5, "60", 8, "0", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0")
        Dim dimension = Pairs(0, "DIMENSION", 5, "52", 8, "0", 2, "*D2", 10, "0.0", 20, "0.0", 30, "0.0", 1, "<>", 70, "32")
        Dim ws = Blank("修正箇所")
        ws.Cells(6, 3).Value = 255 : ws.Cells(6, 4).Value = 0 : ws.Cells(6, 5).Value = 0
        ws.Cells(7, 3).Value = 0 : ws.Cells(7, 4).Value = 0 : ws.Cells(7, 5).Value = 255
        For Each markers In {True, False}
            ' Rows 11 and 12 pair a new drawing whose block NEWB holds a dimension with an old one
            ' holding OLDB, *Model_Space placed differently in each; row 11 uses markers, row 12
            ' none.
            Dim row As Integer = If(markers, 11, 12)
            ws.Cells(row, 2).Value = Path.Combine(dir, "NEW" & row & ".DXF")
            ws.Cells(row, 5).Value = Path.Combine(dir, "OLD" & row & ".DXF")
            File.WriteAllText(ws.Cells(row, 2).Value, Dxf({"0"}, line, blocks:=Block("*Model_Space", &H1A, "", markers) & Block("NEWB", &H50, dimension, markers)).Replace(Pairs(0, "EOF"), Pairs(0, "EOF  ")))
            File.WriteAllText(ws.Cells(row, 5).Value, Dxf({"0"}, line, blocks:=Block("OLDB", &H40, line.Replace("60", "42"), markers) & Block("*Model_Space", &H1A, "", markers)))
        Next
        ' Drawings without a LAYER table, a new one and an old one without ENTITIES, blocks differing.
        Dim changed = Dxf({"0"}, line, blocks:=Block("NEWB", &H50, "")), plain = Dxf({"0"}, line)
        ' Rows 13 to 15 are the three pairs the job cannot read, each giving one unexpected-error
        ' box.
        For Each c In {(13, Without(plain, "TABLES"), Without(plain, "TABLES")), (14, Without(changed, "ENTITIES"), plain), (15, changed, Without(plain, "ENTITIES"))}
            ws.Cells(c.Item1, 2).Value = Path.Combine(dir, "NEW" & c.Item1 & ".DXF")
            ws.Cells(c.Item1, 5).Value = Path.Combine(dir, "OLD" & c.Item1 & ".DXF")
            File.WriteAllText(ws.Cells(c.Item1, 2).Value, c.Item2)
            File.WriteAllText(ws.Cells(c.Item1, 5).Value, c.Item3)
        Next

        ' The same layers under other handles.
        File.WriteAllText(Path.Combine(dir, "NEW16.DXF"), Dxf({"0", "WALL"}, line))
        ' Dxf gives the second layer handle 16 + 1 = 17, written 11 in hex; OLD16 moves WALL to
        ' 31, so the layers can match only by name.
        File.WriteAllText(Path.Combine(dir, "OLD16.DXF"), Dxf({"0", "WALL"}, line).Replace(Pairs(5, "11", 2, "WALL"), Pairs(5, "31", 2, "WALL")))
        ws.Cells(16, 2).Value = Path.Combine(dir, "NEW16.DXF") : ws.Cells(16, 5).Value = Path.Combine(dir, "OLD16.DXF")

        Dim boxes = Run("修正箇所")

        Assert.Equal(3, boxes.Count)
        Assert.All(boxes, Sub(b) Assert.StartsWith("[修正箇所]処理で予期しないエラーが発生しました。", b))
        For Each row In {11, 12}
            Dim r = File.ReadAllText(Path.Combine(dir, "NEW" & row & "_ARev.DXF"))
            ' The new block's dimension lands on layer 0_ADD, the old-only block OLDB is carried
            ' into the result, and *Model_Space appears once, so blocks are matched by name.
            Assert.Contains(Pairs(0, "DIMENSION", 5, "52", 8, "0_ADD"), r)
            Assert.Contains(Pairs(2, "OLDB"), r)
            Assert.Equal(1, r.Split({Pairs(2, "*Model_Space")}, StringSplitOptions.None).Length - 1)
        Next
        Dim layers = File.ReadAllText(Path.Combine(dir, "NEW16_ARev.DXF"))
        Assert.Equal({1, 1, 1}, {"WALL", "WALL_DEL", "WALL_ADD"}.Select(Function(n) layers.Split({Pairs(2, n)}, StringSplitOptions.None).Length - 1))
    End Sub

End Class
