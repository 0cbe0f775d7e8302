Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's forms on the test thread as a user does. A timer answers each modal box,
''' input box and file dialog from a queue of replies, and keeps what each box said.
''' </summary>
Public MustInherit Class UiTest
    Implements IDisposable

    Protected Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ''' <summary>A folder of the test's own for data and result files.</summary>
    Protected ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "d1d" & Guid.NewGuid().ToString("N"))
    ''' <summary>"caption: text" of each message box met, in order.</summary>
    Protected ReadOnly Boxes As New List(Of String)
    ''' <summary>A DialogResult for a message box, a String for an input box or a file dialog.</summary>
    Private ReadOnly Replies As New Queue(Of Object)
    Private ReadOnly Ticker As New Timer With {.Interval = 40}
    Private ReadOnly Answered As New HashSet(Of Form)

    Protected Sub New()
        Directory.CreateDirectory(Work)
        AddHandler Ticker.Tick, AddressOf Answer
        AddHandler Application.ThreadException, AddressOf Failed
        Ticker.Start()
    End Sub

    ''' <summary>Starts the program as My.Application does: it creates the main form and shows it.
    ''' Its files then go to the test's own folder.</summary>
    Protected Function StartMenu(Optional keepFolder As Boolean = False) As Diff1DMenu
        Diff1DCom.Fm = "" : Diff1DCom.Fy = "" : Diff1DCom.KdataChange = 0
        Array.Clear(Diff1DCom.UFileA, 0, 7)
        Dim app As New Global.Diffusion1D.My.MyApplication
        GetType(Global.Diffusion1D.My.MyApplication).GetMethod("OnCreateMainForm", Hidden).Invoke(app, Nothing)
        Dim menu = CType(GetType(Global.Diffusion1D.My.MyApplication).GetProperty("MainForm", Hidden).GetValue(app), Diff1DMenu)
        menu.Show()
        Pump()
        If Not keepFolder Then Diff1DCom.DirOpen = Work
        Return menu
    End Function

    Protected Sub Reply(ParamArray answers() As Object)
        For Each a In answers
            Replies.Enqueue(a)
        Next
    End Sub

    Protected Shared Sub Pump(Optional times As Integer = 5)
        For i = 1 To times
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>The one open form of type T, or Nothing.</summary>
    Protected Shared Function Find(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().SingleOrDefault()
    End Function

    ''' <summary>The names of the forms on screen.</summary>
    Protected Shared Function Shown() As String()
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).Select(Function(f) f.GetType().Name).ToArray()
    End Function

    ''' <summary>Clicks a menu item as the user does.</summary>
    Protected Shared Sub Choose(item As MenuItem)
        item.PerformClick()
        Pump()
    End Sub

    ''' <summary>Opens a submenu as the user does, which raises its Popup.</summary>
    Protected Shared Sub Open(item As MenuItem)
        GetType(MenuItem).GetMethod("OnPopup", Hidden).Invoke(item, {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks a cell of a grid and types a value into it.</summary>
    Protected Shared Sub TypeIn(grid As DataGridView, col As Integer, row As Integer, value As String)
        grid.CurrentCell = grid.Item(col, row)
        grid.GetType().GetMethod("OnMouseUp", Hidden).Invoke(grid, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
        grid.Item(col, row).Value = value
    End Sub

    ''' <summary>Presses the middle button at (x0, x0) of a picture, moves to (x1, x1) and lets go,
    ''' then gives the form's pan offset Xmove.</summary>
    Protected Shared Function Pan(form As Form, picture As PictureBox, x0 As Integer, x1 As Integer) As Single
        Dim raise = Sub(name As String, x As Integer) GetType(Control).GetMethod(name, Hidden).
            Invoke(picture, {New MouseEventArgs(MouseButtons.Middle, 1, x, x, 0)})
        raise("OnMouseDown", x0) : raise("OnMouseMove", x1) : raise("OnMouseUp", x1)
        Return CSng(form.GetType().GetField("Xmove", Hidden).GetValue(form))
    End Function

    ''' <summary>データ → データファイル読み込み, with the path typed into the form, then 設定.</summary>
    Protected Shared Function LoadData(menu As Diff1DMenu, file As String) As AnalDat6
        Choose(menu.MenuFile0)
        Dim form = Find(Of AnalDat6)()
        form.TextBox1.Text = file
        form.Button1.PerformClick()
        Pump()
        Return form
    End Function

    ''' <summary>A result of the calculation that the menu starts: steady without conditions,
    ''' transient with Diff1DCal2's.</summary>
    Protected Function Result(menu As Diff1DMenu, name As String, model As String, ParamArray conditions() As String) As String
        Dim file = Data(name, model)
        Reply(DialogResult.OK)
        CalcTests.Calc(If(conditions.Length = 0, menu.MenuCalS, menu.MenuCalT), file)
        If conditions.Length > 0 Then CalcTests.Conditions(conditions)
        Return file
    End Function

    Protected Function Data(name As String, text As String) As String
        Dim p = Path.Combine(Work, name)
        File.WriteAllText(p, text.Replace(vbCrLf, vbLf).TrimStart(vbLf(0)))
        Return p
    End Function

    ''' <summary>What a form's event handler threw where no caller could catch it.</summary>
    Protected ReadOnly Thrown As New List(Of Exception)

    Private Sub Failed(sender As Object, e As Threading.ThreadExceptionEventArgs)
        Thrown.Add(e.Exception)
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        Answered.RemoveWhere(Function(x) Not x.Visible)
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToArray()
            If Not Answered.Add(f) Then Continue For
            Dim reply = If(Replies.Count > 0, Replies.Dequeue(), Nothing)
            Dim text = f.GetType().GetField("msgbox_text", Hidden)
            If text IsNot Nothing Then
                Boxes.Add(f.Text & ": " & CStr(text.GetValue(f)))
                f.DialogResult = If(TypeOf reply Is DialogResult, CType(reply, DialogResult), DialogResult.Cancel)
                Continue For
            End If
            Dim owner = f.GetType().GetFields(Hidden).Select(Function(x) x.GetValue(f)).OfType(Of FileDialog)().FirstOrDefault()
            If owner IsNot Nothing AndAlso TypeOf reply Is String Then
                CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(owner), ComboBox).Text = CStr(reply)
                Dim ok = CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(owner), Button)
                f.BeginInvoke(New MethodInvoker(AddressOf ok.PerformClick))
            ElseIf owner Is Nothing AndAlso TypeOf reply Is String Then
                f.Controls.OfType(Of TextBox)().Single().Text = CStr(reply)
                f.DialogResult = DialogResult.OK
            Else
                Boxes.Add("unexpected " & f.Text)
                f.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Stop()
        RemoveHandler Application.ThreadException, AddressOf Failed
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Close()
        Next
        Pump()
        Diff1DCom.KdataChange = 0
        Directory.Delete(Work, True)
        Assert.Empty(Replies)
        Assert.Empty(Thrown)
    End Sub
End Class
