''' <summary>
''' A form that checks an input data file and its result file, then, depending on KindPost, writes a
''' rounded copy of the result file, shows key result values with an optional clipboard copy, or
''' prepares layer index arrays and opens Diff1DPos1. Button1_Click validates both files and reads
''' Mstat from the result file. It then dispatches to ResDataTreat, ResDataKeyDisp or the Diff1DPos1
''' form. ResDataTreat reaches ResFileMakeU and ResLayerBound, which must read the result file line
''' by line in exactly the order it was written, driven by Mstat, NL, Mesh and Nstep. Both dialog
''' FileOk handlers set KfileOK to 1, and each caller resets it to 0 before showing a dialog, so a
''' value above 0 afterwards means the user confirmed.
''' </summary>
Public Class Diff1DPost
    Dim KfileOK As Integer
    Dim NewFile As Integer
    Private Sub ResDataKeyDisp()
        Dim buf As String = ""
        Dim fid1 As IO.StreamReader
        Dim k As Integer

        ' The first line is skipped and the second is kept as the title that starts CalcRes.
        fid1 = New IO.StreamReader(Fy)
        buf = fid1.ReadLine
        Title = fid1.ReadLine
        CalcRes = Title

        Do
            buf = fid1.ReadLine
        Loop Until buf = "＜最低・最高濃度データ＞" Or buf Is Nothing
        If buf Is Nothing Then
            fid1.Close()
            MsgBox("結果データファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End If
        CalcRes = CalcRes & Cr & buf


        ' The four lines after the marker are appended; if the file ends early, ReadLine returns
        ' Nothing and an empty piece is appended.
        For k = 1 To 4
            buf = fid1.ReadLine
            CalcRes = CalcRes & Cr & buf
        Next k

        CalcRes = CalcRes & Cr

        fid1.Close()
        '
        buf = CalcRes & Cr & Cr & "クリップボードにコピーしますか？"
        If MsgBox(buf, MsgBoxStyle.YesNo, "解析結果の主要値表示") = MsgBoxResult.Yes Then

            ' Only CalcRes goes to the clipboard, without the question text added for the message
            ' box.
            Clipboard.SetData(DataFormats.Text, CalcRes)
        End If
    End Sub
    '
    Private Sub ResDataTreat()
        Dim buf As String '作業領域
        Dim fxx As String  '端数処理した解析結果データファイル名（作業用）
        Dim fyy As String  '最終結果出力ファイル名
        Dim kind As Integer  '端数処理を行うデータ種類（等濃度，時間）
        Dim nx As Integer    '端数処理を行う小数点下の桁数指定
        '
        Dim fid1 As IO.StreamReader

        Dim xdk1 As Single
        Dim xdk As Single = 0.000001 ' 最低濃度の単位
        '
        buf = ""

        ' The fourth line after the marker is read here only to size the rounding; the file is
        ' closed before the save dialog so ResFileMakeU can reopen it.
        fid1 = New IO.StreamReader(Fy)
        Do
            buf = fid1.ReadLine
        Loop Until buf = "＜最低・最高濃度データ＞" Or buf Is Nothing
        If buf Is Nothing Then
            fid1.Close()
            MsgBox("結果データファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End If
        '
        buf = fid1.ReadLine
        buf = fid1.ReadLine
        buf = fid1.ReadLine
        buf = fid1.ReadLine
        ' The fourth line after the marker carries the highest concentration in its second field;
        ' its magnitude, scaled by xdk, decides how RoundPrep sets kind and nx.
        xdk1 = System.Math.Abs(CSng(buf.Split(","c)(1)))
        fid1.Close()
        '
        xdk1 = xdk1 * xdk
        ' A highest concentration of 0 has no magnitude, so it takes the unit xdk itself.
        If xdk1 = 0 Then xdk1 = xdk
        '１０のべき乗指数、下部桁数設定
        RoundPrep(kind, nx, xdk1)

        KfileOK = 0 'ファイル未設定フラグ
        buf = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = buf & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        ' The suggested save name is the result file itself, so the user may overwrite the source;
        ' this works because ResFileMakeU has finished and closed it before the copy.
        SaveFileDialog1.FileName = Fy
        '
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        '
        fyy = SaveFileDialog1.FileName
        '端数処理した解析結果データファイル名設定
        If KfileOK > 0 Then
            fxx = DirOpen & "ResFileBuf.dat"
            ResFileMakeU(Fy, fxx, kind, nx)
            ' IO.File.Copy without the overwrite flag throws when the target exists, so any
            ' existing target is deleted first.
            If IO.File.Exists(fyy) = True Then
                IO.File.Delete(fyy)
            End If
            IO.File.Copy(fxx, fyy)
            IO.File.Delete(fxx)
            '
            buf = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(buf, , "ファイル出力理完了")
        End If
    End Sub
    Private Sub ResLayerBound(ByVal fid2 As IO.StreamReader, ByVal fid1 As IO.StreamWriter, ByVal kind As Integer, ByVal nx As Integer)
        Dim buf As String
        Dim d() As String
        Dim xdk As Single
        Dim IL As Integer

        ' With one layer nothing is read or written, so the caller's line sequence has no boundary
        ' block; with NL = 3, one line is copied as is and two are rounded.
        If NL > 1 Then
            buf = fid2.ReadLine  '点濃度文字データの出力
            fid1.WriteLine(buf)
            For IL = 2 To NL
                buf = fid2.ReadLine
                d = buf.Split(","c)
                xdk = CSng(d(1))
                RoundTreat(kind, nx, xdk)
                ' Str puts a leading space before non-negative numbers, which keeps the value
                ' column aligned.
                buf = d(0) & ",  " & Str(xdk)
                fid1.WriteLine(buf)
            Next IL
        End If
    End Sub
    '端数処理した解析結果データファイルの作成
    Private Sub ResFileMakeU(ByVal fyy As String, ByVal fxx As String, ByVal kind As Integer, ByVal nx As Integer)
        Dim buf As String = ""
        Dim buf1 As String = ""
        Dim IL, L2, kk1, kk2, n1, n2, nm, knt As Integer
        Dim ih, im As Integer
        Dim xdk As Single
        Dim fid2 As IO.StreamReader
        Dim fid1 As IO.StreamWriter
        Dim d() As String


        ' Reader and writer advance in lockstep: each line read is either copied or rewritten with
        ' a rounded value, so the work file keeps the result file's line count.
        fid2 = New IO.StreamReader(fyy)   '出力ファイル
        fid1 = New IO.StreamWriter(fxx)  ' 作業ファイル
        Try
            '
            Do
                ' Header lines are copied until a line whose first comma field is exactly the
                ' input data file marker; Finally still closes both streams if a ReadLine returns
                ' Nothing and the split throws.
                buf = fid2.ReadLine
                fid1.WriteLine(buf)
                d = buf.Split(","c)
                buf1 = d(0)
            Loop Until buf1 = "［入力データファイル］"
            '
            '
            If Mstat = 0 Then
                '
                '====================== 定常の場合 ============================
                '
                buf = fid2.ReadLine
                fid1.WriteLine(buf)
                buf = fid2.ReadLine
                fid1.WriteLine(buf)
                ' The third field is rounded and the line is rebuilt with a fixed 1 in the second
                ' field; any fields past the third are dropped.
                buf = fid2.ReadLine
                d = buf.Split(","c)
                xdk = CSng(d(2))
                RoundTreat(kind, nx, xdk)
                buf = d(0) & ",   1,  " & Str(xdk)
                fid1.WriteLine(buf)
                For IL = 1 To NL
                    For nm = 1 To 2
                        buf = fid2.ReadLine
                        fid1.WriteLine(buf)
                    Next nm
                    ' Node numbers are rewritten from 1 within each layer rather than copied from
                    ' the file.
                    For n1 = 1 To Mesh(IL)
                        buf = fid2.ReadLine
                        d = buf.Split(","c)
                        xdk = CSng(d(1))
                        RoundTreat(kind, nx, xdk)
                        buf = "  " & Str(n1) & ",  " & Str(xdk)
                        fid1.WriteLine(buf)
                    Next n1
                Next IL
                buf = fid2.ReadLine
                d = buf.Split(","c)
                xdk = CSng(d(2))
                RoundTreat(kind, nx, xdk)
                buf = d(0) & ",   2,  " & Str(xdk)
                fid1.WriteLine(buf)
                ResLayerBound(fid2, fid1, kind, nx)
                buf = fid2.ReadLine
                fid1.WriteLine(buf)
                For nm = 1 To 3
                    buf = fid2.ReadLine
                    fid1.WriteLine(buf)
                Next nm
                For n2 = 1 To 2

                    buf = fid2.ReadLine
                    d = buf.Split(","c)
                    xdk = CSng(d(1))
                    RoundTreat(kind, nx, xdk)
                    buf = d(0) & ",  "
                    ' Padding with Space fixes the next field's start at columns 12, 32 and 46; a
                    ' field already longer than that makes Space's count negative, which throws.
                    buf = buf & Space(12 - Len(buf)) & Str(xdk) & ",  "
                    knt = CInt(d(2))
                    buf = buf & Space(32 - Len(buf)) & Str(knt) & ",  "
                    buf = buf & Space(46 - Len(buf)) & d(3)
                    fid1.WriteLine(buf)

                Next n2

                '
                '===================== 非定常の場合 ===========================
                '
            Else
                buf = fid2.ReadLine
                fid1.WriteLine(buf)
                ' The second line gives the counts kk1 and kk2 in its second and fourth fields.
                buf = fid2.ReadLine
                fid1.WriteLine(buf)
                d = buf.Split(","c)
                kk1 = CInt(d(1))
                kk2 = CInt(d(3))
                '二分間隔時間の出力
                If Nstep > 1 Then
                    ' With kk1 = 7 and kk2 = 4: L2 = 3 and 7 \ 4 = 1, so kk2 becomes 2 (cycles 4 and
                    ' 7). When Nstep is 1 or less, kk2 keeps the value read from the file.
                    L2 = kk1 Mod kk2
                    kk2 = kk1 \ kk2
                    If L2 > 0 Then kk2 = kk2 + 1
                    buf = fid2.ReadLine
                    fid1.WriteLine(buf)
                End If
                '
                For nm = 1 To 3

                    buf = fid2.ReadLine
                    fid1.WriteLine(buf)
                Next nm
                '
                For n1 = 0 To kk2
                    If n1 = 0 Then
                        n2 = 1
                    Else
                        n2 = Nstep
                    End If
                    '
                    For nm = 1 To n2
                        buf = fid2.ReadLine  'ファイルから経過時間データを読む（文字）
                        fid1.WriteLine(buf)  '経過時間データをファイルに出力
                        buf = fid2.ReadLine  ' 初期供給濃度データをファイルから読む（文字）
                        d = buf.Split(","c)
                        xdk = CSng(d(2))   '供給濃度データに端数処理
                        RoundTreat(kind, nx, xdk)
                        buf = d(0) & ",   1,  " & Str(xdk) ' 初期供給濃度データに端数処理
                        fid1.WriteLine(buf)  ' 濃度端数結果のファイル出力
                        For IL = 1 To NL

                            For ih = 1 To 2
                                buf = fid2.ReadLine  '濃度分布の上２行をファイルから読む文字）
                                fid1.WriteLine(buf)
                            Next ih
                            For im = 1 To Mesh(IL)
                                buf = fid2.ReadLine  '１行分の濃度分布をファイルから読む（文字）
                                d = buf.Split(","c)
                                xdk = CSng(d(1))
                                RoundTreat(kind, nx, xdk)  '１行分の濃度分布に端数処理
                                buf = "  " & Str(im) & ",  " & Str(xdk) ' 濃度端数のデータファイル出力
                                fid1.WriteLine(buf)
                            Next im
                        Next IL
                        buf = fid2.ReadLine  '点濃度データと流出濃度データをファイルから読む文字）
                        d = buf.Split(","c)
                        xdk = CSng(d(2))
                        RoundTreat(kind, nx, xdk)  '濃度の端数処理
                        buf = d(0) & ",   2,  " & Str(xdk)
                        fid1.WriteLine(buf)  ' 濃度の端数データ出力
                        ResLayerBound(fid2, fid1, kind, nx)
                        buf = fid2.ReadLine
                        fid1.WriteLine(buf)
                    Next nm
                Next n1
                '
                For nm = 1 To 3
                    buf = fid2.ReadLine
                    fid1.WriteLine(buf)
                Next nm
                For nm = 1 To 2
                    buf = fid2.ReadLine
                    d = buf.Split(","c)
                    xdk = CSng(d(1))
                    RoundTreat(kind, nx, xdk)
                    buf = d(0) & ",  "
                    buf = buf & Space(12 - Len(buf)) & Str(xdk) & ",  "
                    '
                    knt = CInt(d(2))
                    buf = buf & Space(32 - Len(buf)) & Str(knt) & ",  "
                    '
                    buf1 = LTrim(d(3))
                    buf = buf & Space(46 - Len(buf)) & buf1 & ",  "
                    '
                    xdk = CSng(d(4))
                    buf = buf & Space(54 - Len(buf)) & Str(xdk)
                    fid1.WriteLine(buf)
                Next nm
            End If
            ' One closing line after either branch is copied unchanged.
            buf = fid2.ReadLine
            fid1.WriteLine(buf)
        Finally
            fid2.Close() '出力結果データファイル閉じる
            fid1.Close() '作業ファイル閉じる
        End Try
    End Sub
    '
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim buf As String = ""
        Dim fex As String
        Dim k As Integer
        Dim iend As Integer
        Dim fid1 As IO.StreamReader
        '
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        iend = 0
        ' Pass 1 only checks that the input file opens; pass 2 also reads the fourth line of the
        ' result file, whose second field sets Mstat.
        For k = 1 To 2
            If k = 1 Then
                fex = Fm
            Else
                fex = Fy
            End If
            Try
                fid1 = New IO.StreamReader(fex)
                If k = 2 Then
                    fid1.ReadLine()
                    fid1.ReadLine()
                    fid1.ReadLine()
                    buf = fid1.ReadLine
                    Mstat = CInt(buf.Split(","c)(1))
                End If

                fid1.Close()
            Catch
                ' Any failure, including a short file or a non-numeric field, is treated as an
                ' unopenable file and ends the click.
                If fid1 IsNot Nothing Then fid1.Close()
                iend = -1
            End Try
            '
            If iend < 0 Then
                If k = 1 Then
                    buf = "入力"
                Else
                    buf = "結果"
                End If
                KfileOK = 0
                buf = buf & "データファイルが開けません！"

                MsgBox(buf, , "オープンエラー")
                Exit Sub
            End If
        Next k
        ' With Mstat = 0 there is no time series, so a slideshow request is refused before any
        ' input is parsed.
        If KindPost = 2 And Mstat = 0 Then
            buf = "定常解析で等濃度線図スライドショーは選択できません！"

            MsgBox(buf, , "選択エラー")
            Exit Sub
        End If
        iend = 0
        Try
            ' Exceptions from DfileInputU are caught here and reported as an unreadable input
            ' file.
            DfileInputU(Fm)
        Catch ex As Exception
            iend = -1
        End Try

        If iend < 0 Then
            KfileOK = 0
            buf = "入力データファイルを読み込めません！"
            MsgBox(buf, , "ファイルエラー")
            Exit Sub
        End If
        ' TmpFileOut runs before any processing, so it records the current Fm and Fy even if a
        ' later step fails.
        TmpFileOut()
        Select Case KindPost
            Case 3
                ResDataTreat()
            Case 4
                ResDataKeyDisp()
            Case Else
                '
                ReDim KstartL(NL)
                ReDim ConcLB(NL)
                Dim k1 As Integer = 1
                Nall = 0
                ' KstartL holds each layer's first global node index and Nall the total; Mesh =
                ' {10, 20} gives KstartL = {1, 11} and Nall = 30, and Tu is sized to Nall.
                For k = 1 To NL
                    KstartL(k) = k1
                    Nall += Mesh(k)
                    k1 += Mesh(k)
                Next
                ReDim Tu(Nall)
                Dim F As Diff1DPos1 = New Diff1DPos1
                F.Show()
        End Select


        ' The form closes after every branch, including after Diff1DPos1 is shown.
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        '入力ファイル名設定
        Dim buf As String = ""
        ' KfileOK is reset so a cancelled dialog leaves Fm and the text boxes unchanged.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm

        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm <> "" Then
                ' A new input file also resets the result file name to the name FileName returns
                ' in buf plus ".rep".
                FileName(Fm, buf)
                Fy = buf & ".rep"
                TextBox2.Text = Fy
            End If
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        KfileOK = 0 'ファイル未設定フラグ
        Dim f As String = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        OpenFileDialog1.Filter = f & "rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        ' The current result name is only preset when present, so an empty box leaves the dialog's
        ' previous name.
        If TextBox2.Text <> "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If

        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fy = OpenFileDialog1.FileName
            TextBox2.Text = Fy
        End If
    End Sub

    Private Sub Diff1DPost_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim fx As String = ""

        Select Case KindPost
            Case 3
                Label1.Text = "解析結果の端数処理"
            Case 4
                Label1.Text = "解析結果の主要値表示"
            Case Else
                Label1.Text = "等濃度線図の作成"
        End Select
        ' TmpFileIn is called only when Fm is empty, and Fy is derived only when it is still
        ' empty, so names already set are kept.
        If Fm = "" Then
            TmpFileIn()
        End If
        TextBox1.Text = Fm
        If Fm <> "" And Fy = "" Then
            FileName(Fm, fx)
            Fy = fx & ".rep"
        End If
        TextBox2.Text = Fy

    End Sub
    '
    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
    '
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
