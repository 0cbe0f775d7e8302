''' <summary>
''' Takes the data file and the result file, then starts the steady run (Mstat = 0, Diff1DCal3) or
''' asks for the transient conditions (Mstat = 1, Diff1DCal2).
''' </summary>
Public Class Diff1DCalc

    ''' <summary>
    ''' Fm and Fy are taken from the boxes first, so they keep the typed names even when the checks
    ''' below stop the click. The next form depends on Mstat: Diff1DCal3 when it is 0, Diff1DCal2
    ''' otherwise.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        ' An empty result name is caught before any data is loaded.
        If Fy = "" Then
            MsgBox("解析結果ファイルが指定されていません！", , "ファイルエラー")
            Exit Sub
        End If
        Try
            DfileInputU(Fm)
        Catch ex As Exception
            MsgBox("入力データファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End Try
        ' TmpFileOut runs only after a successful load and before the next form opens.
        TmpFileOut()
        If Mstat = 0 Then
            Dim Cal3 As New Diff1DCal3()
            Cal3.Show()
        Else
            Dim Cal2 As New Diff1DCal2()
            Cal2.Show()
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        '入力ファイル名設定
        Dim buf As String = ""
        ' KfileOK is cleared before the dialog opens, so a cancelled dialog changes neither box.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = TextBox1.Text
        OpenFileDialog1.ShowDialog()
        ' The result file follows the new data file's name.
        If KfileOK > 0 Then
            TextBox1.Text = OpenFileDialog1.FileName
            FileName(TextBox1.Text, buf)
            TextBox2.Text = buf & ".rep"
        End If
    End Sub

    ''' <summary>
    ''' Picks the result file. OverwritePrompt makes the dialog ask before an existing file is
    ''' chosen.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        KfileOK = 0 'ファイル未設定フラグ
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = TextBox2.Text
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            TextBox2.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub Diff1DCalc_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim fx As String = ""

        If Mstat = 0 Then
            Label1.Text = "定常解析"
        Else
            Label1.Text = "非定常解析"
        End If
        ' TmpFileIn is called only when no data file name is set yet.
        If Fm = "" Then
            TmpFileIn()
        End If
        TextBox1.Text = Fm
        ' A result name is derived only when a data file is known and Fy is still empty. A result
        ' name chosen earlier is kept.
        If Fm <> "" And Fy = "" Then
            FileName(Fm, fx)
            Fy = fx & ".rep"
        End If
        TextBox2.Text = Fy
    End Sub

    ''' <summary>
    ''' Both dialogs share this handler, which sets the flag that Button3 and Button4 test.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk, SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
