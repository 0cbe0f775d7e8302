' Displays a one-dimensional layered concentration profile as a colour-banded strip, one record at
' a time from the result file Fy, with stepping, an on-screen slideshow, JPEG slide export and
' printing. The load, step and slideshow paths read a record into the shared arrays Tu, ConcSurf,
' ConcLB and TimeAnal, then call DrawExecute. The reader is CfileInp2SU when Nstep is 1 and
' CfileInp3SU, by cycle and step, otherwise. DrawExecute sets the scale and calls IsoDraw, which
' builds the thresholds Zstd and Kstd and the legend, then walks each layer in half and full
' cells, passing each to DivSet and ElemDraw for contour lines or filled bands. Zstd and Kstd are
' sized in the Load handler, and DrawAreaSet must run before any drawing.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Public Class Diff1DPos3
    ''' <summary>
    ''' Bitmap shown in PictureBox1 and drawn on by InitDrawExe; the step and slideshow handlers
    ''' dispose it and replace it at the current PictureBox size before each redraw.
    ''' </summary>
    Dim PicImage As Bitmap
    Dim Fx As String
    Dim KfileOK As Integer
    ''' <summary>
    ''' Time of the record most recently read by CfileInp2SU or CfileInp3SU; DrawExecute prints it
    ''' in the header.
    ''' </summary>
    Dim TimeAnal As Single
    ''' <summary>
    ''' Seconds the slideshow waits per frame, read from TextBox1 with Val, so non-numeric text
    ''' gives 0 and no wait.
    ''' </summary>
    Dim TimeWait As Single
    ''' <summary>
    ''' Palette index from 0 to 511 for each threshold in Zstd, filled by IsoDraw and passed to
    ''' ColorSet; both arrays are sized 0 to Nconc in the Load handler.
    ''' </summary>
    Dim Kstd() As Integer
    ''' <summary>
    ''' Slots 1 and 2 hold the left and right ends of the element being drawn: Xdumy in model x,
    ''' Xbuf the same points after XYCalc, Zdumy the concentrations there; slot 0 is not used. Zstd
    ''' holds the ascending threshold values of the colour scale.
    ''' </summary>
    Dim Xbuf(2), Xdumy(2), Zdumy(2), Zstd() As Single

    ''' <summary>
    ''' Opens fxx afresh, so the search for step kset always begins at the top of the file; used for
    ''' single jumps, while the slideshow and export call CfileInp2SU on one long-lived reader.
    ''' </summary>
    Private Sub CfileInp2(kset As Integer, fxx As String)
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(fxx)
        CfileInp2SU(kset, sr)
        sr.Close()
    End Sub

    ''' <summary>
    ''' Reads one time-step record from sr into the shared arrays. The search only moves forward
    ''' from the reader's position, so a caller keeping one reader open must ask for steps in
    ''' ascending order; a step already passed is not found, and at end of file ReadLine returns
    ''' Nothing and the Split call raises an exception.
    ''' </summary>
    Private Sub CfileInp2SU(kset As Integer, sr As System.IO.StreamReader)

        Dim sline As String
        Dim est() As String
        Dim kstp, ks, k, kdid As Integer
        Dim time As Single

        Do
            sline = sr.ReadLine()
            est = sline.Split(",")
            sline = est(0)
            ' A header is recognised by its first field matching the marker literal; fields 2 and
            ' 3 then hold the step number and its time.
            If sline = "＜時間メッシュ番号、時間＞" Then
                kstp = CInt(est(1))
                time = CSng(est(2))
                If kstp = kset Then Exit Do
            End If
        Loop

        TimeAnal = time

        'initial concentration
        sline = sr.ReadLine()
        est = sline.Split(",")
        ' The line after the header carries the left boundary concentration in its third field.
        ConcSurf(1) = CSng(est(2))

        ' kdid runs across all layers, so Tu is filled as one array in file order; with Mesh
        ' values 3 and 2 it fills Tu(1) to Tu(5).
        kdid = 0
        For ks = 1 To NL
            sline = sr.ReadLine()
            ' Two lines before each layer's node rows are skipped unread; each node row gives the
            ' concentration in its second field.
            sline = sr.ReadLine()
            For k = 1 To Mesh(ks)
                kdid = kdid + 1
                sline = sr.ReadLine()
                est = sline.Split(",")
                Tu(kdid) = CSng(est(1))
            Next
        Next

        sline = sr.ReadLine()
        est = sline.Split(",")
        ' The line after the last layer gives the right boundary concentration in its third field.
        ConcSurf(2) = CSng(est(2))

        ' After one skipped line, NL-1 rows give ConcLB(2) to ConcLB(NL), which IsoDraw uses as
        ' the left-edge value of each layer after the first; ConcLB(1) is not set here.
        If NL > 1 Then
            sline = sr.ReadLine()
            For ks = 2 To NL
                sline = sr.ReadLine() : est = sline.Split(",")
                ConcLB(ks) = CSng(est(1))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as CfileInp2 but for files organised by cycle and step; the reader is opened and closed
    ''' around each call.
    ''' </summary>
    Private Sub CfileInp3(kcb As Integer, ksb As Integer, fxx As String)
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(fxx)
        CfileInp3SU(kcb, ksb, sr)
        sr.Close()
    End Sub

    ''' <summary>
    ''' Reads the record for cycle kcb and step ksb, moving forward from the reader's position, and
    ''' sets Kcycle and Kstep to that pair. The layout after the header matches CfileInp2SU, so a
    ''' change in the file format must be made in both.
    ''' </summary>
    Private Sub CfileInp3SU(kcb As Integer, ksb As Integer, sr As System.IO.StreamReader)

        Dim sline As String
        Dim est() As String
        Dim kcyc, kstp, ks, k, kdid As Integer
        Dim time As Single

        Do
            sline = sr.ReadLine()
            est = sline.Split(",")
            sline = est(0)
            ' Both cycle (field 2) and step (field 3) must match; the record's time is in field 4.
            If sline = "＜サイクル番号、ステップ番号、時間＞" Then
                kcyc = CInt(est(1))
                kstp = CInt(est(2))
                If kcyc = kcb And kstp = ksb Then Exit Do
            End If
        Loop

        time = CSng(est(3))
        Kcycle = kcb
        Kstep = ksb

        TimeAnal = time

        'initial concentration
        sline = sr.ReadLine()
        est = sline.Split(",")
        ConcSurf(1) = CSng(est(2))

        kdid = 0
        For ks = 1 To NL
            sline = sr.ReadLine()
            sline = sr.ReadLine()
            For k = 1 To Mesh(ks)
                kdid = kdid + 1
                sline = sr.ReadLine()
                est = sline.Split(",")
                Tu(kdid) = CSng(est(1))
            Next
        Next

        sline = sr.ReadLine()
        est = sline.Split(",")
        ConcSurf(2) = CSng(est(2))

        If NL > 1 Then
            sline = sr.ReadLine()
            For ks = 2 To NL
                sline = sr.ReadLine() : est = sline.Split(",")
                ConcLB(ks) = CSng(est(1))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maps a palette index from 0 to 511 onto four bands 128 wide: band 0 runs from (0,0,127) to
    ''' (0,95,254), band 1 from (0,93,255) to (0,252,1), band 2 from (0,255,0) to (254,255,0), band
    ''' 3 from (255,255,0) to (255,1,0). Example: 300 falls in band 2 with k = 44, giving
    ''' (88,255,0). An index outside 0 to 511 matches no case and leaves colorx as passed in.
    ''' </summary>
    Private Sub ColorSet(kdiv As Integer, ByRef colorx As Color)
        'colorfilling color set (B-Y culor)

        Dim k As Integer


        Select Case CInt(Int(kdiv / 128.0))
            Case 0 'black --> cyan
                colorx = Color.FromArgb(0, CInt(0.75 * kdiv), 127 + kdiv)
            Case 1  'blue  --> green
                k = kdiv - 128 : colorx = Color.FromArgb(0, CInt(93 + 1.25 * k), 255 - 2 * k)
            Case 2  'green --> yellow
                k = kdiv - 256 : colorx = Color.FromArgb(2 * k, 255, 0)
            Case 3  'yellow -->red
                k = kdiv - 384 : colorx = Color.FromArgb(255, 255 - 2 * k, 0)
        End Select
    End Sub


    ''' <summary>
    ''' Finds which thresholds in Zstd(0..ndiv) an element spanning zmin to zmax touches. Kstart
    ''' becomes the last threshold not above zmin (0 when zmin is below Zstd(0), ndiv when it equals
    ''' the top one), and kend the last threshold not above zmax. Example: Zstd 0, 10, 20, 30 with
    ''' zmin 12 and zmax 25 gives Kstart 1 and kend 2. An element wholly below or above the scale
    ''' returns Kstart = -1 and leaves kend unchanged.
    ''' </summary>
    Private Sub DivSet(ByRef Kstart As Integer, ByRef kend As Integer, _
            ndiv As Integer, zmax As Single, zmin As Single)
        'color division set for drawing

        'parameters	
        '%Kstart ：output		＊Kstart-th and/or Kstart +1 -th division
        '%zmax,zmin ：input parameters	(max and min)	
        '%Kdiv：color division No.
        '%ndiv ：number of color divisions

        'process is returned with kstart =-1, 	Over/Under of  the range of the divisions
        'parameter for drawing	Xdiv,Kdiv(1 or 2),ndiv,zmax,zmin

        Dim i, ib As Integer

        ' These range tests and the scans below rely on Zstd being ascending, as IsoDraw builds
        ' it.
        If zmax < Zstd(0) Then 'return kstart =-1
            Kstart = -1 : Exit Sub
        End If

        If zmin > Zstd(ndiv) Then 'return kstart =-1
            Kstart = -1 : Exit Sub
        End If

        If zmin < Zstd(0) Then
            Kstart = 0
        Else

            ib = 0
            For i = 1 To ndiv
                If zmin < Zstd(i) Then
                    Kstart = i - 1
                    ib = 1 : Exit For
                End If
            Next

            If ib = 0 Then Kstart = ndiv
        End If


        If zmax >= Zstd(ndiv) Then
            kend = ndiv : Exit Sub
        End If

        ' zmax is at least Zstd(0) at this point, so this downward scan always sets kend.
        For i = ndiv - 1 To 0 Step -1
            If zmax >= Zstd(i) Then
                kend = i : Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets the pixel frame of the strip inside PictureBox1: 40-pixel margins on three sides and
    ''' 205 on the right, leaving room for the legend IsoDraw places from Xupper+45 to Xupper+85 and
    ''' its labels beyond. It must run after each PictureBox resize and before drawing.
    ''' </summary>
    Private Sub DrawAreaSet()

        Xlower = 40.0
        Xupper = PictureBox1.Width - 205
        Ylower = 40.0
        Yupper = PictureBox1.Height - 40

    End Sub

    ''' <summary>
    ''' Draws one frame: a header with the plotted concentration range, the cycle and step (left out
    ''' when Nstep is 1) and the time, then the strip. The header range comes from RangeCalc over
    ''' layers KL1 to KL2, while the colour scale always spans ConcMin to ConcMax in Nconc steps, so
    ''' the two ranges can differ.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)

        Dim s1, comline As String
        Dim f1 As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        Dim sbrush As Brush = New SolidBrush(Color.Black)
        Dim kl As Integer
        Dim resolx, resoly, Width0, Height0 As Single
        Dim alfx, alfy, Wtot, Htot As Single
        Dim zmax, zmin As Single

        If Nstep = 1 Then
            s1 = ""
        Else
            comline = "サイクル番号＝" + Str(Kcycle)
            s1 = comline + "、   ステップ番号＝" + Str(Kstep)
        End If

        comline = s1 + "    時間＝" + Str(TimeAnal)

        RangeCalc(KL1, KL2, zmax, zmin)
        s1 = "作画範囲の濃度＝" + Str(zmin) + "～" + Str(zmax)
        comline = s1 + "    " + comline
        gr.DrawString(comline, f1, sbrush, 10, 10)

        resolx = gr.DpiX
        resoly = gr.DpiY
        Width0 = Xupper - Xlower
        Height0 = Yupper - Ylower
        ' Cfix records the vertical-to-horizontal resolution ratio of the target surface.
        Cfix = resoly / resolx

        Wtot = 0.0
        For kl = KL1 To KL2
            Wtot = Wtot + Rlength(kl)
        Next
        Htot = WidthL
        ' XYscale is the smaller fit, so the shown layers keep one scale on both axes and fill the
        ' tighter direction. Example: a 500 by 300 pixel area with total length 10 and WidthL 2
        ' gives alfx 50 and alfy 150, so XYscale is 50.
        alfx = Width0 / Wtot
        alfy = Height0 / Htot


        XYscale = alfy
        If alfx < alfy Then XYscale = alfx

        IsoDraw(gr, KL1, KL2, Nconc, ConcMin, ConcMax)

        ' DoEvents lets the form repaint between frames of the slideshow and export loops.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Draws one element, whose end values Zdumy(1) and Zdumy(2) sit at pixel x Xbuf(1) and
    ''' Xbuf(2), between rows yi and yj. With Kcolorfill 0 it draws a vertical line at each
    ''' threshold crossed; otherwise it paints each stretch between crossings in the colour of the
    ''' threshold at its upper end.
    ''' </summary>
    Private Sub ElemDraw(ByRef gr As Graphics, kstart As Integer, _
        kend As Integer, ndiv As Integer, yi As Single, yj As Single, _
        zmax As Single, zmin As Single)




        'parameters (input)		
        '%Kstart,kend： output	the staer,end num. of the division		
        '%Xdiv %Xbuf(1) ,Xbuf(2)=  x coordiate of the upper and the lower element 	
        '%Kstd()：color division No.		
        '%Zstd()：value of the color divisions 	
        '%zmax,zmin ：input parameters	@zmax,zmin 	    
        '%yi, yj:  y location of the uppper and the lower element

        'process is returned with kstart =-1, 	Over/Under of  the range of the divisions
        'the whole routine is done by one cycle do--loop
        '-------parameter for drawing	Xdiv(),Kdiv,ndiv,zmax,zmin		

        Dim i, i0, i1, i2, ig, ich, ics, knd As Integer
        Dim yminus, ysign1, yrate, xdivold, xold As Single
        Dim kdivarea As Boolean
        Dim colorx As Color

        ' ics = 1 marks an element whose top lies above the last threshold; the final fill after
        ' the last crossing is then skipped.
        If zmax > Zstd(ndiv) Then
            ics = 1
        Else
            ics = 0
        End If

        ' Equal end values mean a flat element with no crossing: it is painted whole, or, in line
        ' mode, outlined only when it sits exactly on a threshold.
        If zmax <> zmin Then GoTo Lab100

        'single division (not plural divisions)
        If zmax = Zstd(kstart) Then
            ich = 1
        Else
            ich = 0
        End If


        ' A flat element between thresholds takes the colour of the threshold above it (kstart+1,
        ' capped at ndiv); one lying on a threshold takes that threshold's colour.
        If Kcolorfill = 0 Or ich > 0 Then
            knd = kstart
        Else

            If kstart < ndiv Then
                knd = kstart + 1
            Else
                knd = ndiv
            End If
        End If

        If Kcolorfill > 0 Or ich > 0 Then

            ColorSet(Kstd(knd), colorx)
            WholeElem(gr, colorx, yi, yj)
        End If
        GoTo Lab999

Lab100:
        ' ig becomes 1 after the first crossing, and xold then holds that crossing's x so the next
        ' band fills from there.
        ig = 0
        For i = kstart To kend

            ColorSet(Kstd(i), colorx)
            Dim gpen As New Pen(colorx)

            'check of passing a specific division line
            kdivarea = False
            yminus = Zstd(i) - Zdumy(1)
            ysign1 = Zstd(i) - Zdumy(2)
            ' Threshold i lies between the end values when its differences to them differ in sign
            ' or one is zero. Its x is interpolated linearly: ends 10 and 30 at x 100 and 200 with
            ' threshold 15 give yrate 5/20 = 0.25 and x 125. The division is safe because flat
            ' elements left earlier; ratios within 0.0001 of 0 or 1 snap to the ends.
            If yminus * ysign1 <= 0 Then 'passing the line
                kdivarea = True
                yrate = Math.Abs(Zdumy(1) - Zdumy(2))
                yrate = Math.Abs(yminus / yrate)
                If yrate < 0.0001 Then
                    yrate = 0.0
                ElseIf Math.Abs(yrate - 1) < 0.0001 Then
                    yrate = 1
                End If
                xdivold = (1 - yrate) * Xbuf(1) + yrate * Xbuf(2)
            End If

            If kdivarea Then 'passing a specific division line
                If ig = 0 Then
                    If Kcolorfill = 0 Or zmin = Zstd(i) Then
                        gr.DrawLine(gpen, xdivold, yi, xdivold, yj)
                    Else
                        ' The first band is filled from whichever end lies below the threshold up
                        ' to the crossing; when zmin equals the threshold there is no band below,
                        ' so only a line is drawn.
                        For i0 = 1 To 2
                            If Zdumy(i0) < Zstd(i) Then xold = Xbuf(i0) : Exit For
                        Next
                        SectDraw(gr, xold, xdivold, yi, yj, colorx)
                    End If
                Else

                    If Kcolorfill = 0 Then
                        gr.DrawLine(gpen, xdivold, yi, xdivold, yj)
                    Else
                        SectDraw(gr, xold, xdivold, yi, yj, colorx)
                    End If
                End If


                ' After the last crossing, the part of the element above it is filled with the
                ' next threshold's colour, but only in fill mode and when the element stays within
                ' the scale.
                If (i = kend) Then

                    If kdivarea And ics = 0 Then
                        If Kcolorfill > 0 And zmax > Zstd(i) Then

                            If i < ndiv Then
                                i1 = i + 1
                            Else
                                i1 = ndiv
                            End If

                            ColorSet(Kstd(i1), colorx)
                            xold = xdivold
                            For i2 = 1 To 2
                                ' The end whose value exceeds the threshold becomes the far edge
                                ' of this final band.
                                If Zdumy(i2) > Zstd(i) Then xdivold = Xbuf(i2) : Exit For
                            Next
                            SectDraw(gr, xold, xdivold, yi, yj, colorx)
                        End If
                    End If
                Else
                    ig = 1 : xold = xdivold
                End If

            ElseIf kstart = kend And Kcolorfill > 0 Then
                ' With no crossing and kstart = kend the element lies strictly inside one band, so
                ' it is filled whole with the colour of the threshold above kstart.
                If kstart < ndiv Then
                    i1 = kstart + 1
                Else
                    i1 = ndiv
                End If
                ColorSet(Kstd(i1), colorx)
                xold = Xbuf(1) : xdivold = Xbuf(2)
                SectDraw(gr, xold, xdivold, yi, yj, colorx)
            End If
            gpen.Dispose()
        Next

Lab999:
    End Sub

    ''' <summary>
    ''' Reattaches PicImage to PictureBox1 and redraws the current data on it; callers must have
    ''' sized PicImage and run DrawAreaSet first.
    ''' </summary>
    Private Sub InitDrawExe()

        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Draws the colour legend, the strip for layers k1 to k2 and a black frame around each layer.
    ''' It also fills Zstd and Kstd, which DivSet and ElemDraw read, by splitting z1 to z2 into ndiv
    ''' equal steps, so this must happen before any element is drawn.
    ''' </summary>
    Private Sub IsoDraw(ByRef gr As Graphics, k1 As Integer, k2 As Integer, _
                        ndiv As Integer, z1 As Single, z2 As Single)

        Dim i, k, kl, msum, kstart, kend As Integer
        Dim k08 As Integer
        Dim s1 As String
        Dim f1 As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        Dim rlen() As Single
        Dim ypbase, zc, dZ As Single
        Dim Dxcolorfill, Dycolorfill, Xrectu, XrectL, Xrect1, Xrect2, Ycolorfill, jsize As Single
        Dim dxrect, xdivold, xstart, xsave, yi, yj, yrate As Single
        Dim x0old, y0old As Single
        Dim zmax, zmin, xdiv(,) As Single
        Dim kred, klow As Integer

        Dim colorx As Color


        'parameters
        '%KL1,KL2=first and last of the layer number
        '%Nconc=number of division on vertical axis
        '%ConcMin, ConcMax :min and max of vertical axis	

        ReDim rlen(NL)
        ReDim xdiv(NL, MeshMax)

        dZ = z2 - z1

        'draw line of scale

        Xrect1 = Xupper + 45.0
        Xrect2 = Xrect1 + 40.0
        XrectL = Xrect2 + 5.0
        Ycolorfill = Ylower - 5

        Dycolorfill = 20
        If ndiv > 20 Then Dycolorfill = 1

        Dxcolorfill = 4.0
        ' The legend is built bottom-up: ypbase starts ndiv steps below Ycolorfill and rises one
        ' step per threshold, so each box spans from the previous threshold's y (y0old) to the
        ' current one; above 20 divisions each step is one pixel.
        ypbase = Ycolorfill + Dycolorfill * ndiv

        For kred = 0 To ndiv
            ' The last threshold is set to z2 exactly, free of rounding in z1 + dZ. Kstd spreads
            ' thresholds over palette indices 0 to 511: with ndiv 4 they are 0, 128, 256, 383 and
            ' 511.
            If kred < ndiv Then zc = z1 + dZ * kred / ndiv Else zc = z2
            Zstd(kred) = zc
            Kstd(kred) = CInt(511 * kred / ndiv)
            ColorSet(Kstd(kred), colorx)

            Dim gpen As New Pen(colorx)
            If kred = 0 Then
                gr.DrawLine(gpen, Xrect1, ypbase, Xrect2, ypbase)
            Else
                ypbase = ypbase - Dycolorfill

                If Kcolorfill > 0 Then
                    Xdraw(1) = Xrect1
                    Xdraw(2) = Xrect2
                    Xdraw(3) = Xrect2
                    Xdraw(4) = Xrect1
                    Ydraw(1) = ypbase
                    Ydraw(2) = ypbase
                    Ydraw(3) = y0old
                    Ydraw(4) = y0old
                    PaintExe(gr, 4, colorx, 0)
                Else
                    gr.DrawLine(gpen, Xrect1, ypbase, Xrect2, ypbase)
                End If
            End If


            ' Above 20 divisions only thresholds 0, 64, 128, 192 and 256 are labelled; Dxcolorfill
            ' serves here as a small upward offset for the text.
            If (ndiv < 21) Or (kred = 0) Or (kred = 64) Or (kred = 128) _
                Or (kred = 192) Or (kred = 256) Then
                s1 = Str(zc)
                yrate = ypbase - Dxcolorfill

                gr.DrawString(s1, f1, Brushes.Black, XrectL, yrate)
            End If

            gpen.Dispose()
            y0old = ypbase

        Next

        'full elements correction
        xstart = 0
        ' xdiv(kl,k) holds node k of layer kl at the centre of its cell in model units, with
        ' layers laid end to end from x = 0 at layer k1. Example: length 1 with 4 cells gives
        ' spacing 0.25, nodes 0.125, 0.375, 0.625 and 0.875, and the next layer starting at 1.0.
        For kl = k1 To k2

            dxrect = Rlength(kl) / Mesh(kl)
            rlen(kl) = dxrect
            xdivold = xstart + 0.5 * dxrect

            For k = 1 To Mesh(kl)
                xdiv(kl, k) = xdivold
                xdivold = xdivold + dxrect
            Next


            xstart = xdivold - 0.5 * dxrect
        Next

        'initialization
        XrectL = 0.0 : yrate = 0.0
        ' yi is the bottom row in pixels; yj starts as WidthL in model units and goes through
        ' XYCalc with x = 0 before serving as the strip's top row.
        yi = Yupper
        yj = WidthL
        XYCalc(XrectL, yj)

        For kl = k1 To k2
            msum = Mesh(kl)

            ' Each layer is cut into Mesh(kl)+1 pieces: a half cell from the left edge to node 1,
            ' full cells between neighbouring nodes, and a half cell from the last node to the
            ' right edge. Each piece's right end becomes the next one's left end, so this order
            ' must hold.
            For k08 = 0 To msum
                Select Case k08
                    Case 0 'left side area
                        dxrect = 0.5 * rlen(kl)
                        Xdumy(2) = xdiv(kl, 1)
                        Xdumy(1) = Xdumy(2) - dxrect

                        If kl = 1 Then
                            ' The left edge value is ConcSurf(1) for layer 1 and ConcLB(kl)
                            ' otherwise; the right edge uses ConcSurf(2) for layer NL and
                            ' ConcLB(kl+1) otherwise.
                            Zdumy(1) = ConcSurf(1)
                        Else
                            Zdumy(1) = ConcLB(kl)
                        End If

                        klow = KstartL(kl)
                        Zdumy(2) = Tu(klow)
                    Case Mesh(kl) 'right side area
                        dxrect = 0.5 * rlen(kl)
                        Xdumy(1) = Xdumy(2)
                        Xdumy(2) = Xdumy(1) + dxrect
                        Zdumy(1) = Zdumy(2)

                        If kl = NL Then
                            Zdumy(2) = ConcSurf(2)
                        Else
                            Zdumy(2) = ConcLB(kl + 1)
                        End If


                    Case Else 'rorcal area 
                        dxrect = rlen(kl)
                        Xdumy(1) = Xdumy(2)
                        Xdumy(2) = Xdumy(1) + dxrect
                        Zdumy(1) = Zdumy(2)

                        ' KstartL(kl) is used as the Tu index of the layer's first node, so piece
                        ' k08 ends at node k08+1; KstartL 5 with k08 1 reads Tu(6).
                        klow = KstartL(kl) + k08
                        Zdumy(2) = Tu(klow)
                End Select

                'draw and color of each elements
                LimitValue(zmax, zmin)
                DivSet(kstart, kend, ndiv, zmax, zmin)

                ' Pieces wholly outside the scale are skipped; only pieces in range have their
                ' ends converted to pixel x through XYCalc and drawn.
                If kstart >= 0 Then
                    For i = 1 To 2
                        xsave = Xdumy(i)
                        XYCalc(xsave, yrate)
                        Xbuf(i) = xsave
                    Next

                    ElemDraw(gr, kstart, kend, ndiv, yi, yj, zmax, zmin)
                End If
            Next
        Next

        'cell frame drawing

        xdivold = xdiv(k1, 1) - 0.5 * rlen(k1)
        ' Each layer's frame runs between its edges in model units, converted to pixels, and spans
        ' rows yj to yi.
        XrectL = 0
        jsize = yi - yj

        For kl = k1 To k2
            x0old = xdivold : xdivold = xdivold + Rlength(kl)
            Xrectu = xdivold : XYCalc(x0old, XrectL) : XYCalc(Xrectu, XrectL)
            Xrect1 = Xrectu - x0old
            gr.DrawRectangle(Pens.Black, x0old, yj, Xrect1, jsize)
        Next

        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Sets zmin and zmax to the smaller and larger of Zdumy(1) and Zdumy(2).
    ''' </summary>
    Private Sub LimitValue(ByRef zmax As Single, ByRef zmin As Single)

        Dim k As Integer

        For k = 1 To 2
            If k = 1 Then
                zmin = Zdumy(1) : zmax = zmin
            ElseIf Zdumy(k) < zmin Then
                zmin = Zdumy(k)
            ElseIf Zdumy(k) > zmax Then
                zmax = Zdumy(k)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws a black rectangle between the model points (0, WidthL) and (pa, 0) after passing both
    ''' through XYCalc.
    ''' </summary>
    Private Sub OutlineDraw(ByRef gr As Graphics, k1 As Integer, _
             k2 As Integer, pa As Single)

        Dim xs, xlong As Single
        Dim ys, ylong As Single
        Dim XrectL, yj As Single

        xs = 0.0
        XrectL = WidthL
        XYCalc(xs, XrectL)

        ys = pa
        yj = 0.0
        XYCalc(ys, yj)

        xlong = ys - xs : ylong = yj - XrectL

        gr.DrawRectangle(Pens.Black, xs, XrectL, xlong, ylong)

    End Sub

    ''' <summary>
    ''' Finds the lowest and highest concentration for the header. For one layer or k1 = 0 it scans
    ''' ConcSurf(1), the Nall node values and ConcSurf(2); otherwise it scans nodes of layers k1 to
    ''' k2, adding ConcSurf(1) when KL1 is 1 and ConcSurf(2) when k2 is NL. ConcLB values are not
    ''' included.
    ''' </summary>
    Private Sub RangeCalc(k1 As Integer, k2 As Integer, _
                           ByRef zmax As Single, ByRef zmin As Single)
        'max and min of color level

        Dim i, ib, kls, kli, ks As Integer


        If k1 = 0 Or NL = 1 Then 'NL=1 or the whole layer
            zmax = ConcSurf(1)
            zmin = zmax

            For i = 1 To Nall
                If Tu(i) < zmin Then
                    zmin = Tu(i)
                ElseIf Tu(i) > zmax Then
                    zmax = Tu(i)
                End If
            Next

            If ConcSurf(2) < zmin Then
                zmin = ConcSurf(2)
                Exit Sub
            ElseIf ConcSurf(2) > zmax Then
                zmax = ConcSurf(2)
                Exit Sub
            End If

        Else

            ib = 0
            If KL1 = 1 Then
                zmax = ConcSurf(1) : zmin = zmax : ib = 1
            End If

            For i = k1 To k2
                kls = KstartL(i)
                ks = kls + Mesh(i) - 1
                For kli = KstartL(k1) To ks
                    ' ib = 0 means no value has been taken yet, so the first node seeds both
                    ' limits when ConcSurf(1) was not used.
                    If ib = 0 Then
                        ib = 1 : zmax = Tu(kli) : zmin = zmax
                    ElseIf Tu(kli) < zmin Then
                        zmin = Tu(kli)
                    ElseIf Tu(kli) > zmax Then
                        zmax = Tu(kli)
                    End If
                Next
            Next

            If k2 = NL Then
                If ConcSurf(2) < zmin Then
                    zmin = ConcSurf(2)
                ElseIf ConcSurf(2) > zmax Then
                    zmax = ConcSurf(2)
                End If
            End If

        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加
    End Sub

    ''' <summary>
    ''' Paints the rectangle from x xdivold to xdiv between rows yi and yj by loading its corners
    ''' into slots 1 to 4 of the shared Xdraw and Ydraw arrays and calling PaintExe.
    ''' </summary>
    Private Sub SectDraw(ByRef gr As Graphics, xdivold As Single, xdiv As Single, yi As Single, yj As Single, colorx As Color)

        Xdraw(1) = xdivold
        Xdraw(2) = xdiv
        Xdraw(3) = xdiv
        Xdraw(4) = xdivold

        Ydraw(1) = yi
        Ydraw(2) = yi
        Ydraw(3) = yj
        Ydraw(4) = yj
        PaintExe(gr, 4, colorx, 0)
    End Sub

    ''' <summary>
    ''' Builds the file name for slide knum: slide 0 is fb.jpg, later slides get a four-digit
    ''' suffix, so 7 gives fb_0007.jpg and 123 gives fb_0123.jpg. From 10000 on it sets kh = -1,
    ''' shows a message, hides Label2 and leaves fxb unchanged; callers stop on kh &lt; 0.
    ''' </summary>
    Private Sub SfileName(fb As String, ByRef fxb As String, _
                           ByRef kh As Integer, knum As Integer)

        Dim s0 As String
        kh = 0
        If knum = 0 Then
            fxb = fb + ".jpg" : Exit Sub
        ElseIf knum < 10 Then
            s0 = "_000" + LTrim(Str(knum))
        ElseIf knum < 100 Then
            s0 = "_00" + LTrim(Str(knum))
        ElseIf knum < 1000 Then
            s0 = "_0" + LTrim(Str(knum))
        ElseIf knum < 10000 Then
            s0 = "_" + LTrim(Str(knum))
        Else
            kh = -1
            s0 = "画像枚数オーバーのため、出力終了！"
            MsgBox(s0, MsgBoxStyle.OkOnly, "画像数エラー")
            Label2.Visible = False
            Exit Sub
        End If

        fxb = fb + s0 + ".jpg"

    End Sub

    ''' <summary>
    ''' Returns seconds from date1 to date2 from the time of day with milliseconds, adding one day
    ''' when the calendar dates differ. Example: 23:59:59.500 to 00:00:00.250 the next day gives
    ''' 86400.25 - 86399.5 = 0.75.
    ''' </summary>
    Private Function TimeLap(date1 As DateTime, date2 As DateTime) As Single

        Dim t1, t2, tl As Single

        t2 = 0
        If date2.Date <> date1.Date Then t2 = 86400

        t1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        t1 = t1 + 0.001 * date1.Millisecond

        t2 = t2 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        t2 = t2 + 0.001 * date2.Millisecond

        tl = t2 - t1

        Return tl
    End Function

    ''' <summary>
    ''' Draws a whole element from Xbuf(1) to Xbuf(2): filled in fill mode, otherwise as its top,
    ''' right and bottom edges.
    ''' </summary>
    Private Sub WholeElem(ByRef gr As Graphics, colorx As Color, yi As Single, yj As Single)

        If Kcolorfill > 0 Then
            Xdraw(1) = Xbuf(1)
            Xdraw(2) = Xbuf(2)
            Xdraw(3) = Xbuf(2)
            Xdraw(4) = Xbuf(1)

            Ydraw(1) = yi
            Ydraw(2) = yi
            Ydraw(3) = yj
            Ydraw(4) = yj

            PaintExe(gr, 4, colorx, 0)
        Else
            Dim gpen As New Pen(colorx)
            gr.DrawLine(gpen, Xbuf(1), yi, Xbuf(2), yi)
            gr.DrawLine(gpen, Xbuf(2), yi, Xbuf(2), yj)
            gr.DrawLine(gpen, Xbuf(2), yj, Xbuf(1), yj)
            gpen.Dispose()
        End If
    End Sub





    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Printing goes through PrintDocument1_PrintPage, which prints the current picture.
        PrintDocument1.Print()
        System.Windows.Forms.Application.DoEvents()

    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs the on-screen slideshow. One reader stays open on Fy for the whole run, so records are
    ''' read forward in ascending order without reopening. In step mode it starts at step 1 when
    ''' step 0 is shown and at 0 otherwise.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim kstp, ks, kex, kk, kst, ken As Integer
        Dim timew0 As DateTime


        TimeWait = Val(TextBox1.Text)

        Button1.Enabled = False
        Button1.Visible = False

        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(Fy)
        If Nstep = 1 Then
            If Ktime > 0 Then
                kst = 0
            Else
                kst = 1
            End If

            For kstp = kst To Ntime
                If TimeWait > 0 Then
                    timew0 = Now
                End If

                CfileInp2SU(kstp, sr)

                If TimeWait > 0 Then
                    ' The wait spins until TimeWait seconds have passed since before the read, so
                    ' reading and waiting share the interval; drawing comes after.
                    Do
                        If TimeLap(timew0, Now) > TimeWait Then Exit Do
                    Loop
                End If

                ' The old bitmap is released before a new one sized to the current PictureBox
                ' takes its place.
                PicImage.Dispose()
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                PictureBox1.Image = PicImage
                Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
                gr.Clear(Color.White)
                DrawExecute(gr)
                gr.Dispose()
            Next

        Else
            If Kcycle > 0 Then
                kst = 0
            Else
                kst = 1
            End If

            For ks = kst To Ncycle
                ' In cycle mode only cycles that are multiples of Idcycle, plus the last cycle,
                ' are shown; cycle 0 is read only at step 0, other cycles at steps 1 to Nstep.
                If ks Mod Idcycle = 0 Or ks = Ncycle Then
                    If ks = 0 Then
                        ken = 0 : kex = 0
                    Else
                        ken = 1 : kex = Nstep
                    End If

                    For kk = ken To kex
                        If TimeWait > 0 Then
                            timew0 = Now
                        End If

                        CfileInp3SU(ks, kk, sr)

                        If TimeWait > 0 Then
                            Do
                                If TimeLap(timew0, Now) > TimeWait Then Exit Do
                            Loop
                        End If

                        PicImage.Dispose()
                        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                        PictureBox1.Image = PicImage
                        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
                        gr.Clear(Color.White)
                        DrawExecute(gr)
                        gr.Dispose()
                    Next
                End If
            Next
        End If
        sr.Close()


        Button1.Enabled = True
        Button1.Visible = True

        MsgBox("スライドショーが終了しました！", MsgBoxStyle.OkOnly, "動作終了")
        ' Ktime is left at Ntime, so the step buttons then treat the last step as current.
        Ktime = Ntime
    End Sub


    ''' <summary>
    ''' Steps back one record and redraws. Each jump reopens Fy through CfileInp2 or CfileInp3, so
    ''' moving backward works despite the forward-only search.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        Dim kc As Integer

        If Nstep = 1 Then
            If Ktime > 0 Then
                kc = 1
                Ktime = Ktime - 1
                CfileInp2(Ktime, Fy)
            End If
        Else
            If Kcycle > 0 Then
                kc = 1
                Kstep = Kstep - 1

                ' Stepping back from step 1 moves to the last step of the next lower multiple of
                ' Idcycle, or to cycle 0 step 0. Example with Idcycle 5: cycle 10 step 1 goes to
                ' cycle 5 step Nstep; cycle 3 step 1 goes to cycle 0 step 0.
                If Kstep = 0 Then
                    If Kcycle > 1 Then
                        Do
                            Kcycle = Kcycle - 1

                            If Kcycle = 0 Then
                                Kstep = 0 : GoTo Lab30
                            End If

                        Loop Until Kcycle Mod Idcycle = 0

                        Kstep = Nstep
                    Else
                        Kcycle = 0
                        Kstep = 0
                    End If
                End If
Lab30:
                CfileInp3(Kcycle, Kstep, Fy)
            End If
        End If

        ' kc stays 0 at the first record, so nothing is reread or redrawn.
        If kc > 0 Then

            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            gr.Clear(Color.White)
            DrawExecute(gr)
            gr.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Steps forward one record: from cycle 0 it jumps to cycle Idcycle step 1, within a cycle it
    ''' advances the step, and after the last step it moves Idcycle cycles on, capped at Ncycle.
    ''' Example: Ncycle 12 and Idcycle 5 visit cycles 0, 5, 10 and 12.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim kc As Integer

        If Nstep = 1 Then
            If Ktime < Ntime Then
                kc = 1
                Ktime = Ktime + 1
                CfileInp2(Ktime, Fy)
            End If
        Else
            If Kcycle < Ncycle Or Kstep < Nstep Then
                kc = 1
                If Kcycle = 0 Then
                    Kcycle = Idcycle
                    If Kcycle > Ncycle Then Kcycle = Ncycle
                    Kstep = 1
                ElseIf Kstep < Nstep Then
                    Kstep = Kstep + 1
                Else
                    Kcycle = Kcycle + Idcycle
                    If Kcycle > Ncycle Then Kcycle = Ncycle
                    Kstep = 1
                End If
                CfileInp3(Kcycle, Kstep, Fy)
            End If
        End If

        If kc > 0 Then

            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            gr.Clear(Color.White)
            DrawExecute(gr)
            gr.Dispose()
        End If


    End Sub

    ''' <summary>
    ''' Asks for the JPEG name that Button7 uses, proposing s1 plus .jpg with s1 taken from
    ''' FileName(Fm, s1).
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        'save file setting
        Dim s1 As String = ""
        FileName(Fm, s1)
        Fx = s1 + ".jpg"

        KfileOK = 0

        SaveFileDialog1.Filter = "Jpegファイル(*.jpg)|*.jpg"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fx
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        Fx = SaveFileDialog1.FileName

        ' KfileOK is set only by FileOk. A cancelled dialog leaves Fx empty, so no save follows.
        If KfileOK = 0 Then
            Fx = ""
            MsgBox("保存ファイル設定が未実施です！", MsgBoxStyle.OkOnly, "ファイル設定エラー")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Saves every record as a JPEG slide: each frame is drawn off-screen into draw, sized like
    ''' PictureBox1 so the DrawAreaSet frame fits, then written under a name from SfileName. Unlike
    ''' Button3 it always starts at step or cycle 0.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        Dim kstp, ks, kk, kex, kslide, ken, kh, kgo As Integer
        Dim s1, s2 As String

        Dim draw As Bitmap
        Dim gr As Graphics

        s1 = "" : s2 = ""
        draw = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        gr = Graphics.FromImage(draw)
        If Fx = "" Then
            MsgBox("保存ファイルが設定されていませｎ！", MsgBoxStyle.OkOnly, "保存ファイルエラー")
            gr.Dispose()
            draw.Dispose()
            Exit Sub
        Else
            ' s1, taken from Fx through FileName, is the base SfileName numbers; Fx is reset to s1
            ' plus .jpg here and again after the loop, so repeated saves reuse the same base.
            FileName(Fx, s1)
            Fx = s1 + ".jpg"
        End If


        kslide = 0

        TimeWait = Val(TextBox1.Text)

        Button1.Enabled = False
        Button1.Visible = False
        Label2.Visible = True
        Me.Refresh()

        gr.DrawImage(draw, 0, 0, draw.Width, draw.Height)
        Dim sr As System.IO.StreamReader
        sr = New System.IO.StreamReader(Fy)


        kgo = 0
        If Nstep = 1 Then
            For kstp = kgo To Ntime

                CfileInp2SU(kstp, sr)
                '-----drawing execute
                gr.Clear(Color.White)
                DrawExecute(gr)
                System.Windows.Forms.Application.DoEvents()

                ' Slide 0 is saved without a suffix and later slides from _0001; at 10000 slides
                ' kh < 0 ends the loop early and the completion message is skipped.
                SfileName(s1, s2, kh, kslide)
                If kh < 0 Then GoTo Lab999
                Fx = s2
                draw.Save(Fx, System.Drawing.Imaging.ImageFormat.Jpeg)

                kslide = kslide + 1

            Next
        Else
            For ks = kgo To Ncycle
                If ks Mod Idcycle = 0 Or ks = Ncycle Then
                    If ks = 0 Then
                        ken = 0 : kex = 0
                    Else
                        ken = 1 : kex = Nstep
                    End If
                    For kk = ken To kex
                        CfileInp3SU(ks, kk, sr)
                        '-----drawing execute
                        gr.Clear(Color.White)
                        DrawExecute(gr)
                        System.Windows.Forms.Application.DoEvents()

                        SfileName(s1, s2, kh, kslide)
                        If kh < 0 Then GoTo Lab999
                        Fx = s2
                        draw.Save(Fx, System.Drawing.Imaging.ImageFormat.Jpeg)
                        kslide = kslide + 1
                    Next
                End If
            Next
        End If
Lab999:
        sr.Close()

        Fx = s1 + ".jpg"


        Label2.Visible = False
        Button1.Enabled = True
        Button1.Visible = True

        If kh = 0 Then MsgBox("スライドのファイル保存が終了しました！", MsgBoxStyle.OkOnly, "動作終了")

        gr.Dispose()
        draw.Dispose()
        ' The screen shows the last saved slide, which the shared data now hold.
        Ktime = Ntime
        InitDrawExe()

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Toggles between a window filling the primary screen's working area (Kscreen 0) and a
        ' fixed 965 by 590 window, then rebuilds the frame and bitmap. OptFileOut runs after the
        ' toggle, so it sees the new Kscreen value.
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If

        OptFileOut()
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            ' The picture box leaves 184 pixels of width and 104 of height for the other controls;
            ' ResizeEnd and Load use the same margins.
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 965, 590)
            PictureBox1.Size = New Size(765, 450)

        End If

        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Prints Title, the layer caption from Label4 and the current picture scaled to 765 by 450,
    ''' the picture size of the fixed window.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim gr As Graphics = e.Graphics
        Dim s1 As String
        Dim f1 As New Font("ＭＳ ゴシック", 12)
        Dim f2 As New Font("ＭＳ ゴシック", 10)
        Dim sbrush As Brush = New SolidBrush(Color.Black)


        gr.DrawString(Title, f1, sbrush, 20, 20)
        s1 = Label4.Text
        gr.DrawString(s1, f2, sbrush, 20, 40)

        gr.DrawImage(PictureBox1.Image, 20, 60, 765, 450)


    End Sub

    ''' <summary>
    ''' Sizes Zstd and Kstd to 0 to Nconc before any drawing, lays out the window by Kscreen, and
    ''' reads the first record (step 0, or cycle 0 step 0) from Fy. DrawAreaSet and the first draw
    ''' follow, since drawing reads the loaded arrays and the frame limits.
    ''' </summary>
    Private Sub Diff1DPos3_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ReDim Zstd(Nconc), Kstd(Nconc)

        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 965, 590)
            PictureBox1.Size = New Size(765, 450)

        End If


        Label1.Text = Title
        Label2.Visible = False

        Dim s1 As String
        If NL = 1 Then
            s1 = "単一層"
        Else
            s1 = "層番号(From、To)＝" + Str(KL1)
            s1 = s1 + "、" + Str(KL2)
        End If
        Label4.Text = s1

        TimeWait = 1
        TextBox1.Text = Str(TimeWait)

        Ktime = 0
        Kcycle = 0
        Kstep = 0


        If Nstep = 1 Then
            CfileInp2(Ktime, Fy)
        Else
            CfileInp3(Kcycle, Kstep, Fy)
        End If


        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()

    End Sub

    ''' <summary>
    ''' Enforces a minimum of 965 by 590, the fixed window size, then resizes the picture box, makes
    ''' a matching bitmap, resets the frame with DrawAreaSet and redraws the current record.
    ''' </summary>
    Private Sub Diff1DPos3_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd

        If Me.Width < 965 Then Me.Width = 965
        If Me.Height < 590 Then Me.Height = 590

        PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 104)
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage

        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        DrawAreaSet()
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()
    End Sub

    Private Sub SaveFileDialog1_FileOk(sender As Object, e As CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
