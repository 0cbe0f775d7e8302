''' <summary>
''' Tests the post-processing jobs and the unsaved-edit guard by driving the real forms. Each test
''' first makes a result file with Result, whose queued OK answers the calculation's closing box. It
''' then runs a job through PlotTests.Post and checks the boxes, the rewritten .rep file, the
''' clipboard, new PDFs or the forms left on screen. Replies have to be queued before the click that
''' raises the box they answer.
''' </summary>
Public Class PostTests
    Inherits UiTest

    <Fact>
    Public Sub RoundingRewritesSteadyTransientAndCyclicResults()
        Dim menu = StartMenu()
        ' z.dat has no concentration above 0.
        For Each run In {New String() {"z.dat", TwoLayers.Replace(" 1,   1,   1,   0", " 1,   1,   0,   0")},
                         New String() {"s.dat", Floor(TwoLayers)}, New String() {"t.dat", Floor(TwoLayers), "1E+09", "4", "1E+06"},
                         New String() {"c.dat", Floor(Cyclic), "7", "4", "1E+06"}}
            ' Only the transient and cyclic runs carry three conditions, so run.Skip(2) is empty
            ' for z.dat and s.dat, which makes Result run a steady calculation.
            Dim file = Result(menu, run(0), run(1), run.Skip(2).ToArray())
            Dim rep = Path.ChangeExtension(file, ".rep")
            Dim before = IO.File.ReadAllLines(rep)
            ' Replies go out in the order modal forms appear, so the path goes to the first one,
            ' which has to take a string; Yes and OK answer the next two boxes.
            Reply(rep, DialogResult.Yes, DialogResult.OK)
            PlotTests.Post(menu.MenuPostM, file)
            Assert.Equal("ファイル出力理完了: 端数処理した解析結果のファイル出力が終了しました。", Boxes.Last())
            Dim after = IO.File.ReadAllLines(rep)
            Assert.Equal(before.Length, after.Length)
            Assert.Equal(before.Last(), after.Last())
            For k = 0 To before.Length - 1
                ' For each numeric line, the second field must equal the old value rounded to six
                ' decimals (0.12345678 becomes 0.123457), and the line must keep its number of
                ' fields.
                If before(k).StartsWith("   ") Or before(k).StartsWith("  層") Or before(k).StartsWith("濃度") Then
                    Assert.Equal(Math.Round(Val(before(k).Split(","c)(1)), 6), Val(after(k).Split(","c)(1)), 6)
                    Assert.Equal(before(k).Split(","c).Length, after(k).Split(","c).Length)
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub KeyValuesAreShownAndCopied()
        Dim menu = StartMenu()
        Dim file = Result(menu, "two.dat", TwoLayers)
        Reply(DialogResult.Yes)
        PlotTests.Post(menu.MenuPostKD, file)
        Dim shown = Boxes.Last()
        Assert.StartsWith("解析結果の主要値表示: 二層モデル" & vbCrLf & "＜最低・最高濃度データ＞", shown)
        Assert.EndsWith("クリップボードにコピーしますか？", shown)
        Assert.Contains("濃度Max,       1,                  1,            L", shown)
        Assert.Equal(CalcRes, Clipboard.GetText())
        Assert.Contains("濃度Min,       0,", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub ResultWithoutMinMaxBlockIsRefused()
        Dim menu = StartMenu()
        Dim file = Result(menu, "two.dat", TwoLayers)
        Dim rep = Path.ChangeExtension(file, ".rep")
        ' Keeping only the first 12 lines cuts off the minimum/maximum block, so both jobs must
        ' refuse the file with the same error.
        IO.File.WriteAllLines(rep, IO.File.ReadAllLines(rep).Take(12))
        Reply(DialogResult.OK, DialogResult.OK)
        PlotTests.Post(menu.MenuPostKD, file)
        PlotTests.Post(menu.MenuPostM, file)
        ' Skip(1) drops the calculation's own box, which Result's OK answered.
        Assert.Equal({"ファイルエラー: 結果データファイルを読み込めません！", "ファイルエラー: 結果データファイルを読み込めません！"}, Boxes.Skip(1))
    End Sub

    <Fact>
    Public Sub CopyPrintOfEachFormYieldsPdf()
        Dim pdfs = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim menu = StartMenu()
        Dim file = Result(menu, "cyc.dat", Cyclic, "7", "4", "1E+06")
        Choose(menu.MenuFile4)
        ' Counts the PDFs, clicks, then pumps every 200 ms for up to 30 s until the count grows,
        ' and requires exactly one new file; a missing folder counts as zero.
        Dim print = Sub(button As Button)
                        Dim count = If(Directory.Exists(pdfs), Directory.GetFiles(pdfs, "*.pdf").Length, 0)
                        button.PerformClick()
                        Dim until = Now.AddSeconds(30)
                        Do While Now < until AndAlso (Not Directory.Exists(pdfs) OrElse Directory.GetFiles(pdfs, "*.pdf").Length = count)
                            Pump()
                            Threading.Thread.Sleep(200)
                        Loop
                        Assert.Equal(count + 1, Directory.GetFiles(pdfs, "*.pdf").Length)
                    End Sub
        print(Find(Of Diff1DDraw)().Button1)
        PlotTests.Post(menu.MenuContour, file)
        Find(Of Diff1DPos1)().Button1.PerformClick()
        print(Find(Of Diff1DPos2)().Button1)
        PlotTests.Post(menu.MenuContourS, file)
        Find(Of Diff1DPos1)().Button1.PerformClick()
        print(Find(Of Diff1DPos3)().Button1)
    End Sub

    <Fact>
    Public Sub UnsavedEditStopsEachJobUnlessTheUserAgrees()
        Dim menu = StartMenu()
        Dim file = Result(menu, "two.dat", TwoLayers)
        LoadData(menu, file)
        Open(menu.UseFileA)
        Choose(menu.MenuFile1)
        Find(Of Diff1DDat1)().TextBox1.Text = "改題"
        Find(Of Diff1DDat1)().Button1.PerformClick()
        Find(Of Diff1DDat2)().Close()
        Assert.Equal(1, KdataChange)
        For Each item In {menu.MenuFile0, menu.UseFileA1, menu.MenuCalS, menu.MenuCalT, menu.MenuContour, menu.MenuContourS, menu.MenuPostM, menu.MenuPostKD, menu.MenuEnd}
            ' No keeps the edit, so each of the nine jobs must stop at the warning and leave only
            ' the menu on screen.
            Reply(DialogResult.No)
            Choose(item)
            Assert.Equal({"Diff1DMenu"}, Shown())
        Next
        Assert.Equal(9, Boxes.Where(Function(b) b = "データ変更の警告: " & file & "ファイルが変更されていますが、保存なしでよいですか？").Count())
        For Each item In {menu.MenuFile0, menu.MenuCalS, menu.MenuContour}
            ' Yes lets the job go on: the flag drops to 0 and a second form opens; closing it and
            ' setting the flag back to 1 readies the next item.
            Reply(DialogResult.Yes)
            Choose(item)
            Assert.Equal(0, KdataChange)
            Assert.Equal(2, Shown().Count)
            Application.OpenForms.Cast(Of Form).Last(Function(f) f.Visible).Close()
            KdataChange = 1
        Next
    End Sub
End Class
