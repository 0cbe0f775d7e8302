Imports System.Windows.Forms
Public Class Diff1DDat4
    ''' <summary>
    ''' Snapshot of grid columns 1 and 2, indexed (column, row), taken by PasteTreat just before a
    ''' paste so that CancelTreat can write those cells back.
    ''' </summary>
    Dim DataBuf As String(,)
    Dim Inum, Jnum As Integer
    Dim Kchange As Integer
    ''' <summary>
    ''' KStage is the material number shown now; KStageP is the material whose rows DataBuf holds.
    ''' </summary>
    Dim KStage, KStageP As Integer
    Dim Dtx As New DataTable
    Private Sub CancelTreat()
        Dim Jl As Integer = 2
        ' Restoring is allowed only while the same material is shown, because the snapshot's row
        ' count came from that material's NMdiv.
        If KStage = KStageP Then
            GoTo 100
        End If
        MsgBox("貼り付けたデータの層番号が異なります！", MsgBoxStyle.OkOnly, "操作エラー")
        Exit Sub

100:    For ICancel As Integer = 0 To NMdiv(KStage)
            For JCancel As Integer = 1 To Jl
                DataGrid1.Item(JCancel, ICancel).Value = DataBuf(JCancel, ICancel)
            Next
        Next
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)

    End Sub
    Private Sub MDatDisp(ByVal k As Integer) 'データスクリーンに常に最新のデータを表示
        Dim Dt1 As New DataTable
        Dim Dr As DataRow
        Label2.Text = "材料番号" & Str(k)
        ' Rows run from 0 to NMdiv(k) inclusive, so NMdiv(k) = 10 gives 11 rows.
        Dt1.MinimumCapacity = NMdiv(k)
        Dt1.Columns.Add("区分端番号", GetType(String))
        Dt1.Columns.Add("濃度", GetType(String))
        Dt1.Columns.Add("拡散係数", GetType(String))
        For i As Integer = 0 To NMdiv(k)
            Dr = Dt1.NewRow()
            ' Cells hold text made by Str, and MDatStore parses it back with Val.
            Dr(0) = Str(i)
            Dr(1) = Str(ConcMat(k, i))
            Dr(2) = Str(DiffMat(k, i))
            Dt1.Rows.Add(Dr)
        Next
        Dtx = Dt1
        DataGrid1.DataSource = Dtx
        ' Inum and Jnum scroll the grid back to where the last paste began; Button1 resets both to
        ' 0 for a new material.
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub MDatStore(ByVal k As Integer) 'データスクリーンに表示されてるデータの取り込み
        For ii As Integer = 0 To NMdiv(k) '分割数
            ' Val reads non-numeric text as 0, so a bad pasted cell is stored as 0.
            ConcMat(k, ii) = Val(Dtx.Rows(ii).Item(1))
            DiffMat(k, ii) = Val(Dtx.Rows(ii).Item(2))
        Next
    End Sub
    Private Sub PasteTreat()
        '描画したカーソル位置から書き込み開始
        Dim I, J, IP, JP, K As Integer, KD2 As Integer, KD As Integer, JK As Integer
        Dim Lines() As String
        Dim Fields() As String

        Dim LineBreak As Char() = {vbCr}
        Dim DL As Char() = {vbTab, ","c}
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) = False Then
            MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If

        ' CRLF and lone LF are made CR first so CRLF, CR and LF breaks all split on the CR
        ' character; a trailing break leaves an empty last line, dropped below.
        Lines = Clipboard.GetText.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(LineBreak)

        KD2 = Lines.Length '貼り付けデータ行数
        ' For example, "1\t2\r\n3\t4\r\n" becomes "1\t2\r3\t4\r" and splits into three items, the
        ' last one empty, so KD2 = 2.
        If Lines(KD2 - 1) = "" Then
            KD2 = KD2 - 1
        End If

        JP = DataGrid1.CurrentCell.ColumnIndex '描画開始位置
        IP = DataGrid1.CurrentCell.RowIndex
        Inum = IP
        Jnum = JP
        KStageP = KStage   'データ取り込み層
        ' The grid is written into ConcMat and DiffMat before the snapshot, so the arrays hold the
        ' pre-paste values.
        MDatStore(KStage)
        K = NMdiv(KStage)
        JK = 2 '貼り付け可能な最後尾列の位置
        ' Column index 0 of DataBuf is allocated but never used.
        ReDim DataBuf(JK, K)
        For ICancel As Integer = 0 To K
            For JCancel As Integer = 1 To JK
                DataBuf(JCancel, ICancel) = DataGrid1.Item(JCancel, ICancel).Value
            Next
        Next

        For I = 0 To KD2 - 1
            K = IP + I              '貼り付け行
            ' Pasted lines past the last division end are dropped.
            If K > NMdiv(KStage) Then Exit For
            Fields = Lines(I).Split(DL) '貼り付け行の区切り文字解析
            For J = 0 To Fields.Length - 1
                KD = JP + J         '貼り付け列
                ' Only columns 1 and 2 accept data. Starting in column 1 with three fields, KD
                ' runs 1, 2, 3, and the third field is dropped. Starting in column 0, the first
                ' field is dropped.
                If KD <= JK And KD > 0 Then
                    DataGrid1.Item(KD, K).Value = Fields(J)
                End If
            Next
        Next
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Kchange is set by any key, mouse-up or paste. Unless it is set, the arrays are not
        ' overwritten.
        If Kchange > 0 Then
            MDatStore(KStage)
        End If
        ' After the last material (Nmat), Diff1DDat1 opens instead of the next material.
        If KStage = Nmat Then
GoTo 100
        End If
        KStage = KStage + 1
        Inum = 0
        Jnum = 0
        Kchange = 0
        MDatDisp(KStage)
        Exit Sub
100:    Dim newForm As Diff1DDat1
        newForm = New Diff1DDat1
        newForm.Show()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Leaves without calling MDatStore, so grid edits not yet stored are not written to the
    ''' arrays.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim newForm As Diff1DDat1
        newForm = New Diff1DDat1
        newForm.Show()
        Me.Close()
    End Sub

    Private Sub Diff1DDat4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        KStage = 1
        MDatDisp(KStage)
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        ' ctrl + v イベント
        If (e.Modifiers And Keys.Control) = Keys.Control AndAlso e.KeyCode = Keys.V Then
            Call PasteTreat()
        End If
        ' Any key press, not only Ctrl+V, marks the data as changed.
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Copies the grid's selected cells to the clipboard.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        PasteTreat()
        KdataChange = 1
        Kchange = 1

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CancelTreat()
    End Sub

End Class
