''' <summary>
''' Puts an option file and a recent-files file in the startup folder, starts the menu without
''' moving its folder, and checks that both were read; Finally deletes them so later starts see
''' neither.
''' </summary>
Public Class StartTests
    Inherits UiTest

    <Fact>
    Public Sub MenuShowsRecentFilesAndKeepsBackupOption()
        Dim opt = Path.Combine(Application.StartupPath, "Diff1DMenu.tmp")
        Dim recent = Path.Combine(Application.StartupPath, "Diff1DUFileA.tmp")
        File.WriteAllLines(opt, {"0", "1"})
        File.WriteAllLines(recent, {"/data/a.dat", "/data/b.dat"})
        Try
            Dim menu = StartMenu(keepFolder:=True)
            Assert.Equal("1: /data/a.dat", menu.UseFileA1.Text)
            Assert.True(menu.UseFileA2.Enabled)
            Assert.Equal("", menu.UseFileA3.Text)
            Assert.False(menu.UseFileA3.Enabled)
            Assert.False(menu.MenuItem2.Checked)
            Choose(menu.MenuItem2)
            Assert.True(menu.MenuItem2.Checked)
            ' Checking MenuItem2 turns the option file's first line from 0 to 1 and leaves the
            ' second line unchanged.
            Assert.Equal({"1", "1"}, File.ReadAllLines(opt))
        Finally
            File.Delete(opt)
            File.Delete(recent)
        End Try
    End Sub
End Class
