' Draws a VB6-style Shape as a lightweight control. Position and size are kept as Single fields in
' the container's units, and appearance is kept in Color and enum fields. Every property change
' asks the container to repaint through InvalidateContainer. Painting happens in
' Refresh(Graphics), which converts the stored coordinates to pixels through the
' IVB6ControlContainer. It then squares up the square, circle and rounded-square shapes and fills
' the interior with a brush chosen from FillStyle and BackStyle. Last, it outlines the shape with
' a pen built from the border settings. Rounded shapes use a path built from four corner arcs.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' ------------------------------------------------------------------------
''' <exclude/>
''' <summary>
''' Represents a VB6 Shape control
''' </summary>
''' ------------------------------------------------------------------------
<VB6Object("VB.Shape", DefaultMember:="Shape"), ToolboxItem(True)> _
Public Class VB6Shape
    Inherits VB6LightweightControl

    ''' <summary>
    ''' Left, Top, Width and Height are in the container's units, not pixels; Refresh converts them
    ''' with ToPixelsX and ToPixelsY. A new shape is 1200 by 480 in those units.
    ''' </summary>
    Private m_Left As Single
    Private m_Top As Single
    Private m_Width As Single = 1200
    Private m_Height As Single = 480
    Private m_BackColor As Color = SystemColors.Window
    Private m_FillColor As Color = Color.Black
    ''' <summary>
    ''' BackStyle starts as Transparent and FillStyle as vbFSTransparent, so a new shape fills no
    ''' interior.
    ''' </summary>
    Private m_BackStyle As VB6BackStyleConstants = VB6BackStyleConstants.Transparent
    Private m_FillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
    Private m_Shape As VBRUN.ShapeConstants = VBRUN.ShapeConstants.vbShapeRectangle
    ''' <summary>
    ''' CornerRadius is used as a pixel value, because it goes straight into the rounded path after
    ''' the other values have been converted to pixels.
    ''' </summary>
    Private m_CornerRadius As Integer = 4

    <Category("Layout"), Localizable(True)> _
    Public Property Left() As Single
        Get
            Return m_Left
        End Get
        Set(ByVal value As Single)
            ' The setter repaints only on a real change, so assigning the same value again does
            ' not invalidate the container.
            If m_Left <> value Then
                m_Left = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Layout"), Localizable(True)> _
    Public Property Top() As Single
        Get
            Return m_Top
        End Get
        Set(ByVal value As Single)
            If m_Top <> value Then
                m_Top = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Layout"), Localizable(True)> _
    Public Property Width() As Single
        Get
            Return m_Width
        End Get
        Set(ByVal value As Single)
            If m_Width <> value Then
                m_Width = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Layout"), Localizable(True)> _
    Public Property Height() As Single
        Get
            Return m_Height
        End Get
        Set(ByVal value As Single)
            If m_Height <> value Then
                m_Height = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Appearance"), Localizable(True)> _
    Public Shadows Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            ' Color.Equals compares the color's name as well as its ARGB value. A named color and
            ' an unnamed color with the same ARGB therefore count as different and still trigger a
            ' repaint.
            If Not m_BackColor.Equals(Value) Then
                m_BackColor = Value
                InvalidateContainer()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ResetBackColor and ShouldSerializeBackColor follow the designer's naming pattern. The
    ''' designer writes BackColor only when it differs from SystemColors.Window, and can reset it to
    ''' that default.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overloads Sub ResetBackColor()
        BackColor = SystemColors.Window
    End Sub
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overloads Function ShouldSerializeBackColor() As Boolean
        Return Not BackColor.Equals(SystemColors.Window)
    End Function

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(Color), "Black")> _
    Public Property FillColor() As Color
        Get
            Return m_FillColor
        End Get
        Set(ByVal value As Color)
            If Not m_FillColor.Equals(value) Then
                m_FillColor = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(VB6BackStyleConstants), "0")> _
    Public Property BackStyle() As VB6BackStyleConstants
        Get
            Return m_BackStyle
        End Get
        Set(ByVal value As VB6BackStyleConstants)
            If m_BackStyle <> value Then
                m_BackStyle = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(VBRUN.FillStyleConstants), "1")> _
    Public Property FillStyle() As VBRUN.FillStyleConstants
        Get
            Return m_FillStyle
        End Get
        Set(ByVal value As VBRUN.FillStyleConstants)
            If m_FillStyle <> value Then
                m_FillStyle = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(VBRUN.ShapeConstants), "0")> _
    Public Property Shape() As VBRUN.ShapeConstants
        Get
            Return m_Shape
        End Get
        Set(ByVal value As VBRUN.ShapeConstants)
            If m_Shape <> value Then
                m_Shape = value
                InvalidateContainer()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only left is required, and Single.MinValue marks an omitted argument, so that exact value
    ''' cannot be set through Move. Unlike the property setters, Move writes the fields directly and
    ''' invalidates every time, even when nothing changed. Example: Move(100, , 500) sets Left to
    ''' 100 and Width to 500 and leaves Top and Height unchanged.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        m_Left = left
        If top <> Single.MinValue Then
            m_Top = top
        End If
        If width <> Single.MinValue Then
            m_Width = width
        End If
        If height <> Single.MinValue Then
            m_Height = height
        End If
        InvalidateContainer()
    End Sub

    <Category("Appearance"), Localizable(True), DefaultValue(4)> _
    Public Property CornerRadius() As Integer
        Get
            Return m_CornerRadius
        End Get
        Set(ByVal value As Integer)
            ' A change here calls Refresh instead of InvalidateContainer as the other properties
            ' do.
            If value <> CornerRadius Then
                m_CornerRadius = value
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Paints onto the Graphics passed in by the caller. In design mode nothing is drawn, and at
    ''' run time painting stops early when the control is hidden.
    ''' </summary>
    Protected Friend Overrides Sub Refresh(ByVal gr As Drawing.Graphics)
        Dim brush As Brush, pen As Pen
        Dim left As Integer, top As Integer, width As Integer, height As Integer

        If Not VB6Utils.IsDesignMode Then
            If Not Visible Then
                Return
            End If

            Dim cc As IVB6ControlContainer
            cc = VB6Utils.GetControlContainer(Me)
            ' When no VB6 container is found and the shape sits on a TabPage, the VB6SSTab that
            ' owns the page supplies the unit conversion. If the page's parent is not a VB6SSTab,
            ' painting is skipped.
            If cc Is Nothing AndAlso TypeOf GetNetContainer() Is TabPage Then
                cc = TryCast(GetNetContainer().Parent, VB6SSTab)
                If cc Is Nothing Then
                    Return
                End If
            End If

            left = cc.ToPixelsX(Me.Left)
            top = cc.ToPixelsY(Me.Top)
            width = cc.ToPixelsX(Me.Width, True)
            height = cc.ToPixelsY(Me.Height, True)

            ' The square variants shrink the longer side to the shorter one and centre the result.
            ' Example: a 200 by 100 pixel box becomes 100 by 100, with left moved right by (200 -
            ' 100) \ 2 = 50.
            If Shape = VBRUN.ShapeConstants.vbShapeSquare OrElse _
                Shape = VBRUN.ShapeConstants.vbShapeCircle OrElse _
                Shape = VBRUN.ShapeConstants.vbShapeRoundedSquare Then
                If width > height Then
                    left = left + (width - height) \ 2
                    width = height
                ElseIf width < height Then
                    top = top + (height - width) \ 2
                    height = width
                End If
            End If

            brush = Nothing
            ' A solid FillStyle fills with FillColor. A hatched FillStyle draws FillColor lines
            ' over a transparent or BackColor background, depending on BackStyle. A transparent
            ' FillStyle fills with BackColor only when BackStyle is Opaque. Otherwise brush stays
            ' Nothing and no interior is painted.
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                If FillStyle = VBRUN.FillStyleConstants.vbFSSolid Then
                    brush = New SolidBrush(FillColor)
                ElseIf BackStyle = VB6BackStyleConstants.Transparent Then
                    brush = New HatchBrush(VB6Utils.VB6FillStyleToNetHatchBrush(FillStyle), FillColor, Color.Transparent)
                Else
                    brush = New HatchBrush(VB6Utils.VB6FillStyleToNetHatchBrush(FillStyle), FillColor, BackColor)
                End If
            ElseIf BackStyle = VB6BackStyleConstants.Opaque Then
                brush = New SolidBrush(BackColor)
            End If

            If Not brush Is Nothing Then
                Select Case Me.Shape
                    Case VBRUN.ShapeConstants.vbShapeCircle, VBRUN.ShapeConstants.vbShapeOval
                        gr.FillEllipse(brush, left, top, width, height)
                    Case VBRUN.ShapeConstants.vbShapeSquare, VBRUN.ShapeConstants.vbShapeRectangle
                        gr.FillRectangle(brush, left, top, width, height)
                    Case VBRUN.ShapeConstants.vbShapeRoundedRectangle, VBRUN.ShapeConstants.vbShapeRoundedSquare
                        Using path As GraphicsPath = GetPathForRoundedRectangle(New Rectangle(left, top, width, height), CornerRadius)
                            gr.FillPath(brush, path)
                        End Using
                End Select
                ' A brush is created on every paint, so it is disposed as soon as the fill is
                ' done.
                brush.Dispose()
            End If

            ' The outline uses the same adjusted left, top, width and height as the fill. The
            ' Finally block disposes the pen even if drawing throws.
            If BorderStyle <> VBRUN.BorderStyleConstants.vbTransparent Then
                pen = VB6Utils.CreatePen(BorderColor, BorderWidth, VB6Utils.VB6BorderStyleToNetDrawStyle(BorderStyle), VBRUN.DrawModeConstants.vbBlackness)
                Try
                    Select Case Me.Shape
                        Case VBRUN.ShapeConstants.vbShapeCircle, VBRUN.ShapeConstants.vbShapeOval
                            gr.DrawEllipse(pen, left, top, width, height)
                        Case VBRUN.ShapeConstants.vbShapeSquare, VBRUN.ShapeConstants.vbShapeRectangle
                            gr.DrawRectangle(pen, left, top, width, height)
                        Case VBRUN.ShapeConstants.vbShapeRoundedRectangle, VBRUN.ShapeConstants.vbShapeRoundedSquare
                            Using path As GraphicsPath = GetPathForRoundedRectangle(New Rectangle(left, top, width, height), CornerRadius)
                                gr.DrawPath(pen, path)
                            End Using
                    End Select
                Finally
                    If Not pen Is Nothing Then pen.Dispose()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a closed outline from four quarter arcs, each in a square of side 2 * radius, going
    ''' clockwise: top-right from 270 degrees, bottom-right from 0, bottom-left from 90 and top-left
    ''' from 180. Consecutive arcs are joined by straight edges, and CloseFigure joins the last arc
    ''' back to the first. Example: rect (0, 0, 100, 50) with radius 4 puts the first arc's box at x
    ''' 92, y 0, sized 8 by 8.
    ''' </summary>
    Private Function GetPathForRoundedRectangle(ByVal rect As Rectangle, ByVal radius As Integer) As Drawing2D.GraphicsPath
        Dim path As New Drawing2D.GraphicsPath()
        path.AddArc(rect.Right - 2 * radius, rect.Top, radius * 2, radius * 2, 270, 90)
        path.AddArc(rect.Right - 2 * radius, rect.Bottom - radius * 2, radius * 2, radius * 2, 0, 90)
        path.AddArc(rect.Left, rect.Bottom - 2 * radius, radius * 2, radius * 2, 90, 90)
        path.AddArc(rect.Left, rect.Top, radius * 2, radius * 2, 180, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' These operators let a shape pass through a VB6Variant using the generic conversion helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Shape
        Return VB6Variant.ConvertToType(Of VB6Shape)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Shape) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Shape)(obj)
    End Operator

End Class
