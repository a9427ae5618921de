' Builds an Excel workbook ribbon tab labelled "iDXF" with five button groups, and runs the five
' processing buttons of the first group. Each of those click handlers follows the same path: it
' stores the process name in iPss, selects one worksheet, calls the matching Exec routine, then
' reads the shared iErr flag to choose a success or error message. No handler resets iErr, so the
' message reflects whatever value the routine leaves there. The many class-level fields are state
' shared across those routines: sheet row counters, file counts, layer names, keywords, file
' paths, drawing header values and read buffers.
Partial Public Class Ribbon1

    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Only disposed when Dispose runs with disposing True and this field is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor first, so the factory-based base
        ' setup and InitializeComponent finish before the container registration below.
        MyClass.New()

        '
        ' Windows フォーム デザイナーでの作業をサポートするために必要です。
        '
        If (container IsNot Nothing) Then
            ' Adding the ribbon to a supplied container lets that container dispose it along with
            ' its other components.
            container.Add(Me)
        End If

    End Sub

    '
    ' コンポーネント デザイナーでの作業をサポートするために必要です。
    '
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base ribbon needs the factory from Globals; InitializeComponent creates every tab,
        ' group, button and separator through Me.Factory, so this must happen before it.
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub

    'コンポーネントは Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base disposal run even if disposing the components container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    'このプロシージャは Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ribbon1))
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.ButtonLay = Me.Factory.CreateRibbonButton
        Me.ButtonMat = Me.Factory.CreateRibbonButton
        Me.ButtonRev = Me.Factory.CreateRibbonButton
        Me.ButtonDis = Me.Factory.CreateRibbonButton
        Me.ButtonInp = Me.Factory.CreateRibbonButton
        Me.Group2 = Me.Factory.CreateRibbonGroup
        Me.ButtonReset = Me.Factory.CreateRibbonButton
        Me.Group3 = Me.Factory.CreateRibbonGroup
        Me.ButtonFile = Me.Factory.CreateRibbonButton
        Me.ButtonFileOld = Me.Factory.CreateRibbonButton
        Me.Group4 = Me.Factory.CreateRibbonGroup
        Me.ButtonCE = Me.Factory.CreateRibbonButton
        Me.Separator1 = Me.Factory.CreateRibbonSeparator
        Me.ButtonCDel = Me.Factory.CreateRibbonButton
        Me.ButtonCAdd = Me.Factory.CreateRibbonButton
        Me.Group5 = Me.Factory.CreateRibbonGroup
        Me.ButtonAct = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group3.SuspendLayout()
        Me.Group4.SuspendLayout()
        Me.Group5.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Groups.Add(Me.Group1)
        Me.Tab1.Groups.Add(Me.Group2)
        Me.Tab1.Groups.Add(Me.Group3)
        Me.Tab1.Groups.Add(Me.Group4)
        Me.Tab1.Groups.Add(Me.Group5)
        Me.Tab1.Label = "iDXF"
        Me.Tab1.Name = "Tab1"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.ButtonLay)
        Me.Group1.Items.Add(Me.ButtonMat)
        Me.Group1.Items.Add(Me.ButtonRev)
        Me.Group1.Items.Add(Me.ButtonDis)
        Me.Group1.Items.Add(Me.ButtonInp)
        Me.Group1.Label = "処理開始"
        Me.Group1.Name = "Group1"
        '
        'ButtonLay
        '
        Me.ButtonLay.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonLay.Image = CType(resources.GetObject("ButtonLay.Image"), System.Drawing.Image)
        Me.ButtonLay.Label = "画層変換"
        Me.ButtonLay.Name = "ButtonLay"
        Me.ButtonLay.ShowImage = True
        '
        'ButtonMat
        '
        Me.ButtonMat.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonMat.Image = CType(resources.GetObject("ButtonMat.Image"), System.Drawing.Image)
        Me.ButtonMat.Label = "材料出力"
        Me.ButtonMat.Name = "ButtonMat"
        Me.ButtonMat.ShowImage = True
        '
        'ButtonRev
        '
        Me.ButtonRev.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonRev.Image = CType(resources.GetObject("ButtonRev.Image"), System.Drawing.Image)
        Me.ButtonRev.Label = "修正箇所"
        Me.ButtonRev.Name = "ButtonRev"
        Me.ButtonRev.ShowImage = True
        '
        'ButtonDis
        '
        Me.ButtonDis.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonDis.Image = CType(resources.GetObject("ButtonDis.Image"), System.Drawing.Image)
        Me.ButtonDis.Label = "延長距離"
        Me.ButtonDis.Name = "ButtonDis"
        Me.ButtonDis.ShowImage = True
        '
        'ButtonInp
        '
        Me.ButtonInp.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonInp.Image = CType(resources.GetObject("ButtonInp.Image"), System.Drawing.Image)
        Me.ButtonInp.Label = "寸法上書"
        Me.ButtonInp.Name = "ButtonInp"
        Me.ButtonInp.ShowImage = True
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.ButtonReset)
        Me.Group2.Label = "シート操作"
        Me.Group2.Name = "Group2"
        '
        'ButtonReset
        '
        Me.ButtonReset.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonReset.Image = CType(resources.GetObject("ButtonReset.Image"), System.Drawing.Image)
        Me.ButtonReset.Label = "シートのリセット"
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.ShowImage = True
        '
        'Group3
        '
        Me.Group3.Items.Add(Me.ButtonFile)
        Me.Group3.Items.Add(Me.ButtonFileOld)
        Me.Group3.Label = "DXFファイル選択"
        Me.Group3.Name = "Group3"
        '
        'ButtonFile
        '
        Me.ButtonFile.Image = CType(resources.GetObject("ButtonFile.Image"), System.Drawing.Image)
        Me.ButtonFile.Label = "処理図面名"
        Me.ButtonFile.Name = "ButtonFile"
        Me.ButtonFile.ShowImage = True
        '
        'ButtonFileOld
        '
        Me.ButtonFileOld.Image = CType(resources.GetObject("ButtonFileOld.Image"), System.Drawing.Image)
        Me.ButtonFileOld.Label = "旧版図面名"
        Me.ButtonFileOld.Name = "ButtonFileOld"
        Me.ButtonFileOld.ShowImage = True
        '
        'Group4
        '
        Me.Group4.Items.Add(Me.ButtonCE)
        Me.Group4.Items.Add(Me.Separator1)
        Me.Group4.Items.Add(Me.ButtonCDel)
        Me.Group4.Items.Add(Me.ButtonCAdd)
        Me.Group4.Label = "色選択"
        Me.Group4.Name = "Group4"
        '
        'ButtonCE
        '
        Me.ButtonCE.Image = CType(resources.GetObject("ButtonCE.Image"), System.Drawing.Image)
        Me.ButtonCE.Label = "処理済図形色"
        Me.ButtonCE.Name = "ButtonCE"
        Me.ButtonCE.ShowImage = True
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'ButtonCDel
        '
        Me.ButtonCDel.Image = CType(resources.GetObject("ButtonCDel.Image"), System.Drawing.Image)
        Me.ButtonCDel.Label = "削除図形色"
        Me.ButtonCDel.Name = "ButtonCDel"
        Me.ButtonCDel.ShowImage = True
        '
        'ButtonCAdd
        '
        Me.ButtonCAdd.Image = CType(resources.GetObject("ButtonCAdd.Image"), System.Drawing.Image)
        Me.ButtonCAdd.Label = "追加図形色"
        Me.ButtonCAdd.Name = "ButtonCAdd"
        Me.ButtonCAdd.ShowImage = True
        '
        'Group5
        '
        Me.Group5.Items.Add(Me.ButtonAct)
        Me.Group5.Label = "アクティベーション"
        Me.Group5.Name = "Group5"
        '
        'ButtonAct
        '
        Me.ButtonAct.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonAct.Image = CType(resources.GetObject("ButtonAct.Image"), System.Drawing.Image)
        Me.ButtonAct.Label = "Actの実行"
        Me.ButtonAct.Name = "ButtonAct"
        Me.ButtonAct.ShowImage = True
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group3.ResumeLayout(False)
        Me.Group3.PerformLayout()
        Me.Group4.ResumeLayout(False)
        Me.Group4.PerformLayout()
        Me.Group5.ResumeLayout(False)
        Me.Group5.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets the Handles clauses on the click procedures attach to these controls.
    ''' </summary>
    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonRev As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonMat As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonDis As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonLay As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonInp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonReset As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group3 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group4 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group5 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonAct As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonFile As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonFileOld As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonCE As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonCAdd As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents ButtonCDel As Microsoft.Office.Tools.Ribbon.RibbonButton

    Private iErr As Integer ' エラーフラグ
    Private iBug As Integer ' バグ情報
    ''' <summary>
    ''' Holds one of the listed licence amounts: 1, 10, 300 or 1000.
    ''' </summary>
    Private iLicense As Integer  ' ライセンス量　（ 1、10、300、1000)
    ''' <summary>
    ''' Bounds 0 To 9 and 0 To 47 give a 10 by 48 string table.
    ''' </summary>
    Dim Mark(0 To 9, 0 To 47) As String
    Dim NumaAlphb(0 To 47) As String
    Private iPss As String  ' 処理の名称

    Const Pi As Double = 3.14159265358979 ' π
    Const Eps As Double = 1.0E-100  ' Ｅ-１００

    Dim LofAlphb(0 To 26) As String

    Const MaxLay_Lay As Integer = 8     '画層変換　記入欄数
    Const MaxKwd_Mat As Integer = 9     '材料出力　記入欄数
    Const MaxLay_Dis As Integer = 2        '画層距離　記入欄数（レイヤのあとに勝手に生成するレイヤがある）

    ''' <summary>
    ''' Three Public 256-slot tables indexed 0 to 255, readable from outside this ribbon class.
    ''' </summary>
    Public Rdxf(0 To 255) As Integer
    Public Gdxf(0 To 255) As Integer
    Public Bdxf(0 To 255) As Integer

    ''' <summary>
    ''' Per-sheet row cursors, all starting at 0 before any routine has run.
    ''' </summary>
    Dim iRowLay As Integer = 0  '画層変換シート行
    Dim iRowMat As Integer = 0  '材料出力シート行
    Dim iRowRev As Integer = 0  '修正箇所シート行
    Dim iRowDis As Integer = 0  '延長距離シート行
    Dim iRowInp As Integer = 0  '寸法上書シート行
    Dim iRowRevOld As Integer = 0    '旧版修正箇所シート行

    ''' <summary>
    ''' Per-sheet counts of registered files, each starting at 0.
    ''' </summary>
    Dim nFileLay As Integer = 0 '画層変換シート登録ファイル数
    Dim nFileMat As Integer = 0 '材料出力シート登録ファイル数
    Dim nFileRev As Integer = 0 '修正箇所シート登録ファイル数
    Dim nFileDis As Integer = 0 '画層距離シート登録ファイル数
    Dim nFileInp As Integer = 0 '寸法上書シート登録ファイル数
    Dim nFileRevOld As Integer = 0   '旧版修正箇所シート登録ファイル数

    Dim gColor As System.Drawing.Color  '指定色
    ''' <summary>
    ''' The three channel values are kept in the 0 to 255 range beside gColor.
    ''' </summary>
    Dim iRed As Integer     '赤概念番号（0-255）
    Dim iGreen As Integer   '緑概念番号（0-255）
    Dim iBlue As Integer    '青概念番号（0-255）


    '' 画層変換シートから生成された　画層名称　
    Dim nlLay As Integer                    '画層数 （基本の6種の他に2ヶ所空欄がある)
    ''' <summary>
    ''' 0 To MaxLay_Lay gives nine slots, one more than MaxLay_Lay (8).
    ''' </summary>
    Dim sNLay(0 To MaxLay_Lay) As String '画層名称(0-5:変換前画層　6,7：変換後画層) 
    ''' <summary>
    ''' Has the same 0 To MaxLay_Lay bounds as sNLay, so index i in both arrays refers to the same
    ''' layer slot.
    ''' </summary>
    Dim sCNLay(0 To MaxLay_Lay) As String '起動時に変換前レイヤとセル値がDXFファイルにあれば表示色を入れる 
    ''材料出力シートから生成された　キーワード
    Dim nKwd As Integer                     'キーワード数
    ''' <summary>
    ''' 0 To MaxKwd_Mat gives ten slots for MaxKwd_Mat (9) keywords.
    ''' </summary>
    Dim sKwd(0 To MaxKwd_Mat) As String '最大9種
    ''' <summary>
    ''' Output row on the material sheet, kept apart from iRowMat so reading and writing positions
    ''' can differ.
    ''' </summary>
    Dim iRowMatOut As Integer = 0   '材料出力シート出力行

    ''延長距離シートから生成された　レイヤ名称　
    Dim ndLay As Integer                    '画層数 （基本の2種）
    Dim sNdLay(0 To MaxLay_Dis) As String '画層名称(0-1:距離レイヤ　2：勝手に生成されたレイヤ)。
    Dim iRowDisOut  As Integer = 0  '延長距離シート出力行
    Dim Htd As Double       '文字高さ

    '' その他の作業カラーテーブル
    Dim sColor(0 To 2) As String

    '' Actシートから
    Dim sPath As String             '実行フォルダパス
    ''' <summary>
    ''' The Act sheet supplies this path and the other paths below.
    ''' </summary>
    Dim sAnsPath As String          '答えファイルのパス
    Dim sWPath As String            '作業ファイル（コピー）のパス
    ''Actシートから（総プレゼントバージョンで追加)
    Dim sW1Path As String           '作業ファイル（第1t中間ファイル）のパス
    ''' <summary>
    ''' The second intermediate file; together with sW1Path it makes two work files besides the copy
    ''' in sWPath.
    ''' </summary>
    Dim sW2Path As String           '作業ファイル（第2中間ファイル）のパス
    '' Actシートから(新規修正箇所抽出で追加)
    Dim sOldPath As String          '旧版図面名のパス

    Dim sHedPath As String          '見出しデータファイル名
    Dim sLayPath As String          '基本レイヤーデータファイル名
    Dim sBlkPath As String          '基本ブロックデータファイル名
    Dim sEntPath As String          '基本成分データファイル名

    ''表題抽出関連　（FilHed, NumHed) Ｈｅａｄ＿Ｒｅｗ
    Dim ACADVER As Integer          '$ACADVER  R12:1009,R13:1014,R1314:1015?,R14:1021?,R2007:1023?
    Dim AUNIT As Integer            '$AUNIT    十進度単位：0、1, 3,4
    ''' <summary>
    ''' Kept as an Integer even though the header value is written in hexadecimal.
    ''' </summary>
    Dim HANDSEED As Integer         '$HANDSEED   16進表現の最終インデックス値
    ''' <summary>
    ''' The old-drawing copies let the version and handle seed of both drawings be held side by
    ''' side.
    ''' </summary>
    Dim oACADVER As Integer         '旧版図面の$ACADVER  R12:1009,R13:1014,R1314:1015?,R14:1021?,R2007:1023?
    Dim oHANDSEED As Integer        '旧版図面の$HANDSEED   16進表現の最終インデックス値
    Dim DIMLFAC As Double           '大縮尺値
    Dim DIMSCALE As Double          '尺度
    Dim TEXTSIZE As Double          '高さ

    '' バッファー系
    Dim Buff1 As String     '第一読み込み項目
    ''' <summary>
    ''' DXF data comes in group-code and value line pairs, and these two buffers hold successive
    ''' items read from a file.
    ''' </summary>
    Dim Buff2 As String     '第二読み込み項目

    ''' <summary>
    ''' Row where the old drawing's block definitions end.
    ''' </summary>
    Dim onBlk_Rev As Integer    ' 旧版ブロックの定義終了行

    '' 寸法値上書バージョン数
    Dim ConVDNam(2, 1000) As String   ' 0;旧版バージョン　1:新版バージョン　

    ''' <summary>
    ''' Nothing runs at load, so every array and counter keeps its declared initial value until a
    ''' button is clicked.
    ''' </summary>
    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Setting iPss before the call makes the process name available to the routine it runs. An
    ''' exception from Select or ExecLay skips the iErr check and goes straight to the catch
    ''' message.
    ''' </summary>
    Private Sub ButtonLay_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonLay.Click
        Try
            iPss = "画層変換"
            ' Selecting Sheet1 first makes it the active sheet while ExecLay runs.
            Globals.Sheet1.Select()
            ExecLay()
            If iErr = 0 Then
                MessageBox.Show("[画層変換]が正常に終了しました。")
            Else
                MessageBox.Show("[画層変換]実行時にエラーが発生しました。")
            End If
        Catch ex As Exception
            MessageBox.Show("[画層変換]で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same handler pattern as the layer button, but with Sheet2 and ExecMat.
    ''' </summary>
    Private Sub ButtonMat_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonMat.Click
        Try
            iPss = "材料出力"
            Globals.Sheet2.Select()
            ExecMat()
            If iErr = 0 Then
                MessageBox.Show("[材料出力]が正常に終了しました。")
            Else
                MessageBox.Show("[材料出力]実行時にエラーが発生しました。")
            End If
        Catch ex As Exception
            MessageBox.Show("[材料出力]で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same pattern with Sheet3 and ExecRev.
    ''' </summary>
    Private Sub ButtonRev_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonRev.Click
        Try
            iPss = "修正箇所"
            Globals.Sheet3.Select()
            ExecRev()
            If iErr = 0 Then
                MessageBox.Show("[修正箇所]が正常に終了しました。")
            Else
                MessageBox.Show("[修正箇所]実行時にエラーが発生しました。")
            End If
        Catch ex As Exception
            MessageBox.Show("[修正箇所]で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same pattern with Sheet4 and ExecDis.
    ''' </summary>
    Private Sub ButtonDis_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonDis.Click
        Try
            iPss = "延長距離"
            Globals.Sheet4.Select()
            ExecDis()
            If iErr = 0 Then
                MessageBox.Show("[延長距離]が正常に終了しました。")
            Else
                MessageBox.Show("[延長距離]実行時にエラーが発生しました。")
            End If
        Catch ex As Exception
            MessageBox.Show("[延長距離]で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same pattern with Sheet5 and ExecInp, and is the last of the five processing
    ''' buttons in Group1.
    ''' </summary>
    Private Sub ButtonInp_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonInp.Click
        Try
            iPss = "寸法上書"
            Globals.Sheet5.Select()
            ExecInp()
            If iErr = 0 Then
                MessageBox.Show("[寸法上書]が正常に終了しました。")
            Else
                MessageBox.Show("[寸法上書]実行時にエラーが発生しました。")
            End If
        Catch ex As Exception
            MessageBox.Show("[寸法上書]で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try
    End Sub

End Class
