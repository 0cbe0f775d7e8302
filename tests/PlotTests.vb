''' <summary>
''' Reads calculated results back through the post-processing forms. Post opens Diff1DPost with a
''' data file and its .rep result, and the tests check the defaults and input checks of Diff1DPos1.
''' They also check the values behind a Diff1DPos2 plot and how Diff1DPos3 steps, runs and saves a
''' slide show. Boxes.Skip(1) passes over the box from the calculation that Result runs first.
''' </summary>
Public Class PlotTests
    Inherits UiTest

    ''' <summary>A 後処理 item, then Diff1DPost's 設定 with the data file and its result file.</summary>
    Friend Shared Sub Post(item As MenuItem, file As String)
        Choose(item)
        Dim form = Find(Of Diff1DPost)()
        form.TextBox1.Text = file
        form.TextBox2.Text = Path.ChangeExtension(file, ".rep")
        form.Button1.PerformClick()
        Pump()
    End Sub

    <Fact>
    Public Sub TransientResultIsPlottedAtChosenTimeMesh()
        Dim menu = StartMenu()
        Post(menu.MenuContour, Result(menu, "two.dat", TwoLayers, "1E+09", "4", "1E+06"))
        Dim settings = Find(Of Diff1DPos1)()
        ' Defaults: layers 1 to NL = 2, concentration 0 to 1 read from the result file, 10
        ' divisions, and the last time mesh, 4.
        Assert.Equal({"1", "2", "0", "1", "10", "4"}, {settings.TextBox1.Text, settings.TextBox2.Text,
                     settings.TextBox3.Text, settings.TextBox4.Text, settings.TextBox5.Text, settings.TextBox6.Text})
        ' A step field is shown only when the boundaries have more than one step.
        Assert.False(settings.TextBox7.Visible)
        settings.TextBox6.Text = "2"
        settings.Button1.PerformClick()
        Dim plot = Find(Of Diff1DPos2)()
        Dim lines = IO.File.ReadAllLines(Path.Combine(Work, "two.rep"))
        ' Time mesh 2 is written at 2 × 1E+09 / 4 = 5E+08.
        Dim block = Array.IndexOf(lines, "＜時間メッシュ番号、時間＞,   2,   5E+08")
        Assert.Equal(CSng(Val(lines(block + 4).Split(","c)(1))), Tu(1))
        ' Tu(1) and Tu(8) match the first and last mesh rows of that block.
        Assert.Equal(CSng(Val(lines(block + 13).Split(","c)(1))), Tu(8))
        Assert.Equal(1.0F, ConcSurf(1))
        Assert.Contains("時間＝ 5E+08", plot.Label1.Text)
        Assert.Equal({1, 2, 10, 1}, {KL1, KL2, Nconc, Kcolorfill})
    End Sub

    <Fact>
    Public Sub SteadyResultIsPlotted()
        Dim menu = StartMenu()
        Post(menu.MenuContour, Result(menu, "two.dat", TwoLayers))
        Dim settings = Find(Of Diff1DPos1)()
        Assert.False(settings.TextBox6.Visible)
        settings.TextBox1.Text = "2"
        settings.CheckBox1.Checked = False
        settings.Button1.PerformClick()
        Dim plot = Find(Of Diff1DPos2)()
        Assert.Equal("層番号(From、To)＝ 2、 2", plot.Label3.Text)
        ' Tu holds the steady profile, and ConcLB(2) holds the shared face value .25 worked out
        ' for this model.
        Assert.Equal({0.90625F, 0.03125F, 0.25F}, {Tu(1), Tu(8), ConcLB(2)})
        Assert.Equal(0, Kcolorfill)
        ' A drag pans the picture; a press and release in place after it leaves the offset.
        Assert.Equal({50.0F, 50.0F}, {Pan(plot, plot.PictureBox1, 100, 150), Pan(plot, plot.PictureBox1, 200, 200)})
    End Sub

    <Fact>
    Public Sub CyclicSlideShowStepsAndSavesEveryBlock()
        Dim menu = StartMenu()
        Post(menu.MenuContourS, Result(menu, "cyc.dat", Cyclic, "7", "4", "1E+06"))
        Dim settings = Find(Of Diff1DPos1)()
        ' A slide show runs through every block, so no time fields are shown.
        Assert.False(settings.TextBox6.Visible)
        settings.Button1.PerformClick()
        Dim show = Find(Of Diff1DPos3)()
        Assert.Equal({0, 0}, {Kcycle, Kstep})
        ' Button5 steps through the written blocks (0,0), (4,1), (4,2), (7,1) and (7,2), so three
        ' presses reach (7,1).
        show.Button5.PerformClick()
        show.Button5.PerformClick()
        show.Button5.PerformClick()
        Assert.Equal({7, 1}, {Kcycle, Kstep})
        show.Button4.PerformClick()
        Assert.Equal({4, 2}, {Kcycle, Kstep})
        show.TextBox1.Text = "0"
        Reply(DialogResult.OK)
        ' With 0 in TextBox1, the run goes to the last block, cycle 7 step 2.
        show.Button3.PerformClick()
        Assert.Equal({7, 2}, {Kcycle, Kstep})
        Dim jpg = Path.Combine(Work, "slide.jpg")
        Reply(jpg, DialogResult.Yes, DialogResult.OK)
        show.Button6.PerformClick()
        show.Button7.PerformClick()
        ' Saving keeps the chosen name and adds numbered files beside it.
        Assert.Equal({"slide.jpg", "slide_0001.jpg", "slide_0002.jpg", "slide_0003.jpg", "slide_0004.jpg"},
                     Directory.GetFiles(Work, "*.jpg").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Equal("動作終了: スライドショーが終了しました！", Boxes(1))
        Assert.Equal("動作終了: スライドのファイル保存が終了しました！", Boxes.Last())
    End Sub

    <Fact>
    Public Sub TransientSlideShowRunsThroughEveryTimeMesh()
        Dim menu = StartMenu()
        Post(menu.MenuContourS, Result(menu, "two.dat", TwoLayers, "1E+09", "4", "1E+06"))
        Find(Of Diff1DPos1)().Button1.PerformClick()
        Dim show = Find(Of Diff1DPos3)()
        show.Button5.PerformClick()
        ' One step forward moves Ktime from time mesh 0 to 1.
        Assert.Equal(1, Ktime)
        show.TextBox1.Text = "0"
        Reply(DialogResult.OK)
        show.Button3.PerformClick()
        Assert.Equal(4, Ktime)
        ' At the end of the run ConcLB(2) is the last face value in the result file, to six
        ' places.
        Assert.Equal(Val(IO.File.ReadAllLines(Path.Combine(Work, "two.rep")).Last(Function(l) l.StartsWith("  層")).Split(","c)(1)), ConcLB(2), 6)
    End Sub

    <Fact>
    Public Sub RefusedEntryKeepsSettingsOpenWithoutPlot()
        Dim menu = StartMenu()
        Post(menu.MenuContour, Result(menu, "two.dat", TwoLayers, "1E+09", "4", "1E+06"))
        Dim settings = Find(Of Diff1DPos1)()
        Reply(DialogResult.OK, DialogResult.OK)
        ' 0 divisions is refused first; after that, time mesh 5 is refused because Ntime is 4.
        settings.TextBox5.Text = "0"
        settings.Button1.PerformClick()
        settings.TextBox5.Text = "10"
        settings.TextBox6.Text = "5"
        settings.Button1.PerformClick()
        Assert.False(settings.IsDisposed)
        Assert.Null(Find(Of Diff1DPos2)())
        Assert.Equal({"入力エラー: 濃度の分割数は1以上にしてください！", "入力エラー: 指定の時間メッシュ番号がオーバーです！"}, Boxes.Skip(1))
    End Sub

    <Fact>
    Public Sub CyclicResultIsPlottedAtAWrittenCycleOnly()
        Dim menu = StartMenu()
        PlotTests.Post(menu.MenuContour, Result(menu, "cyc.dat", Cyclic, "7", "4", "1E+06"))
        Dim settings = Find(Of Diff1DPos1)()
        ' Defaults are the last cycle, 7, and Nstep, 2.
        Assert.Equal({"7", "2"}, {settings.TextBox6.Text, settings.TextBox7.Text})
        Reply(DialogResult.OK, DialogResult.OK, DialogResult.OK)
        ' Cycle 5 is below 7 but not a multiple of 4, so it was never written. Step 3 is above
        ' Nstep 2. Cycle 0 only accepts step 0.
        For Each entry In {({"5", "1"}), ({"4", "3"}), ({"0", "1"})}
            settings.TextBox6.Text = entry(0)
            settings.TextBox7.Text = entry(1)
            settings.Button1.PerformClick()
        Next
        Assert.Equal({"入力エラー: 指定のサイクル番号は出力されていません！", "入力エラー: 指定のステップ番号がオーバーです！",
                     "入力エラー: 指定のステップ番号がオーバーです！"}, Boxes.Skip(1))
        settings.TextBox7.Text = "0"
        settings.Button1.PerformClick()
        Dim plot = Find(Of Diff1DPos2)()
        Assert.EndsWith("時間＝ 0", plot.Label1.Text)
        ' Cycle 0 holds the start: the model has no initial values, so the first mesh is at 0, and
        ' the left end is at its fixed 1.
        Assert.Equal({0.0F, 1.0F}, {Tu(1), ConcSurf(1)})
    End Sub
End Class
