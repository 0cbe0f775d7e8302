Imports System.Drawing.Printing
''' <summary>
''' Main menu form: most actions first run DataStoreCheck and stop on vbNo, then set a shared global
''' and open the target form, while the UseFileA submenu lists up to six recent file names held in
''' UFileA.
''' </summary>
Public Class Diff1DMenu

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Opens recent-file slot i (1 to 6) in read mode, after the same DataStoreCheck as the load
    ''' menu.
    ''' </summary>
    Private Sub UFileAOpen(ByVal i As Integer)
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        ' Fm is set from the chosen slot before InOut is cleared and AnalDat6 is created, so both
        ' values are already in place when that form is constructed; otherwise the path matches
        ' MenuFile0_Click.
        Fm = UFileA(i)
        InOut = 0
        Dim AnalDat6Form As AnalDat6 = New AnalDat6
        AnalDat6Form.Show()
    End Sub
    ''' <summary>
    ''' Rebuilds the six recent-file items from UFileA(1) to UFileA(6): a non-empty entry enables
    ''' its item and shows it as "n: name", while an empty string disables the item and blanks its
    ''' text.
    ''' </summary>
    Private Sub UFileAtreat()
        If UFileA(1) <> "" Then
            UseFileA1.Enabled = True
            UseFileA1.Text = "1: " & UFileA(1)
        Else
            UseFileA1.Enabled = False
            UseFileA1.Text = ""
        End If
        If UFileA(2) <> "" Then
            UseFileA2.Enabled = True
            UseFileA2.Text = "2: " & UFileA(2)
        Else
            UseFileA2.Enabled = False
            UseFileA2.Text = ""
        End If
        If UFileA(3) <> "" Then
            UseFileA3.Enabled = True
            UseFileA3.Text = "3: " & UFileA(3)
        Else
            UseFileA3.Enabled = False
            UseFileA3.Text = ""
        End If
        If UFileA(4) <> "" Then
            UseFileA4.Enabled = True
            UseFileA4.Text = "4: " & UFileA(4)
        Else
            UseFileA4.Enabled = False
            UseFileA4.Text = ""
        End If
        If UFileA(5) <> "" Then
            UseFileA5.Enabled = True
            UseFileA5.Text = "5: " & UFileA(5)
        Else
            UseFileA5.Enabled = False
            UseFileA5.Text = ""
        End If
        If UFileA(6) <> "" Then
            UseFileA6.Enabled = True
            UseFileA6.Text = "6: " & UFileA(6)
        Else
            UseFileA6.Enabled = False
            UseFileA6.Text = ""
        End If
        ' Clearing the flag stops UseFileA_Popup from rebuilding the items again until KnewUFileA
        ' is set above zero once more.
        KnewUFileA = 0
    End Sub
    ''' <summary>
    ''' DataStoreCheck reports through kend; vbNo cancels the action before any form is
    ''' opened. The same guard precedes each calculation, post-processing and exit handler.
    ''' </summary>
    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        InOut = 0
        Dim AnalDat6Form As AnalDat6 = New AnalDat6
        AnalDat6Form.Show()

    End Sub

    ''' <summary>
    ''' Opens Diff1DDat1 straight away, without the DataStoreCheck guard used by the load,
    ''' calculation and post-processing items.
    ''' </summary>
    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click
        Dim Diff1DDat1Form As Diff1DDat1 = New Diff1DDat1
        Diff1DDat1Form.Show()
    End Sub

    Private Sub MenuFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile2.Click


        ' InOut = 1 here and 0 in MenuFile0_Click and UFileAOpen is the only difference between
        ' these AnalDat6 openings, apart from the guard, which this handler does not run.
        InOut = 1
        Dim AnalDat6Form As AnalDat6 = New AnalDat6
        AnalDat6Form.Show()
    End Sub

    ''' <summary>
    ''' Like MenuFile1_Click, shows Diff1DDraw with no DataStoreCheck guard and sets no shared value
    ''' first.
    ''' </summary>
    Private Sub MenuFile4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile4.Click
        Dim Diff1DDrawForm As Diff1DDraw = New Diff1DDraw
        Diff1DDrawForm.Show()
    End Sub

    ''' <summary>
    ''' Handles both MenuCalS and MenuCal1, so the two items behave identically; Mstat = 0 here
    ''' versus Mstat = 1 in MenuCalT_Click is the only difference before Diff1DCalc is created.
    ''' </summary>
    Private Sub MenuCalS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCalS.Click, MenuCal1.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        Mstat = 0
        Dim Diff1DCalcForm As Diff1DCalc = New Diff1DCalc
        Diff1DCalcForm.Show()

    End Sub

    Private Sub MenuCalT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCalT.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        Mstat = 1
        Dim Diff1DCalcForm As Diff1DCalc = New Diff1DCalc
        Diff1DCalcForm.Show()

    End Sub

    Private Sub MenuContour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuContour.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        ' The four post-processing items share Diff1DPost and differ only in KindPost, set to 1,
        ' 2, 3 or 4 by their handlers before the form is created.
        KindPost = 1
        Dim Diff1DPostForm As Diff1DPost = New Diff1DPost
        Diff1DPostForm.Show()
    End Sub

    Private Sub MenuContourS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuContourS.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        KindPost = 2
        Dim Diff1DPostForm As Diff1DPost = New Diff1DPost
        Diff1DPostForm.Show()
    End Sub

    Private Sub MenuPostM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostM.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        KindPost = 3
        Dim Diff1DPostForm As Diff1DPost = New Diff1DPost
        Diff1DPostForm.Show()
    End Sub


    Private Sub MenuPostKD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostKD.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        KindPost = 4
        Dim Diff1DPostForm As Diff1DPost = New Diff1DPost
        Diff1DPostForm.Show()
    End Sub

    Private Sub MenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click
        Dim kend As Integer
        Call DataStoreCheck(kend)
        If kend = vbNo Then Exit Sub

        End
    End Sub

    Private Sub Diff1DMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the shared start directory to the application folder each time the menu loads.
        DirOpen = Application.StartupPath
        Dim ss, msg1, msg2, msg3, msg7, msg8 As String
        msg1 = "定常、非定常とも可"
        msg2 = "［両端境界］不透過、濃度固定、濃度伝達、濃度流束"
        msg3 = "複数層（各均等メッシュ）"
        msg7 = "各層材料とも拡散係数の濃度依存有り"
        msg8 = "境界条件の多ステップ×多サイクルも可能"
        ' Cr is a shared global set to CRLF, and each message is separated by a blank line, giving
        ' five paragraphs in Label1.
        Cr = vbCrLf
        ss = msg1 & Cr & Cr & msg2 & Cr & Cr & msg3
        Label1.Text = ss & Cr & Cr & msg7 & Cr & Cr & msg8
        ' Defaults KdataBackup to 1 before OptFileIn runs, so 1 stays in effect unless OptFileIn
        ' changes it; the menu check is only turned on here, never explicitly off.
        KdataBackup = 1
        OptFileIn()
        If KdataBackup > 0 Then MenuItem2.Checked = True
        ' UseFileAIn must fill UFileA before UFileAtreat builds the recent-file items from it.
        Call UseFileAIn()
        Call UFileAtreat()

    End Sub

    Private Sub UseFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA1.Click
        Call UFileAOpen(1)
    End Sub

    Private Sub UseFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA2.Click
        Call UFileAOpen(2)
    End Sub

    Private Sub UseFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA3.Click
        Call UFileAOpen(3)
    End Sub

    Private Sub UseFileA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA4.Click
        Call UFileAOpen(4)
    End Sub

    Private Sub UseFileA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA5.Click
        Call UFileAOpen(5)
    End Sub

    Private Sub UseFileA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA6.Click
        Call UFileAOpen(6)
    End Sub

    Private Sub UseFileA_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA.Popup
        ' Rebuilds the recent-file items only while KnewUFileA is above zero, so an unchanged list
        ' is not redrawn on every opening of the submenu.
        If (KnewUFileA > 0) Then
            Call UFileAtreat()
        End If
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Toggles both the check mark and KdataBackup between 1 and 0, keeping the two in step.
        If MenuItem2.Checked Then
            MenuItem2.Checked = False
            KdataBackup = 0
        Else
            MenuItem2.Checked = True
            KdataBackup = 1
        End If
        ' Writes the options right away, so the new KdataBackup value is kept without any further
        ' save step.
        Call OptFileOut()
    End Sub
End Class
