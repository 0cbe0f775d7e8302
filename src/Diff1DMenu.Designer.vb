Partial Class Diff1DMenu
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents menuData As System.Windows.Forms.MenuItem
    Friend WithEvents menuPost As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEnd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuContour As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCalc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuContourS As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostM As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCalS As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCalT As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCal1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostKD As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuData = New System.Windows.Forms.MenuItem
        Me.MenuFile0 = New System.Windows.Forms.MenuItem
        Me.MenuFile1 = New System.Windows.Forms.MenuItem
        Me.MenuFile2 = New System.Windows.Forms.MenuItem
        Me.MenuFile4 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.UseFileA = New System.Windows.Forms.MenuItem
        Me.UseFileA1 = New System.Windows.Forms.MenuItem
        Me.UseFileA2 = New System.Windows.Forms.MenuItem
        Me.UseFileA3 = New System.Windows.Forms.MenuItem
        Me.UseFileA4 = New System.Windows.Forms.MenuItem
        Me.UseFileA5 = New System.Windows.Forms.MenuItem
        Me.UseFileA6 = New System.Windows.Forms.MenuItem
        Me.MenuCalc = New System.Windows.Forms.MenuItem
        Me.MenuCalS = New System.Windows.Forms.MenuItem
        Me.MenuCalT = New System.Windows.Forms.MenuItem
        Me.menuPost = New System.Windows.Forms.MenuItem
        Me.MenuContour = New System.Windows.Forms.MenuItem
        Me.MenuContourS = New System.Windows.Forms.MenuItem
        Me.MenuPostM = New System.Windows.Forms.MenuItem
        Me.MenuPostKD = New System.Windows.Forms.MenuItem
        Me.MenuEnd = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.MenuCal1 = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuData, Me.MenuCalc, Me.menuPost, Me.MenuEnd})
        '
        'menuData
        '
        Me.menuData.Index = 0
        Me.menuData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile0, Me.MenuFile1, Me.MenuFile2, Me.MenuFile4, Me.MenuItem1, Me.UseFileA})
        Me.menuData.Text = "データ      "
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
        'MenuFile2
        '
        Me.MenuFile2.Index = 2
        Me.MenuFile2.Text = "ファイルへ保存"
        '
        'MenuFile4
        '
        Me.MenuFile4.Index = 3
        Me.MenuFile4.Text = "構造の作画"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 4
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
        Me.MenuItem1.Text = "オプション"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "バックアップファイル作成"
        '
        'UseFileA
        '
        Me.UseFileA.Index = 5
        Me.UseFileA.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileA1, Me.UseFileA2, Me.UseFileA3, Me.UseFileA4, Me.UseFileA5, Me.UseFileA6})
        Me.UseFileA.Text = "最近使用したファイル"
        '
        'UseFileA1
        '
        Me.UseFileA1.Index = 0
        Me.UseFileA1.Text = "UseFileA1"
        '
        'UseFileA2
        '
        Me.UseFileA2.Index = 1
        Me.UseFileA2.Text = "UseFileA2"
        '
        'UseFileA3
        '
        Me.UseFileA3.Index = 2
        Me.UseFileA3.Text = "UseFileA3"
        '
        'UseFileA4
        '
        Me.UseFileA4.Index = 3
        Me.UseFileA4.Text = "UseFileA4"
        '
        'UseFileA5
        '
        Me.UseFileA5.Index = 4
        Me.UseFileA5.Text = "UseFileA5"
        '
        'UseFileA6
        '
        Me.UseFileA6.Index = 5
        Me.UseFileA6.Text = "UseFileA6"
        '
        'MenuCalc
        '
        Me.MenuCalc.Index = 1
        Me.MenuCalc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuCalS, Me.MenuCalT})
        Me.MenuCalc.Text = "計算          "
        '
        'MenuCalS
        '
        Me.MenuCalS.Index = 0
        Me.MenuCalS.Text = "定常解析"
        '
        'MenuCalT
        '
        Me.MenuCalT.Index = 1
        Me.MenuCalT.Text = "非定常解析"
        '
        'menuPost
        '
        Me.menuPost.Index = 2
        Me.menuPost.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuContour, Me.MenuContourS, Me.MenuPostM, Me.MenuPostKD})
        Me.menuPost.Text = "後処理        "
        '
        'MenuContour
        '
        Me.MenuContour.Index = 0
        Me.MenuContour.Text = "等濃度線図の作画"
        '
        'MenuContourS
        '
        Me.MenuContourS.Index = 1
        Me.MenuContourS.Text = "等濃度線図スライドショー"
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
        Me.Label1.Location = New System.Drawing.Point(70, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(311, 125)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(133, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(171, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "１次元拡散解析"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(94, 213)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "説明書（PDFファイル）を参照"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(252, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(187, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "フリーソフト（著作権開放）　　　braberio"
        '
        'MenuCal1
        '
        Me.MenuCal1.Index = -1
        Me.MenuCal1.Text = "定常解析"
        '
        'Diff1DMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(454, 265)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "Diff1DMenu"
        Me.Text = "Diff1DMenu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
