''' <summary>
''' Edits the initial concentration of every mesh cell, one layer at a time, through a two-column
''' grid of mesh number and concentration. InitDisp copies the shared ConcInit values for layer
''' KStage into a fresh table, and InitStore reads the edited table back into ConcInit. Next saves
''' the layer if Kchange is set, then moves to the next layer up to NL and finally opens Diff1DDat4.
''' Paste writes clipboard values straight into ConcInit and keeps the prior column in DataBuf.
''' Cancel can put that column back only while the same layer is still shown.
''' </summary>
Public Class Diff1DDat3
    '---------------------------------------
    '  Diff1DDat3:  each layer's initial data input
    '---------------------------------------

    Dim DataBuf(,) As String
    ''' <summary>
    ''' Inum and Jnum hold the cell where the last paste started, which is used to scroll back and
    ''' reselect it. Kchange marks the grid as touched since the layer was shown.
    ''' </summary>
    Dim Inum, Jnum, Kchange As Integer
    ''' <summary>
    ''' KStageP records the layer that was shown at the last paste, so an undo is refused on any
    ''' other layer.
    ''' </summary>
    Dim KStage, KStageP As Integer
    Dim Dtx As New DataTable

    Private Sub CancelTreat()
        'Not valid paste

        If KStage <> KStageP Then
            MsgBox("貼り付けたデータの層番号が異なります！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If

        'Write back the data

        For J1 As Integer = 1 To Mesh(KStage)
            ' DataBuf rows are 0-based while mesh numbers start at 1, so mesh J1 comes from slot
            ' J1 - 1. Only column 1 of DataBuf is filled.
            ConcInit(KStage, J1) = Val(DataBuf(1, J1 - 1))
        Next J1

        'Re-display

        InitDisp()

        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
    End Sub

    Private Sub InitDisp()

        Dim Dt As New DataTable

        Label2.Text = "［層番号］" & Str(KStage)

        Dt.MinimumCapacity = Mesh(KStage)
        Dt.Columns.Add("ﾒｯｼｭ番号", GetType(String))
        Dt.Columns.Add("初期濃度", GetType(String))

        For J1 As Integer = 1 To Mesh(KStage)
            Dim dr As DataRow = Dt.NewRow()
            dr.Item(0) = Str(J1)
            ' Str gives positive numbers a leading space. Val reads them back unchanged in
            ' InitStore.
            dr.Item(1) = Str(ConcInit(KStage, J1))
            Dt.Rows.Add(dr)
        Next

        Dtx = Dt

        DataGrid1.DataSource = Dtx
        ' A new table resets the grid, so the view is scrolled back to the paste position.
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub

    Private Sub InitStore()
        Dim j1 As Integer
        For j1 = 1 To Mesh(KStage)
            ' Text that does not parse becomes 0 through Val.
            ConcInit(KStage, j1) = Val(Dtx.Rows(j1 - 1)(1))
        Next j1
    End Sub

    Private Sub PasteTreat()

        Dim Ln, Cn, Num, n, j0, i0, Jcol, Irow As Integer
        Dim M1, j1 As Integer
        Dim CopyBuf(), BufStr() As String
        Dim Delimiters1() As Char = {vbCr}
        Dim Delimiters2() As Char = {vbTab, ","c}

        'Operation ------------------------------------------------

        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) <> True Then
            MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If

        'Copy data is divided into line

        CopyBuf = Clipboard.GetText.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(Delimiters1)
        j0 = CopyBuf.Length

        ' Spreadsheet text ends with a line break, so the split leaves an empty last entry, which
        ' is dropped. CRLF and LF were already made CR, so all lines split on CR alone. An empty
        ' clipboard gives j0 = 0 and nothing is pasted.
        If CopyBuf(j0 - 1) = "" Then
            j0 = j0 - 1
        End If

        'Starting cell

        Cn = DataGrid1.CurrentCell.ColumnIndex
        Irow = DataGrid1.CurrentCell.RowIndex

        'Starting cell saved

        Inum = Irow
        Jnum = Cn
        KStageP = KStage

        'Save needed data items

        Call InitStore()

        M1 = Mesh(KStage) - 1
        Num = 1
        ReDim DataBuf(Num, M1)

        'First save 0 is the data before pasting

        For i0 = 0 To M1
            For Jcol = 1 To Num
                DataBuf(Jcol, i0) = DataGrid1.Item(Jcol, i0).Value
            Next Jcol
        Next i0

        'Copy data is fetched row by row

        For i0 = 0 To j0 - 1
            ' For example, with 10 meshes and a paste starting at row 8, five pasted lines fill
            ' only rows 8 and 9 before the loop exits.
            Ln = Irow + i0

            If Ln > M1 Then
                Exit For
            Else
                j1 = Ln + 1

                BufStr = CopyBuf(i0).Split(Delimiters2)

                'To get each columns

                For Jcol = 0 To BufStr.Length - 1
                    n = Cn + Jcol

                    ' Only grid column 1, the concentration, takes values. If the paste starts in
                    ' column 0 with the line "5<TAB>0.3", the 5 is skipped and 0.3 is stored.
                    If n = 1 Then
                        ConcInit(KStage, j1) = Val(BufStr(Jcol))
                    End If
                Next Jcol
            End If
        Next i0

        'To display the paste result

        Call InitDisp()

        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Kchange > 0 Then
            ' Saves edits only when the grid was touched, before KStage changes.
            InitStore()
        End If

        If KStage < NL Then

            KStage = KStage + 1
            ' Each new layer opens scrolled to its first cell.
            Inum = 0
            Jnum = 0
            Kchange = 0

            InitDisp()
        Else
            Dim Diff1DDat4Form As New Diff1DDat4
            Diff1DDat4Form.Show()
            Close()
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim Diff1DDat1Form As New Diff1DDat1
        Diff1DDat1Form.Show()
        Close()

    End Sub

    Private Sub Diff1DDat3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        KStage = 1

        Call InitDisp()

    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown

        If (e.Modifiers And Keys.Control) = Keys.Control Then
            If e.KeyCode = Keys.V Then
                Call PasteTreat()
            End If
        End If

        ' Any key, not only Ctrl+V, marks the data as changed.
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Call PasteTreat()
        KdataChange = 1

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Call CancelTreat()

    End Sub

End Class
