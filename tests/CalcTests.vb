''' <summary>
''' Runs steady, transient and cyclic calculations through Diff1DCalc and Diff1DCal2 and checks the
''' result file they write. Calc fills in the data and result names and presses 設定. For a transient
''' run, Conditions then types the three conditions into Diff1DCal2 and starts the run. The result
''' lines are read back with string matching. Profile and Tolerance compare a steady concentration
''' profile to 1E-05.
''' </summary>
Public Class CalcTests
    Inherits UiTest

    ''' <summary>計算 → 定常解析 or 非定常解析, then 設定 with the given data file.</summary>
    Friend Shared Function Calc(item As MenuItem, file As String) As Diff1DCalc
        Choose(item)
        Dim form = Find(Of Diff1DCalc)()
        ' The result name is the data name with .rep, so every test reads its result from the work
        ' folder.
        form.TextBox1.Text = file
        form.TextBox2.Text = Path.ChangeExtension(file, ".rep")
        form.Button1.PerformClick()
        Pump()
        Return form
    End Function

    ''' <summary>Diff1DCal2's conditions, then 設定, which runs the calculation.</summary>
    Friend Shared Sub Conditions(ParamArray values() As String)
        Dim form = Find(Of Diff1DCal2)()
        form.TextBox1.Text = values(0)
        form.TextBox2.Text = values(1)
        form.TextBox3.Text = values(2)
        form.Button1.PerformClick()
        Pump()
    End Sub

    ''' <summary>The concentrations of the block that starts at the given heading line.</summary>
    Private Shared Function Profile(lines() As String, heading As Integer) As Single()
        ' Reading starts on the line after the heading and stops at the first line that starts
        ' with "-". Only rows indented by three spaces are kept, and from each one the second
        ' comma field is taken.
        Return lines.Skip(heading + 1).TakeWhile(Function(l) Not l.StartsWith("-")).
            Where(Function(l) l.StartsWith("   ")).Select(Function(l) CSng(Val(l.Split(","c)(1)))).ToArray()
    End Function

    <Fact>
    Public Sub SteadyTwoLayersGiveLinearProfilesMeetingAtQuarter()
        Dim menu = StartMenu()
        Reply(DialogResult.OK)
        Assert.True(Calc(menu.MenuCalS, Data("two.dat", TwoLayers)).IsDisposed)
        Dim lines = IO.File.ReadAllLines(Path.Combine(Work, "two.rep"))
        ' Worked example: the shared face value c solves 1E-09·(1−c) = 3E-09·c, so c = .25. Layer
        ' 1 falls linearly from 1 to .25 and layer 2 from .25 to 0. At the first mesh centre of
        ' layer 1 that gives 1 − .75·.125 = .90625, and at the last centre of layer 2 it gives
        ' .25·.125 = .03125.
        Dim expected = {0.90625F, 0.71875F, 0.53125F, 0.34375F, 0.21875F, 0.15625F, 0.09375F, 0.03125F}
        Assert.Equal(expected, Profile(lines, 5), New Tolerance)
        Assert.Contains("  層 1・ 2,   .25", lines)
        Assert.Contains("濃度Min,       0,                  2,            R", lines)
        Assert.Contains("濃度Max,       1,                  1,            L", lines)
        Assert.StartsWith("計算確認: 計算が終了しました。", Boxes.Single())
    End Sub

    <Fact>
    Public Sub TransientWritesEveryTimeMeshRisingTowardSteadyProfile()
        Dim menu = StartMenu()
        Calc(menu.MenuCalT, Data("two.dat", TwoLayers))
        Reply(DialogResult.OK)
        Conditions("1E+09", "4", "1E+06")
        Dim lines = IO.File.ReadAllLines(Path.Combine(Work, "two.rep"))
        Assert.Equal("計算打切り時間, 1E+09,    出力時間メッシュ数, 4", lines(4))
        ' Output times are TimeMax / Ntime apart: 1E+09 / 4 = 2.5E+08, with time 0 written first.
        Assert.Equal({"0,   0", "1,   2.5E+08", "2,   5E+08", "3,   7.5E+08", "4,   1E+09"},
                     lines.Where(Function(l) l.StartsWith("＜時間")).Select(Function(l) l.Split({",  "}, 2, StringSplitOptions.None)(1).Trim()))
        Dim faces = lines.Where(Function(l) l.StartsWith("  層")).Select(Function(l) Val(l.Split(","c)(1))).ToArray()
        For k = 1 To 4
            ' Each output brings the face value nearer to the steady .25 without passing it.
            Assert.True(faces(k) > faces(k - 1) And faces(k) <= 0.25)
        Next
        Assert.InRange(faces(4), 0.24, 0.25)
        ' A first step as long as the output interval: each step still starts from the last one.
        Calc(menu.MenuCalT, Path.Combine(Work, "two.dat"))
        Reply(DialogResult.OK)
        Conditions("1E+09", "4", "2.5E+08")
        faces = IO.File.ReadAllLines(Path.Combine(Work, "two.rep")).Where(Function(l) l.StartsWith("  層")).Select(Function(l) Val(l.Split(","c)(1))).ToArray()
        Assert.All(faces, Sub(f) Assert.InRange(f, 0, 0.25))
        Assert.InRange(faces(4), 0.24, 0.25)
    End Sub

    <Fact>
    Public Sub CyclicWritesCycleZeroAndEveryOutputCycleWithItsSteps()
        Dim menu = StartMenu()
        Calc(menu.MenuCalT, Data("cyc.dat", Cyclic))
        Assert.Equal("計算サイクル数", Find(Of Diff1DCal2)().Label2.Text)
        Reply(DialogResult.OK)
        Conditions("7", "4", "1E+06")
        Dim lines = IO.File.ReadAllLines(Path.Combine(Work, "cyc.rep"))
        ' Each cycle has two steps of 1E+08. With 7 cycles written every 4, cycles 0, 4 and 7 are
        ' written. Cycle 4 step 1 ends at 3·2E+08 + 1E+08 = 7E+08, and cycle 7 step 1 ends at
        ' 6·2E+08 + 1E+08 = 1.3E+09.
        Assert.Equal({"0,0,0", "4,1,7E+08", "4,2,8E+08", "7,1,1.3E+09", "7,2,1.4E+09"},
                     lines.Where(Function(l) l.StartsWith("＜サイクル")).Select(Function(l) l.Substring(l.IndexOf(",") + 1).Replace(" ", "")))
        Assert.Equal("境界条件のステップ数, 2", lines(5))
    End Sub

    <Fact>
    Public Sub TransientConditionsComeBackForTheSameDataFileOnly()
        Dim menu = StartMenu()
        Dim file = Data("two.dat", TwoLayers)
        Calc(menu.MenuCalT, file)
        Reply(DialogResult.OK)
        Conditions("4E+09", "4", "1E+06")
        ' With the globals cleared, the values shown next can only come back for the same data
        ' file. 1E+06 comes back written as 1000000.
        TimeMax = 0 : Ntime = 0 : DtimeInit = 0 : DconcMax = 0
        Calc(menu.MenuCalT, file)
        Dim form = Find(Of Diff1DCal2)()
        Assert.Equal({"4E+09", "4", "1000000"}, {form.TextBox1.Text, form.TextBox2.Text, form.TextBox3.Text})
        form.Button2.PerformClick()
        Find(Of Diff1DCalc)().Button2.PerformClick()
        TimeMax = 0 : Ntime = 0 : DtimeInit = 0 : DconcMax = 0
        Calc(menu.MenuCalT, Data("other.dat", TwoLayers))
        form = Find(Of Diff1DCal2)()
        ' Another data file shows the default conditions instead.
        Assert.Equal({"100", "10", ".001"}, {form.TextBox1.Text, form.TextBox2.Text, form.TextBox3.Text})
    End Sub

    <Fact>
    Public Sub UnreadableDataFileAndZeroConditionAreRefused()
        Dim menu = StartMenu()
        Reply(DialogResult.OK, DialogResult.OK)
        Dim form = Calc(menu.MenuCalS, Path.Combine(Work, "none.dat"))
        Assert.False(form.IsDisposed)
        form.Close()
        Calc(menu.MenuCalT, Data("two.dat", TwoLayers))
        Conditions("4E+09", "0", "1E+06")
        Assert.NotNull(Find(Of Diff1DCal2)())
        ' A condition of 0 is refused before any result file is written.
        Assert.False(IO.File.Exists(Path.Combine(Work, "two.rep")))
        Assert.Equal({"ファイルエラー: 入力データファイルを読み込めません！", "データ設定エラー: 計算条件の数値に0があります！"}, Boxes)
    End Sub

    Private Class Tolerance
        Implements IEqualityComparer(Of Single)
        Public Overloads Function Equals(x As Single, y As Single) As Boolean Implements IEqualityComparer(Of Single).Equals
            ' GetHashCode is constant, so every pair is decided here.
            Return Math.Abs(x - y) < 0.00001
        End Function
        Public Overloads Function GetHashCode(obj As Single) As Integer Implements IEqualityComparer(Of Single).GetHashCode
            Return 0
        End Function
    End Class
End Class
