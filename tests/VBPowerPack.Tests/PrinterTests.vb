
''' <summary>VB6PrinterPP as 020 prints labels and pictures: output goes to a file here.</summary>
Public Class PrinterTests

    Private Shared Function ToFile(pp As VB6PrinterPP) As String
        Dim file = Path.Combine(Path.GetTempPath(), "pp_" & Guid.NewGuid().ToString("N") & ".png")
        pp.PrinterObject.PrintAction = PrintAction.PrintToFile
        pp.PrinterObject.PrintFileName = file
        Return file
    End Function

    Private Shared Function Dark(c As Color) As Boolean
        Return c.R < 100 AndAlso c.G < 100 AndAlso c.B < 100
    End Function

    <Fact>
    Public Sub PrintsLinesBoxAndTextToFile()
        Dim pp As New VB6PrinterPP()
        Dim file = ToFile(pp)
        pp.ScaleMode = 3    ' pixels, as the label printing does
        pp.Line(VBRUN.GraphicsOptions.BoxFilled, 100, 100, 300, 200, 0)
        pp.Line(VBRUN.GraphicsOptions.None, 100, 400, 600, 400, 0)
        pp.CurrentX = 100 : pp.CurrentY = 500
        pp.FontSize = 24
        pp.PrintLine("HELLO")
        Assert.True(pp.CurrentY > 500)
        pp.EndDoc()
        Using bmp As New Bitmap(file)
            Assert.True(Dark(bmp.GetPixel(200, 150)))
            Assert.True(Dark(bmp.GetPixel(350, 400)))
            Assert.False(Dark(bmp.GetPixel(200, 300)))
            Dim ink = 0
            For x = 100 To 300
                For y = 500 To 560
                    If Dark(bmp.GetPixel(x, y)) Then ink += 1
                Next
            Next
            Assert.True(ink > 50)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub NewPageGoesToSecondPage()
        Dim pp As New VB6PrinterPP()
        Dim file = ToFile(pp)
        pp.Print("one")
        pp.NewPage()
        Assert.Equal(2S, pp.Page)
        pp.Print("two")
        pp.EndDoc()
        Dim second = Path.ChangeExtension(file, Nothing) & "_2.png"
        Assert.True(IO.File.Exists(file))
        Assert.True(IO.File.Exists(second))
        Assert.Equal(1S, pp.Page)
        IO.File.Delete(file) : IO.File.Delete(second)
    End Sub

    <Fact>
    Public Sub PictureFitsThePage()
        Dim pp As New VB6PrinterPP()
        Dim file = ToFile(pp)
        Using img As New Bitmap(80, 40)
            Using g = Graphics.FromImage(img) : g.Clear(Color.Black) : End Using
            pp.PaintPicture(img, 0, 0, pp.ScaleWidth, pp.ScaleWidth / 2)
        End Using
        pp.EndDoc()
        Using bmp As New Bitmap(file)
            Assert.True(Dark(bmp.GetPixel(bmp.Width - 100, bmp.Width \ 2 - 100)))
            Assert.False(Dark(bmp.GetPixel(bmp.Width \ 2, bmp.Width \ 2 + 100)))
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub LandscapeSwapsScaleWidthAndHeight()
        Dim pp As New VB6PrinterPP()
        Dim w = pp.ScaleWidth, h = pp.ScaleHeight
        pp.Orientation = VBRUN.PrinterObjectConstants.vbPRORLandscape
        Assert.Equal(h, pp.ScaleWidth)
        Assert.Equal(w, pp.ScaleHeight)
        Assert.Equal(1440.0F, pp.ScaleX(1, VBRUN.ScaleModeConstants.vbInches, VBRUN.ScaleModeConstants.vbTwips), 1)
    End Sub

    <Fact>
    Public Sub OmittedArcEndOrScaleCornerIsRefused()
        Dim pp As New VB6PrinterPP()
        Assert.Throws(Of ArgumentException)(Sub() pp.Circle(VBRUN.GraphicsOptions.None, 100, 100, 50, -1, 1.0F))
        Assert.Throws(Of ArgumentException)(Sub() pp.Scale(0, 0, 100))
        Assert.Throws(Of NotSupportedException)(Sub() Console.WriteLine(pp.hDC))
    End Sub

    <Fact>
    Public Sub EndDocWithoutPrinterFails()
        If PrinterSettings.InstalledPrinters.Count > 0 Then Return
        Dim pp As New VB6PrinterPP()
        pp.Print("lost")
        Assert.Throws(Of InvalidPrinterException)(Sub() pp.EndDoc())
    End Sub

End Class
