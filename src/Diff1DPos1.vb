''' <summary>
''' Settings for the contour plot (KindPost 1, Diff1DPos2) and the slide show (KindPost 2,
''' Diff1DPos3). The run's time span and the concentration range are read from the result file Fy.
''' </summary>
Public Class Diff1DPos1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim anss As String = ""

        KL1 = Val(TextBox1.Text)
        KL2 = Val(TextBox2.Text)
        ConcMin = Val(TextBox3.Text)
        ConcMax = Val(TextBox4.Text)
        Nconc = Val(TextBox5.Text)
        Ktime = Val(TextBox6.Text)
        Kcycle = Val(TextBox6.Text)
        Kstep = Val(TextBox7.Text)
        ' The time fields count only where they are shown; a cycle below Ncycle must be a multiple
        ' of Idcycle, and cycle 0 holds only step 0.
        If Nconc < 1 Then
            anss = "濃度の分割数は1以上にしてください！"
        ElseIf ConcMax <= ConcMin Then
            anss = "濃度Maxは濃度Minより大きくしてください！"
        ElseIf KL1 < 1 Or KL2 > NL Or KL1 > KL2 Then
            anss = "指定の層番号がオーバーです！"
        ElseIf TextBox6.Visible Then
            If Nstep = 1 Then
                If Ktime < 0 Or Ktime > Ntime Then anss = "指定の時間メッシュ番号がオーバーです！"
            ElseIf Kcycle < 0 Or Kcycle > Ncycle Then
                anss = "指定のサイクル番号がオーバーです！"
            ElseIf Kcycle < Ncycle And Kcycle Mod Idcycle > 0 Then
                anss = "指定のサイクル番号は出力されていません！"
            ElseIf (Kcycle = 0 And Kstep <> 0) Or (Kcycle > 0 And (Kstep < 1 Or Kstep > Nstep)) Then
                anss = "指定のステップ番号がオーバーです！"
            End If
        End If
        If anss <> "" Then
            MsgBox(anss, MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        If CheckBox1.Checked Then
            Kcolorfill = 1
        Else
            Kcolorfill = 0
        End If

        If KindPost = 1 Then
            Dim F As New Diff1DPos2
            F.Show()
        Else
            Dim F As New Diff1DPos3
            F.Show()
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Diff1DPos1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lines() As String = IO.File.ReadAllLines(Fy)
        Dim d() As String
        Dim k As Integer

        If KindPost = 2 Then Label1.Text = "等濃度線図スライドショー"
        ' The fifth line of a transient result holds its time span, as Diff1DCal3.ResFile1U writes
        ' it.
        If Mstat > 0 Then
            d = lines(4).Split(",")
            If d(0) = "計算打切り時間" Then
                TimeMax = Val(d(1))
                Ntime = Val(d(3))
            Else
                Ncycle = Val(d(1))
                Idcycle = Val(d(3))
            End If
        End If
        ' 濃度Min and 濃度Max stand on the third and fourth lines after the heading.
        k = Array.IndexOf(lines, "＜最低・最高濃度データ＞")
        ConcMin = Val(lines(k + 3).Split(",")(1))
        ConcMax = Val(lines(k + 4).Split(",")(1))

        TextBox1.Text = "1"
        TextBox2.Text = LTrim(Str(NL))
        TextBox3.Text = LTrim(Str(ConcMin))
        TextBox4.Text = LTrim(Str(ConcMax))
        TextBox5.Text = "10"
        CheckBox1.Checked = True
        ' One plot of a transient result shows one output, the last one unless another is chosen.
        Label5.Visible = (KindPost = 1 And Mstat > 0)
        TextBox6.Visible = Label5.Visible
        TextBox7.Visible = Label5.Visible And Nstep > 1
        If Nstep = 1 Then
            TextBox6.Text = LTrim(Str(Ntime))
        Else
            Label5.Text = "サイクル、ステップ番号"
            TextBox6.Text = LTrim(Str(Ncycle))
            TextBox7.Text = LTrim(Str(Nstep))
        End If
    End Sub

End Class
