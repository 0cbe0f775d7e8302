' Renders a colored band plot of concentration along a one-dimensional layered profile, with a
' legend, pan, zoom and printing. At load, one reader fills Tu, ConcSurf and ConcLB from file Fy,
' choosing the block by Mstat, Nstep and the time or cycle and step settings; DrawAreaSet then
' fixes the plot rectangle and InitDrawExe renders into the PicImage bitmap. DrawExecute picks a
' uniform scale and writes the labels, and IsoDraw builds the thresholds Zstd and color indexes
' Kstd, then walks every segment between neighboring nodes, classifying it with LimitValue and
' DivSet and painting it with ElemDraw. Segment state passes between these routines through the
' shared Xdumy, Zdumy and Xbuf arrays rather than parameters, so per segment they must run in that
' order. Mouse handlers only redraw the finished bitmap scaled and shifted, and printing copies
' the unscaled bitmap.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class Diff1DPos2
    '
    ' ポストパック 等高線図作画    Diff1DPos2.vb
    '

    Private PicImage As Bitmap
    ''' <summary>
    ''' Set once in Load: the cycle and step text in cycle mode, empty in time-mesh mode, and left
    ''' unset in the single-result case; DrawExecute places it on Label1's first line.
    ''' </summary>
    Private Lab4Buf As String
    ''' <summary>
    ''' Time text set in Load in both unsteady modes and shown at the end of Label1's second line.
    ''' </summary>
    Private Lab5Buf As String
    ''' <summary>
    ''' Range line rebuilt by DrawExecute on every redraw; the print handler reuses it, so a
    ''' printout shows the range of the last render.
    ''' </summary>
    Private LabBuf As String

    ''' <summary>
    ''' Zoom factor applied to PicImage when drawing on screen; reset to 1 on each full redraw and
    ''' multiplied by 1.1 or 0.9 per wheel event.
    ''' </summary>
    Private DrawRatio As Single
    ''' <summary>
    ''' Xm0 and Ym0 are the middle-button drag anchor, Xm1 and Ym1 the last position drawn during
    ''' that drag; Xmove and Ymove hold the committed screen offset of the bitmap's top-left corner.
    ''' </summary>
    Private Xm0, Ym0, Xm1, Ym1 As Single, Xmb, Ymb, Xmove, Ymove As Single

    ''' <summary>
    ''' Color index per threshold, 0 to 511, fed to ColorSet; Load sizes it to Nconc so IsoDraw can
    ''' write indexes 0 to Nconc.
    ''' </summary>
    Private Kstd() As Integer
    ''' <summary>
    ''' Only indexes 1 and 2 are used, for the two ends of the current segment: Xdumy holds model x,
    ''' Zdumy the concentrations there, and Xbuf the screen x after XYCalc.
    ''' </summary>
    Private Xbuf(2) As Single, Xdumy(2) As Single, Zdumy(2) As Single
    ''' <summary>
    ''' Threshold values stepping from ConcMin to ConcMax in Nconc equal steps, set by IsoDraw and
    ''' compared against segment values by DivSet and ElemDraw.
    ''' </summary>
    Private Zstd() As Single
    '
    Private Sub CfileInp2U(ByVal kset As Integer, ByVal fxx As String)
        ' Reads the kset-th block, counting from 0, whose first field equals the marker below, so
        ' kset 2 takes the third such block. After the marker: a line with ConcSurf(1) in its
        ' third field; per layer two header lines, then Mesh(j) lines with the node value in the
        ' second field, stored into Tu one after another; a line with ConcSurf(2) in its third
        ' field; and, with more than one layer, a header line then ConcLB(2) to ConcLB(NL).
        Dim Iread As Integer, j As Integer, n As Integer
        Dim Istr As String
        '
        Dim ITimeC As Integer
        Dim DataList() As String
        '
        Dim FileToOpen As StreamReader
        FileToOpen = New System.IO.StreamReader(fxx)
        ITimeC = 0
        Do
            Istr = FileToOpen.ReadLine()
            DataList = Istr.Split(",")
            Istr = DataList(0)
            If Istr = "＜時間メッシュ番号、時間＞" Then
                ' ITimeC counts markers already passed, so it is compared before being
                ' incremented.
                If ITimeC = kset Then
                    Istr = FileToOpen.ReadLine()
                    DataList = Istr.Split(",")
                    ConcSurf(1) = CSng(DataList(2))
                    n = 0
                    ' n keeps counting across layers, so layer j's nodes in Tu follow all nodes of
                    ' layers 1 to j-1.
                    For j = 1 To NL Step 1
                        Istr = FileToOpen.ReadLine()
                        Istr = FileToOpen.ReadLine()
                        For Iread = 1 To Mesh(j) Step 1
                            n = n + 1
                            Istr = FileToOpen.ReadLine()
                            DataList = Istr.Split(",")
                            Tu(n) = CSng(DataList(1))
                        Next Iread
                    Next j
                    Istr = FileToOpen.ReadLine()
                    DataList = Istr.Split(",")
                    ConcSurf(2) = CSng(DataList(2))
                    ' A single layer has no interior boundaries, so reading stops after
                    ' ConcSurf(2); Exit Do leaves the scan and the file is closed below.
                    If NL <= 1 Then Exit Do
                    Istr = FileToOpen.ReadLine()
                    For j = 2 To NL
                        Istr = FileToOpen.ReadLine()
                        DataList = Istr.Split(",")
                        ConcLB(j) = CSng(DataList(1))
                    Next j
                    Exit Do
                End If
                ITimeC = ITimeC + 1
            End If
        Loop
        FileToOpen.Close()
    End Sub
    '
    Private Sub CfileInp3U(ByVal kcb As Integer, ByVal ksb As Integer, ByVal fxx As String)
        ' Finds the block whose marker line carries cycle kcb in its second field and step ksb in
        ' its third, then reads the same layout as CfileInp2U: ConcSurf(1), the node values into
        ' Tu, ConcSurf(2) and the interior boundary values ConcLB.
        Dim Iread As Integer, j As Integer, n As Integer
        Dim Icyc As Integer, Istep As Integer
        Dim Istr As String
        '
        Dim DataList() As String
        '
        Dim FileToOpen As StreamReader
        FileToOpen = New System.IO.StreamReader(fxx)
        Do
            Istr = FileToOpen.ReadLine()
            DataList = Istr.Split(",")
            Istr = DataList(0)
            If Istr = "＜サイクル番号、ステップ番号、時間＞" Then
                Icyc = CInt(DataList(1))
                Istep = CInt(DataList(2))
                ' Both numbers must match; the first matching marker wins, leaving the reader on
                ' the line after it.
                If Icyc = kcb And Istep = ksb Then Exit Do
            End If
        Loop
        Istr = FileToOpen.ReadLine()
        DataList = Istr.Split(",")
        ConcSurf(1) = CSng(DataList(2))
        n = 0
        For j = 1 To NL Step 1
            Istr = FileToOpen.ReadLine()
            Istr = FileToOpen.ReadLine()
            For Iread = 1 To Mesh(j) Step 1
                n = n + 1
                Istr = FileToOpen.ReadLine()
                DataList = Istr.Split(",")
                Tu(n) = CSng(DataList(1))
            Next Iread
        Next j
        Istr = FileToOpen.ReadLine()
        DataList = Istr.Split(",")
        ConcSurf(2) = CSng(DataList(2))
        ' ConcLB is filled from index 2 only; ConcLB(1) is never written here.
        If NL > 1 Then
            Istr = FileToOpen.ReadLine()
            For j = 2 To NL
                Istr = FileToOpen.ReadLine()
                DataList = Istr.Split(",")
                ConcLB(j) = CSng(DataList(1))
            Next j
        End If
        FileToOpen.Close()
    End Sub
    '
    Private Sub CfileInpS(ByVal fxx As String)
        ' Reads a single result set with the FileOpen and Input functions instead of a
        ' StreamReader. Input returns one comma-separated field per call, so labels and counters
        ' in front of each value go into the throwaway Istr and Istep, while ConcSurf, Tu and
        ' ConcLB fill in the same order as in CfileInpSU.
        Dim Ifile, Iread, j, n, Istep As Integer
        Dim Istr As String
        '
        Istr = ""
        ' FreeFile gives an unused file number, which every Input call and FileClose below must
        ' use.
        Ifile = FreeFile()
        FileOpen(Ifile, fxx, OpenMode.Input)
        '
        Input(Ifile, Istr)
        '
        Input(Ifile, Istr)
        ' LineInput consumes whole lines, unlike Input, so these three lines are skipped entirely.
        For Iread = 1 To 3 Step 1
            Istr = LineInput(Ifile)
        Next Iread
        Input(Ifile, Istr)
        Input(Ifile, Istep)
        Input(Ifile, ConcSurf(1))
        n = 0
        For j = 1 To NL Step 1
            Input(Ifile, Istr)
            Input(Ifile, Istep)
            Input(Ifile, Istr)
            For Iread = 1 To Mesh(j) Step 1
                n = n + 1
                Input(Ifile, Istep)
                Input(Ifile, Tu(n))
            Next Iread
        Next j
        Input(Ifile, Istr)
        Input(Ifile, Istep)
        Input(Ifile, ConcSurf(2))
        If NL > 1 Then
            Input(Ifile, Istr)
            For j = 2 To NL
                Input(Ifile, Istr)
                Input(Ifile, ConcLB(j))
            Next j
        End If
        FileClose(Ifile)
    End Sub
    '
    Private Sub CfileInpSU(ByVal fxx As String)
        ' Reads the single result set that follows a fixed five-line header, in the same layout as
        ' the block read by CfileInp2U; Load uses it when Mstat is 0.
        Dim Iread As Integer, j As Integer, n As Integer
        Dim Istr As String
        Dim DataList() As String
        '
        Dim FileToOpen As StreamReader
        FileToOpen = New System.IO.StreamReader(fxx)
        ' Five lines are skipped: two here and three in the loop below.
        Istr = FileToOpen.ReadLine()
        Istr = FileToOpen.ReadLine()
        For Iread = 1 To 3 Step 1
            Istr = FileToOpen.ReadLine()
        Next Iread
        Istr = FileToOpen.ReadLine()
        DataList = Istr.Split(",")
        ConcSurf(1) = CSng(DataList(2))
        n = 0
        For j = 1 To NL Step 1
            Istr = FileToOpen.ReadLine()
            Istr = FileToOpen.ReadLine()
            For Iread = 1 To Mesh(j) Step 1
                n = n + 1
                Istr = FileToOpen.ReadLine()
                DataList = Istr.Split(",")
                Tu(n) = CSng(DataList(1))
            Next Iread
        Next j
        Istr = FileToOpen.ReadLine()
        DataList = Istr.Split(",")
        ConcSurf(2) = CSng(DataList(2))
        If NL > 1 Then
            Istr = FileToOpen.ReadLine()
            For j = 2 To NL
                Istr = FileToOpen.ReadLine()
                DataList = Istr.Split(",")
                ConcLB(j) = CSng(DataList(1))
            Next j
        End If
        FileToOpen.Close()
    End Sub
    '
    Private Sub ColorSet(ByVal kdiv As Integer, ByRef colorx As Color)
        ' Maps a color index 0 to 511 onto a blue to red scale in four ramps of 128 indexes; n
        ' picks the ramp and k is the offset within it. Example: kdiv 300 gives n 2 and k 44, so
        ' the color is (88, 255, 0). Ramp starts: 0 is (0, 0, 127), 128 is (0, 93, 255), 256 is
        ' (0, 255, 0), 384 is (255, 255, 0); 511 ends at (255, 1, 0).
        Dim k, n As Integer
        ' An index outside 0 to 511 matches no case, leaving colorx as the caller passed it.
        n = Int(kdiv / 128)
        Select Case n
            Case 3    '濃黄色～深赤色
                k = kdiv - 384
                colorx = Color.FromArgb(255, 255 - 2 * k, 0)    '濃黄～赤
            Case 2    '濃黄緑色～濃黄色
                k = kdiv - 256
                colorx = Color.FromArgb(2 * k, 255, 0)    '黄緑～黄
            Case 1    '青緑色～濃黄緑色(寒色)
                k = kdiv - 128
                colorx = Color.FromArgb(0, CInt(93 + 1.25 * k), 255 - 2 * k)   '緑～黄緑
            Case 0
                colorx = Color.FromArgb(0, CInt(0.75 * kdiv), 127 + kdiv)
        End Select
    End Sub
    '
    Private Sub DivSet(ByRef kstart As Integer, ByRef kend As Integer, ByVal ndiv As Integer, _
                       ByVal zmax As Single, ByVal zmin As Single)
        ' Finds which thresholds a segment spanning zmin to zmax can touch: kstart is the highest
        ' threshold at or below zmin (0 if zmin is below all), kend the highest at or below zmax
        ' (ndiv if zmax reaches the top). Example with Zstd 0, 10, 20, 30, 40 and values 12 to 27:
        ' kstart 1, kend 2. kstart is -1, with kend untouched, when the span lies wholly below
        ' Zstd(0) or above Zstd(ndiv), telling IsoDraw to skip the segment.
        Dim k As Integer
        Dim Iset As Integer
        '
        If zmax < Zstd(0) Then kstart = -1 : Exit Sub
        If zmin > Zstd(ndiv) Then kstart = -1 : Exit Sub
        '
        If zmin < Zstd(0) Then
            kstart = 0
        Else
            Iset = 0
            For k = 1 To ndiv Step 1
                If zmin < Zstd(k) Then
                    kstart = k - 1
                    Iset = 1
                    Exit For
                End If
            Next k
            ' Reached only when zmin equals Zstd(ndiv), since larger values returned above.
            If Iset = 0 Then kstart = ndiv
        End If
        If zmax >= Zstd(ndiv) Then
            kend = ndiv
        Else
            ' zmax is at least Zstd(0) here, so this downward search always sets kend.
            For k = ndiv - 1 To 0 Step -1
                If zmax >= Zstd(k) Then
                    kend = k
                    Exit For
                End If
            Next k
        End If
    End Sub
    '
    Private Sub DrawAreaSet()
        ' The plot rectangle keeps 40 pixels on the left, top and bottom and 190 on the right,
        ' where IsoDraw puts the legend bar at Xupper + 45 with labels beyond it. It reads the
        ' picture box size, so it must run after any resize.
        Xlower = 40
        Xupper = PictureBox1.Width - 190
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub
    '
    Private Sub DrawExecute(ByRef gr As Graphics)
        ' Chooses one scale for both axes so layers KL1 to KL2 and the height WidthL fit the plot
        ' rectangle, writes the label text, then draws legend and profile with IsoDraw.
        Dim bufL As String, bufR As String
        Dim j As Integer
        Dim Wtot, Htot As Single
        Dim Zmax, Zmin, Xmm, Ymm As Single
        '
        Dim dpi1, dpi2 As Single
        Dim Width0, Height0 As Single
        '
        dpi1 = gr.DpiX   ' ワールドグラフィックスをページユニット
        dpi2 = gr.DpiY   ' 単位で表すドットと
        '                  ピクセル単位で表すデバイスの解像度
        Width0 = Xupper - Xlower
        Height0 = Yupper - Ylower
        ' Cfix stores the vertical to horizontal resolution ratio of this Graphics for shared use.
        Cfix = dpi2 / dpi1
        '
        Wtot = 0.0#
        For j = KL1 To KL2
            Wtot = Wtot + Rlength(j)
        Next j
        Htot = WidthL
        ' Example: a 520 by 370 pixel area with total length 100 and WidthL 10 gives 5.2 and 37;
        ' the smaller, 5.2, becomes XYscale so the drawing fits both ways without distortion.
        Xmm = Width0 / Wtot
        Ymm = Height0 / Htot
        XYscale = Ymm
        If Xmm < Ymm Then XYscale = Xmm
        '
        Call RangeCalc(KL1, KL2, Zmax, Zmin)
        bufL = "濃度MIN、MAX、分割数＝" + Str(ConcMin)
        bufL = bufL + "、" + Str(ConcMax) + "、" + Str(Nconc)
        bufR = "        作画範囲の濃度＝" + Str(Zmin) + "～" + Str(Zmax)
        LabBuf = bufL + bufR
        Label1.Text = Title + Space(7) + Lab4Buf + ControlChars.CrLf _
                            + LabBuf + Space(7) + Lab5Buf
        Call IsoDraw(gr, KL1, KL2, Nconc, ConcMin, ConcMax)
        System.Windows.Forms.Application.DoEvents()
    End Sub
    '
    Private Sub ElemDraw(ByRef gr As Graphics, ByVal kstart As Integer, ByVal kend As Integer, _
                         ByVal ndiv As Integer, ByVal yi As Single, ByVal yj As Single, _
                         ByVal zmax As Single, ByVal zmin As Single)
        ' Paints one segment between screen x Xbuf(1) and Xbuf(2), spanning y from yi to yj, from
        ' its end values Zdumy(1) and Zdumy(2). The band between thresholds k-1 and k takes color
        ' Kstd(k), as in the legend. A constant segment is handled whole; otherwise it is cut at
        ' each threshold it crosses, pieces filled in fill mode, while line mode (Kcolorfill 0)
        ' only draws a vertical line at each crossing.
        Dim IsetL, ISet, IsetS, IsetE, k, n As Integer
        Dim a1, a2, aa, Xratio As Single
        Dim Xsect As Single
        Dim Z0 As Single = Zstd(0)
        Dim colorD As Color
        Dim Xsectold As Single
        Dim Compare2zmax As Integer, Compare2zmin As Integer
        '
        Compare2zmax = 0
        ' Set when the larger end lies above the top threshold; the piece above the last crossing
        ' is then left unfilled.
        If zmax > Zstd(ndiv) Then Compare2zmax = 1
        Compare2zmin = 0
        ' Equal ends allow no interpolated crossing, so the whole segment takes one color.
        If zmax = zmin Then Compare2zmin = 1
        '
        '小モデルで捨象できない位置反を越える場合
        If Compare2zmin > 0 Then
            '中央ブロックの上下両端に位置する値の場合
            IsetL = 0
            ' A constant value exactly on threshold kstart gets that threshold's color, and in
            ' line mode its outline; otherwise fill mode uses the band above, capped at ndiv.
            If zmax = Zstd(kstart) Then IsetL = 1
            If Kcolorfill = 0 Or IsetL > 0 Then
                ISet = kstart
            Else
                If kstart < ndiv Then
                    ISet = kstart + 1
                Else
                    ISet = ndiv
                End If
            End If
            If Kcolorfill > 0 Or IsetL > 0 Then
                Call ColorSet(Kstd(ISet), colorD)
                Call WholeElem(gr, colorD, yi, yj)
            End If
        Else
            '階段境界からを求める
            IsetS = 0
            '
            For k = kstart To kend Step 1
                Call ColorSet(Kstd(k), colorD)
                Dim objPen As New Pen(colorD)
                ISet = 0
                ' a1 and a2 are the threshold's distances from the two ends; a product of zero or
                ' less puts the threshold between them, ends included.
                a1 = Zstd(k) - Zdumy(1)
                a2 = Zstd(k) - Zdumy(2)
                If (a1 * a2) <= 0 Then
                    ISet = 1
                    aa = Math.Abs(Zdumy(1) - Zdumy(2))
                    ' Xratio is the fraction of the way from end 1 to the crossing; aa is not zero
                    ' because equal ends took the branch above. Values within 0.0001 of 0 or 1
                    ' snap to the end. Example: ends 12 and 27 at x 100 and 160 with threshold 20
                    ' give 8/15 = 0.533 and Xsect 132.
                    Xratio = Math.Abs(a1 / aa)
                    If Xratio < 0.0001 Then
                        Xratio = 0.0#
                    ElseIf Math.Abs(Xratio - 1.0#) < 0.0001 Then
                        Xratio = 1.0#
                    End If
                    Xsect = (1.0# - Xratio) * Xbuf(1) _
                          + Xratio * Xbuf(2)
                End If
                If ISet > 0 Then
                    'ISetS=0の時は左端正位置端を求める必要あり
                    If IsetS = 0 Then
                        ' On the first crossing, the piece from the lower-valued end to the
                        ' crossing lies below threshold k and is filled with Kstd(k); in line
                        ' mode, or when the lower end sits exactly on the threshold, only the line
                        ' is drawn.
                        If Kcolorfill = 0 Or zmin = Zstd(k) Then
                            '小モデル境界での描画のみ'
                            gr.DrawLine(objPen, Xsect, yi, Xsect, yj)
                        Else
                            For n = 1 To 2 Step 1
                                If Zdumy(n) < Zstd(k) Then
                                    Xsectold = Xbuf(n)
                                    Exit For
                                End If
                            Next n
                            Call SectDraw(gr, Xsectold, Xsect, yi, yj, colorD)
                        End If
                    Else
                        '小モデルの内部の左右境界位置
                        If Kcolorfill = 0 Then
                            '小モデル境界の線引き'
                            gr.DrawLine(objPen, Xsect, yi, Xsect, yj)
                        Else
                            ' Later crossings fill from the previous crossing to this one, the
                            ' band between thresholds k-1 and k.
                            Call SectDraw(gr, Xsectold, Xsect, yi, yj, colorD)
                        End If
                    End If
                    'zmax が最上端と異なる時は右端の境界が無い
                    'zmax が最上端と異なる場合にはIsetS=1とする
                    If k = kend Then    '最終側小モデル境界'
                        ' After the last candidate threshold, fill mode paints from the crossing
                        ' to the higher-valued end with the band above, unless zmax lies above the
                        ' top threshold or exactly on this one.
                        If ISet > 0 And Compare2zmax = 0 Then
                            If Kcolorfill > 0 And zmax > Zstd(k) Then
                                If k < ndiv Then
                                    IsetE = k + 1
                                Else
                                    IsetE = ndiv
                                End If
                                Call ColorSet(Kstd(IsetE), colorD)
                                Xsectold = Xsect
                                For n = 1 To 2 Step 1
                                    If Zdumy(n) > Zstd(k) Then
                                        Xsect = Xbuf(n)
                                        Exit For
                                    End If
                                Next n
                                Call SectDraw(gr, Xsectold, Xsect, yi, yj, colorD)
                            End If
                        End If
                    Else
                        ' The next threshold's piece starts at this crossing.
                        IsetS = 1
                        Xsectold = Xsect
                    End If
                ElseIf kstart = kend Then
                    ' No crossing with a single candidate means the segment lies inside one band,
                    ' so fill mode paints it edge to edge with the band above kstart. Example:
                    ' ends 12 and 17 with thresholds 10 and 20 give kstart = kend = 1 and color
                    ' Kstd(2).
                    If Kcolorfill > 0 Then
                        If kstart < ndiv Then
                            IsetE = kstart + 1
                        Else
                            IsetE = ndiv
                        End If
                        Call ColorSet(Kstd(IsetE), colorD)
                        Xsectold = Xbuf(1)
                        Xsect = Xbuf(2)
                        Call SectDraw(gr, Xsectold, Xsect, yi, yj, colorD)
                    End If
                End If
                ' One Pen is made per threshold and disposed here on every path.
                objPen.Dispose()
            Next k
        End If
    End Sub
    '
    Private Sub InitDrawExe()
        ' Renders a fresh plot into PicImage and shows it, then resets zoom and pan so mouse
        ' redraws start from the unscaled bitmap. PicImage must be assigned first, since the
        ' Graphics is taken from PictureBox1.Image.
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        DrawRatio = 1.0#
        Xmove = 0.0#
        Ymove = 0.0#
        gr.Dispose()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    '
    Private Sub IsoDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, _
                        ByVal ndiv As Integer, ByVal z1 As Single, ByVal z2 As Single)
        ' Draws the legend and sets the thresholds, then paints every segment of layers k1 to k2
        ' and outlines each layer. The legend loop must fill Zstd and Kstd before any segment is
        ' classified.
        Dim Istr As String
        Dim k, n, m, kstart, kend As Integer
        Dim a1, a2, ytop, ybot, YII, deta, dZ As Single
        Dim Xmin, Xmax, dX, len, xlabel, x, y, y1, yy, Zmax, Zmin As Single
        Dim colorx As Color
        '
        Dim font0 As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim hposX() As Single, hposY(,) As Single
        '
        ReDim hposX(NL)
        ReDim hposY(NL, MeshMax)
        '
        dZ = z2 - z1
        deta = dZ / ndiv
        '
        Xmin = Xupper + 45
        Xmax = Xmin + 40
        xlabel = Xmax + 5
        y1 = Ylower
        len = 20
        ' Legend rows are 20 pixels apart, or 1 pixel beyond 20 divisions, built upward from y1 +
        ' len * ndiv.
        If ndiv > 20 Then len = 1
        dX = 4
        y = y1 + len * ndiv
        For k = 0 To ndiv Step 1
            If k < ndiv Then
                YII = z1 + dZ * k / ndiv
            Else
                ' The last threshold is set to z2 exactly, so rounding cannot leave it short of
                ' the top.
                YII = z2
            End If
            Zstd(k) = YII
            ' Example: with ndiv 10, threshold 3 gets CInt(153.3) = 153, in ColorSet's second
            ' ramp.
            Kstd(k) = CInt(511 * k / ndiv)
            Call ColorSet(Kstd(k), colorx)
            Dim objPen As New Pen(colorx)
            If k = 0 Then
                gr.DrawLine(objPen, Xmin, y, Xmax, y)
            Else
                y = y - len
                ' In fill mode each row above the first is a rectangle from this threshold's row
                ' to the previous one, yy, colored by its upper threshold.
                If Kcolorfill > 0 Then
                    Xdraw(1) = Xmin
                    Xdraw(2) = Xmax
                    Xdraw(3) = Xmax
                    Xdraw(4) = Xmin
                    Ydraw(1) = y
                    Ydraw(2) = y
                    Ydraw(3) = yy
                    Ydraw(4) = yy
                    Call PaintExe(gr, 4, colorx, 0)
                Else
                    gr.DrawLine(objPen, Xmin, y, Xmax, y)
                End If
            End If
            ' Beyond 20 divisions only thresholds 0, 64, 128, 192 and 256 get labels, since rows
            ' are then 1 pixel apart.
            If ndiv < 21 Or (k = 0 Or k = 64 Or k = 128 Or k = 192 Or k = 256) Then
                Istr = Str(YII)
                ytop = y - dX
                gr.DrawString(Istr, font0, Brushes.Black, xlabel, ytop)
            End If
            objPen.Dispose()
            yy = y
        Next k
        '
        x = 0.0#
        For k = k1 To k2 Step 1
            ' Example: a layer of length 10 with 5 cells starting at x 0 gets width 2, centers 1,
            ' 3, 5, 7 and 9, and x ends at 10, where the next layer begins.
            a1 = Rlength(k) / Mesh(k)
            hposX(k) = a1
            a2 = x + 0.5 * a1
            For n = 1 To Mesh(k) Step 1
                hposY(k, n) = a2
                a2 = a2 + a1
            Next n
            x = a2 - 0.5 * a1
        Next k
        '
        a1 = 0.0#
        ytop = 0.0
        ybot = Yupper
        YII = WidthL
        ' After passing through XYCalc, YII is used as the screen y of the profile's top edge;
        ' ybot is the bottom of the plot rectangle.
        Call XYCalc(a1, YII)
        '
        For k = k1 To k2 Step 1
            m = Mesh(k)
            ' Mesh(k) node centers give Mesh(k)+1 segments: a half cell from the layer's left edge
            ' to the first center, full cells between centers, and a half cell from the last
            ' center to the right edge; each segment takes the previous right end as its left end.
            For n = 0 To m Step 1
                Select Case n
                    Case 0
                        deta = 0.5 * hposX(k)
                        Xdumy(2) = hposY(k, 1)
                        Xdumy(1) = Xdumy(2) - deta
                        If k = 1 Then
                            ' The first layer starts from the surface value ConcSurf(1), later
                            ' layers from their boundary value ConcLB(k); KstartL(k) is the Tu
                            ' index of the layer's first node.
                            Zdumy(1) = ConcSurf(1)
                        Else
                            Zdumy(1) = ConcLB(k)
                        End If
                        kstart = KstartL(k)
                        Zdumy(2) = Tu(kstart)
                    Case Mesh(k)
                        deta = 0.5 * hposX(k)
                        Xdumy(1) = Xdumy(2)
                        Xdumy(2) = Xdumy(1) + deta
                        Zdumy(1) = Zdumy(2)
                        If k = NL Then
                            ' The last layer ends on ConcSurf(2), any other on the next layer's
                            ' boundary value.
                            Zdumy(2) = ConcSurf(2)
                        Else
                            Zdumy(2) = ConcLB(k + 1)
                        End If
                    Case Else
                        deta = hposX(k)
                        Xdumy(1) = Xdumy(2)
                        Xdumy(2) = Xdumy(1) + deta
                        Zdumy(1) = Zdumy(2)
                        ' kstart is a Tu index here and is read before DivSet reuses the variable.
                        kstart = KstartL(k) + n
                        Zdumy(2) = Tu(kstart)
                End Select
                Call LimitValue(Zmax, Zmin)
                Call DivSet(kstart, kend, ndiv, Zmax, Zmin)
                If kstart >= 0 Then
                    ' Reusing m does not change the outer loop, whose end was fixed when it
                    ' started.
                    For m = 1 To 2 Step 1
                        a1 = Xdumy(m)
                        Call XYCalc(a1, ytop)
                        Xbuf(m) = a1
                    Next m
                    Call ElemDraw(gr, kstart, kend, ndiv, ybot, YII, Zmax, Zmin)
                End If
            Next n
        Next k
        '
        a1 = hposY(k1, 1) - 0.5 * hposX(k1)
        len = 0.0
        Xmin = ybot - YII
        For k = k1 To k2 Step 1
            a2 = a1
            a1 = a1 + Rlength(k)
            x = a1
            Call XYCalc(a2, len)
            Call XYCalc(x, len)
            dX = x - a2
            gr.DrawRectangle(Pens.Black, a2, YII, dX, Xmin)
        Next k
        System.Windows.Forms.Application.DoEvents()
        '
    End Sub
    '
    Private Sub LimitValue(ByRef zmax As Single, ByRef zmin As Single)
        ' Sets zmin and zmax to the smaller and larger of the segment ends Zdumy(1) and Zdumy(2).
        Dim n As Integer
        '
        For n = 1 To 2 Step 1
            If n = 1 Then
                zmin = Zdumy(1)
                zmax = Zdumy(1)
            ElseIf Zdumy(n) < zmin Then
                zmin = Zdumy(n)
            ElseIf Zdumy(n) > zmax Then
                zmax = Zdumy(n)
            End If
        Next n
    End Sub
    '
    Private Sub OutlineDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, ByVal pa As Single)
        ' Draws one rectangle from model point (0, WidthL) to (pa, 0), both corners mapped through
        ' XYCalc; width and height are the differences of the mapped corners.
        Dim a1 As Single, len, a2, a4 As Single
        Dim yy, a3 As Single
        '
        a1 = 0.0#
        yy = WidthL
        Call XYCalc(a1, yy)
        a2 = pa
        len = 0.0#
        Call XYCalc(a2, len)
        a3 = a2 - a1
        a4 = len - yy
        gr.DrawRectangle(Pens.Black, a1, yy, a3, a4)
    End Sub
    '
    Private Sub RangeCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByRef zmax As Single, ByRef zmin As Single)
        ' Finds the smallest and largest values for the range label. With k1 0 or one layer it
        ' scans all Nall nodes plus both surface values; otherwise it seeds from ConcSurf(1) only
        ' when KL1 is 1, scans the chosen layers' nodes and adds ConcSurf(2) only when k2 is the
        ' last layer. ConcLB values are not included.
        Dim k, kst, kend, kset As Integer
        '
        If k1 = 0 Or NL = 1 Then
            zmax = ConcSurf(1)
            zmin = zmax
            For k = 1 To Nall Step 1
                If Tu(k) < zmin Then
                    zmin = Tu(k)
                ElseIf Tu(k) > zmax Then
                    zmax = Tu(k)
                End If
            Next k
            If ConcSurf(2) < zmin Then
                zmin = ConcSurf(2)
            ElseIf ConcSurf(2) > zmax Then
                zmax = ConcSurf(2)
            End If
        Else
            kset = 0
            If KL1 = 1 Then
                zmax = ConcSurf(1)
                zmin = zmax
                kset = 1
            End If
            For k = k1 To k2 Step 1
                kend = KstartL(k) + Mesh(k) - 1
                ' Each pass starts at layer k1's first node, so nodes are revisited; repeats do
                ' not change the minimum or maximum.
                For kst = KstartL(k1) To kend Step 1
                    If kset = 0 Then
                        kset = 1
                        zmax = Tu(kst)
                        zmin = zmax
                    ElseIf Tu(kst) < zmin Then
                        zmin = Tu(kst)
                    ElseIf Tu(kst) > zmax Then
                        zmax = Tu(kst)
                    End If
                Next kst
            Next k
            If k2 = NL Then
                If ConcSurf(2) < zmin Then
                    zmin = ConcSurf(2)
                ElseIf ConcSurf(2) > zmax Then
                    zmax = ConcSurf(2)
                End If
            End If
        End If
    End Sub
    '
    Private Sub SectDraw(ByRef gr As Graphics, ByVal xdivold As Single, ByVal xdiv As Single, _
                         ByVal yi As Single, ByVal yj As Single, ByVal colorx As Color)
        '
        Xdraw(1) = xdivold
        ' Fills the rectangle from x xdivold to xdiv between yi and yj by loading corners 1 to 4
        ' into the shared Xdraw and Ydraw arrays, which PaintExe reads with count 4.
        Xdraw(2) = xdiv
        Xdraw(3) = xdiv
        Xdraw(4) = xdivold
        Ydraw(1) = yi
        Ydraw(2) = yi
        Ydraw(3) = yj
        Ydraw(4) = yj
        Call PaintExe(gr, 4, colorx, 0)
        '
    End Sub
    '
    Private Sub WholeElem(ByRef gr As Graphics, ByVal colorx As Color, _
                          ByVal yi As Single, ByVal yj As Single)
        '
        If Kcolorfill > 0 Then
            ' Fill mode paints the whole segment from Xbuf(1) to Xbuf(2); line mode draws its top,
            ' right and bottom edges, leaving the left side open.
            Xdraw(1) = Xbuf(1)
            Xdraw(2) = Xbuf(2)
            Xdraw(3) = Xbuf(2)
            Xdraw(4) = Xbuf(1)
            Ydraw(1) = yi
            Ydraw(2) = yi
            Ydraw(3) = yj
            Ydraw(4) = yj
            Call PaintExe(gr, 4, colorx, 0)
        Else
            Dim objPen As New Pen(colorx)
            gr.DrawLine(objPen, Xbuf(1), yi, Xbuf(2), yi)
            gr.DrawLine(objPen, Xbuf(2), yi, Xbuf(2), yj)
            gr.DrawLine(objPen, Xbuf(2), yj, Xbuf(1), yj)
            objPen.Dispose()
        End If
    End Sub
    '
    Private Sub Button1_Click(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles Button1.Click
        '
        PrintDocument1.Print()
        ' Print has run the PrintPage handler by now; DoEvents lets the form refresh.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    '
    Private Sub Button2_Click(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    '
    Private Sub Button4_Click(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles Button4.Click
        '
        Call InitDrawExe()
    End Sub
    '
    Private Sub Button5_Click(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles Button5.Click
        '
        '...Screen size touroku
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        ' OptFileOut runs after the toggle, so it sees the new Kscreen.
        Call OptFileOut()
        '
        If Kscreen = 0 Then
            ' Mode 0 fills the primary screen's working area, leaving 184 by 114 pixels of client
            ' space around the picture box; mode 1 sets a fixed 950 by 600 window with a 750 by
            ' 450 picture.
            DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 114)
        Else
            SetDesktopBounds(0, 0, 950, 600)
            PictureBox1.Size = New Size(750, 450)
        End If
        '
        Call DrawAreaSet()
        ' The old bitmap is disposed and a new one made at the new picture size; DrawAreaSet has
        ' already read that size.
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()
    End Sub
    '
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown    'right,left,center click
        ' A middle-button press inside the picture sets the drag anchor; the last drawn position
        ' equals it, so releasing without moving adds nothing to the offset.
        If e.Button = MouseButtons.Middle Then
            If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                Xm0 = e.X
                Ym0 = e.Y
                Xm1 = e.X
                Ym1 = e.Y
            End If
        End If
    End Sub
    '
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        ' Focus lets the picture box receive MouseWheel events, which WinForms sends to the
        ' focused control.
        PictureBox1.Select()
    End Sub
    '
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim Width0, Height0 As Integer
        Dim a1, a2 As Single
        If e.Button = MouseButtons.Middle Then
            Dim eps As Integer = 5
            ' The bitmap is redrawn at the committed offset plus the drag distance only after a
            ' move of more than 5 pixels in either direction from both the anchor and the last
            ' drawn position.
            If Math.Abs(e.X - Xm0) > eps Or Math.Abs(e.Y - Ym0) > eps Then
                If Math.Abs(e.X - Xm1) > eps Or Math.Abs(e.Y - Ym1) > eps Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm1 = e.X
                        Ym1 = e.Y
                        '
                        a1 = Xmove + Xm1 - Xm0
                        a2 = Ymove + Ym1 - Ym0
                        ' Drawing goes straight to the screen at the current zoom; PicImage itself
                        ' is not changed.
                        Dim gr As Graphics = PictureBox1.CreateGraphics()
                        Width0 = DrawRatio * PicImage.Width
                        Height0 = DrawRatio * PicImage.Height
                        gr.Clear(Color.White)
                        gr.DrawImage(PicImage, a1, a2, Width0, Height0)
                        gr.Dispose()
                    End If
                End If
            End If
        End If
    End Sub
    '
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If e.Button = MouseButtons.Middle Then
            ' The drag distance is committed on release, so the next drag continues from here.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
    End Sub
    '
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim Width0, Height0 As Integer
        Dim pic_moveX, pic_moveY As Integer
        If e.Delta <> 0 Then
            ' Zooms by 1.1 or 0.9 about the cursor: the cursor's distance from the image corner is
            ' scaled by the same factor, keeping the same image point under it. Example: cursor x
            ' 300 and Xmove 100 zooming in turn 200 into 220, so Xmove becomes 80. The Integer
            ' variables round offsets and sizes to whole pixels.
            pic_moveX = e.X - Xmove
            pic_moveY = e.Y - Ymove
            Dim gr As Graphics = PictureBox1.CreateGraphics()
            Dim a1 As Single
            If e.Delta > 0 Then
                a1 = 1.1
            Else
                a1 = 0.9
            End If
            DrawRatio = a1 * DrawRatio
            Xmove = e.X - a1 * pic_moveX
            Ymove = e.Y - a1 * pic_moveY
            Width0 = DrawRatio * PicImage.Width
            Height0 = DrawRatio * PicImage.Height
            gr.Clear(Color.White)
            gr.DrawImage(PicImage, Xmove, Ymove, Width0, Height0)
            gr.Dispose()
        End If
    End Sub
    '
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs _
        ) Handles PrintDocument1.PrintPage
        '
        'セットされたｸﾞﾗﾌｨｯｸｽｵﾌﾞｼﾞｪｸﾄからGraphicsを取得する
        Dim g As Graphics = e.Graphics
        ' The page carries the title, the layer text from Label3, the range line LabBuf and the
        ' unzoomed plot bitmap scaled to 750 by 450 at (20, 80), whatever the screen's pan and
        ' zoom.
        Dim Istr As String
        'ＭＳ ゴシック、フォントサイズ12インスタンスを生成する
        Dim font1 = New System.Drawing.Font("ＭＳ ゴシック", 12)
        Dim font2 = New System.Drawing.Font("ＭＳ ゴシック", 10)
        'ブラシを作成する（ここでは黒）
        Dim blackBrush = New SolidBrush(Color.Black)
        '位置(20.0f, 20.0f)に"ＭＳ ゴシック12"を描画する
        g.DrawString(Title, font1, blackBrush, 20.0F, 20.0F)
        Istr = Label3.Text
        g.DrawString(Istr, font2, blackBrush, 20.0F, 40.0F)
        g.DrawString(LabBuf, font2, blackBrush, 20.0F, 60.0F)
        'イメージを表示
        g.DrawImage(PictureBox1.Image, 20, 80, 750, 450)

    End Sub
    '
    Private Sub Diff1DPos2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sizes the arrays, window and picture box, fills the labels, reads the result set chosen
        ' by the mode settings, then draws.
        Dim Istr As String
        Dim Iread As Integer
        Dim TimeP As Single
        '
        ReDim Xmouse(2), Ymouse(2), Zstd(Nconc), Kstd(Nconc)
        If Kscreen = 0 Then
            DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 114)
        Else
            SetDesktopBounds(0, 0, 950, 600)
            PictureBox1.Size = New Size(750, 450)
        End If
        Label1.Text = Title
        If NL = 1 Then
            Istr = "単一層"
        Else
            Istr = "層番号(From、To)＝" + Str(KL1)
            Istr = Istr + "、" + Str(KL2)
        End If
        Label3.Text = Istr
        ' Mstat 0 reads the single result set; otherwise Nstep 1 selects a block by Ktime and a
        ' larger Nstep selects a cycle and step block.
        If Mstat = 0 Then
            Call CfileInpSU(Fy)
        Else
            If Nstep = 1 Then
                ' Example: TimeMax 100, Ntime 10 and Ktime 3 give time 30; the same Ktime picks
                ' the block, counting from 0.
                TimeP = TimeMax * Ktime / Ntime
                Lab5Buf = "時間＝" + Str(TimeP)
                Call CfileInp2U(Ktime, Fy)
                Lab4Buf = ""
            Else
                TimeP = 0.0#
                ' This sum is the length of one full cycle of Nstep steps.
                For Iread = 1 To Nstep Step 1
                    TimeP = TimeP + TimeStep(Iread)
                Next Iread
                ' The time is all steps of the finished cycles plus the first Kstep steps of the
                ' current one. Example: steps of 2 and 3 with Kcycle 3 and Kstep 1 give 2*5+2 =
                ' 12. Cycle 0, step 0 is the start, at time 0.
                TimeP = TimeP * Math.Max(Kcycle - 1, 0)
                '
                For Iread = 1 To Kstep Step 1
                    TimeP = TimeP + TimeStep(Iread)
                Next Iread
                Lab5Buf = "時間＝" + Str(TimeP)
                '
                Istr = "サイクル番号＝" + Str(Kcycle)
                Call CfileInp3U(Kcycle, Kstep, Fy)
                Lab4Buf = Istr + "、   ステップ番号＝" + Str(Kstep)
            End If
        End If
        ' The draw area and bitmap follow the sizing above, since both read the picture box's
        ' final size.
        Call DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()
    End Sub
    '
    Private Sub Diff1DPos2_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        ' Enforces a 950 by 600 minimum, refits the picture box, replaces the bitmap at the new
        ' size and redraws with zoom and pan reset, as InitDrawExe does.
        If Width < 950 Then Width = 950
        If Height < 600 Then Height = 600
        PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 114)
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage
        '
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        Call DrawAreaSet()
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        DrawRatio = 1.0#
        Xmove = 0.0#
        Ymove = 0.0#
        gr.Dispose()
    End Sub
End Class
