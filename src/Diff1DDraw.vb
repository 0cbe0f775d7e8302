''' <summary>
''' Draws the selected layers as rectangles laid end to end onto an off-screen bitmap, PicImage, and
''' shows it in PictureBox1. Each rectangle's length comes from Rlength, its height from WidthL, and
''' its inner division lines from Mesh. Load, ResizeEnd and the screen-mode button size the picture
''' box, call DrawAreaSet, create a bitmap of the same size and then render it. DrawAreaSet must run
''' before DrawExecute, because the scale is worked out from Xlower to Yupper. Dragging with the
''' middle button and turning the wheel pan and zoom by repainting the cached bitmap straight onto
''' the control with the offset Xmove/Ymove and the factor DrawRatio, and every full render resets
''' these. Printing copies the bitmap along with the title and a layer caption.
''' </summary>
Public Class Diff1DDraw

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化処理を InitializeComponent() 呼び出しの後で追加します。

    End Sub

    '****** この画面のモジュール内共通定義領域 ******

    Dim PicImage As Bitmap
    ''' <summary>
    ''' Layer to draw, where 0 means all layers; it is re-read from TextBox1 on each render and also
    ''' used for the print caption.
    ''' </summary>
    Dim Klayer As Single
    ''' <summary>
    ''' Zoom factor used when the bitmap is painted onto the control; 1 means one bitmap pixel per
    ''' control pixel.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Xm0/Ym0 hold the drag start, Xm1/Ym1 the last accepted pointer position, and Xmove/Ymove the
    ''' committed offset of the image's top-left corner.
    ''' </summary>
    Dim Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xmove, Ymove As Single


    '****************************************
    '***** ここから各種クリック処理　******


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Print raises PrintPage, which copies PictureBox1.Image, so the last full render is
        ' printed rather than the panned or zoomed view.
        PrintDocument1.Print()
        Application.DoEvents()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' DrawExecute reads the layer number from TextBox1, so resetting the text is what selects
        ' all layers.
        Klayer = 0
        TextBox1.Text = Str(Klayer)
        Call InitDrawExe()

    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Call InitDrawExe()

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        'スクリーンモードの切換
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()

        '画面を切換える
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 94)
        Else
            SetDesktopBounds(0, 0, 800, 580)
            PictureBox1.Size = New Size(600, 450)
        End If

        '画像サイズの範囲設定
        Call DrawAreaSet()

        '画像ビットマップの設定
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        '作画　
        Call InitDrawExe()

    End Sub

    '********************************
    Private Sub DrawAreaSet()

        'PictureBox1の範囲
        Xlower = 40
        ' This leaves a 40-pixel margin on every side; a 600x450 box, for example, gives a drawing
        ' range of 40..560 by 40..410.
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub
    '*******************************************
    '***** ここから実際の作画処理　******
    Private Sub DrawExecute(ByRef gr As Graphics)

        Dim s As String
        Dim i, K As Integer
        Dim Xf As Single
        Dim XL, WL, Al, dxL, dyL, Xb, Yb As Single
        Dim wrate, hrate, Xup, Yup As Single
        Dim fo As New Font("ＭＳ ゴシック", 10)
        Dim br As Brush = New SolidBrush(Color.Black)

        '   *** 画素の大きさ（画素数／インチ）を求める
        Xb = gr.DpiX                   'Xdirection
        Yb = gr.DpiY                   'Ydirection

        Xup = Xupper - Xlower
        Yup = Yupper - Ylower
        '   *** 表示する層番号を読み込む（0は全層）***
        Klayer = Val(TextBox1.Text)
        ' Val returns 0 for non-numeric text, so such input also draws all layers.
        If Klayer = 0 Then
            KL1 = 1             'First layer
            KL2 = NL            'Last layer
        Else
            KL1 = Klayer
            KL2 = Klayer
        End If
        Cfix = Yb / Xb

        '   *** 表示する全長さLを求める ***
        XL = 0
        For K = KL1 To KL2
            XL = XL + Rlength(K)
        Next K

        '   *** 長さと幅の共通スケールを求める ***
        WL = WidthL
        ' The smaller of the two ratios is used for both axes so the aspect is kept; with Xup=520,
        ' Yup=370, XL=10 and WL=2, wrate=52 and hrate=185, so XYscale=52.
        wrate = Xup / XL
        hrate = Yup / WL
        XYscale = hrate
        If wrate < hrate Then XYscale = wrate

        '   *** 作画データの大要を書く ***
        s = "長さ＝" + Str(XL) + "    幅＝" + Str(WL)
        ' The summary is drawn at (10,10), inside the top margin.
        gr.DrawString(s, fo, br, 10, 10)

        '   *** 各層毎の作画処理
        Xf = 0
        For K = KL1 To KL2
            Dim Xp1, Xp2, Yp1, Yp2 As Single

            '   *** 各層の座標データを作り、描画エリアに変換する ***
            Xp1 = Xf : Yp1 = WidthL
            Call XYCalc(Xp1, Yp1)
            Xp2 = Xf + Rlength(K) : Yp2 = 0
            Call XYCalc(Xp2, Yp2)
            dxL = Xp2 - Xp1 : dyL = Yp2 - Yp1

            '   *** 作画エリアの四隅の座標 ***

            Xdraw(1) = Xp1 : Ydraw(1) = Yp1    '左上
            Xdraw(2) = Xp2 : Ydraw(2) = Yp1    '右上
            Xdraw(3) = Xp2 : Ydraw(3) = Yp2    '右下
            Xdraw(4) = Xp1 : Ydraw(4) = Yp2    '左下

            '   *** 層毎の作画エリアの塗り潰し ***
            Select Case (K - 1) Mod 7
                Case 1                               '2,9, ...層
                    Call PaintExe(gr, 4, Color.LightBlue, 0)
                Case 2                               '3,10, ...層
                    Call PaintExe(gr, 4, Color.LightGreen, 0)
                Case 3                               '4,11, ...層
                    Call PaintExe(gr, 4, Color.LightCyan, 0)
                Case 4                               '5,12, ...層
                    Call PaintExe(gr, 4, Color.LightPink, 0)
                Case 5                               '6,13, ...層
                    Call PaintExe(gr, 4, Color.LightYellow, 0)
                Case 6                               '7,14, ...層
                    Call PaintExe(gr, 4, Color.LightGray, 0)
            End Select
            ' The black outline is drawn after the fill so it is not covered.
            gr.DrawRectangle(Pens.Black, Xp1, Yp1, dxL, dyL)

            '   *** 区分境界の母線を表示する
            Al = Rlength(K) / Mesh(K)
            For i = 1 To Mesh(K) - 1
                Xp1 = Xf + Al * i : Yp1 = WidthL
                Call XYCalc(Xp1, Yp1)
                Xp2 = Xp1 : Yp2 = 0
                Call XYCalc(Xp2, Yp2)
                gr.DrawLine(Pens.Black, Xp1, Yp1, Xp1, Yp2)
            Next i
            Xf = Xf + Rlength(K)
        Next K
        fo.Dispose()
        br.Dispose()
        '作画による待ち状態に応じる
        Application.DoEvents()
    End Sub
    '*************************************
    '***** ここから実際の作画プロセス　******
    Private Sub InitDrawExe()

        Dim gp As Graphics

        ' The image is assigned before Graphics.FromImage so the drawing lands in the shared
        ' bitmap that pan, zoom and print reuse.
        PictureBox1.Image = PicImage
        gp = Graphics.FromImage(PictureBox1.Image)

        'gr.DrawLine によるピクセル処理に向けての背景色
        gp.Clear(Color.White)

        '各処理ルーチンを呼ぶ
        Call DrawExecute(gp)     'Drawing execution

        ' A fresh render is shown at the origin unscaled, so the pan and zoom state must match it.
        DrawRatio = 1
        Xmove = 0
        Ymove = 0

        gp.Dispose()
        Application.DoEvents()
    End Sub
    '*************************************

    '***** ここからマウスによる移動などの対話処理 *******

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        ' A drag starts only with the middle button inside the box, and both points are set to the
        ' press point so a release without movement adds nothing.
        If e.Button = MouseButtons.Middle AndAlso (e.X > 0 And e.Y > 0) AndAlso (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then

            Xm0 = e.X : Ym0 = e.Y
            Xm1 = e.X : Ym1 = e.Y

        End If
    End Sub
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter

        ' Giving the box focus lets it receive wheel events.
        PictureBox1.Select()

    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        ' Panning starts only after the pointer moves more than 5 pixels from the press point, and
        ' it repaints only after a further 5-pixel move, which limits redraws.
        Dim M As Integer = 5
        If e.Button = MouseButtons.Middle Then
            If Math.Abs(e.X - Xm0) > M Or Math.Abs(e.Y - Ym0) > M Then
                If (Math.Abs(e.X - Xm1) > M Or Math.Abs(e.Y - Ym1) > M) AndAlso (e.X > 0 And e.Y > 0) AndAlso (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    Xm1 = e.X : Ym1 = e.Y
                    Dim Mx, My As Single, MxW, MyW As Integer
                    ' The stored offset is committed only on MouseUp; with Xmove=10, a press at
                    ' 100 and the pointer now at 130, the image is drawn at 40.
                    Mx = Xmove + Xm1 - Xm0 : My = Ymove + Ym1 - Ym0
                    Dim gp As Graphics
                    ' This paints on the control's surface, so PicImage itself is not altered.
                    gp = PictureBox1.CreateGraphics() '直接書き込み
                    MxW = DrawRatio * PicImage.Width
                    MyW = DrawRatio * PicImage.Height

                    'gr.DrawLine によるピクセル処理に向けての背景色
                    gp.Clear(Color.White)

                    gp.DrawImage(PicImage, Mx, My, MxW, MyW)

                    gp.Dispose()
                End If
            End If
        End If

    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp

        If e.Button = MouseButtons.Middle Then
            ' The last accepted position Xm1/Ym1 is used, not the release point.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0

        End If

    End Sub
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel

        If e.Delta <> 0 Then
            Dim gp As Graphics

            Dim Zx, Zy, MxW, MyW As Integer
            ' This is the pointer position relative to the current image origin.
            Zx = e.X - Xmove : Zy = e.Y - Ymove
            gp = PictureBox1.CreateGraphics() '直接書き込み
            Dim Zrate As Single
            ' Each wheel event scales by 1.1 or 0.9 whatever the size of Delta.
            If e.Delta > 0 Then
                Zrate = 1.1
            Else
                Zrate = 0.9
            End If
            DrawRatio = Zrate * DrawRatio

            ' This keeps the point under the cursor fixed; with the pointer at 200, Xmove=0 and
            ' zooming in, Zx=200 and Xmove=200-220=-20, and -20+1.1×200 = 200.
            Xmove = e.X - Zrate * Zx
            Ymove = e.Y - Zrate * Zy

            MxW = DrawRatio * PicImage.Width
            MyW = DrawRatio * PicImage.Height

            'gr.DrawLine によるピクセル処理に向けての背景色
            gp.Clear(Color.White)

            gp.DrawImage(PicImage, Xmove, Ymove, MxW, MyW)

            gp.Dispose()

        End If

    End Sub

    '**********************************************
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        '画面をプリントする
        Dim gr As Graphics = e.Graphics
        Dim s As String
        Dim font1 As New Font("ＭＳ ゴシック", 12)
        Dim font2 As New Font("ＭＳ ゴシック", 10)
        Dim brush As Brush = New SolidBrush(Color.Black)
        gr.DrawString(Title, font1, brush, 20, 20)
        ' The caption says all layers when Klayer is 0 or there is only one layer.
        If Klayer = 0 Or NL = 1 Then
            s = "    全層作画"
        Else
            s = "    作画の層番号：" + Str(Klayer)
        End If
        gr.DrawString(s, font2, brush, 20, 40)
        ' The bitmap is scaled into a fixed 600x450 area whatever the size of the picture box.
        gr.DrawImage(PictureBox1.Image, 20, 60, 600, 450)
        font1.Dispose()
        font2.Dispose()
        brush.Dispose()

    End Sub
    '*****************************************
    Private Sub Diff1DDraw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ReDim Xmouse(2), Ymouse(2)
        ' This uses the same layout as the screen-mode button, chosen by the current Kscreen.
        If Kscreen = 0 Then                                     '通常画面
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 94)
        Else                                                    '800ｘ580固定画面
            SetDesktopBounds(0, 0, 800, 580)
            PictureBox1.Size = New Size(600, 450)
        End If
        Label1.Text = Title
        Label2.Text = "層の数：" + Str(NL)
        Klayer = 0
        TextBox1.Text = Str(Klayer)
        Call DrawAreaSet()

        '各エリアから元のビットマップの設定
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        '描画
        Call InitDrawExe()

    End Sub
    '***************************************************
    Private Sub Diff1DDraw_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd

        ' The window is kept at least 800x580.
        If Me.Width < 800 Then Me.Width = 800
        If Me.Height < 580 Then Me.Height = 580

        ' A resize always applies the normal-screen layout regardless of Kscreen.
        PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 94)
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage
        Dim gp As Graphics = Graphics.FromImage(PictureBox1.Image)

        '   *** PictureBox1の範囲(Diff1Draw用)
        Call DrawAreaSet()

        'gr.DrawLine によるピクセル処理に向けての背景色
        gp.Clear(Color.White)
        ' These are the same steps as InitDrawExe, done inline after the bitmap is replaced and
        ' the range reset.
        Call DrawExecute(gp)     'Drawing execution

        ' The new render starts unpanned and unzoomed.
        DrawRatio = 1
        Xmove = 0
        Ymove = 0

        gp.Dispose()

    End Sub

End Class
