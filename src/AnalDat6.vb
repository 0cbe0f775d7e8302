''' <summary>
''' Loads (InOut = 0) or saves (InOut = 1) the data file named in TextBox1, then puts it at the top
''' of the recent-file list.
''' </summary>
Public Class AnalDat6

    ''' <summary>
    ''' Loading runs DfileInputU and, only if it succeeds, sets the result name Fy to the name
    ''' FileName returns in buf with ".rep" added. A failed load shows a box and returns before Fm
    ''' or the recent-file list change. Saving runs DfileOutU.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim buf As String = ""
        Dim fx As String = TextBox1.Text

        If InOut = 0 Then
            Try
                DfileInputU(fx)
            Catch ex As Exception
                MsgBox("データファイルを読み込めません！", , "ファイルエラー")
                Exit Sub
            End Try
            FileName(fx, buf)
            Fy = buf & ".rep"
        Else
            ' The old content is kept beside the file, with the extension .bak.
            If KdataBackup > 0 And IO.File.Exists(fx) Then
                ' The True argument lets an existing .bak be replaced. When the file does not
                ' exist yet, nothing is copied.
                IO.File.Copy(fx, IO.Path.ChangeExtension(fx, ".bak"), True)
            End If
            DfileOutU(fx)
        End If
        Fm = fx
        ' Both a load and a save end here. KdataChange is reset and TmpFileOut is called with the
        ' new Fm.
        KdataChange = 0
        TmpFileOut()
        ' Slot 0 of UFileA gets the new name before UFileAddA is called.
        UFileA(0) = Fm
        UFileAddA()
        KnewUFileA = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim dlg As FileDialog = OpenFileDialog1
        If InOut > 0 Then dlg = SaveFileDialog1
        ' Only the FileOk handler sets KfileOK to 1. If the dialog is cancelled, TextBox1 keeps
        ' its old text.
        KfileOK = 0 'ファイル未設定フラグ
        dlg.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        dlg.FilterIndex = 2
        dlg.FileName = TextBox1.Text
        SaveFileDialog1.OverwritePrompt = True
        dlg.ShowDialog()
        If KfileOK > 0 Then
            TextBox1.Text = dlg.FileName
        End If
    End Sub

    Private Sub AnalDat6_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If InOut = 0 Then
            Label1.Text = "データファイル読み込み"
        Else
            Label1.Text = "データファイル保存"
        End If
        ' TmpFileIn is called only when Fm is empty, before TextBox1 is filled from Fm.
        If Fm = "" Then
            TmpFileIn()
        End If
        TextBox1.Text = Fm
    End Sub

    ''' <summary>
    ''' One handler serves both dialogs.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk, SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
