''' <summary>
''' Builds a model through the data-entry forms Diff1DDat1 to Diff1DDat4, saves it with AnalDat6 and
''' compares the file text with Expected. Diff1DDat2 turns page by page through layers, material
''' sections, step times and the boundaries, and then initial values. Its grid is filled cell by
''' cell with TypeIn or through the clipboard buttons. Other tests check what the pages show when
''' layers or meshes are added to a file without initial values, and initial values taken from a
''' result file. The last test checks copy, paste and undo on the grid.
''' </summary>
Public Class DataEntryTests
    Inherits UiTest

    <Fact>
    Public Sub ModelEnteredThroughTheFormsIsSavedAndReadBack()
        Dim menu = StartMenu()
        Dim file = Data("model.dat", OneLayer)
        LoadData(menu, file)
        Choose(menu.MenuFile1)
        Dim cond = Find(Of Diff1DDat1)()
        cond.TextBox1.Text = "入力モデル"
        cond.TextBox2.Text = "2"
        cond.TextBox3.Text = "2"
        cond.TextBox5.Text = "2"
        cond.Button1.PerformClick()
        Dim stages = Find(Of Diff1DDat2)()
        Dim grid = stages.DataGrid1
        Assert.Equal("層データの入力", stages.Label1.Text)
        ' The pasted row gives layer 2 material 2, length 1 and 2 meshes, which match its row in
        ' Expected.
        Clipboard.SetText("2" & vbTab & "1" & vbTab & "2" & vbCrLf)
        TypeIn(grid, 1, 1, " 1")
        stages.Button4.PerformClick()
        ' Enter in the last row, as a user leaves the cell; the next table still shows both materials.
        grid.GetType().GetMethod("ProcessDataGridViewKey", Hidden).Invoke(grid, {New KeyEventArgs(Keys.Enter)})
        stages.Button1.PerformClick()
        ' The layer numbers in the first column are not overwritten by the paste.
        Assert.Equal({" 1", " 2"}, {grid.Item(0, 0).Value, grid.Item(0, 1).Value})
        TypeIn(grid, 1, 1, "1")
        stages.Button1.PerformClick()
        Assert.Equal("ステップ時間の入力", stages.Label1.Text)
        TypeIn(grid, 1, 0, "1E+08")
        TypeIn(grid, 1, 1, "2E+08")
        stages.Button1.PerformClick()
        TypeIn(grid, 1, 1, "1")
        ' Boundary 1 in step 2 keeps a fixed concentration, now .5.
        TypeIn(grid, 2, 1, "0.5")
        stages.Button1.PerformClick()
        TypeIn(grid, 1, 1, "3")
        ' Boundary 2 in step 2 becomes a flux of 1E-06, and step 1 keeps its type of 0.
        TypeIn(grid, 2, 1, "1E-06")
        stages.Button1.PerformClick()
        Dim meshes = Find(Of Diff1DDat3)()
        meshes.Button1.PerformClick()
        TypeIn(meshes.DataGrid1, 1, 0, "0.1")
        ' Only layer 2's initial values are typed; layer 1 keeps the .5 it had.
        TypeIn(meshes.DataGrid1, 1, 1, "0.2")
        meshes.Button1.PerformClick()
        Dim mats = Find(Of Diff1DDat4)()
        mats.Button1.PerformClick()
        TypeIn(mats.DataGrid1, 2, 0, "1E-09")
        TypeIn(mats.DataGrid1, 1, 1, "1")
        ' Material 2 gets a second section: concentration 1, coefficient 4E-09.
        TypeIn(mats.DataGrid1, 2, 1, "4E-09")
        mats.Button1.PerformClick()
        Reply(DialogResult.Yes, DialogResult.OK)
        Find(Of Diff1DDat1)().Button3.PerformClick()
        Find(Of AnalDat6)().Button1.PerformClick()
        ' Saving clears the change flag.
        Assert.Equal(0, KdataChange)
        Dim saved = IO.File.ReadAllText(file)
        Assert.Equal(Expected, saved.Replace(vbCrLf, vbLf))
        LoadData(menu, file)
        ' Reading the saved file back gives 2 layers and 1 section for material 2.
        Assert.Equal({2, 1}, {NL, NMdiv(2)})
        Assert.Equal(0.2F, ConcInit(2, 2))
    End Sub

    <Fact>
    Public Sub FileWithoutInitialValuesTakesNewLayerAndMoreMeshes()
        Dim menu = StartMenu()
        LoadData(menu, Data("two.dat", TwoLayers.Replace("有無,-1", "有無, 0")))
        Choose(menu.MenuFile1)
        Dim cond = Find(Of Diff1DDat1)()
        cond.TextBox2.Text = "3"
        cond.Button1.PerformClick()
        Dim stages = Find(Of Diff1DDat2)()
        ' This raises layer 1's mesh count from 4 to 6 and adds a third layer.
        TypeIn(stages.DataGrid1, 3, 0, "6")
        stages.Button1.PerformClick()
        stages.Button1.PerformClick()
        stages.Button1.PerformClick()
        stages.Button1.PerformClick()
        Assert.Equal("初期値データの入力", stages.Label1.Text)
        Assert.Equal(" 0", stages.DataGrid1.Item(1, 2).Value)
        Assert.Equal({3, 6}, {NL, Mesh(1)})
        ' The second bound of ConcInit follows the largest mesh count, which is 6.
        Assert.Equal(6, ConcInit.GetUpperBound(1))
    End Sub

    <Fact>
    Public Sub InitialValuesComeFromResultFile()
        Dim menu = StartMenu()
        Dim file = Data("two.dat", TwoLayers)
        LoadData(menu, file)
        Reply(DialogResult.OK)
        CalcTests.Calc(menu.MenuCalS, file)
        Choose(menu.MenuFile1)
        ' The data file is no result file: the condition form comes back for another choice.
        For Each chosen In {file, Path.Combine(Work, "two.rep")}
            Dim cond = Find(Of Diff1DDat1)()
            cond.RadioButton13.Checked = True
            cond.Button1.PerformClick()
            Dim stages = Find(Of Diff1DDat2)()
            Reply(chosen, DialogResult.OK)
            For k = 1 To 4
                stages.Button1.PerformClick()
            Next
        Next
        ' The data file is refused with a read error and the result file is accepted, and the
        ' first box is the calculation message.
        Assert.Equal({"ファイル読み込みエラー", "ファイル読み込みＯＫ"}, Boxes.Skip(1).Select(Function(b) b.Split(":"c)(0)))
        Assert.Equal(" .90625", Find(Of Diff1DDat3)().DataGrid1.Item(1, 0).Value)
        ' The values are the steady profile's first and last mesh values, .90625 and .03125.
        Assert.Equal({1.0F, 0.03125F}, {InitData, ConcInit(2, 4)})
    End Sub

    <Fact>
    Public Sub GridCopiesPastesAndUndoesThePaste()
        Dim menu = StartMenu()
        LoadData(menu, Data("one.dat", OneLayer))
        Choose(menu.MenuFile1)
        Dim cond = Find(Of Diff1DDat1)()
        cond.TextBox2.Text = "2"
        cond.Button1.PerformClick()
        Reply(DialogResult.OK)
        Find(Of Diff1DDat2)().Button5.PerformClick()
        ' An undo before any paste is refused with this message.
        Assert.Equal("操作エラー: 貼り付けたデータ種類が異なります！", Boxes.Single())
        Dim grid = Find(Of Diff1DDat2)().DataGrid1
        grid.ClearSelection()
        grid.Item(2, 0).Selected = True
        grid.Item(3, 0).Selected = True
        Find(Of Diff1DDat2)().Button3.PerformClick()
        ' Two cells of one row are copied as one tab-separated line.
        Assert.Equal(" 2" & vbTab & " 3", Clipboard.GetText().Trim(vbCr, vbLf))
        TypeIn(grid, 2, 1, " 0")
        Find(Of Diff1DDat2)().Button4.PerformClick()
        Assert.Equal({" 2", " 3"}, {grid.Item(2, 1).Value, grid.Item(3, 1).Value})
        Find(Of Diff1DDat2)().Button5.PerformClick()
        ' Undo puts back the cells that the paste replaced.
        Assert.Equal({" 0", " 0"}, {grid.Item(2, 1).Value, grid.Item(3, 1).Value})
    End Sub

    Private Const Expected As String = "プログラム名,Diffusion1D
入力モデル
層の数, 2
材料データ数, 2
境界条件のステップ数, 2
構造の幅（作画用）, 1
初期値データの有無, 1
各層の形状データ（層番号、材料番号、長さ、分割メッシュ数）
   1,   1,   2,   3
   2,   2,   1,   2
各材料の物性区分数（材料番号、区分数)
   1,   0
   2,   1
各材料の物性データ
材料番号, 1
  区分番号、濃度、拡散係数
     0,   0,   2E-09
材料番号, 2
  区分番号、濃度、拡散係数
     0,   0,   1E-09
     1,   1,   4E-09
境界条件のステップ時間（ステップ番号、時間）
 1,   1E+08
 2,   2E+08
両端境界のデータ
境界番号, 1
　ステップ番号、境界種類（0:不透過、1:濃度固定、2:濃度伝達、3:濃度流束）、各データ
 1,   1,   1,   0
 2,   1,   .5,   0
境界番号, 2
　ステップ番号、境界種類（0:不透過、1:濃度固定、2:濃度伝達、3:濃度流束）、各データ
 1,   0,   0,   0
 2,   3,   1E-06,   0
初期濃度データ（メッシュ番号、濃度）
層番号, 1
 1,   .5
 2,   .5
 3,   .5
層番号, 2
 1,   .1
 2,   .2
"
End Class
