''' <summary>Lines and shapes of 004 drawn on a form, as 020's designer code puts them there.</summary>
Public Class ShapeTests

    Private Shared Function FormWith(ParamArray shapes() As Shape) As Tuple(Of Form, ShapeContainer)
        Dim frm As New Form With {.ClientSize = New Size(200, 200), .BackColor = Color.White}
        Dim container As New ShapeContainer With {.Location = New Point(0, 0), .Size = New Size(200, 200)}
        container.Shapes.AddRange(shapes)
        frm.Controls.Add(container)
        frm.Show()
        Application.DoEvents()
        Return Tuple.Create(frm, container)
    End Function

    Private Shared Function Snapshot(container As ShapeContainer) As Bitmap
        Dim bmp As New Bitmap(container.Width, container.Height)
        container.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        Return bmp
    End Function

    Private Shared Function IsColor(c As Color, expected As Color) As Boolean
        Return Math.Abs(CInt(c.R) - expected.R) < 40 AndAlso Math.Abs(CInt(c.G) - expected.G) < 40 AndAlso Math.Abs(CInt(c.B) - expected.B) < 40
    End Function

    <Fact>
    Public Sub LineDrawsOnItsForm()
        Dim line As New VB6LinePP With {.BorderColor = Color.Red, .BorderWidth = 3}
        line.X1_ = 20 : line.Y1_ = 100 : line.X2_ = 180 : line.Y2_ = 100
        Dim f = FormWith(line)
        Using frm = f.Item1, bmp = Snapshot(f.Item2)
            Assert.True(IsColor(bmp.GetPixel(100, 100), Color.Red))
            Assert.True(IsColor(bmp.GetPixel(100, 50), Color.White))
            Assert.True(IsColor(bmp.GetPixel(10, 100), Color.White))
        End Using
    End Sub

    <Fact>
    Public Sub LineOnVB6FormTakesTwips()
        Dim frm As New VB6Form()
        Dim container As New ShapeContainer With {.Location = New Point(0, 0), .Size = New Size(200, 200)}
        Dim line As New VB6LinePP()
        container.Shapes.Add(line)
        frm.Controls.Add(container)
        Using frm
            line.X1 = 1500 : line.Y2 = 750
            Assert.Same(frm, line.Parent)
            Assert.Equal(CInt(frm.ScaleX(1500, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)), line.X1_)
            Assert.Equal(CInt(frm.ScaleY(750, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)), line.Y2_)
        End Using
    End Sub

    <Fact>
    Public Sub ShapeFillsWithItsFillStyle()
        Dim shp As New VB6ShapePP With {.FillColor = Color.Blue, .BorderColor = Color.Black}
        shp.FillStyle = VBRUN.FillStyleConstants.vbFSSolid
        CType(shp, RectangleShape).SetBounds(50, 50, 60, 40)
        Dim f = FormWith(shp)
        Using frm = f.Item1, bmp = Snapshot(f.Item2)
            Assert.True(IsColor(bmp.GetPixel(80, 70), Color.Blue))
            Assert.True(IsColor(bmp.GetPixel(30, 30), Color.White))
        End Using
        shp.FillStyle = VBRUN.FillStyleConstants.vbFSTransparent
        Assert.Equal(VBRUN.FillStyleConstants.vbFSTransparent, shp.FillStyle)
    End Sub

    <Fact>
    Public Sub DashedBorderOnlyAtWidthOne()
        Dim line As New VB6LinePP()
        line.BorderStyle = VBRUN.BorderStyleConstants.vbBSDash
        Assert.Equal(Drawing2D.DashStyle.Dash, CType(line, LineShape).BorderStyle)
        line.BorderWidth = 3
        Assert.Equal(Drawing2D.DashStyle.Solid, CType(line, LineShape).BorderStyle)
        line.BorderWidth = 1
        Assert.Equal(Drawing2D.DashStyle.Dash, CType(line, LineShape).BorderStyle)
    End Sub

    <Fact>
    Public Sub RoundedRectangleGetsCornersAndSquareStaysSquare()
        Dim shp As New VB6ShapePP()
        CType(shp, RectangleShape).SetBounds(10, 10, 100, 40)
        shp.Shape = VBRUN.ShapeConstants.vbShapeRoundedSquare
        Assert.Equal(10, shp.CornerRadius)
        Dim s = CType(shp, RectangleShape)
        Assert.Equal(s.Width, s.Height)
    End Sub

    <Fact>
    Public Sub RectangleCannotBecomeCircle()
        Dim shp As New VB6ShapePP()
        Assert.Throws(Of ArgumentException)(Sub() shp.Shape = VBRUN.ShapeConstants.vbShapeCircle)
        Dim oval As New VB6ShapeOvalPP()
        Assert.Throws(Of ArgumentException)(Sub() oval.Shape = VBRUN.ShapeConstants.vbShapeRectangle)
    End Sub

    <Fact>
    Public Sub ZOrderMovesShapeToFrontAndBack()
        Dim a As New VB6ShapePP(), b As New VB6ShapePP()
        Dim f = FormWith(a, b)
        Using f.Item1
            b.ZOrder(0)
            Assert.Same(b, f.Item2.Shapes(0))
            b.ZOrder(1)
            Assert.Same(a, f.Item2.Shapes(0))
        End Using
    End Sub

    <Fact>
    Public Sub ClickOnLineReachesTheForm()
        Dim line As New VB6LinePP()
        line.X1_ = 20 : line.Y1_ = 100 : line.X2_ = 180 : line.Y2_ = 100
        Dim f = FormWith(line)
        f.Item2.Location = New Point(10, 5)
        Dim clickedAt As Point = Nothing
        AddHandler f.Item1.MouseClick, Sub(s, e) clickedAt = e.Location
        Using f.Item1
            Dim onClick = GetType(VB6LinePP).GetMethod("OnMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            onClick.Invoke(line, {New MouseEventArgs(MouseButtons.Left, 1, 50, 100, 0)})
            Assert.Equal(New Point(60, 105), clickedAt)
        End Using
    End Sub

End Class
