Imports Microsoft.Office.Tools.Excel

''' <summary>The reset, file and colour buttons, answering their real dialogs.</summary>
Public Class SheetToolTests
    ''' <summary>
    ''' Box shown when a button is pressed on a sheet it does not serve; the leading and trailing
    ''' spaces are part of the expected text.
    ''' </summary>
    Private Const SelectSheet As String = " [画層変換]、[材料出力]、[修正箇所]、[延長距離]または[寸法上書]シートを選択して下さい。 "

    Private Shared Sub Show(ByVal sheet As Integer)
        CType(Opened.Items(sheet), WorksheetBase).Select()
    End Sub

    ''' <summary>Empty drawings made in dir: their paths, as one answer to the file dialog.</summary>
    Private Shared Function Drawings(ByVal dir As String, ParamArray names As String()) As Object
        ' Each name becomes an empty file, and the array of full paths is passed as one answer, as
        ' a multi-select file dialog returns them.
        Return names.Select(Function(n)
                                File.WriteAllText(Path.Combine(dir, n), "")
                                Return Path.Combine(dir, n)
                            End Function).ToArray()
    End Function

    <Fact>
    Public Sub ResetCopiesTheTemplateOverTheWorkingSheet()
        Dim dir As String = NewFolder()
        Dim ws = Sheet("画層変換")
        Dim template = Sheet("画層変換（原本）")
        ' Values, a font colour, a column width, a row height and the picture's position all
        ' change, so each must come back from the template sheet.
        ws.Cells(2, 2).Value = "changed"
        ws.Cells(5, 2).Value = "WALL"
        ws.Cells(15, 4).Font.Color = RGB(192, 0, 0)
        ws.Range("B1").ColumnWidth = 5
        ws.Range("A20").RowHeight = 40
        ws.Shapes.Single().Left = 500
        Show(1)

        Assert.Empty(Answering(Sub() Click("シートのリセット")))

        For r As Integer = 1 To 40
            For c As Integer = 1 To 12
                Assert.Equal(template.Cells(r, c).Value, ws.Cells(r, c).Value)
                Assert.Equal(template.Cells(r, c).Font.Color, ws.Cells(r, c).Font.Color)
            Next
        Next
        Dim pictures = ws.Shapes.ToList()
        Assert.Equal(template.Shapes.Select(Function(s) (s.Left, s.Top)), pictures.Select(Function(s) (s.Left, s.Top)))
        ' The pictures must sit where the template's do and keep names starting with Pi.
        Assert.All(pictures, Sub(s) Assert.StartsWith("Pi", s.Name))
        Assert.Equal({2.0, 20, 20, 8.38, 20, 20, 8.38}, {"A1", "B1", "C1", "D1", "E1", "F1", "G1"}.Select(Function(a) ws.Range(a).ColumnWidth))
        Assert.Equal({13.5, 60, 13.5, 35, 35, 13.5}, {"A1", "A2", "A3", "A4", "A15", "A20"}.Select(Function(a) ws.Range(a).RowHeight))

        ' After the reset the file button still writes to B16, the first list row.
        Answering(Sub() Click("処理図面名"), Drawings(dir, "A.DXF"))
        Assert.Equal(Path.Combine(dir, "A.DXF"), ws.Cells(16, 2).Value)
    End Sub

    <Fact>
    Public Sub ResetLeavesOnlyTheTemplatesPictures()
        Dim ws = Sheet("延長距離")
        Dim template = Sheet("延長距離（原本）")
        ' After moving the one picture, reset must leave exactly the template's pictures.
        ws.Shapes.Single().Top = 800
        Show(4)

        Assert.Empty(Answering(Sub() Click("シートのリセット")))

        Assert.Equal(template.Shapes.Select(Function(s) (s.Left, s.Top)), ws.Shapes.Select(Function(s) (s.Left, s.Top)))
    End Sub

    <Fact>
    Public Sub ResetOnAnotherSheetChangesNothing()
        Dim template = Sheet("画層変換（原本）")
        template.Cells(3, 2).Value = "note"
        ' Sheet 6 serves no job, so reset shows the select box and the template keeps its note,
        ' cleared afterwards so the template is left as found.
        Show(6)

        Assert.Equal({SelectSheet}, Answering(Sub() Click("シートのリセット")))

        Assert.Equal("note", template.Cells(3, 2).Value)
        template.Cells(3, 2).Value = ""
    End Sub

    <Fact>
    Public Sub ChosenDrawingsGoBelowThoseListed()
        Dim dir As String = NewFolder()
        Dim ws = Blank("材料出力")
        ' The ribbon counts listed drawings, set to 0 to match the blanked sheet; a second choice
        ' goes below the first, giving rows 17 to 19.
        SetField("nFileMat", 0)
        Show(2)

        Assert.Empty(Answering(Sub() Click("処理図面名"), Drawings(dir, "A.DXF", "B.DXF")))
        Assert.Empty(Answering(Sub() Click("処理図面名"), Drawings(dir, "C.DXF")))

        Assert.Equal({"A.DXF", "B.DXF", "C.DXF", Nothing}, Enumerable.Range(17, 4).Select(Function(r) If(ws.Cells(r, 2).Value Is Nothing, Nothing, Path.GetFileName(CStr(ws.Cells(r, 2).Value)))))
    End Sub

    <Fact>
    Public Sub MoreThanTwentyDrawingsAreRefused()
        Dim dir As String = NewFolder()
        Dim ws = Blank("延長距離")
        ' With 19 counted, two more make 21, over 20, so the whole choice is refused and no cell
        ' is filled.
        SetField("nFileDis", 19)
        Show(4)

        Assert.Equal({"ファイル数は、 20以下しか選択できません。"}, Answering(Sub() Click("処理図面名"), Drawings(dir, "A.DXF", "B.DXF")))

        Assert.All(Enumerable.Range(17, 20), Sub(r) Assert.Null(ws.Cells(r, 2).Value))
    End Sub

    <Fact>
    Public Sub OldDrawingsGoIntoColumnEOfTheRevisionSheetOnly()
        Dim dir As String = NewFolder()
        Dim ws = Blank("修正箇所")
        ' Old drawings fill column E from row 11; the button works only on the revision sheet.
        SetField("nFileRevOld", 0)
        Show(3)

        Assert.Empty(Answering(Sub() Click("旧版図面名"), Drawings(dir, "OLD1.DXF", "OLD2.DXF")))
        Assert.Equal({Path.Combine(dir, "OLD1.DXF"), Path.Combine(dir, "OLD2.DXF")}, {11, 12}.Select(Function(r) ws.Cells(r, 5).Value))
        Assert.Null(ws.Cells(11, 2).Value)

        Show(1)
        Assert.Equal({" [修正箇所]シートを選択して下さい。 "}, Answering(Sub() Click("旧版図面名")))
    End Sub

    <Fact>
    Public Sub ChosenColoursGoIntoTheRowsTheButtonsName()
        Dim ws = Blank("修正箇所")
        Show(3)
        ' The delete colour goes to row 6 and the add colour to row 7, red, green, blue in columns
        ' C to E; the processed colour goes to row 8 of the dimension sheet.
        Answering(Sub() Click("削除図形色"), Color.FromArgb(200, 10, 20))
        Answering(Sub() Click("追加図形色"), Color.FromArgb(5, 6, 250))
        Assert.Equal({200.0, 10, 20, 5, 6, 250}, {6, 7}.SelectMany(Function(r) {3, 4, 5}.Select(Function(c) CDbl(ws.Cells(r, c).Value))))

        Dim inp = Blank("寸法上書")
        Show(5)
        Answering(Sub() Click("処理済図形色"), Color.FromArgb(1, 2, 3))
        Assert.Equal({1.0, 2, 3}, {3, 4, 5}.Select(Function(c) CDbl(inp.Cells(8, c).Value)))

        Show(3)
        Assert.Equal({" [材料出力]、[延長距離]または[寸法上書]シートを選択して下さい。 "}, Answering(Sub() Click("処理済図形色")))
    End Sub

    <Fact>
    Public Sub BlackIsRefused()
        Dim ws = Blank("材料出力")
        Show(2)

        ' Black is refused with a box, and the colour cells stay empty.
        Assert.Equal({"黒以外の色を選択してください。"}, Answering(Sub() Click("処理済図形色"), Color.Black))

        Assert.All({3, 4, 5}, Sub(c) Assert.Null(ws.Cells(13, c).Value))
    End Sub

End Class
