
''' <summary>VB6PrinterPP's own checks of the arguments that 020's printing passes.</summary>
Public Class PrinterTests

    <Fact>
    Public Sub OmittedArcEndOrScaleCornerIsRefused()
        Dim pp As New VB6PrinterPP()
        Assert.Throws(Of ArgumentException)(Sub() pp.Circle(VBRUN.GraphicsOptions.None, 100, 100, 50, -1, 1.0F))
        Assert.Throws(Of ArgumentException)(Sub() pp.Scale(0, 0, 100))
        Assert.Throws(Of NotSupportedException)(Sub() Console.WriteLine(pp.hDC))
    End Sub

End Class
