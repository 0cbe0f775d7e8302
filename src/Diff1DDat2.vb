''' <summary>
''' A multi-stage data entry form that steps through layer data, material property subdivision
''' counts, step times, the two boundaries' conditions and initial concentrations, each shown in one
''' DataGridView bound to a DataTable built from shared arrays. KStage selects the stage; each Disp
''' method builds a fresh table from the arrays and the matching Store method parses the edited
''' table back with Val. Button1 stores the current stage when the grid was touched, then advances
''' and displays the next one. Pasting first stores the grid and snapshots its data columns into
''' DataBuf for a one-level undo, then writes clipboard cells either straight into the arrays
''' (stages 2 to 4) or into the grid (stages 0, 1, 5). At the initial-value stage the form may
''' instead read concentrations from a result file, hand off to another form, or move on to the run
''' form.
''' </summary>
Public Class Diff1DDat2

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加してください。

    End Sub

    ''' <summary>
    ''' Undo snapshot filled by PasteTreat as DataBuf(column, row), with columns 1 to the stage's
    ''' data column count and 0-based rows; column 0 is left empty because grid column 0 only holds
    ''' the row number. Each paste reallocates it, so only the last paste can be undone.
    ''' </summary>
    Dim DataBuf(,) As String
    ''' <summary>
    ''' Inum and Jnum are the grid row and column of the cell that was current at the last paste,
    ''' reset to 0 on each stage change; Disp methods scroll to them, and paste and undo put the
    ''' current cell back there.
    ''' </summary>
    Dim Inum As Integer
    Dim Jnum As Integer
    ''' <summary>
    ''' Set to 1 by any key press, mouse release or paste on the grid and cleared on each stage
    ''' change; Button1 only writes the grid back to the arrays when it is set, so a stage left
    ''' untouched keeps the arrays as they were.
    ''' </summary>
    Dim Kchange As Integer
    ''' <summary>
    ''' Current stage: 0 layers, 1 material subdivision counts, 2 step times, 3 boundary 1, 4
    ''' boundary 2, 5 initial values, 6 hands off to Diff1DDat3.
    ''' </summary>
    Dim KStage As Integer
    ''' <summary>
    ''' Stage in which the last paste was made, or -1 before any paste.
    ''' </summary>
    Dim KStageP As Integer = -1

    ''' <summary>
    ''' Table currently bound to the grid; every Store method reads its rows by index, so it must be
    ''' the table built by the Disp of the same stage.
    ''' </summary>
    Dim Dtx As DataTable = New DataTable()

    ''' <summary>
    ''' Shows boundary 1 as one row per step with the boundary kind and two data values, as the
    ''' labels list: kind 0 insulated needs no data, 1 fixed concentration, 2 concentration transfer
    ''' (external concentration and transfer rate), 3 flux. Str gives non-negative numbers a leading
    ''' space, which Val ignores when the table is read back.
    ''' </summary>
    Private Sub BoundLDisp()
        Dim ia As Integer
        ' The local table shadows the field and only replaces it once all rows are added.
        Dim Dtx As DataTable = New DataTable()

        Label1.Text = "境界１のデータ入力"
        Label2.Text = "[境界種類] 0:断熱、1:濃度固定、2:濃度伝達、3:濃度流束"
        Label3.Text = "<各データ> [断熱] なし　　[濃度固定] 濃度"
        Label4.Text = "　　　　　　  [濃度伝達] 外部濃度、濃度伝達率　　[濃度流束] 流出濃度"

        Dtx.MinimumCapacity = Nstep
        Dtx.Columns.Add("ステップ番号", GetType(String))

        Dtx.Columns.Add("境界種類", GetType(String))

        Dtx.Columns.Add("データ１", GetType(String))

        Dtx.Columns.Add("データ２", GetType(String))

        For ia = 1 To Nstep
            Dim ROW_1 As DataRow = Dtx.NewRow()
            ROW_1(0) = Str(ia)
            ROW_1(1) = Str(KindBoundL(ia))
            ROW_1(2) = Str(BoundDataL(ia, 1))
            ROW_1(3) = Str(BoundDataL(ia, 2))
            Dtx.Rows.Add(ROW_1)
        Next ia

        ' The old table's columns are cleared before the swap, the grid is rebound, and the scroll
        ' position comes from Inum/Jnum, which must be valid indices in the new table (0 right
        ' after a stage change).
        Me.Dtx.Columns.Clear()
        Me.Dtx = Dtx
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    ''' <summary>
    ''' Copies the grid back into the boundary 1 arrays, table row ix-1 to 1-based step ix; Val
    ''' turns blank or non-numeric cells into 0 and reads only the leading number ('12abc' gives
    ''' 12), so bad input is stored rather than rejected.
    ''' </summary>
    Private Sub BoundLStore()
        Dim ix As Integer
        Dim irow As Integer

        For ix = 1 To Nstep
            irow = ix - 1
            KindBoundL(ix) = Val(Dtx.Rows(irow).Item(1))
            BoundDataL(ix, 1) = Val(Dtx.Rows(irow).Item(2))

            BoundDataL(ix, 2) = Val(Dtx.Rows(irow).Item(3))

        Next ix

    End Sub
    ''' <summary>
    ''' Same layout as BoundLDisp for boundary 2; only Label1 changes, so the kind and data legends
    ''' set at the boundary 1 stage stay visible.
    ''' </summary>
    Private Sub BoundRDisp()
        Dim ia As Integer
        Dim Dtx As DataTable = New DataTable()

        Label1.Text = "境界２のデータ入力"

        Dtx.MinimumCapacity = Nstep
        Dtx.Columns.Add("ステップ番号", GetType(String))

        Dtx.Columns.Add("境界種類", GetType(String))

        Dtx.Columns.Add("データ１", GetType(String))

        Dtx.Columns.Add("データ２", GetType(String))

        For ia = 1 To Nstep
            Dim ROW_1 As DataRow = Dtx.NewRow()
            ROW_1(0) = Str(ia)
            ROW_1(1) = Str(KindBoundR(ia))
            ROW_1(2) = Str(BoundDataR(ia, 1))
            ROW_1(3) = Str(BoundDataR(ia, 2))
            Dtx.Rows.Add(ROW_1)
        Next ia

        Me.Dtx.Columns.Clear()
        Me.Dtx = Dtx
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Mirror of BoundLStore for the boundary 2 arrays.
    ''' </summary>
    Private Sub BoundRStore()
        Dim ix As Integer
        Dim irow As Integer

        For ix = 1 To Nstep
            irow = ix - 1
            KindBoundR(ix) = Val(Dtx.Rows(irow).Item(1))
            BoundDataR(ix, 1) = Val(Dtx.Rows(irow).Item(2))
            BoundDataR(ix, 2) = Val(Dtx.Rows(irow).Item(3))
        Next ix

    End Sub

    ''' <summary>
    ''' Undoes the last paste from DataBuf. Stages 2 to 4 restore the arrays and redisplay, because
    ''' their paste wrote to the arrays; stages 0, 1 and 5 put the saved text back into the grid
    ''' cells, because their paste wrote only to the grid, and the arrays pick it up at the next
    ''' store.
    ''' </summary>
    Private Sub CancelTreat()
        '  データの戻し操作
        Dim ix As Integer, iy As Integer

        Dim ip As Integer, ie As Integer

        ' DataBuf has the shape of the stage it was taken in, so an undo in another stage, or
        ' before any paste, is refused.
        If (KStage <> KStageP) Then
            MsgBox("貼り付けたデータ種類が異なります！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If

        ' Row and column bounds for the grid restore, matching the ie and ityp PasteTreat used for
        ' the same stage; stages 2 to 4 do not use them.
        Select Case KStage
            Case 0
                ip = NL - 1
                ie = 3
            Case 1
                ip = Nmat - 1
                ie = 1
            Case 5
                ip = NL - 1
                ie = 1
        End Select

        Select Case KStage
            Case 2      '  時間ステップデータ入力
                ' DataBuf column 1 holds the step time; buffer row iy belongs to step iy+1.
                For ix = 1 To Nstep
                    iy = ix - 1
                    TimeStep(ix) = Val(DataBuf(1, iy))
                Next ix
                TDatDisp()
            Case 3      '  境界１データ入力
                For ix = 1 To Nstep
                    iy = ix - 1
                    KindBoundL(ix) = Val(DataBuf(1, iy))
                    BoundDataL(ix, 1) = Val(DataBuf(2, iy))
                    BoundDataL(ix, 2) = Val(DataBuf(3, iy))
                Next ix
                BoundLDisp()
            Case 4      '  境界２データ入力
                For ix = 1 To Nstep
                    iy = ix - 1
                    KindBoundR(ix) = Val(DataBuf(1, iy))
                    BoundDataR(ix, 1) = Val(DataBuf(2, iy))
                    BoundDataR(ix, 2) = Val(DataBuf(3, iy))
                Next ix
                BoundRDisp()
            Case Else
                ' Example in stage 0 with NL = 3: rows 0 to 2 and columns 1 to 3 (material number,
                ' length, mesh count) are rewritten, while column 0 keeps the layer number.
                For ix = 0 To ip
                    For iy = 1 To ie
                        DataGrid1.Item(iy, ix).Value = DataBuf(iy, ix)
                    Next iy
                Next ix
        End Select
        ' Puts the focus back on the cell that was current when pasting.
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)

    End Sub

    ''' <summary>
    ''' Shows one row per layer with a single initial concentration taken from ConcInit(layer, 0);
    ''' InitStore later spreads the edited value over every mesh point of that layer.
    ''' </summary>
    Private Sub InitDisp()
        Dim ia As Integer
        Dim Dtx As DataTable = New DataTable()

        Label1.Text = "初期値データの入力"
        Label2.Text = "各層の初期濃度を一括設定します"
        Label3.Text = ""
        Label4.Text = ""

        Dtx.MinimumCapacity = NL
        Dtx.Columns.Add("層の番号", GetType(String))

        Dtx.Columns.Add("初期濃度", GetType(String))

        For ia = 1 To NL
            Dim ROW_1 As DataRow = Dtx.NewRow()
            ROW_1(0) = Str(ia)
            ROW_1(1) = Str(ConcInit(ia, 0))
            Dtx.Rows.Add(ROW_1)
        Next ia

        Me.Dtx.Columns.Clear()
        Me.Dtx = Dtx
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    ''' <summary>
    ''' Lets the user pick a result file and loads its concentrations as initial values. kh comes
    ''' back 1 only when the file cannot be opened or read; cancelling the file dialog or an input
    ''' box returns with kh 0 and nothing loaded. The default file name is built from Fm with the
    ''' .rep extension.
    ''' </summary>
    Private Sub InitFdatSet(ByRef kh As Integer)
        '  初期値ファイルの設定
        kh = 0
        Dim anss As String
        Dim cin As String
        Dim ccn As String = ""
        Dim cesc As String = ""
        If Fm <> "" Then
            FileName(Fm, ccn)
            cesc = ccn & ".rep"
        End If
        ' KfileOK is cleared before the dialog and set to 1 only by the FileOk handler, so
        ' afterwards it tells whether the user confirmed a file.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = cesc
        OpenFileDialog1.ShowDialog()
        If (KfileOK > 0) Then

            cesc = OpenFileDialog1.FileName
            Try
                ' Opening and closing a reader only checks that the file can be opened before it
                ' is parsed.
                Dim sw1 As IO.StreamReader = New IO.StreamReader(cesc)
                sw1.Close()
            Catch
                KfileOK = 0
                MsgBox("指定されたデータファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
                kh = 1
                Exit Sub
            End Try

            Dim ncyst As Integer
            Dim nest As Integer
            Dim ilastb As Integer
            Dim icycleb As Integer
            Dim idcycleb As Integer
            Dim nstepb As Integer
            Dim istepb As Integer
            Dim kerr As Integer
            Try
                ' Reads the header: sets Mstat, and either the number of time meshes (nest) or the
                ' cycle count, output interval and boundary step count.
                TfileSpec(cesc, nest, ncyst, idcycleb, nstepb)
            Catch
                MsgBox("結果ファイルの読み込みに失敗しました！", MsgBoxStyle.OkOnly, "ファイル読み込みエラー")
                kh = 1
                Exit Sub
            End Try


            ' When Mstat is not positive no number is asked, ilastb, icycleb and istepb stay 0,
            ' and TfileInputU reads the single result block after the header.
            If (Mstat > 0) Then
                If (nest > 0) Then
                    anss = "Diffusion1D解析の時間メッシュ数は" & Str(nest) & "です。"
                    anss = anss & vbCrLf
                    anss = anss & "使用する時間メッシュ番号を指定してください。"
                    ilastb = nest
                    ' Asks again until the time mesh number is at most nest, offering nest as the
                    ' default; only values above nest are refused.
                    Do
                        kerr = 0
                        Try
                            cin = InputBox(anss, "メッシュ指定", ilastb)
                            ' An empty reply, which InputBox also returns on Cancel, leaves the
                            ' method with kh 0.
                            If (cin = "") Then
                                Exit Sub
                            End If
                            ilastb = Val(cin)
                        Catch
                            Exit Do
                        End Try
                        If (ilastb > nest) Then
                            anss = "指定の計算メッシュ番号がオーバーです！"
                            MsgBox(anss, MsgBoxStyle.OkOnly, "入力エラー")
                            kerr = 1
                        End If
                    Loop While (kerr > 0)
                Else
                    anss = "Diffusion1D解析のサイクル数、出力サイクル間隔は"
                    anss = anss & vbCrLf
                    anss = anss & Str(ncyst) & "、" & Str(idcycleb) & "です。"
                    anss = anss & vbCrLf
                    anss = anss & "使用するサイクル番号を指定してください。"
                    icycleb = ncyst
                    ' The cycle number must not exceed ncyst and, unless it equals ncyst, must be
                    ' a multiple of the output interval idcycleb. With ncyst 100 and idcycleb 10,
                    ' 35 is refused while 30 and 100 are accepted; 0 also passes and makes
                    ' TfileInputU take the first cycle block.
                    Do
                        kerr = 0
                        Try
                            cin = InputBox(anss, "サイクル指定", icycleb)
                            If (cin = "") Then
                                Exit Sub
                            End If
                            icycleb = Val(cin)
                        Catch
                            Exit Do
                        End Try
                        If (icycleb > ncyst) Then
                            anss = "指定のサイクル番号がオーバーです！"
                            MsgBox(anss, MsgBoxStyle.OkOnly, "入力エラー")
                            kerr = 1
                        ElseIf (icycleb < ncyst) Then
                            If (icycleb Mod idcycleb > 0) Then
                                anss = "指定のサイクル番号は出力されていません！"
                                MsgBox(anss, MsgBoxStyle.OkOnly, "入力エラー")
                                kerr = 1
                            End If
                        End If
                    Loop While (kerr > 0)
                    anss = "次に境界条件のステップ数は" & Str(nstepb) & "です。"
                    anss = anss & vbCrLf
                    anss = anss & "使用するステップ番号を指定してください。"
                    istepb = nstepb
                    ' The step number is only checked against nstepb; TfileInputU matches it
                    ' together with the cycle number.
                    Do
                        kerr = 0
                        Try
                            cin = InputBox(anss, "ステップ指定", istepb)
                            If (cin = "") Then
                                Exit Sub
                            End If
                            istepb = Val(cin)
                        Catch
                            Exit Do
                        End Try
                        If (istepb > nstepb) Then
                            anss = "指定のステップ番号がオーバーです！"
                            MsgBox(anss, MsgBoxStyle.OkOnly, "入力エラー")
                            kerr = 1
                        End If
                    Loop While (kerr > 0)
                End If
            End If
            Try
                ' On success InitData = 1 marks the initial values as set, which Button1 later
                ' treats as a reason to skip the manual initial-value stage.
                TfileInputU(cesc, nest, ilastb, icycleb, istepb)
                InitData = 1
                anss = "結果ファイルを読み込み、初期値に設定しました。"
                anss = anss & vbCrLf
                anss = anss & "初期値の入力区分は各点個別になります。"
                MsgBox(anss, MsgBoxStyle.OkOnly, "ファイル読み込みＯＫ")
            Catch ex As Exception
                anss = "結果ファイルの読み込みに失敗しました！"
                MsgBox(anss, MsgBoxStyle.OkOnly, "ファイル読み込みエラー")
                kh = 1
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Writes each layer's single value to ConcInit(layer, 0) and to every mesh point 1 to
    ''' Mesh(layer), giving the layer a uniform initial concentration. Example: layer 2 with Mesh(2)
    ''' = 4 and cell '0.5' sets ConcInit(2, 0..4) to 0.5. ConcInit must already be wide enough for
    ''' Mesh, which LDatStore keeps true.
    ''' </summary>
    Private Sub InitStore()
        Dim ix As Integer
        Dim irow As Integer
        Dim icon As Single
        Dim iy As Integer

        For ix = 1 To NL
            irow = ix - 1
            icon = Val(Dtx.Rows(irow).Item(1))
            ConcInit(ix, 0) = icon
            For iy = 1 To Mesh(ix)
                ConcInit(ix, iy) = icon
            Next iy
        Next ix

    End Sub

    ''' <summary>
    ''' Shows one row per layer with material number, length and mesh count. A material number of 0
    ''' is replaced by 1 in NumMat itself, so displaying this stage already changes the shared
    ''' array. As the first table shown it does not clear a previous one.
    ''' </summary>
    Private Sub LDatDisp()
        Dim ia As Integer
        Dim Dtx As DataTable = New DataTable()

        Label1.Text = "層データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""

        Dtx.MinimumCapacity = NL
        Dtx.Columns.Add("層の番号", GetType(String))

        Dtx.Columns.Add("材料番号", GetType(String))

        Dtx.Columns.Add("層の長さ", GetType(String))
        Dtx.Columns.Add("ﾒｯｼｭ数", GetType(String))

        For ia = 1 To NL
            Dim ROW_1 As DataRow = Dtx.NewRow()
            ROW_1(0) = Str(ia)
            If (NumMat(ia) = 0) Then
                NumMat(ia) = 1
            End If
            ROW_1(1) = Str(NumMat(ia))
            ROW_1(2) = Str(Rlength(ia))

            ROW_1(3) = Str(Mesh(ia))
            Dtx.Rows.Add(ROW_1)
        Next ia

        Me.Dtx = Dtx
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    ''' <summary>
    ''' Stores layer data; new mesh counts go to Mesh_w first so that Mesh still holds the old
    ''' counts while ConcInit is grown.
    ''' </summary>
    Private Sub LDatStore()
        Dim ix As Integer
        Dim irow As Integer
        Dim iy As Integer
        Dim ik As Integer
        Dim Mesh_w(NL) As Integer

        ik = 0
        For ix = 1 To NL
            irow = ix - 1
            NumMat(ix) = Val(Dtx.Rows(irow).Item(1))
            Rlength(ix) = Val(Dtx.Rows(irow).Item(2))
            Mesh_w(ix) = Val(Dtx.Rows(irow).Item(3))
            If (Mesh_w(ix) > ik) Then ik = Mesh_w(ix)
        Next ix
        ' ConcInit only grows: when the largest new mesh count exceeds MeshMax, values up to each
        ' layer's old Mesh are copied out, ConcInit is reallocated (ReDim without Preserve empties
        ' it) and they are copied back. Example: MeshMax 10 and new counts 5 and 12 give
        ' ConcInit(NL, 12), with old points kept up to each layer's old count and the rest zero.
        If (ik > MeshMax) Then
            Dim ConcTmp(,) As Single = New Single(NL, MeshMax) {}
            Dim iy2 As Integer
            For ix = 1 To NL
                iy2 = Mesh(ix)
                For iy = 0 To iy2
                    ConcTmp(ix, iy) = ConcInit(ix, iy)
                Next iy
            Next ix
            ReDim ConcInit(NL, ik)
            For ix = 1 To NL
                iy2 = Mesh(ix)
                For iy = 0 To iy2
                    ConcInit(ix, iy) = ConcTmp(ix, iy)
                Next iy
            Next ix
            MeshMax = ik
        End If
        ' Mesh is updated last, after the copy has used the old counts.
        For ix = 1 To NL
            Mesh(ix) = Mesh_w(ix)
        Next ix
    End Sub
    ''' <summary>
    ''' Shows one row per material with its number of property subdivisions; the label asks for 0 in
    ''' steady analysis.
    ''' </summary>
    Private Sub MdivDisp()
        Dim ia As Integer
        Dim Dtx As DataTable = New DataTable()

        Label1.Text = "材料の物性区分数の入力"
        Label2.Text = "定常解析では物性区分数は必ず0にしてください。"
        Label3.Text = ""
        Label4.Text = ""

        Dtx.MinimumCapacity = Nmat
        Dtx.Columns.Add("材料番号", GetType(String))

        Dtx.Columns.Add("物性区分数", GetType(String))

        For ia = 1 To Nmat
            Dim ROW_1 As DataRow = Dtx.NewRow()
            ROW_1(0) = Str(ia)
            ROW_1(1) = Str(NMdiv(ia))
            Dtx.Rows.Add(ROW_1)
        Next ia

        Me.Dtx.Columns.Clear()
        Me.Dtx = Dtx
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    ''' <summary>
    ''' Stores subdivision counts the way LDatStore stores mesh counts: ConcMat and DiffMat are
    ''' copied out over the old NMdiv range, reallocated to the new largest count and copied back,
    ''' but only when that count exceeds NMdivMax. NMdivMax itself is set to the largest count
    ''' entered, so it can also go down while the arrays keep their size.
    ''' </summary>
    Private Sub MdivStore()
        Dim ix As Integer
        Dim irow As Integer
        Dim iy As Integer
        Dim ik As Integer
        Dim MdivtmpI(Nmat) As Integer

        ik = 0
        For ix = 1 To Nmat
            irow = ix - 1
            MdivtmpI(ix) = Val(Dtx.Rows(irow).Item(1))

            If (MdivtmpI(ix) > ik) Then ik = MdivtmpI(ix)

        Next ix
        If (ik > NMdivMax) Then
            Dim ConcTmpR(,) As Single = New Single(Nmat, NMdivMax) {}
            Dim DiffTmpR(,) As Single = New Single(Nmat, NMdivMax) {}

            Dim iy2 As Integer
            For ix = 1 To Nmat
                iy2 = NMdiv(ix)
                For iy = 0 To iy2
                    ConcTmpR(ix, iy) = ConcMat(ix, iy)
                    DiffTmpR(ix, iy) = DiffMat(ix, iy)
                Next iy
            Next ix
            ReDim ConcMat(Nmat, ik)
            ReDim DiffMat(Nmat, ik)
            For ix = 1 To Nmat
                iy2 = NMdiv(ix)
                For iy = 0 To iy2
                    ConcMat(ix, iy) = ConcTmpR(ix, iy)
                    DiffMat(ix, iy) = DiffTmpR(ix, iy)

                Next iy
            Next ix
        End If
        For ix = 1 To Nmat
            NMdiv(ix) = MdivtmpI(ix)
        Next ix
        NMdivMax = ik
    End Sub
    ''' <summary>
    ''' Pastes clipboard text at the current cell. The grid is stored to the arrays first, so stages
    ''' 2 to 4, which rebuild the table from the arrays afterwards, keep edits typed before the
    ''' paste; then the data columns are snapshotted for CancelTreat.
    ''' </summary>
    Private Sub PasteTreat()
        '  データの貼付操作
        Dim clipdt As IDataObject
        Dim carray1() As Char = {vbCr}
        Dim carray2() As Char = {vbTab, ","}
        Dim csv() As String
        Dim csv2() As String
        Dim iy As Integer, imax As Integer, ix As Integer, ixst As Integer, ixen As Integer
        Dim ie As Integer, ityp As Integer
        Dim ix2 As Integer, iy2 As Integer, iend As Integer, irow As Integer
        clipdt = Clipboard.GetDataObject()
        ' Non-text clipboard content is refused without changing anything.
        If clipdt.GetDataPresent(DataFormats.Text) = False Then
            MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
        Else
            ' CRLF and lone LF become CR and rows are split on it, so CRLF, CR and LF text all
            ' work. Cells are split on tab or comma.
            csv = Clipboard.GetText().Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(carray1)
            imax = csv.Length
            ' A trailing line break produces an empty last row, which is dropped; an empty row in
            ' the middle still takes up a grid row.
            If csv(imax - 1) = "" Then imax -= 1
            ix2 = DataGrid1.CurrentCell.ColumnIndex
            iy2 = DataGrid1.CurrentCell.RowIndex
            Inum = iy2
            Jnum = ix2
            ' Remembers the stage so CancelTreat can refuse an undo made in another stage.
            KStageP = KStage
            ' ie is the last grid row index and ityp the number of data columns after the
            ' row-number column.
            Select Case KStage
                Case 0
                    LDatStore()
                    ie = NL - 1
                    ityp = 3
                Case 1
                    MdivStore()
                    ie = Nmat - 1
                    ityp = 1
                Case 2
                    TDatStore()
                    ie = Nstep - 1
                    ityp = 1
                Case 3
                    BoundLStore()
                    ie = Nstep - 1
                    ityp = 3
                Case 4
                    BoundRStore()
                    ie = Nstep - 1
                    ityp = 3
                Case 5
                    InitStore()
                    ie = NL - 1
                    ityp = 1
            End Select

            ' Snapshot of data columns 1 to ityp before the paste, used by CancelTreat.
            ReDim DataBuf(ityp, ie)
            For ix = 0 To ie
                For iy = 1 To ityp
                    DataBuf(iy, ix) = DataGrid1.Item(iy, ix).Value
                Next iy
            Next ix

            ' Clipboard row ix lands on grid row iy2+ix, which is step iy2+ix+1, and cell iy lands
            ' on grid column ix2+iy. Example in stage 3 with the current cell at row 2, column 2
            ' and text '5,6': 5 goes to BoundDataL(3, 1) and 6 to BoundDataL(3, 2). Rows past the
            ' last step end the paste and columns past 3 are ignored.
            Select Case KStage
                Case 2      '  時間ステップデータ入力
                    iend = ie
                    For ix = 0 To imax - 1
                        iy = iy2 + ix
                        If (iy > iend) Then
                            Exit For
                        End If
                        ixst = iy + 1
                        csv2 = csv(ix).Split(carray2)
                        Dim iymax As Integer = csv2.Length - 1
                        For iy = 0 To iymax
                            ixen = ix2 + iy
                            ' Only grid column 1 holds data in this stage, so a multi-column paste
                            ' fills just the cell that lands on it.
                            If (ixen = 1) Then
                                TimeStep(ixst) = Val(csv2(iy))
                            End If
                        Next iy
                    Next ix
                    TDatDisp()

                Case 3      '  境界１データ入力
                    iend = ie
                    For ix = 0 To imax - 1
                        iy = iy2 + ix
                        If (iy > iend) Then
                            Exit For
                        End If
                        ixst = iy + 1
                        csv2 = csv(ix).Split(carray2)
                        Dim iymax As Integer = csv2.Length - 1
                        For iy = 0 To iymax
                            ixen = ix2 + iy
                            Select Case ixen
                                Case 1
                                    KindBoundL(ixst) = Val(csv2(iy))
                                Case 2
                                    BoundDataL(ixst, 1) = Val(csv2(iy))
                                Case 3
                                    BoundDataL(ixst, 2) = Val(csv2(iy))
                            End Select
                        Next iy
                    Next ix
                    BoundLDisp()

                Case 4      '  境界２データ入力
                    iend = ie
                    For ix = 0 To imax - 1
                        iy = iy2 + ix
                        If (iy > iend) Then
                            Exit For
                        End If
                        ixst = iy + 1
                        csv2 = csv(ix).Split(carray2)
                        Dim iymax As Integer = csv2.Length - 1
                        For iy = 0 To iymax
                            ixen = ix2 + iy
                            Select Case ixen
                                Case 1
                                    KindBoundR(ixst) = Val(csv2(iy))
                                Case 2
                                    BoundDataR(ixst, 1) = Val(csv2(iy))
                                Case 3
                                    BoundDataR(ixst, 2) = Val(csv2(iy))
                            End Select
                        Next iy
                    Next ix
                    BoundRDisp()

                ' Stages 0, 1 and 5 write the text into the grid cells and the arrays take it at
                ' the next store; cells landing on column 0 or beyond ityp are skipped.
                Case Else
                    iend = imax - 1
                    For ix = 0 To iend
                        irow = iy2 + ix
                        If (irow > ie) Then Exit For

                        csv2 = csv(ix).Split(carray2)
                        Dim iymax As Integer = csv2.Length - 1
                        For iy = 0 To iymax
                            ixen = ix2 + iy
                            If (ixen <= ityp And ixen > 0) Then
                                DataGrid1.Item(ixen, irow).Value = csv2(iy)
                            End If
                        Next iy
                    Next ix
            End Select
            ' Restores the current cell, since the redisplay in stages 2 to 4 rebinds the grid.
            DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
        End If

    End Sub

    ''' <summary>
    ''' Shows one row per boundary step with its time.
    ''' </summary>
    Private Sub TDatDisp()
        Dim ia As Integer
        Dim Dtx As DataTable = New DataTable()

        Label1.Text = "ステップ時間の入力"
        Label2.Text = "境界条件の各ステップ時間を入力してください。"
        Label3.Text = ""
        Label4.Text = ""

        Dtx.MinimumCapacity = Nstep
        Dtx.Columns.Add("番号", GetType(String))

        Dtx.Columns.Add("ステップ時間", GetType(String))

        For ia = 1 To Nstep
            Dim ROW_1 As DataRow = Dtx.NewRow()
            ROW_1(0) = Str(ia)
            ROW_1(1) = Str(TimeStep(ia))
            Dtx.Rows.Add(ROW_1)
        Next ia

        Me.Dtx.Columns.Clear()
        Me.Dtx = Dtx
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Copies grid column 1 back into TimeStep, table row ix-1 to step ix.
    ''' </summary>
    Private Sub TDatStore()
        Dim ix As Integer
        Dim irow As Integer

        For ix = 1 To Nstep
            irow = ix - 1
            TimeStep(ix) = Val(Dtx.Rows(irow).Item(1))

        Next ix
    End Sub
    ''' <summary>
    ''' Reads concentrations from a result file into ConcInit(layer, 1..Mesh(layer)), leaving point
    ''' 0 as it was. After the fixed header lines it skips to the requested block, then reads a node
    ''' comment line and, per layer, one line, an element comment line and Mesh(layer) lines whose
    ''' second comma field is the concentration. The file must therefore have the same layers and
    ''' mesh counts as the current model.
    ''' </summary>
    Private Sub TfileInputU(ByVal fxx As String, ByVal ntimeb As Integer, ByVal itime As Integer _
                    , ByVal icycle As Integer, ByVal istep As Integer)
        '   結果ファイル読込み
        Dim fstrb As String
        Dim ix As Integer, iz As Integer
        Dim nx As Integer, ixs As Integer
        Dim lstrb() As String
        Dim SR As IO.StreamReader
        SR = New IO.StreamReader(fxx)
        Try

            '  ヘッダー行

            fstrb = SR.ReadLine()
            '  解析モデル行
            fstrb = SR.ReadLine()
            '  層数行
            fstrb = SR.ReadLine()
            '  定常解析区分行
            fstrb = SR.ReadLine()
            '  サイクル情報行

            If (Mstat > 0) Then
                ' Scans for the time mesh marker line whose second field equals itime; if none
                ' exists, ReadLine returns Nothing at end of file, the Split throws, and
                ' InitFdatSet reports a read failure.
                If (ntimeb > 0) Then
                    Do
                        fstrb = SR.ReadLine()
                        lstrb = fstrb.Split(",")
                        fstrb = lstrb(0)
                        If (fstrb = "＜時間メッシュ番号、時間＞") Then
                            ixs = lstrb(1)

                            If (ixs = itime) Then
                                Exit Do
                            End If
                        End If

                    Loop
                Else
                    ' Scans for the cycle marker line; with icycle 0 the first one is taken,
                    ' otherwise both the cycle and the step number must match.
                    Do
                        fstrb = SR.ReadLine()
                        lstrb = fstrb.Split(",")
                        fstrb = lstrb(0)
                        If (fstrb = "＜サイクル番号、ステップ番号、時間＞") Then
                            ixs = lstrb(1)
                            nx = lstrb(2)

                            If (icycle = 0) Then
                                Exit Do
                            ElseIf (ixs = icycle And nx = istep) Then
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            Else
                ' Without a positive Mstat there is only the single cycle information line to
                ' skip.
                fstrb = SR.ReadLine()

            End If

            '  節点コメント行

            fstrb = SR.ReadLine()
            '  節点座標データ
            For ix = 1 To NL
                fstrb = SR.ReadLine()
                lstrb = fstrb.Split(",")
                ixs = lstrb(1)
                '  要素コメント
                fstrb = SR.ReadLine()
                ' Fields are converted from string implicitly, which throws on non-numeric text.
                For iz = 1 To Mesh(ix)

                    fstrb = SR.ReadLine()
                    lstrb = fstrb.Split(",")
                    ConcInit(ix, iz) = lstrb(1)
                Next iz
            Next ix
        Finally
            ' Closed even when parsing throws, so the exception reaches InitFdatSet with the file
            ' released.
            SR.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads only the header of a result file: the fourth line's second field sets the shared
    ''' Mstat, and when Mstat is positive the fifth line decides the kind of run. A line starting
    ''' with the cut-off time label gives the time mesh count in field 3; otherwise fields 1 and 3
    ''' give the cycle count and output interval, and the next line's field 1 the step count.
    ''' Outputs not set by the chosen branch keep the caller's values, except ntimeb, which starts
    ''' at 0.
    ''' </summary>
    Private Sub TfileSpec(ByVal fxx As String, ByRef ntimeb As Integer, ByRef ncycleb As Integer, ByRef idcycleb As Integer, ByRef nstepb As Integer)

        Dim fstrb As String
        Dim SR As IO.StreamReader
        Dim ssdelim2() As String
        ntimeb = 0

        SR = New IO.StreamReader(fxx)
        Try

            '  ヘッダー行

            fstrb = SR.ReadLine()
            '  解析モデル行
            fstrb = SR.ReadLine()
            '  層数行
            fstrb = SR.ReadLine()
            '  定常解析区分行
            fstrb = SR.ReadLine()
            ssdelim2 = fstrb.Split(",")
            Mstat = ssdelim2(1)
            '  サイクル情報行

            If (Mstat > 0) Then
                fstrb = SR.ReadLine()
                ssdelim2 = fstrb.Split(",")
                If (ssdelim2(0) = "計算打切り時間") Then
                    Dim endtime As Single = ssdelim2(1)
                    ntimeb = ssdelim2(3)
                Else
                    ncycleb = ssdelim2(1)
                    idcycleb = ssdelim2(3)
                    fstrb = SR.ReadLine()
                    ssdelim2 = fstrb.Split(",")
                    nstepb = ssdelim2(1)
                End If
            End If
        Finally
            SR.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Advances to the next stage. The current grid is stored only if it was touched; at stage 5,
    ''' storing also marks the initial values as set. Stage 2 is skipped when there is a single
    ''' step, and at stage 5 InitData picks the path: below 0 opens the tabular form Diff1DDat4, 1
    ''' skips to stage 6, 0 shows the per-layer grid, 2 loads a result file and goes back to
    ''' Diff1DDat1 on failure or on to Diff1DDat3.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh As Integer
        If (Kchange > 0) Then
            Select Case KStage
                Case 0
                    LDatStore()
                Case 1
                    MdivStore()
                Case 2
                    TDatStore()
                Case 3
                    BoundLStore()
                Case 4
                    BoundRStore()
                Case 5
                    If (InitData = 0) Then
                        InitStore()
                        InitData = 1
                    End If
            End Select
        End If

        KStage += 1
        '  定常解析モードの場合はステップ設定を省略する
        If (KStage = 2 And Nstep = 1) Then KStage += 1
        '  初期値設定での分岐
        If (KStage = 5) Then
            If (InitData < 0) Then
                '　　表形式の入力
                Dim frm6 As Diff1DDat4
                frm6 = New Diff1DDat4()
                frm6.Show()
                Me.Close()
            ElseIf (InitData = 1) Then
                KStage += 1
            End If
        End If

        ' Each stage starts at the top-left cell with no pending change.
        Inum = 0
        Jnum = 0
        Kchange = 0
        Select Case KStage
            Case 1
                MdivDisp()
            Case 2
                TDatDisp()
            Case 3
                BoundLDisp()
            Case 4
                BoundRDisp()
            Case 5
                Select Case InitData
                    Case 0
                        InitDisp()
                    Case 2
                        InitFdatSet(kh)
                        If (kh > 0) Then
                            Dim frm1 As Diff1DDat1
                            frm1 = New Diff1DDat1()
                            frm1.Show()
                            Me.Close()
                        Else
                            Dim frm3 As Diff1DDat3
                            frm3 = New Diff1DDat3()
                            frm3.Show()
                            Me.Close()
                        End If

                End Select
            Case 6
                '  実行ステップへ
                Dim frm3 As Diff1DDat3
                frm3 = New Diff1DDat3()
                frm3.Show()
                Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Returns to Diff1DDat1 without storing the current grid, so edits made in this stage do not
    ''' reach the arrays.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '　条件選択ステップへもどる場合

        Dim frm1 As Diff1DDat1
        frm1 = New Diff1DDat1()
        frm1.Show()
        Me.Close()

    End Sub

    ''' <summary>
    ''' The form always opens at the layer stage.
    ''' </summary>
    Private Sub Diff1DDat2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        KStage = 0
        LDatDisp()
    End Sub

    ''' <summary>
    ''' Ctrl+V pastes; any key, including navigation keys, marks the grid as changed so that Button1
    ''' will store it.
    ''' </summary>
    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        If ((e.Modifiers And Keys.Control) = Keys.Control) Then
            If (e.KeyCode = Keys.V) Then PasteTreat()
        End If
        KdataChange = 1
        Kchange = 1
    End Sub

    ''' <summary>
    ''' A mouse release on the grid also marks it as changed.
    ''' </summary>
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
        Kchange = 1
    End Sub

    ''' <summary>
    ''' Copies the selected grid cells to the clipboard; the grid's clipboard content includes
    ''' tab-separated text that PasteTreat can read back.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim GetData As DataObject
        GetData = DataGrid1.GetClipboardContent()
        Clipboard.SetDataObject(GetData)
    End Sub

    ''' <summary>
    ''' Paste button, doing the same as Ctrl+V in the grid.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        PasteTreat()
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CancelTreat()
    End Sub

    ''' <summary>
    ''' Raised only when the user confirms a file, which is how InitFdatSet tells a chosen file from
    ''' a cancelled dialog.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
