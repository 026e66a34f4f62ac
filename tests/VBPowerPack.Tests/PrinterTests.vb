
''' <summary>VB6PrinterPP's own checks of the arguments that 020's printing passes.</summary>
Public Class PrinterTests

    <Fact>
    Public Sub OmittedArcEndOrScaleCornerIsRefused()
        Dim pp As New VB6PrinterPP()
        Assert.Throws(Of ArgumentException)(Sub() pp.Circle(VBRUN.GraphicsOptions.None, 100, 100, 50, -1, 1.0F))
        Assert.Throws(Of ArgumentException)(Sub() pp.Scale(0, 0, 100))
        Assert.Throws(Of NotSupportedException)(Sub() Console.WriteLine(pp.hDC))
    End Sub

    ''' <summary>vbBorder (B) prints an outlined box, BoxFilled (BF, the label bars of 020's
    ''' frmManufacturer) a filled one.</summary>
    <Fact>
    Public Sub BoxIsOutlinedAndBoxFilledIsFilled()
        Dim pp As New VB6PrinterPP(), file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        pp.PrinterObject.PrintAction = PrintAction.PrintToFile : pp.PrinterObject.PrintFileName = file
        pp.ScaleMode = 3
        pp.Line(VBRUN.GraphicsOptions.vbBorder, 100, 100, 300, 200, 0)
        pp.Line(VBRUN.GraphicsOptions.BoxFilled, 400, 100, 600, 200, 0)
        pp.EndDoc()
        Using page As New Bitmap(file)
            Assert.True(page.GetPixel(100, 150).R < 128)
            Assert.True(page.GetPixel(200, 150).R > 128)
            Assert.True(page.GetPixel(450, 180).R < 128)
        End Using
        IO.File.Delete(file)
    End Sub

End Class
