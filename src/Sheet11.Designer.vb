<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(11), _
 System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Partial Public NotInheritable Class Sheet11
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    Friend WithEvents PictureBox1 As Microsoft.Office.Tools.Excel.Controls.PictureBox

    Friend WithEvents ActLabel1 As Microsoft.Office.Tools.Excel.Controls.Label

    Friend WithEvents ActLabel2 As Microsoft.Office.Tools.Excel.Controls.Label

    Friend WithEvents ActLabel3 As Microsoft.Office.Tools.Excel.Controls.Label

    Friend WithEvents ActLabel4 As Microsoft.Office.Tools.Excel.Controls.Label

    Friend WithEvents ActLabel5 As Microsoft.Office.Tools.Excel.Controls.Label

    Friend WithEvents PictureBox2 As Microsoft.Office.Tools.Excel.Controls.PictureBox

    Friend WithEvents ActTextBox1 As Microsoft.Office.Tools.Excel.Controls.TextBox

    Friend WithEvents ActTextBox2 As Microsoft.Office.Tools.Excel.Controls.TextBox

    Friend WithEvents ActTextBox3 As Microsoft.Office.Tools.Excel.Controls.TextBox

    Friend WithEvents ActButton1 As Microsoft.Office.Tools.Excel.Controls.Button

    Friend WithEvents ActButton2 As Microsoft.Office.Tools.Excel.Controls.Button

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet11", "Sheet11")
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet11 = Me
        System.Windows.Forms.Application.EnableVisualStyles()
        InitializeCachedData()
        InitializeControls()
        InitializeComponents()
        InitializeData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub FinishInitialization()
        Me.OnStartup()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub InitializeDataBindings()
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeCachedData()
        If (Me.DataHost Is Nothing) Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BindToData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StartCaching(ByVal MemberName As String)
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BeginInitialization()
        Me.BeginInit()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub EndInitialization()
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeControls()
        Me.PictureBox1 = New Microsoft.Office.Tools.Excel.Controls.PictureBox(Globals.Factory, Me.ItemProvider, Me.HostContext, "10B3BD81D11E671488C181CD15F781FC89AE01", "10B3BD81D11E671488C181CD15F781FC89AE01", Me, "PictureBox1")
        Me.ActLabel1 = New Microsoft.Office.Tools.Excel.Controls.Label(Globals.Factory, Me.ItemProvider, Me.HostContext, "2D14CA3FF2CBE0244282898C28FCE1B299AE32", "2D14CA3FF2CBE0244282898C28FCE1B299AE32", Me, "ActLabel1")
        Me.ActLabel2 = New Microsoft.Office.Tools.Excel.Controls.Label(Globals.Factory, Me.ItemProvider, Me.HostContext, "3E369D18836BF63492438BCD33F3A12D6BCF33", "3E369D18836BF63492438BCD33F3A12D6BCF33", Me, "ActLabel2")
        Me.ActLabel3 = New Microsoft.Office.Tools.Excel.Controls.Label(Globals.Factory, Me.ItemProvider, Me.HostContext, "4DF6046B2491774482548E1E46407A38E05A84", "4DF6046B2491774482548E1E46407A38E05A84", Me, "ActLabel3")
        Me.ActLabel4 = New Microsoft.Office.Tools.Excel.Controls.Label(Globals.Factory, Me.ItemProvider, Me.HostContext, "5F53651BE5C3DF549F05A6A25A641FE76B9B05", "5F53651BE5C3DF549F05A6A25A641FE76B9B05", Me, "ActLabel4")
        Me.ActLabel5 = New Microsoft.Office.Tools.Excel.Controls.Label(Globals.Factory, Me.ItemProvider, Me.HostContext, "6DC9D8C5B6D98564E296BCE86A87AD32C69EA6", "6DC9D8C5B6D98564E296BCE86A87AD32C69EA6", Me, "ActLabel5")
        Me.PictureBox2 = New Microsoft.Office.Tools.Excel.Controls.PictureBox(Globals.Factory, Me.ItemProvider, Me.HostContext, "76AB0C4507AF64742527A85E72E1FDDC4DC717", "76AB0C4507AF64742527A85E72E1FDDC4DC717", Me, "PictureBox2")
        Me.ActTextBox1 = New Microsoft.Office.Tools.Excel.Controls.TextBox(Globals.Factory, Me.ItemProvider, Me.HostContext, "8F1A3EE4984F38844F08AADB8A9051E1DABD78", "8F1A3EE4984F38844F08AADB8A9051E1DABD78", Me, "ActTextBox1")
        Me.ActTextBox2 = New Microsoft.Office.Tools.Excel.Controls.TextBox(Globals.Factory, Me.ItemProvider, Me.HostContext, "9804C3E75970FC943D898AF99C1BED233CAA79", "9804C3E75970FC943D898AF99C1BED233CAA79", Me, "ActTextBox2")
        Me.ActTextBox3 = New Microsoft.Office.Tools.Excel.Controls.TextBox(Globals.Factory, Me.ItemProvider, Me.HostContext, "13997F23D1AD25140AA19D471A870DC889BF01", "13997F23D1AD25140AA19D471A870DC889BF01", Me, "ActTextBox3")
        Me.ActButton1 = New Microsoft.Office.Tools.Excel.Controls.Button(Globals.Factory, Me.ItemProvider, Me.HostContext, "133829C6719E04145F11914C1928E4DF185D01", "133829C6719E04145F11914C1928E4DF185D01", Me, "ActButton1")
        Me.ActButton2 = New Microsoft.Office.Tools.Excel.Controls.Button(Globals.Factory, Me.ItemProvider, Me.HostContext, "1DD9FE4FB1A332144551BE6C10B278FDA7AC41", "1DD9FE4FB1A332144551BE6C10B278FDA7AC41", Me, "ActButton2")
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeComponents()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Sheet11))
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.Text = "PictureBox1"
        '
        'ActLabel1
        '
        Me.ActLabel1.Name = "ActLabel1"
        Me.ActLabel1.Text = "メールアドレスを入力して下さい。"
        '
        'ActLabel2
        '
        Me.ActLabel2.Name = "ActLabel2"
        Me.ActLabel2.Text = "以前ご使用されていたメールアドレスを入力して下さい。"
        '
        'ActLabel3
        '
        Me.ActLabel3.Name = "ActLabel3"
        Me.ActLabel3.Text = "初めてのアクティベーションのときは、パスワードを8文字以内で設定して下さい。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2回目以降のときは、設" & _
            "定済みのパスワードを入力して下さい。"
        '
        'ActLabel4
        '
        Me.ActLabel4.Name = "ActLabel4"
        Me.ActLabel4.Text = "ソフトウェアの使用許諾契約書をご確認下さい。"
        '
        'ActLabel5
        '
        Me.ActLabel5.BackColor = System.Drawing.SystemColors.Info
        Me.ActLabel5.Name = "ActLabel5"
        Me.ActLabel5.Text = resources.GetString("ActLabel5.Text")
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.Text = "PictureBox2"
        '
        'ActTextBox1
        '
        Me.ActTextBox1.Name = "ActTextBox1"
        '
        'ActTextBox2
        '
        Me.ActTextBox2.Name = "ActTextBox2"
        '
        'ActTextBox3
        '
        Me.ActTextBox3.Name = "ActTextBox3"
        Me.ActTextBox3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'ActButton1
        '
        Me.ActButton1.BackColor = System.Drawing.SystemColors.Control
        Me.ActButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ActButton1.Name = "ActButton1"
        Me.ActButton1.Text = "同意してアクティベーションを実行する。"
        Me.ActButton1.UseVisualStyleBackColor = False
        '
        'ActButton2
        '
        Me.ActButton2.BackColor = System.Drawing.SystemColors.Control
        Me.ActButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ActButton2.Name = "ActButton2"
        Me.ActButton2.Text = "処理を中止する。または始めからやり直す。"
        Me.ActButton2.UseVisualStyleBackColor = False
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        '
        'PictureBox1
        '
        Me.PictureBox1.BindingContext = Me.BindingContext
        '
        'ActLabel1
        '
        Me.ActLabel1.BindingContext = Me.BindingContext
        '
        'ActLabel2
        '
        Me.ActLabel2.BindingContext = Me.BindingContext
        '
        'ActLabel3
        '
        Me.ActLabel3.BindingContext = Me.BindingContext
        '
        'ActLabel4
        '
        Me.ActLabel4.BindingContext = Me.BindingContext
        '
        'ActLabel5
        '
        Me.ActLabel5.BindingContext = Me.BindingContext
        '
        'PictureBox2
        '
        Me.PictureBox2.BindingContext = Me.BindingContext
        '
        'ActTextBox1
        '
        Me.ActTextBox1.BindingContext = Me.BindingContext
        '
        'ActTextBox2
        '
        Me.ActTextBox2.BindingContext = Me.BindingContext
        '
        'ActTextBox3
        '
        Me.ActTextBox3.BindingContext = Me.BindingContext
        '
        'ActButton1
        '
        Me.ActButton1.BindingContext = Me.BindingContext
        '
        'ActButton2
        '
        Me.ActButton2.BindingContext = Me.BindingContext

    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

End Class
