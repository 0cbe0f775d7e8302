''' <summary>
''' Checks that Diff1DDraw draws all four layers of a model with alternating materials, and then a
''' single chosen layer. The checks scan one pixel row for given colours.
''' </summary>
Public Class DrawTests
    Inherits UiTest

    Private Shared Function Shows(picture As PictureBox, colour As Drawing.Color) As Boolean
        Dim image = CType(picture.Image, Drawing.Bitmap)
        For x = 0 To image.Width - 1 Step 4
            ' Every fourth pixel is sampled on the row 45 pixels above the bottom.
            If image.GetPixel(x, image.Height - 45).ToArgb() = colour.ToArgb() Then Return True
        Next
        Return False
    End Function

    <Fact>
    Public Sub StructureOfFourLayersAndOfOneChosenLayerIsDrawn()
        Dim menu = StartMenu()
        LoadData(menu, Data("four.dat", FourLayers))
        Choose(menu.MenuFile4)
        Dim draw = Find(Of Diff1DDraw)()
        Assert.Empty(Thrown)
        Assert.True(Shows(draw.PictureBox1, Drawing.Color.LightCyan))
        Assert.True(Shows(draw.PictureBox1, Drawing.Color.LightGreen))
        draw.TextBox1.Text = "3"
        draw.Button4.PerformClick()
        Assert.True(Shows(draw.PictureBox1, Drawing.Color.LightGreen))
        Assert.False(Shows(draw.PictureBox1, Drawing.Color.LightCyan))
        Assert.False(Shows(draw.PictureBox1, Drawing.Color.LightBlue))
        Assert.Equal({50.0F, 50.0F}, {Pan(draw, draw.PictureBox1, 100, 150), Pan(draw, draw.PictureBox1, 200, 200)})
    End Sub
End Class
