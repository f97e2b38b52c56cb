Partial Class FEM2Menu
#Region "Windows フォーム デザイナ生成コード "

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuData = New System.Windows.Forms.MenuItem
        Me.MenuFile0 = New System.Windows.Forms.MenuItem
        Me.MenuFile1 = New System.Windows.Forms.MenuItem
        Me.MenuFile3 = New System.Windows.Forms.MenuItem
        Me.MenuOption = New System.Windows.Forms.MenuItem
        Me.MenuOpt1 = New System.Windows.Forms.MenuItem
        Me.MenuOpt2 = New System.Windows.Forms.MenuItem
        Me.MenuOpt3 = New System.Windows.Forms.MenuItem
        Me.MenuFile5 = New System.Windows.Forms.MenuItem
        Me.MenuFile6 = New System.Windows.Forms.MenuItem
        Me.MenuFile7 = New System.Windows.Forms.MenuItem
        Me.MenuFile8 = New System.Windows.Forms.MenuItem
        Me.MenuFile9 = New System.Windows.Forms.MenuItem
        Me.UseFileB = New System.Windows.Forms.MenuItem
        Me.UseFileB1 = New System.Windows.Forms.MenuItem
        Me.UseFileB2 = New System.Windows.Forms.MenuItem
        Me.UseFileB3 = New System.Windows.Forms.MenuItem
        Me.UseFileB4 = New System.Windows.Forms.MenuItem
        Me.UseFileB5 = New System.Windows.Forms.MenuItem
        Me.UseFileB6 = New System.Windows.Forms.MenuItem
        Me.MenuFile11 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.menuCalc = New System.Windows.Forms.MenuItem
        Me.MenuCal = New System.Windows.Forms.MenuItem
        Me.MenuVolume = New System.Windows.Forms.MenuItem
        Me.menuPost = New System.Windows.Forms.MenuItem
        Me.MenuContour = New System.Windows.Forms.MenuItem
        Me.MenuDisp = New System.Windows.Forms.MenuItem
        Me.MenuPostM = New System.Windows.Forms.MenuItem
        Me.MenuPostKD = New System.Windows.Forms.MenuItem
        Me.MenuEnd = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuData, Me.menuCalc, Me.menuPost, Me.MenuEnd})
        '
        'menuData
        '
        Me.menuData.Index = 0
        Me.menuData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile0, Me.MenuFile1, Me.MenuFile3, Me.MenuOption, Me.MenuFile5, Me.MenuFile6, Me.MenuFile7, Me.MenuFile8, Me.MenuFile9, Me.UseFileB, Me.MenuFile11, Me.MenuItem4, Me.MenuItem7})
        Me.menuData.Text = "解析データ      "
        '
        'MenuFile0
        '
        Me.MenuFile0.Index = 0
        Me.MenuFile0.Text = "データファイル読み込み"
        '
        'MenuFile1
        '
        Me.MenuFile1.Index = 1
        Me.MenuFile1.Text = "データ入力・修正"
        '
        'MenuFile3
        '
        Me.MenuFile3.Index = 2
        Me.MenuFile3.Text = "ファイルへ保存"
        '
        'MenuOption
        '
        Me.MenuOption.Index = 3
        Me.MenuOption.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpt1, Me.MenuOpt2, Me.MenuOpt3})
        Me.MenuOption.Text = "オプション"
        '
        'MenuOpt1
        '
        Me.MenuOpt1.Index = 0
        Me.MenuOpt1.Text = "バックアップファイル作成"
        '
        'MenuOpt2
        '
        Me.MenuOpt2.Index = 1
        Me.MenuOpt2.Text = "要素入力画面の番号"
        '
        'MenuOpt3
        '
        Me.MenuOpt3.Index = 2
        Me.MenuOpt3.Text = "節点入力画面の表示"
        '
        'MenuFile5
        '
        Me.MenuFile5.Index = 4
        Me.MenuFile5.Text = "構造の作画"
        '
        'MenuFile6
        '
        Me.MenuFile6.Index = 5
        Me.MenuFile6.Text = "構造モデルの移動"
        '
        'MenuFile7
        '
        Me.MenuFile7.Index = 6
        Me.MenuFile7.Text = "構造の合成"
        '
        'MenuFile8
        '
        Me.MenuFile8.Index = 7
        Me.MenuFile8.Text = "データチェック"
        '
        'MenuFile9
        '
        Me.MenuFile9.Index = 8
        Me.MenuFile9.Text = "Therm2Dファイルから入力"
        '
        'UseFileB
        '
        Me.UseFileB.Index = 9
        Me.UseFileB.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileB1, Me.UseFileB2, Me.UseFileB3, Me.UseFileB4, Me.UseFileB5, Me.UseFileB6})
        Me.UseFileB.Text = "最近使用したファイル"
        '
        'UseFileB1
        '
        Me.UseFileB1.Index = 0
        Me.UseFileB1.Text = "UseFileB1"
        '
        'UseFileB2
        '
        Me.UseFileB2.Index = 1
        Me.UseFileB2.Text = "UseFileB2"
        '
        'UseFileB3
        '
        Me.UseFileB3.Index = 2
        Me.UseFileB3.Text = "UseFileB3"
        '
        'UseFileB4
        '
        Me.UseFileB4.Index = 3
        Me.UseFileB4.Text = "UseFileB4"
        '
        'UseFileB5
        '
        Me.UseFileB5.Index = 4
        Me.UseFileB5.Text = "UseFileB5"
        '
        'UseFileB6
        '
        Me.UseFileB6.Index = 5
        Me.UseFileB6.Text = "UseFileB6"
        '
        'MenuFile11
        '
        Me.MenuFile11.Index = 10
        Me.MenuFile11.Text = "要素の削除"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 11
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6})
        Me.MenuItem4.Text = "板の曲げで平面分布荷重の換算設定"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "矩形分布荷重"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "円形分布荷重"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 12
        Me.MenuItem7.Text = "固定境界の一括設定"
        '
        'menuCalc
        '
        Me.menuCalc.Index = 1
        Me.menuCalc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuCal, Me.MenuVolume})
        Me.menuCalc.Text = "計算          "
        '
        'MenuCal
        '
        Me.MenuCal.Index = 0
        Me.MenuCal.Text = "構造解析の実行"
        '
        'MenuVolume
        '
        Me.MenuVolume.Index = 1
        Me.MenuVolume.Text = "体積計算の実行"
        '
        'menuPost
        '
        Me.menuPost.Index = 2
        Me.menuPost.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuContour, Me.MenuDisp, Me.MenuPostM, Me.MenuPostKD})
        Me.menuPost.Text = "後処理        "
        '
        'MenuContour
        '
        Me.MenuContour.Index = 0
        Me.MenuContour.Text = "等高線図の作画"
        '
        'MenuDisp
        '
        Me.MenuDisp.Index = 1
        Me.MenuDisp.Text = "変位図の作画"
        '
        'MenuPostM
        '
        Me.MenuPostM.Index = 2
        Me.MenuPostM.Text = "解析結果の端数処理"
        '
        'MenuPostKD
        '
        Me.MenuPostKD.Index = 3
        Me.MenuPostKD.Text = "解析結果の主要値表示"
        '
        'MenuEnd
        '
        Me.MenuEnd.Index = 3
        Me.MenuEnd.Text = "終了"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(96, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(267, 140)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Green
        Me.Label2.Location = New System.Drawing.Point(136, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "２次元構造解析"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(293, 326)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(179, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "フリーソフト（著作権開放）　　サンプル工房"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(138, 229)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(168, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "説明書（PDFファイル）を参照"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FEM2Menu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(494, 360)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "FEM2Menu"
        Me.Text = "FEM2Menu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ : 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
#End Region
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents menuData As System.Windows.Forms.MenuItem
    Friend WithEvents menuCalc As System.Windows.Forms.MenuItem
    Friend WithEvents menuPost As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEnd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCal As System.Windows.Forms.MenuItem
    Friend WithEvents MenuContour As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDisp As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuVolume As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOption As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpt1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpt2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpt3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostM As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostKD As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
