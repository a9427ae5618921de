Imports Microsoft.Office.Tools.Ribbon


Partial Public Class Ribbon1
    Inherits RibbonBase


    ''' <summary>
    ''' Reads the 16-line activation file from the working directory, decodes its fields, checks
    ''' them against this machine and today's date, and rewrites the file with a fresh random
    ''' encoding. Each failed check shows a message and sets iLicense to its own code, from 1 to 9.
    ''' </summary>
    Private Sub ChekLicense()
        ' ライセンス確認処理

        Dim Dast(16) As String
        Dim AppName As String = ""
        Dim Aikoba As String = ""
        Dim UsersName As String = ""
        Dim Gyousha As String = ""
        Dim Capacity As String = ""
        Dim UsersID As String = ""
        Dim KigenDay As String = ""
        Dim LoginName As String = ""
        Dim MachineID As String = ""
        Dim NowDay As String
        Dim NowDay1 As String = ""
        Dim NumaAlphb1 As String = ""
        Dim NumaAlphb2 As String = ""
        Dim strRnd As String = ""
        Dim MOut As String = ""
        Dim NoRnd As Integer
        Dim strDirectry As String
        Dim strFile As String
        Dim L As Integer

        strDirectry = System.IO.Directory.GetCurrentDirectory()

        ' The file is looked up in the process's current working directory, not the add-in's
        ' install folder, so the result depends on where the host was started from.
        strFile = strDirectry & "\IDXF_ORGB_ActiveFile.txt"

        If Not System.IO.File.Exists(strFile) Then
            System.Windows.Forms.MessageBox.Show("IDXF_ORGB_ActiveFile.txtファイルが見つかりません。" & vbLf & vbLf &
                                                 "IDXF_ORGB_ActiveFile.txtファイルを" & strDirectry & "フォルダーにコピーして下さい。")

            iLicense = 1
            Exit Sub
        End If

        Dim sr As New System.IO.StreamReader(strFile, System.Text.Encoding.Default)
        Dim I As Integer
        For I = 1 To 16
            Dast(I) = sr.ReadLine()
            If I >= 3 Then
                If Len(Dast(I)) <> 60 Then
                    System.Windows.Forms.MessageBox.Show("ファイル　IDXF_ORGB_ActiveFile.txt　の内容が破損してるのでライセンス認証できません。")
                    iLicense = 2
                    sr.Close()
                    Exit Sub
                End If
            End If
        Next
        sr.Close()


        Dim TID1 As String, TID2 As String
        Dim Komento As String = ""
        Dim iMenu As Integer

        TID1 = Dast(1)
        TID2 = Dast(2)
        iMenu = CInt(Mid(Dast(3), 3 + 0, 1))

        ' Each variable-length field is stored as a 4-character encoded length, two characters per
        ' plain character, followed by 2*L encoded characters. Val turns the decoded length, such
        ' as "09", into 9, and then 18 characters are read.
        Komento = Mid(Dast(3), 3 + 1, 4)
        FRivi(Komento, MOut, iMenu)
        L = Val(MOut)
        Komento = Mid(Dast(3), 3 + 1 + 4, L * 2)
        FRivi(Komento, AppName, iMenu)

        Komento = Mid(Dast(4), 3 + 2, 4)
        FRivi(Komento, MOut, iMenu)
        L = Val(MOut)
        Komento = Mid(Dast(4), 3 + 2 + 4, L * 2)
        FRivi(Komento, Aikoba, iMenu)

        iMenu = CInt(Mid(Dast(6), 3 + 6, 1))

        Komento = Mid(Dast(9), 3 + 0, 8)
        FRivi(Komento, UsersName, iMenu)
        Komento = Mid(Dast(9), 3 + 18, 8)
        FRivi(Komento, MOut, iMenu)
        UsersName = UsersName + MOut

        Komento = Mid(Dast(10), 1, 4)
        FRivi(Komento, MOut, iMenu)
        L = Val(MOut)
        Komento = Mid(Dast(10), 1 + 4, L * 2)
        FRivi(Komento, Gyousha, iMenu)

        Komento = Mid(Dast(11), 1, 4)
        FRivi(Komento, MOut, iMenu)
        L = Val(MOut)
        Komento = Mid(Dast(11), 1 + 4, L * 2)
        FRivi(Komento, UsersID, iMenu)

        iMenu = CInt(Mid(Dast(12), 3 + 6, 1))

        Komento = Mid(Dast(13), 1, 8 * 2)
        FRivi(Komento, Capacity, iMenu)

        Komento = Mid(Dast(15), 3 + 4, 8)
        FRivi(Komento, KigenDay, iMenu)
        Komento = Mid(Dast(15), 3 + 22, 8)
        FRivi(Komento, MOut, iMenu)
        KigenDay = KigenDay + MOut

        ' "yyy" prints a four-digit year in full, so NowDay is an 8-digit year-month-day string
        ' like the stored dates.
        NowDay = Format(Date.Now, "yyyMMdd")

        '########### ライセンス許諾事項 　#################

        Dim Name1 As String, Name2 As String
        Name1 = System.Windows.Forms.SystemInformation.UserName
        Name2 = System.Windows.Forms.SystemInformation.ComputerName

        ' Login and computer names are made half-width and upper case, matching the case that
        ' FRivi can produce when it decodes Gyousha and UsersID.
        StringConvertNU(Name1, LoginName)
        StringConvertNU(Name2, MachineID)

        If AppName <> "IDXF_ORGB" Then
            System.Windows.Forms.MessageBox.Show("アプリケーション名が違うのでライセンス認証できません。")
            iLicense = 3
        End If

        L = Val(Capacity)
        ' Counts the decimal digits. 12345678 gives Int(7.09)+1 = 8, so any value below 10000000
        ' is rejected.
        If Int(Math.Log10(L)) + 1 < 8 Then
            System.Windows.Forms.MessageBox.Show("アプリケーションの使用日が読み取れないのでライセンス認証できません。")
            iLicense = 4
        End If

        L = Val(KigenDay)
        If Int(Math.Log10(L)) + 1 < 8 Then
            System.Windows.Forms.MessageBox.Show("アプリケーションの使用期限が読み取れないのでライセンス認証できません。")
            iLicense = 5
        End If

        ' Checks that the clock has not gone back before the last saved run date.
        ChengeFomat(NowDay, NowDay1)
        ChengeFomat(Capacity, NumaAlphb1)
        If DateValue(NowDay1) < DateValue(NumaAlphb1) Then
            System.Windows.Forms.MessageBox.Show("パソコンの内蔵時計の時刻が読み取れないのでライセンス認証できません。")
            iLicense = 6
        End If
        ChengeFomat(KigenDay, NumaAlphb2)
        ' iLicense is only tested inside the Else branch. Codes 3 to 7 therefore do not stop the
        ' rewrite below, and codes 8 and 9 do.
        If DateValue(NowDay1) > DateValue(NumaAlphb2) Then
            System.Windows.Forms.MessageBox.Show("サブスクリプションの有効期限切れです。引き続きご使用されるときは再度ご購入願います。")
            iLicense = 7
        Else
            If LoginName <> Gyousha Then
                System.Windows.Forms.MessageBox.Show("このパソコンではアプリケーションは使用できません。再度アクティベーションを実行願います。")
                iLicense = 8
            End If
            If MachineID <> UsersID Then
                System.Windows.Forms.MessageBox.Show("このパソコンではアプリケーションは使用できません。再度アクティベーションを実行願います。")
                iLicense = 9
            End If

            If iLicense <> 0 Then
                Exit Sub
            End If
        End If


        Dim sw As System.IO.StreamWriter

        ' FileMode.Create truncates the existing file. The layout written here must mirror the
        ' read offsets above line by line, or the next start fails.
        sw = New System.IO.StreamWriter( _
                                     New System.IO.FileStream( _
                                             strFile, _
                                             System.IO.FileMode.Create))
        sw.WriteLine(TID1)
        sw.WriteLine(TID2)

        Dim strRandom As String = ""
        CreateRam(2, strRandom, 0)
        sw.Write(strRandom)

        NoRnd = Int(10 * Rnd(1))
        strRandom = Trim(Str(NoRnd))
        sw.Write(strRandom)

        ' Lengths below 10 get a leading "0" so the length field always encodes to 4 characters.
        L = Len(AppName)
        If L < 10 Then
            strRnd = "0" + Trim(Str(L))
        ElseIf L > 25 Then
            L = 25
            strRnd = Trim(Str(L))
        Else
            strRnd = Trim(Str(L))
        End If

        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)
        strRnd = AppName
        If L = 25 Then
            strRnd = Left(AppName, 25)
        End If
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)

        L = 53 - L * 2
        CreateRam(L, strRandom, 1)
        sw.WriteLine(strRandom)

        CreateRam(4, strRandom, 0)
        sw.Write(strRandom)

        L = Len(Aikoba)
        If L < 10 Then
            strRnd = "0" + Trim(Str(L))
        ElseIf L > 25 Then
            L = 25
            strRnd = Trim(Str(L))
        Else
            strRnd = Trim(Str(L))
        End If

        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)
        strRnd = Aikoba
        If L = 25 Then
            strRnd = Left(Aikoba, 25)
        End If
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)

        L = 52 - L * 2
        CreateRam(L, strRandom, 1)
        sw.WriteLine(strRandom)
        CreateRam(60, strRandom, 0)
        sw.WriteLine(strRandom)

        CreateRam(8, strRandom, 1)
        sw.Write(strRandom)

        Randomize()
        NoRnd = Int(10 * Rnd())
        strRandom = Trim(Str(NoRnd))
        sw.Write(strRandom)

        CreateRam(51, strRandom, 1)
        sw.WriteLine(strRandom)

        CreateRam(8, strRandom, 0)
        sw.Write(strRandom)
        CreateRam(52, strRandom, 1)
        sw.WriteLine(strRandom)


        CreateRam(8, strRandom, 1)
        sw.Write(strRandom)
        CreateRam(12, strRandom, 0)
        sw.Write(strRandom)
        CreateRam(40, strRandom, 1)
        sw.WriteLine(strRandom)

        CreateRam(2, strRandom, 1)
        sw.Write(strRandom)
        ' Left and Right of the 8-character name refill the two 4-character slots at columns 3 and
        ' 21.
        strRnd = Left(UsersName, 4)
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)
        CreateRam(10, strRandom, 0)
        sw.Write(strRandom)
        strRnd = Right(UsersName, 4)
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)
        CreateRam(32, strRandom, 1)
        sw.WriteLine(strRandom)

        L = Len(Gyousha)
        If L < 10 Then
            strRnd = "0" + Trim(Str(L))
        ElseIf L > 29 Then
            L = 29
            strRnd = Trim(Str(L))
        Else
            strRnd = Trim(Str(L))
        End If

        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)
        strRnd = Gyousha
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)

        L = 56 - L * 2
        CreateRam(L, strRandom, 1)
        sw.WriteLine(strRandom)

        L = Len(UsersID)
        If L < 10 Then
            strRnd = "0" + Trim(Str(L))
        ElseIf L > 29 Then
            L = 29
            strRnd = Trim(Str(L))
        Else
            strRnd = Trim(Str(L))
        End If

        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)
        strRnd = UsersID
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)

        L = 56 - L * 2
        CreateRam(L, strRandom, 1)
        sw.WriteLine(strRandom)

        CreateRam(8, strRandom, 1)
        sw.Write(strRandom)

        Randomize()
        NoRnd = Int(10 * Rnd())
        strRandom = Trim(Str(NoRnd))
        sw.Write(strRandom)

        CreateRam(51, strRandom, 1)
        sw.WriteLine(strRandom)

        FMont(NowDay, MOut, NoRnd)
        sw.Write(MOut)

        CreateRam(44, strRandom, 1)
        sw.WriteLine(strRandom)

        CreateRam(60, strRandom, 0)
        sw.WriteLine(strRandom)

        '2016/02/19 定期払い情報の書き込み
        CreateRam(6, strRandom, 1)
        sw.Write(strRandom)
        strRnd = Left(KigenDay, 4)
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)
        CreateRam(10, strRandom, 0)
        sw.Write(strRandom)
        strRnd = Right(KigenDay, 4)
        FMont(strRnd, MOut, NoRnd)
        sw.Write(MOut)

        CreateRam(28, strRandom, 1)
        sw.WriteLine(strRandom)

        CreateRam(60, strRandom, 1)
        sw.WriteLine(strRandom)

        sw.Close()

    End Sub
    ''' <summary>
    ''' Turns an 8-character year-month-day string into "year-M-d" for DateValue. Val and Str drop
    ''' leading zeros, so a month of "03" becomes "3".
    ''' </summary>
    Private Sub ChengeFomat(ByRef DateIn As String, ByRef DateOut As String)
        DateOut = Left(DateIn, 4)
        DateOut = DateOut + "-"
        Dim TJL As Integer
        TJL = Val(Mid(DateIn, 5, 2))
        DateOut = DateOut + Trim(Str(TJL))
        DateOut = DateOut + "-"
        TJL = Val(Right(DateIn, 2))
        DateOut = DateOut + Trim(Str(TJL))
    End Sub


    ''' <summary>
    ''' Encodes each character as Mark(No, k), where k is the character's 1-based position in the
    ''' 47-character alphabet. The input is normalized first, and since MIn is ByRef, the caller's
    ''' variable is overwritten with the normalized text.
    ''' </summary>
    Private Sub FMont(ByRef MIn As String, ByRef MOut As String, ByVal No As Integer)

        Const strKey As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?"
        Dim L As Integer
        Dim i As Integer
        Dim M As String
        Dim k As Integer

        StringConvertNU(MIn, MOut)
        MIn = MOut
        MOut = ""
        For L = 1 To Len(MIn)
            M = Mid(MIn, L, 1)
            k = 0
            For i = 1 To 47
                If M = Mid(strKey, i, 1) Then
                    k = i
                    Exit For
                End If
            Next i
            ' A character outside the alphabet takes position 47, so it decodes back as "?".
            If k = 0 Then
                k = 47
            End If
            MOut = MOut + Mark(No, k)
        Next L

    End Sub


    ''' <summary>
    ''' Reverses FMont. It reads two characters at a time and finds which entry of Mark(No, 1..47)
    ''' matches, so an input of 2n characters yields n characters.
    ''' </summary>
    Private Sub FRivi(ByRef MIn As String, ByRef MOut As String, ByVal No As Integer)

        Dim L As Integer
        Dim i As Integer
        Dim k As Integer
        Dim M As String

        StringConvertNU(MIn, MOut)
        MIn = MOut
        MOut = ""
        For L = 1 To Len(MIn) Step 2
            M = Mid(MIn, L, 2)
            k = 0
            For i = 1 To 47
                If M = Mark(No, i) Then
                    k = i
                    Exit For
                End If
            Next i
            ' An unmatched pair adds "?" and increments iErr, and decoding carries on rather than
            ' stopping.
            If k = 0 Then
                iErr = iErr + 1
                MOut = MOut + "?"
            Else
                MOut = MOut + Mid("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?", k, 1)
            End If
        Next L

    End Sub

    ''' <summary>
    ''' Half-width conversion is also written back into StrIn through ByRef, so callers see their
    ''' argument changed.
    ''' </summary>
    Private Sub StringConvertNU(ByRef StrIn As String, ByRef StrOut As String)

        StrIn = StrConv(StrIn, vbNarrow)
        StrOut = StrConv(StrIn, vbUpperCase)

    End Sub

    ''' <summary>
    ''' Builds NoRnd filler entries from NumaAlphb. When iL is nonzero, odd positions draw only
    ''' index 1 or 2, because Int(2*Rnd()+1) gives 1 or 2. All other positions draw from 1 to 47.
    ''' </summary>
    Private Sub CreateRam(ByVal NoRnd As Integer, ByRef StrRnd As String, ByVal iL As Integer)
        Dim NoRndA As Integer
        Dim I As Integer
        StrRnd = ""
        For I = 1 To NoRnd
            Randomize()
            If iL <> 0 And I Mod 2 = 1 Then
                NoRndA = Int((2 - 1 + 1) * Rnd() + 1)
            Else
                NoRndA = Int((47 - 1 + 1) * Rnd() + 1)
            End If
            StrRnd = StrRnd + NumaAlphb(NoRndA)
        Next I
    End Sub
End Class
