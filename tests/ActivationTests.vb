Imports System.Reflection

''' <summary>Actの実行 and the activation sheet's own controls. The file written is never decoded.</summary>
Public Class ActivationTests
    ''' <summary>
    ''' The cells the activation fills in; at the start every one of them must be empty.
    ''' </summary>
    Private Shared ReadOnly Cells As String() = {"J1", "J3", "J4", "J6", "J7", "L6", "L7"}

    ''' <summary>
    ''' Finds the one Sheet11 host item of the opened document, so each use sees the state that
    ''' earlier steps left.
    ''' </summary>
    Private Shared ReadOnly Property Page As Sheet11
        Get
            Return Opened.Items.OfType(Of Sheet11)().Single()
        End Get
    End Property

    ''' <summary>
    ''' The sheet's controls are non-public instance properties of Sheet11, so they are read by
    ''' reflection, and a wrong name gives a null reference here rather than a clear failure.
    ''' </summary>
    Private Shared Function Ctl(ByVal name As String) As Control
        Return CType(GetType(Sheet11).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Page), Control)
    End Function

    ''' <summary>Whether the sheet shows the control (the tests have no window to put it in).</summary>
    Private Shared Function Shown(ByVal name As String) As Boolean
        ' Reads the stored flag instead of Visible, because the Visible getter also reports False
        ' while the control has no shown parent.
        Return CBool(Field(Ctl(name), "is_visible"))
    End Function

    Private Shared Sub Enter(ByVal box As String, ByVal text As String)
        Ctl(box).Text = text
        ' Sets the text first, then raises the protected OnKeyPress with the Enter character (13),
        ' which the sheet's code takes as the end of the input.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(box), {New KeyPressEventArgs(ChrW(13))})
    End Sub

    Private Shared Sub Press(ByVal button As String)
        ' Calls the protected OnClick, which raises Click just as a mouse click would.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ctl(button), {EventArgs.Empty})
    End Sub

    Private Shared Sub ShowsTheStart()
        Assert.True(Shown("ActTextBox1"))
        ' At the start only the first box is shown: both later boxes, both buttons, the licence
        ' label and the picture are hidden.
        Assert.Equal({False, False, False, False, False, False}, {"ActTextBox2", "ActTextBox3", "ActButton1", "ActButton2", "ActLabel5", "PictureBox2"}.Select(AddressOf Shown))
        Assert.All(Cells, Sub(c) Assert.Null(Page.Range(c).Value))
    End Sub

    <Fact>
    Public Sub ActivationWritesTheFileAndSaysWhereToSendIt()
        Dim dir As String = NewFolder()
        Click("Actの実行")
        Assert.Equal("アクティベーション", Opened.Application.ActiveSheet.Name)
        ShowsTheStart()

        ' Answering "No" to the one message about the new address leads to the box for the old
        ' address; in PasswordOfNineCharactersIsRefused, "Yes" skips it and goes straight to the
        ' password.
        Dim first = Answering(Sub() Enter("ActTextBox1", "new@example.com"), "No")
        Assert.Single(first)
        Assert.Contains("new@example.com", first(0))
        Assert.True(Shown("ActTextBox2"))
        Assert.False(Shown("ActTextBox3"))
        Enter("ActTextBox2", "old@example.com")
        Assert.True(Shown("ActTextBox3"))
        Assert.Empty(Answering(Sub() Enter("ActTextBox3", "pass1234")))
        ' After an accepted password, the licence text and both buttons appear.
        Assert.Equal({True, True, True, True}, {"ActLabel5", "ActButton1", "ActButton2", "ActLabel4"}.Select(AddressOf Shown))
        Assert.Equal("（ここにソフトウェアの使用許諾契約書の条文が入ります。）", Ctl("ActLabel5").Text)

        Press("ActButton1")

        Dim lines = File.ReadAllLines(Path.Combine(dir, "AppB_ActiveFile.txt"))
        Assert.Equal({"new@example.com", "old@example.com"}, lines.Take(2))
        ' After the two addresses come 14 lines of 60 characters each; their content is never
        ' checked.
        Assert.Equal(14, lines.Length - 2)
        Assert.All(lines.Skip(2), Sub(l) Assert.Equal(60, l.Length))
        ' L6 shows where the file was written and L7 where it is to be sent.
        Assert.Equal(dir & "\AppB_ActiveFile.txt", Page.Range("L6").Value)
        Assert.Equal("activation@vendor.example", Page.Range("L7").Value)
        Assert.All({"J1", "J3", "J4", "J6", "J7"}, Sub(c) Assert.NotNull(Page.Range(c).Value))
        Assert.True(Shown("PictureBox2"))
        Assert.False(File.Exists(Path.Combine(dir, "IDXF_ORGB_ActiveFile.txt")))
        ' Cancelling at the end brings the sheet back as at the start, as
        ' CancelAfterActivationBringsTheSheetBackAsAtStart shows.
        Answering(Sub() Press("ActButton2"))
    End Sub

    <Fact>
    Public Sub CancelAfterActivationBringsTheSheetBackAsAtStart()
        NewFolder()
        Answering(Sub() Enter("ActTextBox1", "user@example.com"), "Yes")
        Enter("ActTextBox3", "pass")
        Press("ActButton1")
        Assert.NotNull(Page.Range("J4").Value)

        Assert.Equal({"アクティベーションを中止し画面を初期化します。"}, Answering(Sub() Press("ActButton2")))

        ShowsTheStart()
    End Sub

    <Fact>
    Public Sub PasswordOfNineCharactersIsRefused()
        NewFolder()
        Assert.Single(Answering(Sub() Enter("ActTextBox1", "user@example.com"), "Yes"))
        Assert.True(Shown("ActTextBox3"))
        Assert.False(Shown("ActTextBox2"))

        ' Eight characters is the limit, so this nine-character password gets the refusal message.
        Assert.Equal({"パスワードは8文字以下で設定して下さい。"}, Answering(Sub() Enter("ActTextBox3", "123456789")))

        ' A refused password leaves the licence text and both buttons hidden.
        Assert.Equal({False, False, False}, {"ActLabel5", "ActButton1", "ActButton2"}.Select(AddressOf Shown))
        Answering(Sub() Press("ActButton2"))
        ShowsTheStart()
    End Sub

End Class
