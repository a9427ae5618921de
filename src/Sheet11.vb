Option Explicit On
Imports Microsoft.Office.Interop

Partial Public Class Sheet11
    ''' <summary>
    ''' Fixed by SetSheet11 to a constant; its length and text are encoded into the third line of
    ''' the activation file.
    ''' </summary>
    Dim ApName As String
    ''' <summary>
    ''' Set from ActTextBox1 when Enter is pressed, and written unencoded as the first line of the
    ''' file. SetSheet11 does not clear it, so it keeps its value until Enter is pressed in that box
    ''' again.
    ''' </summary>
    Dim MalAd As String
    ''' <summary>
    ''' Set only on the "No" path through ActTextBox2. If the user answered "Yes" it is still
    ''' Nothing, and WriteLine then writes an empty second line, so the file keeps the same line
    ''' count either way.
    ''' </summary>
    Dim MalAdOld As String
    ''' <summary>
    ''' Set on Enter in ActTextBox3. The buttons that write the file appear only when its length is
    ''' 0 to 8 characters.
    ''' </summary>
    Dim PassWord As String

    ''' <summary>
    ''' Ten substitution rows, indexed by a digit 0 to 9 that is written in plain text beside the
    ''' fields it encodes. Each row maps positions 1 to 47 of the shared 47-character alphabet to
    ''' two-character codes. Column 0 is never filled or read.
    ''' </summary>
    Dim Mark(9, 47) As String
    ''' <summary>
    ''' Index 0 is unused. Init fills 1 to 47 with the same alphabet that FMont and FRivi scan, so
    ''' NumaAlphb(i) is always the i-th character of that string.
    ''' </summary>
    Dim NumaAlphb(47) As String
    ' Number of Errors
    Dim iErr As Integer

    ''' <summary>
    ''' Every time the sheet starts, the wizard is reset to its first step and the lookup tables are
    ''' rebuilt.
    ''' </summary>
    Private Sub Sheet11_Startup() Handles Me.Startup
        SetSheet11()
    End Sub
    Private Sub Sheet11_Shutdown() Handles Me.Shutdown

    End Sub

    ''' <summary>
    ''' Returns the sheet to the first wizard step. It rebuilds the tables, empties all three boxes
    ''' and shows only the address box and its label. It also blanks the result cells that
    ''' ActButton1 fills. The stored address and password fields are left as they are.
    ''' </summary>
    Private Sub SetSheet11()

        ' Init must run before any FMont or CreateRam call, because both read Mark and NumaAlphb,
        ' which stay unset until Init fills them.
        Call Init()

        ApName = "iDXF_ORGB"
        ActTextBox1.Text = ""
        ActTextBox2.Text = ""
        ActTextBox3.Text = ""

        ActTextBox1.Visible = True
        ActTextBox1.Focus()
        ActTextBox2.Visible = False
        ActTextBox3.Visible = False
        ActButton1.Visible = False
        ActButton2.Visible = False
        ActLabel1.Visible = True
        ActLabel2.Visible = False
        ActLabel3.Visible = False
        ActLabel4.Visible = False
        ActLabel5.Visible = False
        PictureBox2.Visible = False

        ' These seven cells are exactly the ones ActButton1 writes its result text, file path and
        ' destination into. Blanking them hides any earlier run's output.
        Me.Range("J1").Value = ""
        Me.Range("J3").Value = ""
        Me.Range("J4").Value = ""
        Me.Range("J6").Value = ""
        Me.Range("J7").Value = ""
        Me.Range("L6").Value = ""
        Me.Range("L7").Value = ""
    End Sub

    Private Sub ActTextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActTextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Enter confirms the address. The Yes/No answer decides the route: Yes goes straight to the
    ''' password box, and No first asks for the previous address in ActTextBox2. Setting Handled
    ''' stops the box from processing the carriage return itself.
    ''' </summary>
    Private Sub ActTextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ActTextBox1.KeyPress
        Dim YN As Windows.Forms.DialogResult
        If e.KeyChar = vbCr Then
            e.Handled = True
            MalAd = ActTextBox1.Text
            YN = MessageBox.Show("このメールアドレスがお客様の顧客IDになります。" & vbCrLf & vbCrLf & _
            MalAd & vbCrLf & vbCrLf & _
            "初回のアクティベーションですか。" & vbCrLf & "またはメールアドレスは前回と同じですか？", _
              "メールアドレスの確認", MessageBoxButtons.YesNo)

            If YN = Windows.Forms.DialogResult.Yes Then
                ActLabel3.Visible = True
                ActTextBox3.Visible = True
                ActTextBox3.Focus()
                Call ActTextBox3_TextChanged(sender, e)

            ElseIf YN = Windows.Forms.DialogResult.No Then
                ActLabel2.Visible = True
                ActTextBox2.Visible = True
                ActTextBox2.Focus()
                Call ActTextBox2_TextChanged(sender, e)

            Else
                'Do Nothing
            End If
        End If

    End Sub


    Private Sub ActTextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActTextBox2.TextChanged

    End Sub


    ''' <summary>
    ''' Enter stores the previous address as typed, with no check; an empty box is stored as an
    ''' empty string. It then reveals the password step, the same state the Yes path reaches.
    ''' </summary>
    Private Sub ActTextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ActTextBox2.KeyPress
        If e.KeyChar = vbCr Then
            e.Handled = True
            MalAdOld = ActTextBox2.Text
            ActLabel3.Visible = True
            ActTextBox3.Visible = True
            ActTextBox3.Focus()
        End If
    End Sub

    Private Sub ActTextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActTextBox3.TextChanged

    End Sub

    ''' <summary>
    ''' Focus is reclaimed on every keystroke, not just on Enter. The password is stored before its
    ''' length is checked, so a rejected entry still sits in PassWord until the next Enter.
    ''' </summary>
    Private Sub ActTextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ActTextBox3.KeyPress
        ActTextBox3.Focus()

        If e.KeyChar = vbCr Then
            PassWord = ActTextBox3.Text 'パスワードは暗号化出来るから保存しておく
            e.Handled = True

            ' The limit is inclusive and counts characters. An empty password (length 0) also
            ' passes and shows the buttons.
            If Len(PassWord) <= 8 Then
                ActLabel5.Visible = True
                ActButton1.Visible = True
                ActButton2.Visible = True
                ActLabel4.Visible = True
            Else
                MessageBox.Show("パスワードは8文字以下で設定して下さい。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Cancelling reuses SetSheet11, so besides resetting the controls it also rebuilds the tables
    ''' and sets iErr back to zero.
    ''' </summary>
    Private Sub ActButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActButton2.Click
        MessageBox.Show("アクティベーションを中止し画面を初期化します。")
        Call SetSheet11()
    End Sub

    ''' <summary>
    ''' Writes the activation file. After the two address lines, every line is exactly 60
    ''' characters. Random filler from CreateRam is mixed with fields encoded by FMont, which
    ''' doubles a field's length. Each variable field is preceded by its length as two digits and
    ''' followed by filler sized to reach 60. A random digit written unencoded picks the Mark row
    ''' for the fields after it, and is regenerated twice, so each field uses the digit written most
    ''' recently before it.
    ''' </summary>
    Private Sub ActButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActButton1.Click

        Dim M2, SetAp, SetPass, SetName, M1, SetMonth, SetDate As String
        Dim SetRnd As Integer
        Dim ComName, ComUser, D As String

        Dim SheetNew As Excel.Worksheet

        Dim Temp As String
        Dim J As Integer

        M1 = ""
        SetAp = ""
        SetName = ""

        '「現在の月」　の取得
        SetMonth = Format(Now, "yyyMMdd")
        ' ユーザー名　の取得
        ComUser = System.Windows.Forms.SystemInformation.UserName
        ' コンピュータ名　の取得
        ComName = System.Windows.Forms.SystemInformation.ComputerName

        ' The path comes from the process's current directory, not the workbook's folder.
        ' FileMode.Create replaces any file already there with that name.
        Dim Mycmd As String = System.IO.Directory.GetCurrentDirectory()
        Mycmd &= "\" & "AppB_ActiveFile.txt"

        'テキストファイルを作成
        Dim myStreamWriter As New System.IO.StreamWriter( _
        New System.IO.FileStream(Mycmd, System.IO.FileMode.Create))


        '最初の行にメールアドレスを書く
        myStreamWriter.WriteLine(MalAd)
        ' Written even when empty, so the encoded record lines always start at the third line of
        ' the file.
        myStreamWriter.WriteLine(MalAdOld)

        '---------------------------------------
        ' 「C」を作成　Temp　と　C　は前後入れ替え
        '---------------------------------------
        Call CreateRam(2, Temp, 0)
        ' Two filler characters from the full alphabet, so the first row digit sits at the third
        ' column of this line.
        myStreamWriter.Write(Temp)

        '「ラッキーナンバ:SetRnd」の作成
        Randomize()
        ' Rnd returns a value in [0,1), so Int(10 * Rnd()) is 0 to 9, exactly the range of Mark's
        ' first index. Trim removes the leading space Str adds to non-negative numbers, leaving
        ' one character.
        SetRnd = Int(10 * Rnd())
        Temp = Trim(Str(SetRnd))
        myStreamWriter.Write(Temp)

        '---------------------------------------
        ' Register Application Name
        ' 「アプリケーション名称」の登録
        '---------------------------------------
        J = Len(ApName)
        ' The length is normalised to two digits. Under 10 it gets a leading zero (9 becomes
        ' "09"), and over 25 it is capped at 25. This way the count always encodes to four
        ' characters, and J keeps the capped value for the padding sum.
        If J < 10 Then
            SetAp = "0" & Trim(Str(J))
        ElseIf J > 25 Then
            J = 25
            SetAp = Trim(Str(J))
        Else
            SetAp = Trim(Str(J))
        End If
        ' アプリケーション名桁数
        Call FMont(SetAp, M2, SetRnd)
        ' The two-digit count encodes to four characters, placed right after the row digit.
        myStreamWriter.Write(M2)

        ' アプリケーション名
        SetAp = ApName
        ' Truncation is tied to J being 25, which after the cap covers every name of 25 characters
        ' or more.
        If J = 25 Then
            SetAp = Microsoft.VisualBasic.Left(ApName, 25)
        End If
        ' FMont takes its input ByRef and leaves it narrowed and uppercased. That does not matter
        ' here because SetAp is reassigned before its next use.
        Call FMont(SetAp, M2, SetRnd)
        myStreamWriter.Write(M2)

        '---------------------------------------
        ' Random Value (Addad ...)
        '---------------------------------------
        J = 53 - J * 2
        Call CreateRam(J, Temp, 1)
        ' With iL = 1, the odd positions of this filler are limited to "0" or "1".
        myStreamWriter.WriteLine(Temp)

        '---------------------------------------
        ' Register Password
        ' パスワードの長さの適正化（８文字以内）と登録
        '---------------------------------------
        Call CreateRam(4, Temp, 0)
        ' The password line starts with four filler characters, so its encoded count fills columns
        ' 5 to 8.
        myStreamWriter.Write(Temp)

        ' When the password passed the KeyPress check it has 0 to 8 characters, so the
        ' zero-padding branch produces "00" to "08".
        J = Len(PassWord)
        If J < 10 Then
            SetPass = "0" & Trim(Str(J))
        ElseIf J > 25 Then
            J = 25
            SetPass = Trim(Str(J))
        Else
            SetPass = Trim(Str(J))
        End If
        'パスワード桁数
        Call FMont(SetPass, M2, SetRnd)
        myStreamWriter.Write(M2)

        SetPass = PassWord
        If J = 25 Then
            SetPass = Microsoft.VisualBasic.Left(SetPass, 25)
        End If
        'パスワード
        Call FMont(SetPass, M2, SetRnd)
        myStreamWriter.Write(M2)

        '---------------------------------------
        ' Random Value (Addad ...)
        '---------------------------------------
        J = 52 - J * 2
        ' This line already holds 4 filler + 4 count characters, hence 52 rather than 53. An
        ' eight-character password gives 8 + 16 + 36 = 60.
        Call CreateRam(J, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        ' Random Value (Addad ...)
        Call CreateRam(60, Temp, 0)
        ' A whole line of filler from the full alphabet keeps the file's width and line count
        ' fixed.
        myStreamWriter.WriteLine(Temp)

        ' Random Value
        ' ランダム数のゾーン（Tempを作る）
        Call CreateRam(8, Temp, 1)
        ' Together with the digit and the 51 filler characters that follow, this makes a
        ' 60-character line.
        myStreamWriter.Write(Temp)

        Randomize()
        ' A new row digit is written at the ninth column of the sixth file line. The date, user
        ' name and computer name fields below are all encoded with this digit's row, not with the
        ' first one.
        SetRnd = Int(10 * Rnd())
        Temp = Trim(Str(SetRnd))
        myStreamWriter.Write(Temp)

        Call CreateRam(51, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        ' Random Value
        'ランダム数のゾーン（Tempを作る）
        Call CreateRam(8, Temp, 0)
        ' This line carries no field: 8 + 52 filler characters = 60.
        myStreamWriter.Write(Temp)

        Call CreateRam(52, Temp, 1)
        myStreamWriter.WriteLine(Temp)


        ' Another field-free line: 8 + 12 + 40 filler characters = 60.
        Call CreateRam(8, Temp, 1)
        myStreamWriter.Write(Temp)

        ' Random Value (Addad ...)
        Call CreateRam(12, Temp, 0)
        myStreamWriter.Write(Temp)

        'ランダムねゴミ
        Call CreateRam(40, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        'Date 項目
        '日付を書く
        Call CreateRam(2, Temp, 1)
        ' Layout of the date line: 2 filler, 8 encoded, 10 filler, 8 encoded, then 32 filler, for
        ' 60 in total.
        myStreamWriter.Write(Temp)

        ' The first four characters of the stamp are the year when the year has four digits.
        SetDate = Microsoft.VisualBasic.Left(SetMonth, 4)
        ' 今月
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        ' Random Value
        ' ゴミ
        Call CreateRam(10, Temp, 0)
        myStreamWriter.Write(Temp)

        ' The last four characters of the stamp are the month and day as two digits each.
        SetDate = Microsoft.VisualBasic.Right(SetMonth, 4)
        ' 今日
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        ' Random Data (Addad ...) Writer
        Call CreateRam(32, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        'ユーザーID.桁数
        J = Len(ComUser)
        ' The Windows user name is sized the same way as the other fields: zero-padded under 10,
        ' capped at 25. SetDate is reused here to hold the count.
        If J < 10 Then
            SetDate = "0" & Trim(Str(J))
        ElseIf J > 25 Then
            J = 25
            SetDate = Trim(Str(J))
        Else
            SetDate = Trim(Str(J))
        End If
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        'ユーザーID
        SetDate = ComUser
        If J = 25 Then
            SetDate = Microsoft.VisualBasic.Left(ComUser, 25)
        End If
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        ' This line has only the four-character count before the name, hence 56. A seven-character
        ' name gives 4 + 14 + 42 = 60.
        J = 56 - J * 2
        'ゴミ
        Call CreateRam(J, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        ' The computer name repeats the user-name layout on its own 60-character line.
        J = Len(ComName)
        If J < 10 Then
            SetDate = "0" & Trim(Str(J))
        ElseIf J > 25 Then
            J = 25
            SetDate = Trim(Str(J))
        Else
            SetDate = Trim(Str(J))
        End If
        'コンピューター名.桁数
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        SetDate = ComName
        If J = 25 Then
            SetDate = Microsoft.VisualBasic.Left(ComName, 25)
        End If
        'コンピュータ名
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        J = 56 - J * 2
        'ゴミ
        Call CreateRam(J, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        '-------------------------------------------------
        ' Random Value (Addad ...) Writer
        ' ゴミを出力する（ゴミので確認項目を入れる）
        '-------------------------------------------------
        Call CreateRam(8, Temp, 1)
        myStreamWriter.Write(Temp)

        ' A third row digit is written at the ninth column of the twelfth file line. The fixed
        ' values below are encoded with it.
        Randomize()
        SetRnd = Int(10 * Rnd())
        Temp = Trim(Str(SetRnd))
        myStreamWriter.Write(Temp)

        Call CreateRam(51, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        '-------------------------------------------------
        ' Check Value (Addad ...) Writer
        ' パスワード（確認用）の作成と書き込み
        '-------------------------------------------------
        'パスワードの確認用に作成
        M1 = "12345678"

        'Encode
        Call FMont(M1, M2, SetRnd)
        ' The fixed eight-character constant encodes to 16 characters, and 44 filler characters
        ' complete the 60.
        myStreamWriter.Write(M2)

        ' Random Value (Addad ...)
        ' ゴミを出力
        Call CreateRam(44, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        ' Random Value (Addad ...)
        ' ゴミを出力
        Call CreateRam(60, Temp, 0)
        myStreamWriter.WriteLine(Temp)

        'パスワード認証用（作成）
        D = "98765432"

        'Write Code
        Call CreateRam(6, Temp, 1)
        ' Layout of this line: 6 filler, 8 for the first half of D, 10 filler, 8 for the second
        ' half, then 28 filler, for 60 in total.
        myStreamWriter.Write(Temp)

        'Encode
        SetDate = Microsoft.VisualBasic.Left(D, 4)
        ' Each half is four characters, so each encodes to eight.
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        'Write Code
        Call CreateRam(10, Temp, 0)
        myStreamWriter.Write(Temp)

        'Encode
        SetDate = Microsoft.VisualBasic.Right(D, 4)
        Call FMont(SetDate, M2, SetRnd)
        myStreamWriter.Write(M2)

        ' Random Value (Addad ...)
        Call CreateRam(28, Temp, 1)
        myStreamWriter.WriteLine(Temp)

        'パスワード認証用　ゴミ
        Call CreateRam(60, Temp, 1)
        ' The final full line of filler closes the file. The writer is closed next, which flushes
        ' its buffer before the path is shown to the user.
        myStreamWriter.WriteLine(Temp)

        'ファイルを閉じる
        myStreamWriter.Close()

        Globals.Sheet11.Select()
        SheetNew = Globals.ThisWorkbook.Application.ActiveSheet

        '書いたテキストファイルを指し示す
        Mycmd = System.IO.Directory.GetCurrentDirectory()
        ' The path is rebuilt the same way as when the file was created, so the cell shows the
        ' path of the file just written.
        Mycmd += "\" + "AppB_ActiveFile.txt"

        ' The text is written unconditionally once the file is closed. L6 receives the full file
        ' path and L7 the destination address, so both can be copied from the sheet.
        Me.Range("J1").Value = "アクティベーションは終了しましたが、メール送信できませんでした。"
        PictureBox2.Visible = True
        Me.Range("J3").Value = "お手数をお掛けしますが、生成された下記のファイルをメールに添付してサンプルソフト社へ送信願います。"
        Me.Range("J4").Value = "（ファイルとメールアドレスは下記のとおりです。コピー＆ペーストを利用すると便利です。）"
        Me.Range("J6").Value = "送信ファイル"
        Me.Range("J7").Value = "送信先"
        Me.Range("L6").Value = Mycmd
        Me.Range("L7").Value = "activation@vendor.example"

    End Sub

    ''' <summary>
    ''' Normalises the input with StringConvertNU, which narrows full-width characters and
    ''' uppercases them. Each character is then found in the 47-character alphabet and replaced by
    ''' Mark(No, position), so the output is twice as long as the input. For example, "09" finds
    ''' positions 1 and 10 and yields Mark(No, 1) &amp; Mark(No, 10). No must be 0 to 9, or Mark's
    ''' index goes out of range.
    ''' </summary>
    Private Sub FMont(ByRef MIn As String, ByRef MOut As String, No As Integer)
        ' Message Encoding
        ' メッセージ暗号化 自動切り替え表示機能

        Dim I As Integer
        Dim J As Integer
        Dim M1 As String

        ' From Number to Alphabet
        ' マークに入れ替える。

        Call StringConvertNU(MIn, MOut)
        ' Because MIn is ByRef, the caller's variable is replaced by the normalised text.
        MIn = MOut
        MOut = ""
        For I = 1 To Len(MIn)
            M1 = Mid(MIn, I, 1)
            J = 0
            ' The alphabet has no repeated characters, so stopping at the first match gives each
            ' character a single position.
            For X2 As Integer = 1 To 47
                If M1 = Mid("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?", X2, 1) Then
                    J = X2
                    Exit For
                End If
            Next
            ' Any character outside the alphabet, such as a space or "+", falls back to position
            ' 47, which is the position of "?", so both encode the same way.
            If J = 0 Then J = 47 'ERROR
            MOut &= Mark(No, J)
        Next
    End Sub

    ''' <summary>
    ''' Reverses FMont. The input is normalised, then read two characters at a time, and each pair
    ''' is looked up in row No. The scan does not stop at a match, so a pair that appears twice in
    ''' the row resolves to the later position. An unmatched pair adds "?" and increments iErr. With
    ''' an odd-length input, the last Mid returns one character, which can never match.
    ''' </summary>
    Private Sub FRivi(ByRef MIn As String, ByRef MOut As String, No As Integer)
        ' Message Decoding
        ' メッセージ復号化 自動切り替え表示機能

        Dim I As Integer
        Dim J As Integer
        Dim M1 As String

        ' From Alphabet to Number
        ' マークから数に変換

        Call StringConvertNU(MIn, MOut)
        MIn = MOut
        MOut = ""
        ' Step 2 follows from FMont emitting two characters for each input character.
        For I = 1 To Len(MIn) Step 2
            M1 = Mid(MIn, I, 2)
            J = 0
            For X1 As Integer = 1 To 47
                ' Row No is the same table FMont used for that digit, so decoding only returns the
                ' original text when the same digit is passed.
                If M1 = Mark(No, X1) Then
                    J = X1
                End If
            Next

            If J = 0 Then
                iErr += 1
                MOut &= "?"
            Else
                MOut &= Mid("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?", J, 1)
            End If

        Next
    End Sub

    ''' <summary>
    ''' StrConv Narrow turns full-width letters and digits into half-width ones. Uppercase then lets
    ''' lowercase address and name letters match the alphabet. StrIn is ByRef, so the caller's text
    ''' is left narrowed, but not uppercased.
    ''' </summary>
    Private Sub StringConvertNU(ByRef StrIn As String, ByRef StrOut As String)
        '-----------------------------------------------
        ' 変換機能（全てのファイルに必要　システム共通）
        '-----------------------------------------------
        StrIn = StrConv(StrIn, VbStrConv.Narrow)
        StrOut = StrConv(StrIn, VbStrConv.Uppercase)
    End Sub

    ''' <summary>
    ''' Builds NoRnd characters from NumaAlphb. A count of zero or less leaves an empty string,
    ''' because the loop body never runs. With iL nonzero, the 1st, 3rd, 5th and later odd positions
    ''' are drawn only from indexes 1 and 2 ("0" or "1"). Even positions, and every position when iL
    ''' is 0, draw from all 47 characters.
    ''' </summary>
    Private Sub CreateRam(ByVal NoRnd As Integer, ByRef StrRnd As String, ByVal iL As Integer)
        ' The random value is made.
        ' An appointment section is a half angle English alphabet or an angle Arabic numerals.
        '-------------- Strings --------------
        ' StrRnd     : 作られたRndの文字列
        ' NumaAlphb  : {"0"～"9", "A"～"Z"}
        '-------------- Integers -------------
        ' NoRnd		 : 要求文字数
        ' iL         : Zone on/off
        ' I, J       :
        '---------------------------------------

        Dim I As Integer
        Dim J As Integer

        StrRnd = ""
        For I = 1 To NoRnd
            Randomize()
            If 0 <> iL And I Mod 2 = 1 Then
                ' 2 * Rnd() + 1 lies in [1, 3), so Int gives 1 or 2. 47 * Rnd() + 1 lies in [1,
                ' 48), giving 1 to 47, exactly the filled range of NumaAlphb.
                J = Int((2 * Rnd()) + 1)
            Else
                J = Int((47 * Rnd()) + 1)
            End If
            StrRnd &= NumaAlphb(J)
        Next

    End Sub


    ''' <summary>
    ''' Resets iErr and fills both lookup tables. It runs through SetSheet11, so this happens at
    ''' startup and again after every cancel.
    ''' </summary>
    Private Sub Init()
        ' iErr ; used as an error count
        ' NumaAlphb(47)：{"0" - "9", "A" - "Z"} 

        Dim i As Integer

        iErr = 0
        ' This string must stay identical to the one in FMont and FRivi, because position i here
        ' must mean the same character there.
        For i = 1 To 47
            NumaAlphb(i) = Mid("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?", i, 1)
        Next

        '================ 新規 ===================
        ' Set the number sign alphabet mark
        ' マルチ文字切り替え数
        ' 切り替えテーブルは UniPtR.MST 
        '-----------------------------------------
        ' 00 
        Mark(0, 1) = "0B"
        ' Each row's codes are copied verbatim into the file by FMont. FRivi can only map a code
        ' back to its position if the row is the same when the file is read.
        Mark(0, 2) = "0V"
        Mark(0, 3) = "1G"
        Mark(0, 4) = "1I"
        Mark(0, 5) = "1K"
        Mark(0, 6) = "2R"
        Mark(0, 7) = "0P"
        Mark(0, 8) = "0F"
        Mark(0, 9) = "06"
        Mark(0, 10) = "23"
        Mark(0, 11) = "0D"
        Mark(0, 12) = "0I"
        Mark(0, 13) = "21"
        Mark(0, 14) = "1H"
        Mark(0, 15) = "0N"
        Mark(0, 16) = "0U"
        Mark(0, 17) = "1O"
        Mark(0, 18) = "28"
        Mark(0, 19) = "2L"
        Mark(0, 20) = "1D"
        Mark(0, 21) = "1V"
        Mark(0, 22) = "2E"
        Mark(0, 23) = "2N"
        Mark(0, 24) = "0Y"
        Mark(0, 25) = "11"
        Mark(0, 26) = "12"
        Mark(0, 27) = "1N"
        Mark(0, 28) = "1W"
        Mark(0, 29) = "2F"
        Mark(0, 30) = "2J"
        Mark(0, 31) = "1P"
        Mark(0, 32) = "00"
        Mark(0, 33) = "02"
        Mark(0, 34) = "04"
        Mark(0, 35) = "0Q"
        Mark(0, 36) = "1A"
        Mark(0, 37) = "1T"
        Mark(0, 38) = "08"
        Mark(0, 39) = "0R"
        Mark(0, 40) = "0G"
        Mark(0, 41) = "1M"
        Mark(0, 42) = "26"
        Mark(0, 43) = "20"
        Mark(0, 44) = "1E"
        Mark(0, 45) = "0K"
        Mark(0, 46) = "15"
        Mark(0, 47) = "0M"
        ' 01
        Mark(1, 1) = "0V"
        Mark(1, 2) = "20"
        Mark(1, 3) = "05"
        Mark(1, 4) = "1Y"
        Mark(1, 5) = "2R"
        Mark(1, 6) = "27"
        Mark(1, 7) = "13"
        Mark(1, 8) = "0Z"
        Mark(1, 9) = "09"
        Mark(1, 10) = "26"
        Mark(1, 11) = "0H"
        Mark(1, 12) = "0S"
        Mark(1, 13) = "1I"
        Mark(1, 14) = "2A"
        Mark(1, 15) = "24"
        Mark(1, 16) = "0B"
        Mark(1, 17) = "1H"
        Mark(1, 18) = "1B"
        Mark(1, 19) = "14"
        Mark(1, 20) = "2B"
        Mark(1, 21) = "1M"
        Mark(1, 22) = "22"
        Mark(1, 23) = "06"
        Mark(1, 24) = "0N"
        Mark(1, 25) = "1F"
        Mark(1, 26) = "11"
        Mark(1, 27) = "2Q"
        Mark(1, 28) = "0C"
        Mark(1, 29) = "2N"
        Mark(1, 30) = "2L"
        Mark(1, 31) = "2J"
        Mark(1, 32) = "18"
        Mark(1, 33) = "2E"
        Mark(1, 34) = "17"
        Mark(1, 35) = "0F"
        Mark(1, 36) = "1D"
        Mark(1, 37) = "1T"
        Mark(1, 38) = "16"
        Mark(1, 39) = "02"
        Mark(1, 40) = "01"
        Mark(1, 41) = "03"
        Mark(1, 42) = "07"
        Mark(1, 43) = "19"
        Mark(1, 44) = "1K"
        Mark(1, 45) = "25"
        Mark(1, 46) = "1P"
        Mark(1, 47) = "2O"
        ' 02
        Mark(2, 1) = "0V"
        Mark(2, 2) = "0J"
        Mark(2, 3) = "1G"
        Mark(2, 4) = "28"
        Mark(2, 5) = "04"
        Mark(2, 6) = "05"
        Mark(2, 7) = "0P"
        Mark(2, 8) = "1K"
        Mark(2, 9) = "2H"
        Mark(2, 10) = "1V"
        Mark(2, 11) = "1O"
        Mark(2, 12) = "0Z"
        Mark(2, 13) = "0I"
        Mark(2, 14) = "01"
        Mark(2, 15) = "26"
        Mark(2, 16) = "0Y"
        Mark(2, 17) = "20"
        Mark(2, 18) = "23"
        Mark(2, 19) = "0K"
        Mark(2, 20) = "09"
        Mark(2, 21) = "2F"
        Mark(2, 22) = "2C"
        Mark(2, 23) = "0R"
        Mark(2, 24) = "1P"
        Mark(2, 25) = "0G"
        Mark(2, 26) = "1H"
        Mark(2, 27) = "0B"
        Mark(2, 28) = "0M"
        Mark(2, 29) = "0Q"
        Mark(2, 30) = "2O"
        Mark(2, 31) = "1B"
        Mark(2, 32) = "2J"
        Mark(2, 33) = "2B"
        Mark(2, 34) = "1I"
        Mark(2, 35) = "0D"
        Mark(2, 36) = "15"
        Mark(2, 37) = "1D"
        Mark(2, 38) = "11"
        Mark(2, 39) = "27"
        Mark(2, 40) = "24"
        Mark(2, 41) = "22"
        Mark(2, 42) = "06"
        Mark(2, 43) = "0U"
        Mark(2, 44) = "14"
        Mark(2, 45) = "1E"
        Mark(2, 46) = "1F"
        Mark(2, 47) = "17"
        ' 03
        Mark(3, 1) = "0X"
        Mark(3, 2) = "0S"
        Mark(3, 3) = "17"
        Mark(3, 4) = "1R"
        Mark(3, 5) = "02"
        Mark(3, 6) = "14"
        Mark(3, 7) = "07"
        Mark(3, 8) = "19"
        Mark(3, 9) = "29"
        Mark(3, 10) = "1X"
        Mark(3, 11) = "1Y"
        Mark(3, 12) = "05"
        Mark(3, 13) = "1D"
        Mark(3, 14) = "1G"
        Mark(3, 15) = "1V"
        Mark(3, 16) = "0P"
        Mark(3, 17) = "2M"
        Mark(3, 18) = "1S"
        Mark(3, 19) = "00"
        Mark(3, 20) = "12"
        Mark(3, 21) = "2G"
        Mark(3, 22) = "23"
        Mark(3, 23) = "10"
        Mark(3, 24) = "2H"
        Mark(3, 25) = "0J"
        Mark(3, 26) = "1H"
        Mark(3, 27) = "0B"
        Mark(3, 28) = "0M"
        Mark(3, 29) = "0Q"
        Mark(3, 30) = "2O"
        Mark(3, 31) = "1B"
        Mark(3, 32) = "2J"
        Mark(3, 33) = "2B"
        Mark(3, 34) = "1P"
        Mark(3, 35) = "0D"
        Mark(3, 36) = "15"
        Mark(3, 37) = "1J"
        Mark(3, 38) = "0K"
        Mark(3, 39) = "0L"
        Mark(3, 40) = "0R"
        Mark(3, 41) = "25"
        Mark(3, 42) = "26"
        Mark(3, 43) = "2C"
        Mark(3, 44) = "2D"
        Mark(3, 45) = "1Q"
        Mark(3, 46) = "0O"
        Mark(3, 47) = "21"
        ' 04
        Mark(4, 1) = "0L"
        Mark(4, 2) = "0S"
        Mark(4, 3) = "17"
        Mark(4, 4) = "1R"
        Mark(4, 5) = "02"
        Mark(4, 6) = "14"
        Mark(4, 7) = "07"
        Mark(4, 8) = "19"
        Mark(4, 9) = "29"
        Mark(4, 10) = "1X"
        Mark(4, 11) = "1Y"
        Mark(4, 12) = "0E"
        Mark(4, 13) = "1D"
        Mark(4, 14) = "1G"
        Mark(4, 15) = "1W"
        Mark(4, 16) = "0P"
        Mark(4, 17) = "2M"
        Mark(4, 18) = "1S"
        Mark(4, 19) = "00"
        Mark(4, 20) = "12"
        Mark(4, 21) = "2G"
        Mark(4, 22) = "23"
        Mark(4, 23) = "10"
        Mark(4, 24) = "2H"
        Mark(4, 25) = "0J"
        Mark(4, 26) = "1H"
        Mark(4, 27) = "0B"
        Mark(4, 28) = "0M"
        Mark(4, 29) = "0Q"
        Mark(4, 30) = "2O"
        Mark(4, 31) = "1B"
        Mark(4, 32) = "2J"
        Mark(4, 33) = "2B"
        Mark(4, 34) = "05"
        Mark(4, 35) = "0D"
        Mark(4, 36) = "15"
        Mark(4, 37) = "2I"
        Mark(4, 38) = "1V"
        Mark(4, 39) = "2Q"
        Mark(4, 40) = "2E"
        Mark(4, 41) = "1K"
        Mark(4, 42) = "1J"
        Mark(4, 43) = "1I"
        Mark(4, 44) = "1E"
        Mark(4, 45) = "1Q"
        Mark(4, 46) = "1C"
        Mark(4, 47) = "04"
        ' 05
        Mark(5, 1) = "0L"
        Mark(5, 2) = "0S"
        Mark(5, 3) = "1J"
        Mark(5, 4) = "1R"
        Mark(5, 5) = "03"
        Mark(5, 6) = "14"
        Mark(5, 7) = "07"
        Mark(5, 8) = "2A"
        Mark(5, 9) = "29"
        Mark(5, 10) = "1X"
        Mark(5, 11) = "1Y"
        Mark(5, 12) = "0E"
        Mark(5, 13) = "1D"
        Mark(5, 14) = "1G"
        Mark(5, 15) = "1W"
        Mark(5, 16) = "0P"
        Mark(5, 17) = "2M"
        Mark(5, 18) = "1S"
        Mark(5, 19) = "1U"
        Mark(5, 20) = "12"
        Mark(5, 21) = "2G"
        Mark(5, 22) = "23"
        Mark(5, 23) = "10"
        Mark(5, 24) = "2H"
        Mark(5, 25) = "0J"
        Mark(5, 26) = "1H"
        Mark(5, 27) = "0B"
        Mark(5, 28) = "17"
        Mark(5, 29) = "0Q"
        Mark(5, 30) = "2O"
        Mark(5, 31) = "1B"
        Mark(5, 32) = "2J"
        Mark(5, 33) = "2B"
        Mark(5, 34) = "05"
        Mark(5, 35) = "0C"
        Mark(5, 36) = "15"
        Mark(5, 37) = "2I"
        Mark(5, 38) = "0M"
        Mark(5, 39) = "0X"
        Mark(5, 40) = "0O"
        Mark(5, 41) = "0F"
        Mark(5, 42) = "0H"
        Mark(5, 43) = "1M"
        Mark(5, 44) = "2D"
        Mark(5, 45) = "20"
        Mark(5, 46) = "24"
        Mark(5, 47) = "1V"
        ' 06
        Mark(6, 1) = "0L"
        Mark(6, 2) = "0K"
        Mark(6, 3) = "1J"
        Mark(6, 4) = "1R"
        Mark(6, 5) = "03"
        Mark(6, 6) = "14"
        Mark(6, 7) = "18"
        Mark(6, 8) = "1Q"
        Mark(6, 9) = "29"
        Mark(6, 10) = "0H"
        Mark(6, 11) = "1Y"
        Mark(6, 12) = "0E"
        Mark(6, 13) = "1D"
        Mark(6, 14) = "1G"
        Mark(6, 15) = "1W"
        Mark(6, 16) = "0P"
        Mark(6, 17) = "0W"
        Mark(6, 18) = "1S"
        Mark(6, 19) = "1U"
        Mark(6, 20) = "12"
        Mark(6, 21) = "2G"
        Mark(6, 22) = "23"
        Mark(6, 23) = "10"
        Mark(6, 24) = "2H"
        Mark(6, 25) = "0J"
        Mark(6, 26) = "1H"
        Mark(6, 27) = "00"
        Mark(6, 28) = "17"
        Mark(6, 29) = "0Q"
        Mark(6, 30) = "2O"
        Mark(6, 31) = "1B"
        Mark(6, 32) = "2J"
        Mark(6, 33) = "2B"
        Mark(6, 34) = "05"
        Mark(6, 35) = "0C"
        Mark(6, 36) = "15"
        Mark(6, 37) = "2I"
        Mark(6, 38) = "2Q"
        Mark(6, 39) = "26"
        Mark(6, 40) = "2F"
        Mark(6, 41) = "1V"
        Mark(6, 42) = "01"
        Mark(6, 43) = "0A"
        Mark(6, 44) = "0N"
        Mark(6, 45) = "0Y"
        Mark(6, 46) = "19"
        Mark(6, 47) = "1K"
        ' 07
        Mark(7, 1) = "0L"
        Mark(7, 2) = "0K"
        Mark(7, 3) = "0D"
        Mark(7, 4) = "21"
        Mark(7, 5) = "03"
        Mark(7, 6) = "14"
        Mark(7, 7) = "18"
        Mark(7, 8) = "20"
        Mark(7, 9) = "29"
        Mark(7, 10) = "0H"
        Mark(7, 11) = "1Y"
        Mark(7, 12) = "0E"
        Mark(7, 13) = "1D"
        Mark(7, 14) = "1G"
        Mark(7, 15) = "1W"
        Mark(7, 16) = "0P"
        Mark(7, 17) = "0W"
        Mark(7, 18) = "1S"
        Mark(7, 19) = "1U"
        Mark(7, 20) = "08"
        Mark(7, 21) = "2G"
        Mark(7, 22) = "23"
        Mark(7, 23) = "10"
        Mark(7, 24) = "2H"
        Mark(7, 25) = "0J"
        Mark(7, 26) = "1H"
        Mark(7, 27) = "00"
        Mark(7, 28) = "17"
        Mark(7, 29) = "0Q"
        Mark(7, 30) = "2O"
        Mark(7, 31) = "1B"
        Mark(7, 32) = "2J"
        Mark(7, 33) = "2B"
        Mark(7, 34) = "05"
        Mark(7, 35) = "0C"
        Mark(7, 36) = "15"
        Mark(7, 37) = "2I"
        Mark(7, 38) = "1R"
        Mark(7, 39) = "1T"
        Mark(7, 40) = "1K"
        Mark(7, 41) = "12"
        Mark(7, 42) = "0R"
        Mark(7, 43) = "09"
        Mark(7, 44) = "0I"
        Mark(7, 45) = "0T"
        Mark(7, 46) = "19"
        Mark(7, 47) = "1I"
        ' 08
        Mark(8, 1) = "0L"
        Mark(8, 2) = "0K"
        Mark(8, 3) = "0D"
        Mark(8, 4) = "0N"
        Mark(8, 5) = "03"
        Mark(8, 6) = "14"
        Mark(8, 7) = "1Z"
        Mark(8, 8) = "20"
        Mark(8, 9) = "19"
        Mark(8, 10) = "0H"
        Mark(8, 11) = "1Y"
        Mark(8, 12) = "0E"
        Mark(8, 13) = "1D"
        Mark(8, 14) = "1G"
        Mark(8, 15) = "1V"
        Mark(8, 16) = "0P"
        Mark(8, 17) = "0W"
        Mark(8, 18) = "1S"
        Mark(8, 19) = "1U"
        Mark(8, 20) = "08"
        Mark(8, 21) = "2G"
        Mark(8, 22) = "23"
        Mark(8, 23) = "10"
        Mark(8, 24) = "2H"
        Mark(8, 25) = "0J"
        Mark(8, 26) = "1H"
        Mark(8, 27) = "00"
        Mark(8, 28) = "17"
        Mark(8, 29) = "0Q"
        Mark(8, 30) = "2O"
        Mark(8, 31) = "1B"
        Mark(8, 32) = "2J"
        Mark(8, 33) = "2B"
        Mark(8, 34) = "05"
        Mark(8, 35) = "0C"
        Mark(8, 36) = "15"
        Mark(8, 37) = "2I"
        Mark(8, 38) = "0O"
        Mark(8, 39) = "18"
        Mark(8, 40) = "1A"
        Mark(8, 41) = "1J"
        Mark(8, 42) = "12"
        Mark(8, 43) = "1C"
        Mark(8, 44) = "26"
        Mark(8, 45) = "2Q"
        Mark(8, 46) = "2R"
        Mark(8, 47) = "1X"
        ' 09
        Mark(9, 1) = "12"
        Mark(9, 2) = "0K"
        Mark(9, 3) = "01"
        Mark(9, 4) = "1F"
        Mark(9, 5) = "04"
        Mark(9, 6) = "14"
        Mark(9, 7) = "1Z"
        Mark(9, 8) = "2C"
        Mark(9, 9) = "0N"
        Mark(9, 10) = "0H"
        Mark(9, 11) = "0Y"
        Mark(9, 12) = "18"
        Mark(9, 13) = "1N"
        Mark(9, 14) = "1G"
        Mark(9, 15) = "1V"
        Mark(9, 16) = "0P"
        Mark(9, 17) = "0V"
        Mark(9, 18) = "1S"
        Mark(9, 19) = "1U"
        Mark(9, 20) = "08"
        Mark(9, 21) = "2G"
        Mark(9, 22) = "23"
        Mark(9, 23) = "10"
        Mark(9, 24) = "2H"
        Mark(9, 25) = "0J"
        Mark(9, 26) = "1H"
        Mark(9, 27) = "00"
        Mark(9, 28) = "03"
        Mark(9, 29) = "0Q"
        Mark(9, 30) = "2O"
        Mark(9, 31) = "1B"
        Mark(9, 32) = "2J"
        Mark(9, 33) = "2B"
        Mark(9, 34) = "05"
        Mark(9, 35) = "0C"
        Mark(9, 36) = "15"
        Mark(9, 37) = "2I"
        Mark(9, 38) = "0L"
        Mark(9, 39) = "1O"
        Mark(9, 40) = "17"
        Mark(9, 41) = "1J"
        Mark(9, 42) = "2E"
        Mark(9, 43) = "1A"
        Mark(9, 44) = "0S"
        Mark(9, 45) = "1X"
        Mark(9, 46) = "1D"
        Mark(9, 47) = "1W"

    End Sub

    Private Sub ActLabel5_Click(sender As System.Object, e As System.EventArgs) Handles ActLabel5.Click

    End Sub
End Class
