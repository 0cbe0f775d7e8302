''' <summary>
''' Drives AnalDat6 from the main menu through loading, the recent-file list, read failures and
''' saving with and without a backup. Each test writes a model into the work folder with Data, goes
''' through the form, and then checks the global model, Fm, Fy and the two temp files the form
''' leaves. Message boxes are collected in Boxes as "title: text". Reply lines up the answers, a
''' file name for a file dialog or a DialogResult for a box, in the order the next steps raise them.
''' </summary>
Public Class AnalDat6Tests
    Inherits UiTest

    <Fact>
    Public Sub LoadPutsModelInMemoryAndFileOnTopOfRecentList()
        Dim menu = StartMenu()
        Dim file = Data("two.dat", TwoLayers)
        Dim form = LoadData(menu, file)
        Assert.True(form.IsDisposed)
        Assert.Equal(2, NL)
        Assert.Equal(3.0E-09F, DiffMat(2, 0))
        Assert.Equal(1.0F, BoundDataL(1, 1))
        Assert.Equal(file, Fm)
        Assert.Equal(Path.Combine(Work, "two.rep"), Fy)
        ' The recent list is written one name per line, newest first.
        Assert.Equal({file}, IO.File.ReadAllLines(Path.Combine(Work, "Diff1DUFileA.tmp")))
        ' TmpFileOut writes Fm and then Fy.
        Assert.Equal({file, Fy}, IO.File.ReadAllLines(Path.Combine(Work, "Diffusion1D.tmp")))
        Open(menu.UseFileA)
        Assert.Equal("1: " & file, menu.UseFileA1.Text)
    End Sub

    <Fact>
    Public Sub RecentEntryOpensAndReaddingEntryOneLeavesNoDuplicate()
        Dim menu = StartMenu()
        Dim one = Data("one.dat", OneLayer), two = Data("two.dat", TwoLayers)
        LoadData(menu, two)
        LoadData(menu, one)
        ' The file loaded last stands at index 1.
        Assert.Equal({one, two}, UFileA.Skip(1).Take(2))
        LoadData(menu, one)
        ' Loading the top entry again keeps a single copy of it, and the third slot stays empty.
        Assert.Equal({one, two, Nothing}, UFileA.Skip(1).Take(3))
        Open(menu.UseFileA)
        Choose(menu.UseFileA2)
        Dim form = Find(Of AnalDat6)()
        Assert.Equal(two, form.TextBox1.Text)
        form.Button1.PerformClick()
        Assert.Equal(2, NL)
        ' Opening the second entry moves it to the top.
        Assert.Equal({two, one}, IO.File.ReadAllLines(Path.Combine(Work, "Diff1DUFileA.tmp")))
    End Sub

    <Fact>
    Public Sub UnreadableFileGivesMessageAndFormStays()
        Dim menu = StartMenu()
        Reply(DialogResult.OK, DialogResult.OK)
        ' Two failures in a row: the first is a missing file, the second has a layer count of "x".
        ' Each one only adds a message.
        Dim form = LoadData(menu, Path.Combine(Work, "none.dat"))
        form.TextBox1.Text = Data("bad.dat", "プログラム名,Diffusion1D" & vbLf & "題" & vbLf & "層の数,x")
        form.Button1.PerformClick()
        Assert.Equal({"ファイルエラー: データファイルを読み込めません！", "ファイルエラー: データファイルを読み込めません！"}, Boxes)
        Assert.False(form.IsDisposed)
        ' A failed load adds nothing to the list.
        Assert.Null(UFileA(1))
    End Sub

    <Fact>
    Public Sub SaveKeepsBackupOnlyWithTheOption()
        Dim menu = StartMenu()
        Dim file = Data("one.dat", OneLayer)
        LoadData(menu, file)
        Title = "改題"
        Dim bak = Path.ChangeExtension(file, ".bak")
        ' The backup option starts checked, and the menu item at the end of each pass toggles it,
        ' so the first save keeps a .bak and the second does not.
        For Each backup In {True, False}
            Assert.Equal(backup, menu.MenuItem2.Checked)
            Reply(DialogResult.OK)
            Choose(menu.MenuFile2)
            Dim form = Find(Of AnalDat6)()
            Assert.Equal("データファイル保存", form.Label1.Text)
            form.Button1.PerformClick()
            Assert.True(form.IsDisposed)
            Assert.Equal(backup, IO.File.Exists(bak))
            ' The second line is the title, and the .bak still has the old one because the copy
            ' comes before the write.
            If backup Then Assert.Equal("一層モデル", IO.File.ReadAllLines(bak)(1))
            IO.File.Delete(bak)
            Choose(menu.MenuItem2)
        Next
        Assert.Equal("改題", IO.File.ReadAllLines(file)(1))
        Assert.Equal({"ファイル保存完了: データをファイルへ保存しました。", "ファイル保存完了: データをファイルへ保存しました。"}, Boxes)
        Reply(Path.Combine(Work, "copy.dat"), DialogResult.OK)
        Choose(menu.MenuFile2)
        Dim dialog = Find(Of AnalDat6)()
        ' The file dialog takes the name given to Reply, and 設定 then saves under it and makes it
        ' current.
        dialog.Button3.PerformClick()
        dialog.Button1.PerformClick()
        Assert.True(IO.File.Exists(Path.Combine(Work, "copy.dat")))
        Assert.Equal(Path.Combine(Work, "copy.dat"), Fm)
    End Sub
End Class
