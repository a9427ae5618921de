''' <summary>The licence check stops the DXF jobs; a passing licence file is never made.</summary>
Public Class LicenceTests

    <Fact>
    Public Sub LayerJobStopsWithoutOrWithDamagedLicenceFile()
        Dim dir As String = NewFolder()
        Dim drawing As String = Path.Combine(dir, "A.DXF")
        ' The drawing holds only an end marker; its content does not matter, since neither click
        ' gets far enough to write an output drawing.
        File.WriteAllText(drawing, "  0" & vbCrLf & "EOF" & vbCrLf)
        Dim ws = Blank("画層変換")
        ws.Cells(5, 2).Value = "OLD"
        ws.Cells(5, 3).Value = "NEW"
        ws.Cells(16, 2).Value = drawing

        Dim missing = Answering(Sub() Click("画層変換"))
        Assert.Equal(2, missing.Count)
        Assert.StartsWith("IDXF_ORGB_ActiveFile.txtファイルが見つかりません。", missing(0))
        Assert.Equal("[画層変換]実行時にエラーが発生しました。", missing(1))
        Assert.True(CInt(Field(TheRibbon, "iErr")) > 0)

        ' Sixteen identical lines make a licence file that exists yet is refused as damaged, so
        ' the second click reaches the other licence message while still ending in the job's error
        ' box.
        File.WriteAllLines(Path.Combine(dir, "IDXF_ORGB_ActiveFile.txt"), Enumerable.Repeat("ABC", 16))
        Dim damaged = Answering(Sub() Click("画層変換"))
        Assert.Equal({"ファイル　IDXF_ORGB_ActiveFile.txt　の内容が破損してるのでライセンス認証できません。",
                      "[画層変換]実行時にエラーが発生しました。"}, damaged)
        Assert.True(CInt(Field(TheRibbon, "iErr")) > 0)

        ' Only the two files written here remain, and E16 stays empty.
        Assert.Equal({"A.DXF", "IDXF_ORGB_ActiveFile.txt"}, Files(dir))
        Assert.Null(ws.Cells(16, 5).Value)
    End Sub

End Class
