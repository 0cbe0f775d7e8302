''' <summary>
''' Holds the shared state and file handling for a one-dimensional diffusion model. Public fields
''' store layers, materials, boundary steps, initial concentrations, drawing scale and UI flags, and
''' every routine reads or changes them directly. DfileInputU and DfileOutU read and write the same
''' line-oriented, comma-separated layout, so a change to one must be mirrored in the other. Small
''' temporary files under DirOpen keep option flags, the last file names and a recent-file list of
''' up to six entries. Helpers round display values, format elapsed time, map model coordinates to
''' the screen and fill polygons from Xdraw and Ydraw.
''' </summary>
Module Diff1DCom
    Public CalcRes, Cr, DirOpen, Fm, Fy, Title As String
    ''' <summary>
    ''' Slot 0 is the entry being added and slots 1 to 6 are the history, newest first.
    ''' </summary>
    Public UFileA(6) As String
    Public ArrText As New ArrayList
    Public Timst As Date
    Public BoundDataL(,) As Single
    Public BoundDataR(,) As Single
    Public Cfix, ConcMin, ConcMax, DconcMax, Dtime, DtimeInit, TimeMax, TimeNew As Single
    ''' <summary>
    ''' Indexed by layer and mesh number, with mesh numbers starting at 1 and column 0 copied from
    ''' column 1 by the reader.
    ''' </summary>
    Public ConcInit(,) As Single
    Public ConcLB() As Single
    ''' <summary>
    ''' Indexed by material and property division, where division 0 is used, so each material has
    ''' NMdiv plus one rows.
    ''' </summary>
    Public ConcMat(,) As Single
    Public ConcSurf(2) As Single
    Public DiffMat(,) As Single
    Public Rlength() As Single
    Public TimeStep() As Single
    Public Tu() As Single
    Public WidthL, Xlower, Xupper, XYscale, Ylower, Yupper As Single
    Public Xdraw(4), Xmouse(), Ydraw(4), Ymouse() As Single
    Public Idcycle, InitData, InOut, Kcolorfill, Kcycle, KdataBackup, KdataChange As Integer
    Public KfileOK, KindDtimeU, Kindex, KindPost, KL1, KL2, KnewUFileA, KnumDisp, KnumMax As Integer
    Public KnumSb, KnumSize, Kscreen, Kstep, Ktime, MeshMax, Mstat, Nall, Ncycle, NL As Integer
    Public Nmat, NMdivMax, Nconc, Nstep, Ntime As Integer
    Public KindBoundL(), KindBoundR() As Integer
    Public KstartL(), Mesh() As Integer
    Public NMdiv(), NumMat() As Integer

    ''' <summary>
    ''' Leaves ix at 0 when there are no unsaved edits; otherwise ix gets the MsgBox answer (vbYes
    ''' or vbNo), and only a Yes clears KdataChange.
    ''' </summary>
    Public Sub DataStoreCheck(ByRef ix As Integer)
        'データ保存しない場合
        ix = 0
        If KdataChange > 0 Then
            Dim ax As String
            ax = Fm & "ファイルが変更されていますが、保存なしでよいですか？"
            ix = MsgBox(ax, vbYesNo, "データ変更の警告")
            If ix = vbYes Then KdataChange = 0 '保存しない
        End If
    End Sub
    ''' <summary>
    ''' The header counts read first (layers, materials, steps) size the arrays that later sections
    ''' fill, so the section order must match DfileOutU exactly. Fields are converted implicitly
    ''' from strings, so a non-numeric value throws; the Finally block still closes the reader.
    ''' </summary>
    Public Sub DfileInputU(fxx As String)
        Dim i, j As Integer
        Dim sr As IO.StreamReader = New IO.StreamReader(fxx)
        Dim str1() As String
        Try
            'それぞれ読込後に初期セット
            'ヘッダー行１
            str1 = sr.ReadLine.Split(",")
            ' On a header mismatch the sub exits before any model field is touched, and the
            ' Finally block still closes the reader.
            If str1(0) <> "プログラム名" Then
                MsgBox("本ソフトのUTF-8データファイルとは違います！", , "データエラー")
                Exit Sub
            End If
            If str1(1) <> "Diffusion1D" Then '2番目の要素で類似ソフトを区別可能
                MsgBox("データファイルが違います！", , "データエラー")
                Exit Sub
            End If
            'ヘッダー行２
            Title = sr.ReadLine
            '層の数
            str1 = sr.ReadLine.Split(",")
            ' ReDim gives NL plus one slots and discards old contents; index 0 is not filled here.
            NL = str1(1) : ReDim Mesh(NL), NumMat(NL), Rlength(NL)
            '材料データ数
            str1 = sr.ReadLine.Split(",")
            Nmat = str1(1) : ReDim NMdiv(Nmat)
            '境界条件のステップ数
            str1 = sr.ReadLine.Split(",")
            Nstep = str1(1) : ReDim TimeStep(Nstep)
            ReDim KindBoundL(Nstep), BoundDataL(Nstep, 2)
            ReDim KindBoundR(Nstep), BoundDataR(Nstep, 2)
            '構造の幅（作画用）
            str1 = sr.ReadLine.Split(",")
            WidthL = str1(1)
            '初期値データの有無
            str1 = sr.ReadLine.Split(",")
            InitData = str1(1)
            '各層の形状データ（層番号、材料番号、長さ、分割メッシュ数）
            sr.ReadLine() 'コメント行
            For i = 1 To NL
                str1 = sr.ReadLine.Split(",")
                NumMat(i) = str1(1)
                Rlength(i) = str1(2)
                Mesh(i) = str1(3)
            Next
            '各材料の物性区分数（材料番号、区分数)
            sr.ReadLine() 'コメント行
            NMdivMax = 0 '材料物性の最大区分数（配列用）
            For i = 1 To Nmat
                str1 = sr.ReadLine.Split(",")
                NMdiv(i) = str1(1)
                If NMdiv(i) > NMdivMax Then NMdivMax = NMdiv(i)
            Next
            ' Sizing by the largest division count lets every material fit; counts of 3 and 5 give
            ' NMdivMax 5 and columns 0 to 5.
            ReDim ConcMat(Nmat, NMdivMax), DiffMat(Nmat, NMdivMax)
            '各材料の物性データ
            sr.ReadLine() 'コメント行
            For i = 1 To Nmat
                sr.ReadLine() ' 材料番号
                sr.ReadLine() 'コメント行
                For j = 0 To NMdiv(i)
                    str1 = sr.ReadLine.Split(",")
                    ConcMat(i, j) = str1(1)
                    DiffMat(i, j) = str1(2)
                Next
            Next
            '境界条件のステップ時間（ステップ番号、時間）
            If Nstep > 1 Then
                sr.ReadLine() 'コメント行
                For i = 1 To Nstep
                    str1 = sr.ReadLine.Split(",")
                    TimeStep(i) = str1(1)
                Next
            End If
            '両端境界のデータ
            sr.ReadLine() 'コメント行
            ' Each boundary row holds a kind code and two data values, left end first and then
            ' right end.
            For i = 1 To 2 '左端、右端の順
                sr.ReadLine() ' 境界番号
                sr.ReadLine() 'コメント行
                For j = 1 To Nstep 'ステップ
                    str1 = sr.ReadLine.Split(",")
                    If i = 1 Then
                        KindBoundL(j) = str1(1)
                        BoundDataL(j, 1) = str1(2)
                        BoundDataL(j, 2) = str1(3)
                    Else
                        KindBoundR(j) = str1(1)
                        BoundDataR(j, 1) = str1(2)
                        BoundDataR(j, 2) = str1(3)
                    End If
                Next
            Next
            'メッシュの最大数（配列用）
            For i = 1 To NL
                If i = 1 Then
                    MeshMax = Mesh(i)
                Else
                    If Mesh(i) > MeshMax Then MeshMax = Mesh(i)
                End If
            Next
            '初期濃度データ（メッシュ番号、濃度）
            ReDim ConcInit(NL, MeshMax)
            If InitData > 0 Then
                sr.ReadLine() 'コメント行
                For i = 1 To NL
                    sr.ReadLine() ' 層番号
                    For j = 1 To Mesh(i)
                        str1 = sr.ReadLine.Split(",")
                        ConcInit(i, j) = str1(1)
                    Next
                    ' Column 0 mirrors the first mesh value for each layer.
                    ConcInit(i, 0) = ConcInit(i, 1)
                Next
            End If
        Finally
            sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Str puts a leading space before non-negative numbers, and the padded fields are written to
    ''' the same positions the reader splits on.
    ''' </summary>
    Public Sub DfileOutU(fxx As String) 'データファイル出力
        Dim ax As String
        Dim i, j As Integer
        Dim sw As IO.StreamWriter = New IO.StreamWriter(fxx)
        ' The reader checks both fields of this line, so it must stay exactly this label pair.
        ax = "プログラム名,Diffusion1D" : sw.WriteLine(ax)
        sw.WriteLine(Title)
        ax = "層の数," & Str(NL) : sw.WriteLine(ax)
        ax = "材料データ数," & Str(Nmat) : sw.WriteLine(ax)
        ax = "境界条件のステップ数," & Str(Nstep) : sw.WriteLine(ax)
        ax = "構造の幅（作画用）," & Str(WidthL) : sw.WriteLine(ax)
        ax = "初期値データの有無," & Str(InitData) : sw.WriteLine(ax)
        ax = "各層の形状データ（層番号、材料番号、長さ、分割メッシュ数）"
        sw.WriteLine(ax)
        For i = 1 To NL
            ax = "  " & Str(i) & ",  " & Str(NumMat(i))
            ax = ax & ",  " & Str(Rlength(i)) & ",  " & Str(Mesh(i))
            sw.WriteLine(ax)
        Next
        sw.WriteLine("各材料の物性区分数（材料番号、区分数)")
        For i = 1 To Nmat
            ax = "  " & Str(i) & ",  " & Str(NMdiv(i))
            sw.WriteLine(ax)
        Next
        sw.WriteLine("各材料の物性データ")
        For i = 1 To Nmat
            ax = "材料番号," & Str(i) : sw.WriteLine(ax)
            sw.WriteLine("  区分番号、濃度、拡散係数")
            For j = 0 To NMdiv(i)
                ax = "    " & Str(j) & ",  " & Str(ConcMat(i, j))
                ax = ax & ",  " & Str(DiffMat(i, j))
                sw.WriteLine(ax)
            Next
        Next
        If Nstep > 1 Then
            sw.WriteLine("境界条件のステップ時間（ステップ番号、時間）")
            For i = 1 To Nstep
                ax = Str(i) & ",  " & Str(TimeStep(i))
                sw.WriteLine(ax)
            Next
        End If
        sw.WriteLine("両端境界のデータ")
        For i = 1 To 2 '左端、右端の順
            ax = "境界番号," & Str(i) : sw.WriteLine(ax)
            ' Only a comment line for readers of the file; DfileInputU skips it.
            ax = "　ステップ番号、境界種類（0:不透過、1:濃度固定、2:濃度伝達、3:濃度流束）、各データ"
            sw.WriteLine(ax)
            For j = 1 To Nstep 'ステップ
                ax = Str(j)
                If i = 1 Then
                    ax = ax & ",  " & Str(KindBoundL(j))
                    ax = ax & ",  " & Str(BoundDataL(j, 1))
                    ax = ax & ",  " & Str(BoundDataL(j, 2))
                Else
                    ax = ax & ",  " & Str(KindBoundR(j))
                    ax = ax & ",  " & Str(BoundDataR(j, 1))
                    ax = ax & ",  " & Str(BoundDataR(j, 2))
                End If
                sw.WriteLine(ax)
            Next
        Next
        '初期濃度データ（メッシュ番号、濃度）
        If InitData > 0 Then
            sw.WriteLine("初期濃度データ（メッシュ番号、濃度）")
            For i = 1 To NL
                ax = "層番号," & Str(i)
                sw.WriteLine(ax)
                For j = 1 To Mesh(i)
                    ax = Str(j) & ",  " & Str(ConcInit(i, j))
                    sw.WriteLine(ax)
                Next
            Next
        End If
        sw.Close()
        ax = "データをファイルへ保存しました。"
        MsgBox(ax, , "ファイル保存完了")
    End Sub
    ''' <summary>
    ''' Cuts at the first dot, so "data.v2.txt" gives "data"; a name with no dot is returned whole.
    ''' </summary>
    Public Sub FileName(fxx As String, ByRef fxb As String)
        'ファイル名から拡張子を除く
        Dim i As Integer
        i = InStr(fxx, ".")
        If i > 0 Then
            fxb = Left(fxx, i - 1)
        Else
            fxb = fxx
        End If
    End Sub
    ''' <summary>
    ''' A missing or unreadable file is ignored and the current option values stay as they are.
    ''' </summary>
    Public Sub OptFileIn() 'オプション選択の読込
        Dim fxx As String
        fxx = DirOpen & "\Diff1DMenu.tmp"
        Try
            Dim sr As IO.StreamReader = New IO.StreamReader(fxx)
            KdataBackup = Val(sr.ReadLine)

            Kscreen = Val(sr.ReadLine)

            sr.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Writes the two options in the order OptFileIn reads them.
    ''' </summary>
    Public Sub OptFileOut() 'オプション選択の書込
        Dim fxx As String
        fxx = DirOpen & "\Diff1DMenu.tmp"
        Dim sw As IO.StreamWriter = New IO.StreamWriter(fxx)

        sw.WriteLine(KdataBackup)
        sw.WriteLine(Kscreen)

        sw.Close()
    End Sub
    ''' <summary>
    ''' Xdraw and Ydraw are 1-based and are copied into the 0-based Point array; the brush is
    ''' disposed before the black outline is drawn.
    ''' </summary>
    Public Sub PaintExe(ByRef gr As Graphics, ncount As Integer,
                    colorx As Color, kind As Integer)
        '入力 ncount ：図の頂点数, colorx：塗色
        '      Xdraw(),Ydraw()に座標点
        '      kind = 0 輪郭線なし  kind > 0 輪郭線あり
        Dim i As Integer
        Dim a(ncount - 1) As Point, b As SolidBrush

        b = New SolidBrush(colorx) 'インスタンスの生成
        For i = 1 To ncount
            a(i - 1).X = Xdraw(i)
            a(i - 1).Y = Ydraw(i)
        Next
        gr.FillPolygon(b, a)
        b.Dispose()
        If kind > 0 Then
            gr.DrawPolygon(Pens.Black, a) '黒色の輪郭線
        End If
    End Sub
    ''' <summary>
    ''' Counts the shifts needed to reach one leading digit. For 3456 the value goes to 345.6, 34.56
    ''' and 3.456, so nb is 3 with kind 0. For 0.0042 it goes to 0.042, 0.42 and 4.2, so nb is 3
    ''' with kind 1. For 9.6, CInt gives 10, so nb is 1.
    ''' </summary>
    Public Sub RoundPrep(ByRef kind As Integer, ByRef nb As Integer,
        zb As Single)
        '表示数値の丸め数値の準備
        'zb :入力数値　nb : 指数　 kind : 0大数, 1: 小数
        Dim z As Single
        z = zb
        nb = 0
        If CInt(Int(z)) > 0 Then
            kind = 0
            Do
                If CInt(z) < 10 Then Exit Do '終了
                nb = nb + 1 '指数
                z = z * 0.1 '小数部に変換
            Loop
        Else
            kind = 1
            Do
                If CInt(z) > 0 Then Exit Do '終了
                nb = nb + 1 '指数
                z = z * 10 '整数部に変換
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Keeps one significant digit using the RoundPrep exponent. With kind 0 and nb 3, 3456 becomes
    ''' 3.456, rounds to 3 and returns 3000. With kind 1 and nb 3, 0.0042 becomes 4.2, rounds to 4
    ''' and returns 0.004.
    ''' </summary>
    Public Sub RoundTreat(ByVal kind As Integer, ByVal nb As Integer,
                          ByRef zb As Single)
        '表示数値の丸め処理
        'zb：丸め数値　nb : 指数  kind : 0大数, 1: 小数
        Dim i As Integer
        If kind = 0 Then
            i = CSng(zb * 10 ^ (-nb))
            zb = i * 10 ^ nb
        Else
            i = CSng(zb * 10 ^ nb)
            zb = i * 10 ^ (-nb) 'Iから戻し
        End If
    End Sub
    ''' <summary>
    ''' Call first with ktim 0 to record Timst; later calls format the whole seconds since then. For
    ''' 3725 s this gives 1 hour, then 2 min and 5 s, returned as " 1h 2min 5s".
    ''' </summary>
    Public Sub TimCal(ktim As Integer, ByRef timn As String)
        '処理時間　ktim =0 開始時間取得, >0 残り時間の計算
        'timn : (String)経過時間ラベル
        Dim hour, min, tims As Single
        Dim timx As Date
        timx = Now
        If ktim > 0 Then
            tims = DateDiff(DateInterval.Second, Timst, timx) 'second 数値
            hour = Int(tims / 3600) : tims = tims - hour * 3600 '時間
            min = Int(tims / 60) : tims = Int(tims - min * 60) '分・秒
            timn = Str(hour) & "h" & Str(min) & "min" & Str(tims) & "s"
        Else
            Timst = timx '開始時間観測
        End If
    End Sub
    ''' <summary>
    ''' Restores the two remembered names; a missing file is ignored and Fm and Fy are left
    ''' unchanged.
    ''' </summary>
    Public Sub TmpFileIn() '一時保存ファイル入力(データ・指定フォルダー）
        Dim fxx As String
        fxx = DirOpen & "\Diffusion1D.tmp"
        Try
            Dim sr As IO.StreamReader = New IO.StreamReader(fxx)
            Fm = sr.ReadLine
            Fy = sr.ReadLine
            sr.Close()
        Catch
        End Try
    End Sub
    Public Sub TmpFileOut() '一時保存ファイル出力(データ・指定フォルダー）
        Dim fxx As String
        fxx = DirOpen & "\Diffusion1D.tmp"
        Dim sw As IO.StreamWriter = New IO.StreamWriter(fxx)
        sw.WriteLine(Fm)
        sw.WriteLine(Fy)
        sw.Close()
    End Sub
    ''' <summary>
    ''' UFileA(0) holds the file to add. If it matches an entry at 1..6, the entries above it shift
    ''' down one, overwriting the match, so it moves to position 1. Otherwise everything shifts down
    ''' and entry 6 is dropped.
    ''' </summary>
    Public Sub UFileAddA()
        Dim i As Integer
        Dim kadd As Integer
        kadd = 0
        ' Afterwards slot 1 always equals slot 0. Adding B to A, B, C matches at 2, shifts A down
        ' and gives B, A, C.
        For i = 1 To 6
            If UFileA(i) = UFileA(0) Then
                For j = i - 1 To 0 Step -1
                    UFileA(j + 1) = UFileA(j)
                Next
                kadd = 1
                Exit For
            End If
        Next
        If kadd = 0 Then
            For i = 5 To 0 Step -1
                UFileA(i + 1) = UFileA(i)
            Next
        End If
        UseFileAOut()
    End Sub
    ''' <summary>
    ''' Lines fill slots from index 1 onward; slots past the end of the file keep their previous
    ''' values.
    ''' </summary>
    Public Sub UseFileAIn() 'A数値データファイル履歴の入力
        Dim fxx As String
        Dim sr As IO.StreamReader
        Dim i As Integer
        fxx = DirOpen & "\Diff1DUFileA.tmp"
        Try
            sr = New IO.StreamReader(fxx)
            i = 0
            Do While sr.Peek() <> -1
                i = i + 1
                UFileA(i) = sr.ReadLine
            Loop
            sr.Close()
        Catch
        End Try
    End Sub
    Public Sub UseFileAOut() 'A数値データファイル履歴の出力
        Dim fxx As String
        Dim sw As IO.StreamWriter
        Dim i As Integer
        fxx = DirOpen & "\Diff1DUFileA.tmp"
        sw = New IO.StreamWriter(fxx)
        ' Stops at the first empty slot, so only the leading run of names is saved.
        For i = 1 To 6
            If UFileA(i) = "" Then Exit For
            sw.WriteLine(UFileA(i))
        Next
        sw.Close()
    End Sub
    ''' <summary>
    ''' Screen y grows downward, so y is subtracted from Yupper, and Cfix scales only one axis. With
    ''' XYscale 100, Xlower 50 and Yupper 400, the point (2,3) maps to (250,250) when Cfix is 0.5
    ''' and to (150,100) when Cfix is 2.
    ''' </summary>
    Public Sub XYCalc(ByRef xb As Single, ByRef yb As Single)
        'kindの座標をcfix > 1 ならxscale倍後に変換
        '制限          xlowerをゼロ点
        '      yupper  ………　ylower
        If Cfix < 1 Then 'Y軸優先
            xb = xb * XYscale + Xlower
            yb = Yupper - yb * XYscale * Cfix
        Else
            xb = xb * XYscale / Cfix + Xlower
            yb = Yupper - yb * XYscale
        End If
    End Sub
End Module
