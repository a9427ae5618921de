''' <summary>
''' Runs each of the workbook's DXF jobs on drawings written into a new folder and checks the sheet
''' cells and output files that result. Each test writes drawings with Dxf, which takes the layer
''' names and the entities that Pairs builds from group-code and value pairs. It fills the job's
''' sheet from Blank with settings and a column of drawing paths, then calls Run with the sheet's
''' name. Every test expects Run to return no message boxes, a given count in Errors and each output
''' path written beside its input row. An output takes the input's name plus a suffix for the job
''' (_ALay, _AMat, _ARev, _ADis or _AInp), and Files shows that the folder holds nothing else.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub LayerJobRenamesLayersInEachDrawing()
        Dim dir As String = NewFolder()
        ' One line on layer WALL with handle 20, used in both drawings.
        Dim line = Pairs(0, "LINE", 5, "20", 8, "WALL", 10, "0.0", 20, "0.0", 30, "0.0", 11, "10.0", 21, "0.0", 31, "0.0")
        File.WriteAllText(Path.Combine(dir, "A.DXF"), Dxf({"0", "WALL"}, line))
        File.WriteAllText(Path.Combine(dir, "B.DXF"), Dxf({"0", "WALL", "DOOR"}, line & Pairs(0, "CIRCLE", 5, "21", 8, "DOOR", 10, "1.0", 20, "1.0", 30, "0.0", 40, "2.0")))
        Dim ws = Blank("画層変換")
        ' Each row gives an old layer name in column B and its new name in column C, starting at
        ' row 5.
        ws.Cells(5, 2).Value = "WALL" : ws.Cells(5, 3).Value = "KABE"
        ws.Cells(6, 2).Value = "DOOR" : ws.Cells(6, 3).Value = "TOBIRA"
        ' Drawing paths run down column B from row 16; C.DXF is never written, so row 17 must fail
        ' while rows 16 and 18 still run.
        ws.Cells(16, 2).Value = Path.Combine(dir, "A.DXF")
        ws.Cells(17, 2).Value = Path.Combine(dir, "C.DXF")
        ws.Cells(18, 2).Value = Path.Combine(dir, "B.DXF")

        Dim boxes = Run("画層変換")

        Assert.Empty(boxes)
        Assert.Equal(Path.Combine(dir, "A_ALay.DXF"), ws.Cells(16, 5).Value)
        ' A missing drawing puts its message in column D of its row and adds one to Errors, and
        ' the rows around it still get outputs in column E.
        Assert.Equal("DXFファイルが見つかりません。", ws.Cells(17, 4).Value)
        Assert.Equal(1, Errors)
        Assert.Equal(Path.Combine(dir, "B_ALay.DXF"), ws.Cells(18, 5).Value)
        Dim b = File.ReadAllText(Path.Combine(dir, "B_ALay.DXF"))
        ' Both the layer table entry (group 2) and the entity's layer (group 8) carry the new
        ' names.
        Assert.Contains(Pairs(2, "KABE"), b)
        Assert.Contains(Pairs(8, "TOBIRA"), b)
        ' No trace of the old name WALL may remain anywhere in the output.
        Assert.DoesNotContain("WALL", b)
    End Sub

    <Fact>
    Public Sub MaterialJobMovesKeywordTextsAndListsItems()
        Dim dir As String = NewFolder()
        ' Only the first text starts with a keyword (PL); the GENERAL text and the line must stay
        ' where they are.
        Dim texts = Pairs(0, "TEXT", 5, "20", 8, "NOTE", 62, "3", 10, "0.0", 20, "0.0", 30, "0.0", 40, "2.5", 1, "PL-9×200×300") &
                    Pairs(0, "TEXT", 5, "21", 8, "NOTE", 10, "0.0", 20, "5.0", 30, "0.0", 40, "2.5", 1, "GENERAL") &
                    Pairs(0, "LINE", 5, "22", 8, "NOTE", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0")
        File.WriteAllText(Path.Combine(dir, "A.DXF"), Dxf({"0", "NOTE"}, texts))
        File.WriteAllText(Path.Combine(dir, "B.DXF"), Dxf({"0", "NOTE"}, Pairs(0, "TEXT", 5, "20", 8, "NOTE", 10, "0.0", 20, "0.0", 30, "0.0", 40, "2.5", 1, "H-300×150")))
        Dim ws = Blank("材料出力")
        ' The keywords sit in row 6 from column C on: PL and H.
        ws.Cells(6, 3).Value = "PL" : ws.Cells(6, 4).Value = "H"
        ' Row 13 holds the new layer's colour as red, green and blue in columns C to E; for 0, 0,
        ' 255 the test expects 170 on the layer.
        ws.Cells(13, 3).Value = 0 : ws.Cells(13, 4).Value = 0 : ws.Cells(13, 5).Value = 255
        ws.Cells(17, 2).Value = Path.Combine(dir, "A.DXF")
        ws.Cells(18, 2).Value = Path.Combine(dir, "B.DXF")

        Dim boxes = Run("材料出力")

        Assert.Empty(boxes)
        Assert.Equal(0, Errors)
        Assert.Equal(Path.Combine(dir, "A_AMat.DXF"), ws.Cells(17, 5).Value)
        Dim a = File.ReadAllText(Path.Combine(dir, "A_AMat.DXF"))
        ' The new layer is the old name plus IDXF, with its colour right-aligned in six places, as
        ' DXF writes it.
        Assert.Contains(Pairs(2, "NOTEIDXF", 70, "0", 62, "   170"), a)
        ' The matching text moves to the new layer, and its own colour 3 becomes 256, which DXF
        ' reads as ByLayer.
        Assert.Contains(Pairs(0, "TEXT", 5, "20", 8, "NOTEIDXF", 62, "   256"), a)
        Assert.Contains(Pairs(0, "TEXT", 5, "21", 8, "NOTE"), a)
        Assert.Equal(Path.Combine(dir, "A.DXF"), ws.Cells(40, 2).Value)
        ' The list starts at row 40 with a drawing's path, then one row per item split at "-" and
        ' "×": PL-9×200×300 gives PL, 9, 200 and 300 in columns C to F, and B's H-300×150 follows
        ' at rows 42 and 43.
        Assert.Equal({"PL", "9", "200", "300"}, {3, 4, 5, 6}.Select(Function(c) CStr(ws.Cells(41, c).Value)))
        Assert.Equal(Path.Combine(dir, "B.DXF"), ws.Cells(42, 2).Value)
        Assert.Equal({"H", "300", "150"}, {3, 4, 5}.Select(Function(c) CStr(ws.Cells(43, c).Value)))
        Assert.Equal({"A.DXF", "A_AMat.DXF", "B.DXF", "B_AMat.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub RevisionJobMarksDeletedAndAddedEntities()
        Dim dir As String = NewFolder()
        Dim line1 = Pairs(0, "LINE", 5, "20", 8, "WALL", 10, "0.0", 20, "0.0", 30, "0.0", 11, "10.0", 21, "0.0", 31, "0.0")
        Dim line2 = Pairs(0, "LINE", 5, "21", 8, "WALL", 10, "0.0", 20, "5.0", 30, "0.0", 11, "10.0", 21, "5.0", 31, "0.0")
        Dim circle = Pairs(0, "CIRCLE", 5, "22", 8, "WALL", 10, "1.0", 20, "1.0", 30, "0.0", 40, "2.0")
        File.WriteAllText(Path.Combine(dir, "OLD.DXF"), Dxf({"0", "WALL"}, line1 & line2))
        File.WriteAllText(Path.Combine(dir, "NEW.DXF"), Dxf({"0", "WALL"}, line1 & circle))
        File.WriteAllText(Path.Combine(dir, "SAME.DXF"), Dxf({"0", "WALL"}, line1 & line2))
        Dim ws = Blank("修正箇所")
        ' Row 6 gives the colour for deleted entities (255, 0, 0, expected as 10) and row 7 the
        ' colour for added ones (0, 0, 255, expected as 170).
        ws.Cells(6, 3).Value = 255 : ws.Cells(6, 4).Value = 0 : ws.Cells(6, 5).Value = 0
        ws.Cells(7, 3).Value = 0 : ws.Cells(7, 4).Value = 0 : ws.Cells(7, 5).Value = 255
        ' Each row pairs a new drawing in column B with an old one in column E; SAME.DXF equals
        ' OLD.DXF, so its row reports no change and gets no output file.
        ws.Cells(11, 2).Value = Path.Combine(dir, "NEW.DXF") : ws.Cells(11, 5).Value = Path.Combine(dir, "OLD.DXF")
        ws.Cells(12, 2).Value = Path.Combine(dir, "SAME.DXF") : ws.Cells(12, 5).Value = Path.Combine(dir, "OLD.DXF")

        Dim boxes = Run("修正箇所")

        Assert.Empty(boxes)
        Assert.Equal(0, Errors)
        Assert.Equal("■　" & Path.Combine(dir, "NEW_ARev.DXF"), ws.Cells(11, 7).Value)
        Assert.Equal("□　修正なし", ws.Cells(12, 7).Value)
        Dim r = File.ReadAllText(Path.Combine(dir, "NEW_ARev.DXF"))
        Assert.Contains(Pairs(2, "WALL_DEL", 70, "0", 62, "    10"), r)
        Assert.Contains(Pairs(2, "WALL_ADD", 70, "0", 62, "   170"), r)
        ' An entity found in both drawings stays on its own layer.
        Assert.Contains(Pairs(0, "LINE", 5, "20", 8, "WALL", 10, "0.0", 20, "0.0"), r)
        ' The circle exists only in the new drawing, so it moves to WALL_ADD.
        Assert.Contains(Pairs(0, "CIRCLE", 5, "22", 8, "WALL_ADD"), r)
        ' The line that exists only in the old drawing is copied in on WALL_DEL under a new
        ' hexadecimal handle, 105, and $HANDSEED then holds 106, one past the last handle given.
        Assert.Contains(Pairs(0, "LINE", 5, "105", 8, "WALL_DEL", 10, "0.0", 20, "5.0"), r)
        Assert.Contains(Pairs(9, "$HANDSEED", 5, "106"), r)
        Assert.Equal({"NEW.DXF", "NEW_ARev.DXF", "OLD.DXF", "SAME.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub DistanceJobNumbersAndMeasuresSegments()
        Dim dir As String = NewFolder()
        ' Four measured segments: the 3-4 line is 5 long, the radius-2 arc from 0 to 90 degrees is
        ' a quarter of 4π, so π, and the three-point polyline gives two segments of 6 and 8; the
        ' line on OTHER is not on the chosen layer and is skipped.
        Dim ents = Pairs(0, "LINE", 5, "20", 8, "PIPE", 10, "0.0", 20, "0.0", 30, "0.0", 11, "3.0", 21, "4.0", 31, "0.0") &
                   Pairs(0, "ARC", 5, "21", 8, "PIPE", 10, "0.0", 20, "0.0", 30, "0.0", 40, "2.0", 50, "0.0", 51, "90.0") &
                   Pairs(0, "LWPOLYLINE", 5, "22", 8, "PIPE", 90, "3", 70, "0", 10, "0.0", 20, "0.0", 10, "6.0", 20, "0.0", 10, "6.0", 20, "8.0") &
                   Pairs(0, "LINE", 5, "23", 8, "OTHER", 10, "0.0", 20, "0.0", 30, "0.0", 11, "1.0", 21, "0.0", 31, "0.0")
        File.WriteAllText(Path.Combine(dir, "A.DXF"), Dxf({"0", "PIPE", "OTHER"}, ents))
        File.WriteAllText(Path.Combine(dir, "B.DXF"), Dxf({"0", "PIPE"}, Pairs(0, "LINE", 5, "20", 8, "PIPE", 10, "0.0", 20, "0.0", 30, "0.0", 11, "0.0", 21, "7.0", 31, "0.0")))
        Dim ws = Blank("延長距離")
        ws.Cells(5, 2).Value = "PIPE"
        ' Column F of the layer's row gives the height of the number texts, 2.5 here.
        ws.Cells(5, 6).Value = 2.5
        ws.Cells(13, 3).Value = 0 : ws.Cells(13, 4).Value = 255 : ws.Cells(13, 5).Value = 0
        ws.Cells(17, 2).Value = Path.Combine(dir, "A.DXF")
        ws.Cells(18, 2).Value = Path.Combine(dir, "B.DXF")

        Dim boxes = Run("延長距離")

        Assert.Empty(boxes)
        Assert.Equal(0, Errors)
        Assert.Equal(Path.Combine(dir, "A_ADis.DXF"), ws.Cells(17, 5).Value)
        Assert.Equal(Path.Combine(dir, "B_ADis.DXF"), ws.Cells(18, 5).Value)
        Dim a = File.ReadAllText(Path.Combine(dir, "A_ADis.DXF"))
        Assert.Contains(Pairs(9, "$HANDSEED", 5, "109"), a)
        For n As Integer = 1 To 4
            ' Numbers 1 to 4 become TEXT entities on PIPEIDXF with handles 105 to 108 (&H104 + n),
            ' which leaves $HANDSEED at 109.
            Assert.Contains(Pairs(0, "TEXT", 5, (&H104 + n).ToString("X"), 100, "AcDbEntity", 8, "PIPEIDXF"), a)
            Assert.Contains(Pairs(40, "2.5", 1, CStr(n)), a)
        Next
        Assert.Contains(Pairs(0, "LINE", 5, "23", 8, "OTHER"), a)
        Assert.Equal(Path.Combine(dir, "A.DXF"), ws.Cells(40, 2).Value)
        ' Rows 41 to 44 list A's segments by number, type and length; only the first three types
        ' are checked, since segments 3 and 4 come from the same polyline.
        Assert.Equal({"1", "2", "3", "4"}, Enumerable.Range(41, 4).Select(Function(r) CStr(ws.Cells(r, 3).Value)))
        Assert.Equal({"LINE", "ARC", "LWPOLYLINE"}, Enumerable.Range(41, 3).Select(Function(r) CStr(ws.Cells(r, 4).Value)))
        Dim lengths = {5.0, Math.PI, 6.0, 8.0}
        For i As Integer = 0 To 3
            Assert.Equal(lengths(i), CDbl(ws.Cells(41 + i, 5).Value), 9)
        Next
        Assert.Equal(Path.Combine(dir, "B.DXF"), ws.Cells(45, 2).Value)
        ' B's single line, 7 long, follows in row 46, after its path in row 45.
        Assert.Equal(7.0, CDbl(ws.Cells(46, 5).Value))
        Assert.Equal({"A.DXF", "A_ADis.DXF", "B.DXF", "B_ADis.DXF"}, Files(dir))
    End Sub

    <Fact>
    Public Sub DimensionJobMovesOverwrittenDimensions()
        Dim dir As String = NewFolder()
        ' Only *D1 has its measured text replaced, by 1500; "<>" and an empty text both keep the
        ' measured value, so *D2 and *D3 keep their layer.
        Dim ents = Pairs(0, "DIMENSION", 5, "20", 8, "DIM", 2, "*D1", 10, "0.0", 20, "0.0", 30, "0.0", 1, "1500", 70, "32") &
                   Pairs(0, "DIMENSION", 5, "21", 8, "DIM", 2, "*D2", 10, "0.0", 20, "0.0", 30, "0.0", 1, "<>", 70, "32") &
                   Pairs(0, "DIMENSION", 5, "22", 8, "DIM", 62, "1", 2, "*D3", 10, "0.0", 20, "0.0", 30, "0.0", 1, "", 70, "32")
        File.WriteAllText(Path.Combine(dir, "A.DXF"), Dxf({"0", "DIM"}, ents))
        File.WriteAllText(Path.Combine(dir, "B.DXF"), Dxf({"0", "DIM"}, Pairs(0, "DIMENSION", 5, "20", 8, "DIM", 2, "*D1", 1, "ABC", 70, "32")))
        Dim ws = Blank("寸法上書")
        ' Row 8 gives the colour of the new layer: 255, 255, 0, expected as 50.
        ws.Cells(8, 3).Value = 255 : ws.Cells(8, 4).Value = 255 : ws.Cells(8, 5).Value = 0
        ws.Cells(12, 2).Value = Path.Combine(dir, "A.DXF")
        ws.Cells(13, 2).Value = Path.Combine(dir, "B.DXF")

        Dim boxes = Run("寸法上書")

        Assert.Empty(boxes)
        Assert.Equal(0, Errors)
        Assert.Equal(Path.Combine(dir, "A_AInp.DXF"), ws.Cells(12, 5).Value)
        Dim a = File.ReadAllText(Path.Combine(dir, "A_AInp.DXF"))
        Assert.Contains(Pairs(2, "DIMIDXF", 70, "0", 62, "    50"), a)
        ' A replaced dimension moves to DIMIDXF and takes colour 256 (ByLayer).
        Assert.Contains(Pairs(0, "DIMENSION", 5, "20", 8, "DIMIDXF", 62, "   256", 2, "*D1"), a)
        Assert.Contains(Pairs(0, "DIMENSION", 5, "21", 8, "DIM", 2, "*D2"), a)
        Assert.Contains(Pairs(0, "DIMENSION", 5, "22", 8, "DIM", 62, "     7", 2, "*D3"), a)
        ' B's output is matched with carriage returns removed, so the check holds whatever line
        ' ends that file is written with.
        Dim b = File.ReadAllText(Path.Combine(dir, "B_AInp.DXF")).Replace(vbCr, "")
        Assert.Contains(Pairs(0, "DIMENSION", 5, "20", 8, "DIMIDXF", 62, "   256", 2, "*D1"), b)
        Assert.Equal({"A.DXF", "A_AInp.DXF", "B.DXF", "B_AInp.DXF"}, Files(dir))
    End Sub

End Class
