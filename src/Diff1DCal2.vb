''' <summary>
''' Collects the calculation conditions in one of two modes chosen by Nstep: a time-dependent run
''' (cutoff time and output time mesh count) or a cyclic run (cycle count and output cycle
''' interval). On load it restores the previous values from the temp file under DirOpen, but only
''' when that file's first line equals Fm, and fills unset values with defaults. Button1 validates
''' the entries, writes them to the same file in the same order and opens Diff1DCal3. Button2
''' returns to Diff1DCalc.
''' </summary>
Public Class Diff1DCal2
    ''' <summary>
    ''' Set in the Load handler, so Button1 depends on Load having run first.
    ''' </summary>
    Dim Fx As String

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Ierr As Integer = 0
        ' TextBox1 and TextBox2 mean different things in each mode, matching the labels set in
        ' Load. Val returns 0 for text that is not a number, so such input is also reported as an
        ' error.
        If Nstep < 2 Then
            TimeMax = Val(TextBox1.Text)
            Ntime = Val(TextBox2.Text)
            If TimeMax = 0.0 Or Ntime = 0 Then Ierr = 1
        Else
            Ncycle = Val(TextBox1.Text)
            If Ncycle = 0 Then Ierr = 1
            Idcycle = Val(TextBox2.Text)
            ' Keeps the interval within 1..Ncycle; for example, Ncycle 5 with an entry of 8 stores
            ' 5.
            If Idcycle < 1 Then
                Idcycle = 1
            ElseIf Idcycle > Ncycle Then
                Idcycle = Ncycle
            End If
        End If
        DtimeInit = Val(TextBox3.Text)
        If DtimeInit = 0.0 Then Ierr = 1
        If Ierr > 0 Then
            MsgBox("計算条件の数値に0があります！", , "データ設定エラー")
            Exit Sub
        End If

        DconcMax = Val(TextBox4.Text)
        ' A zero limit falls back to a default instead of raising an error.
        If DconcMax = 0.0 Then
            DconcMax = 0.0005
        End If

        If RadioButton1.Checked Then
            KindDtimeU = 0
        Else
            KindDtimeU = 1
        End If

        'データ書込み
        Dim wr As New IO.StreamWriter(Fx)
        ' The write order must match the read order in Load. Fm goes first, so a file written
        ' under a different Fm is ignored on the next load.
        wr.WriteLine(Fm)
        wr.WriteLine(Str(TimeMax))
        wr.WriteLine(Str(Ntime))
        wr.WriteLine(Str(DtimeInit))
        wr.WriteLine(Str(DconcMax))
        wr.WriteLine(Str(Ncycle))
        wr.WriteLine(Str(Idcycle))
        wr.WriteLine(Str(KindDtimeU))
        wr.Close()

        '次のフォームへ
        Dim Cal3 As New Diff1DCal3()
        Cal3.Show()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '前のフォームへ
        Dim Diff1DCalcForm As New Diff1DCalc
        Diff1DCalcForm.Show()
        Me.Close()
    End Sub

    Private Sub Diff1DCal2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Fm0 As String = ""

        Fx = DirOpen + "\Diff1DCalc.tmp"
        '前回の実行時データ
        Try
            'データ読み込み
            Dim rd As New IO.StreamReader(Fx)
            Fm0 = rd.ReadLine
            ' On a mismatch, or if the file is missing (the empty Catch), the current values are
            ' kept.
            If Fm = Fm0 Then
                TimeMax = rd.ReadLine
                Ntime = rd.ReadLine
                DtimeInit = rd.ReadLine
                DconcMax = rd.ReadLine
                Ncycle = rd.ReadLine
                Idcycle = rd.ReadLine()
                KindDtimeU = rd.ReadLine()
            End If
            rd.Close()
        Catch
        End Try

        If Nstep < 2 Then

            '時間依存変化計算

            If TimeMax = 0.0 Or DconcMax = 0.0 Then
                TimeMax = 100.0
                Ntime = 10
                DtimeInit = 0.001
                DconcMax = 0.0005
            End If
            Label2.Text = "計算打切り時間"
            Label3.Text = "出力時間メッシュ数"
            TextBox1.Text = LTrim(Str(TimeMax))
            TextBox2.Text = LTrim(Str(Ntime))
        Else

            'サイクリック計算

            If Ncycle = 0 Or DconcMax = 0.0 Then
                Ncycle = 1
                Idcycle = 1
                DtimeInit = 0.001
                DconcMax = 0.0005
            End If
            Label2.Text = "計算サイクル数"
            Label3.Text = "出力サイクル間隔"
            TextBox1.Text = LTrim(Str(Ncycle))
            TextBox2.Text = LTrim(Str(Idcycle))
        End If

        TextBox3.Text = LTrim(Str(DtimeInit))
        TextBox4.Text = LTrim(Str(DconcMax))

        ' Any nonzero value selects RadioButton2, mirroring the 0/1 that Button1 stores.
        If KindDtimeU = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
    End Sub
End Class
