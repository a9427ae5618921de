''' <summary>The rules the DXF jobs rest on: InMain's checks, the version check, colours, material texts.</summary>
Public Class RuleTests

    Private Shared Function Drawing(ByVal dir As String, ByVal name As String, Optional ByVal version As String = "AC1021") As String
        Dim p As String = Path.Combine(dir, name)
        File.WriteAllText(p, Dxf({"0", "WALL"}, Pairs(0, "LINE", 5, "20", 8, "WALL", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0"), version))
        Return p
    End Function

    <Fact>
    Public Sub LayerSheetMistakesAreMarkedAndStopTheJob()
        Dim dir As String = NewFolder()
        Dim ws = Blank("画層変換")
        ws.Cells(5, 2).Value = "0" : ws.Cells(5, 3).Value = "X"
        ws.Cells(6, 2).Value = "A" : ws.Cells(6, 3).Value = "a"
        ws.Cells(7, 2).Value = "B" : ws.Cells(7, 3).Value = "C"
        ws.Cells(8, 2).Value = "b" : ws.Cells(8, 3).Value = "D"
        ws.Cells(9, 2).Value = "E"
        ws.Cells(16, 2).Value = Path.Combine(dir, "plan.txt")
        ws.Cells(17, 2).Value = Drawing(dir, "A.DXF")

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
        ws.Cells(6, 3).Value = "PL" : ws.Cells(6, 5).Value = "PL"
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
        ws.Cells(6, 3).Value = 255 : ws.Cells(6, 4).Value = 0 : ws.Cells(6, 5).Value = 0
        ws.Cells(7, 3).Value = 250 : ws.Cells(7, 4).Value = 0 : ws.Cells(7, 5).Value = 0
        ws.Cells(11, 2).Value = Drawing(dir, "A.DXF") : ws.Cells(11, 5).Value = Path.Combine(dir, "a.dxf")
        ws.Cells(12, 2).Value = Path.Combine(dir, "A.DXF")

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
        ws.Cells(5, 2).Value = "DEFPOINTS"
        ws.Cells(5, 6).Value = "high"
        ws.Cells(13, 3).Value = 300 : ws.Cells(13, 4).Value = 0 : ws.Cells(13, 5).Value = 0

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
        ws.Cells(16, 2).Value = Drawing(dir, "OLD.DXF", "AC1015")

        Assert.Empty(Run("画層変換"))

        Assert.Equal("このDXFのバージョンは処理できません。", ws.Cells(16, 4).Value)
        Assert.Null(ws.Cells(16, 5).Value)
        Assert.Equal(1, Errors)
        Assert.Equal({"OLD.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub ColourNumberIsTheNearestAndTheHigherOnATie()
        Invoke("IniSet")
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
        SetField("nKwd", 2)
        SetField("sKwd", {"", "PL", "H", "", "", "", "", "", "", ""})
        For Each c In {("PL-9×200×300", {"PL", "9", "200", "300"}),
                       ("{\fMS Gothic;H-300x150}", {"H", "300", "150"}),
                       ("2　PL(12)", {"2", "PL", "12"}),
                       ("%%c20 L=500", New String() {})}
            Dim items(10) As String
            Dim args As Object() = {c.Item1, 0, items}
            Invoke("GetMat", args)
            Assert.Equal(c.Item2, CType(args(2), String()).Skip(1).Take(CInt(args(1))))
        Next
    End Sub

End Class
