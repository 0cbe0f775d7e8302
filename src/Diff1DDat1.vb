Public Class Diff1DDat1
    ''' <summary>
    ''' Layer, material and step counts as last applied, set on Load and at the end of each SpecSet,
    ''' so SpecSet can detect changes and the resize routines know how many old entries to carry
    ''' over.
    ''' </summary>
    Dim NLb, Nmatb, Nstepb As Integer

    Private Sub BoundChange()
        '境界条件データの設定
        Dim ib, KindLb(), KindRb(), Nba As Integer
        Dim TimeStepb() As Single, BoundDataLb(,) As Single, BoundDataRb(,) As Single

        ' ReDim without Preserve clears arrays, so entries 1..Nstepb are first saved here and then
        ' restored after the shared arrays are resized to Nstep.
        ReDim KindLb(Nstepb), KindRb(Nstepb), TimeStepb(Nstepb), BoundDataLb(Nstepb, 2), BoundDataRb(Nstepb, 2)

        For ib = 1 To Nstepb
            TimeStepb(ib) = TimeStep(ib)
            KindLb(ib) = KindBoundL(ib)
            KindRb(ib) = KindBoundR(ib)
            For Nba = 1 To 2
                BoundDataLb(ib, Nba) = BoundDataL(ib, Nba)
                BoundDataRb(ib, Nba) = BoundDataR(ib, Nba)
            Next Nba
        Next ib

        ' Only the old steps come back; for example, going from 3 to 5 steps keeps steps 1–3 and
        ' leaves steps 4–5 zeroed, while index 0 is never copied.
        ReDim TimeStep(Nstep), KindBoundL(Nstep), KindBoundR(Nstep), BoundDataL(Nstep, 2), BoundDataR(Nstep, 2)

        For ib = 1 To Nstepb
            TimeStep(ib) = TimeStepb(ib)
            KindBoundL(ib) = KindLb(ib)
            KindBoundR(ib) = KindRb(ib)
            For Nba = 1 To 2
                BoundDataL(ib, Nba) = BoundDataLb(ib, Nba)
                BoundDataR(ib, Nba) = BoundDataRb(ib, Nba)
            Next Nba
        Next ib

    End Sub

    Private Sub LDatSet()
        '層データの設定
        Dim MeshB(), NumMatB(), il, im, mesh_max_B As Integer
        Dim RlengthB(), ConcInitB(,) As Single

        ' The second dimension uses MeshMax, but only points 0..Mesh(il) of each existing layer
        ' are saved and restored.
        ReDim MeshB(NLb), NumMatB(NLb), RlengthB(NLb), ConcInitB(NLb, MeshMax)

        For il = 1 To NLb
            MeshB(il) = Mesh(il)
            NumMatB(il) = NumMat(il)
            RlengthB(il) = Rlength(il)
            mesh_max_B = MeshB(il)
            For im = 0 To mesh_max_B
                ConcInitB(il, im) = ConcInit(il, im)
            Next im
        Next il

        ' Called only when NL grows, so layers NLb+1..NL start with zero mesh, material, length
        ' and concentrations.
        ReDim Mesh(NL), NumMat(NL), Rlength(NL), ConcInit(NL, MeshMax)

        For il = 1 To NLb
            Mesh(il) = MeshB(il)
            NumMat(il) = NumMatB(il)
            Rlength(il) = RlengthB(il)
            mesh_max_B = MeshB(il)
            For im = 0 To mesh_max_B
                ConcInit(il, im) = ConcInitB(il, im)
            Next im
        Next il

    End Sub

    Private Sub MDatSet()
        '物性値データの設定
        Dim ni, NMdivb(), Nma As Integer
        Dim ConcMatb(,) As Single, DiffMatb(,) As Single

        ' Copies each old material's points 0..NMdiv, then the arrays are re-created for Nmat
        ' materials, leaving the new ones zeroed.
        ReDim NMdivb(Nmatb), ConcMatb(Nmatb, NMdivMax), DiffMatb(Nmatb, NMdivMax)

        For Nma = 1 To Nmatb
            NMdivb(Nma) = NMdiv(Nma)
            For ni = 0 To NMdiv(Nma)
                ConcMatb(Nma, ni) = ConcMat(Nma, ni)
                DiffMatb(Nma, ni) = DiffMat(Nma, ni)
            Next ni
        Next Nma

        ReDim NMdiv(Nmat), ConcMat(Nmat, NMdivMax), DiffMat(Nmat, NMdivMax)

        For Nma = 1 To Nmatb
            NMdiv(Nma) = NMdivb(Nma)
            For ni = 0 To NMdivb(Nma)
                ConcMat(Nma, ni) = ConcMatb(Nma, ni)
                DiffMat(Nma, ni) = DiffMatb(Nma, ni)
            Next ni
        Next Nma

    End Sub

    Private Sub SpecSet()
        '印刷単位は使用しない

        Dim InitDatab As Integer
        Dim Titleb As String
        Dim Rlengthb As Single

        'タイトル
        Titleb = Title
        Title = TextBox1.Text
        ' KdataChange is set to 1 whenever any entry differs from its previous value, and it is
        ' never reset here.
        If Titleb <> Title Then
            KdataChange = 1
        End If

        '層の数
        NL = Val(TextBox2.Text)
        If NL <> NLb Then
            KdataChange = 1
        End If
        ' Arrays are only rebuilt when the count grows; a smaller count keeps the larger arrays
        ' and their data.
        If NL > NLb Then LDatSet()

        '材料データ数
        Nmat = Val(TextBox3.Text)
        If Nmat <> Nmatb Then
            KdataChange = 1
        End If
        If Nmat > Nmatb Then MDatSet()

        '構造の幅(作画用）
        Rlengthb = WidthL
        WidthL = Val(TextBox4.Text)
        If WidthL <> Rlengthb Then
            KdataChange = 1
        End If

        'ステップ数
        Nstep = Val(TextBox5.Text)
        'ステップ数は定常計算で１（時間0の条件）
        If Nstep = 0 Then Nstep = 1
        If Nstep <> Nstepb Then
            KdataChange = 1
        End If
        ' Nstep is forced to at least 1 before this comparison, so BoundChange always sees a size
        ' of at least 1.
        If Nstep > Nstepb Then BoundChange()

        '初期値の入力方法（デフォルト）
        InitDatab = InitData
        If RadioButton1.Checked = True Then
            InitData = -1
        ElseIf RadioButton11.Checked = True Then
            InitData = 0
        ElseIf RadioButton12.Checked = True Then
            InitData = 1
        Else
            InitData = 2
        End If
        ' When the previous InitData was -1 and it has changed, ConcInit is rebuilt as a zeroed NL
        ' by MeshMax array, so earlier initial concentrations are dropped.
        If InitDatab <> InitData Then
            KdataChange = 1
            If InitDatab < 0 Then
                ReDim ConcInit(NL, MeshMax)
            End If
        End If

        ' Recording the applied counts here makes a later SpecSet on the same form compare against
        ' these values, not those from Load.
        NLb = NL
        Nmatb = Nmat
        Nstepb = Nstep
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Settings are applied before the next input form opens, so that form sees the resized
        ' arrays.
        SpecSet()
        Dim Data As New Diff1DDat2
        Data.Show()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Settings are applied even if the user then declines saving; the form then stays open
        ' with the new counts already recorded.
        SpecSet()
        Dim ret As Integer
        ret = MsgBox("ファイルへ保存しますか？", vbYesNo, "ファイル保存")
        If ret = vbYes Then
            ' InOut = 1 is set before AnalDat6 opens, and the prompt text marks this as the
            ' file-save path.
            InOut = 1
            'ファイル保存モジュールへ飛んで処理する
            Dim AnalDat6Form As New AnalDat6
            AnalDat6Form.Show()
            Close()
        End If
    End Sub

    Private Sub Diff1DDat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Title
        TextBox2.Text = LTrim(Str$(NL))
        TextBox3.Text = LTrim(Str$(Nmat))
        TextBox4.Text = LTrim(Str$(WidthL))
        TextBox5.Text = LTrim(Str$(Nstep))
        ' Any InitData outside -1..2 leaves every radio button as designed, and SpecSet then maps
        ' an unchecked set to 2.
        Select Case InitData
            Case -1
                RadioButton1.Checked = True
            Case 0
                RadioButton11.Checked = True
            Case 1
                RadioButton12.Checked = True
            Case 2
                RadioButton13.Checked = True
        End Select

        NLb = NL
        Nmatb = Nmat
        Nstepb = Nstep

    End Sub
End Class
