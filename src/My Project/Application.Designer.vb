Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Diffusion1D.Diff1DMenu
        End Sub
    End Class
End Namespace
