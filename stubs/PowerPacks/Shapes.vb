' Stand-in for Microsoft.VisualBasic.PowerPacks (Shape, LineShape, OvalShape, RectangleShape,
' ShapeContainer): the container is a control that paints its shapes and hands them the mouse.

Namespace Microsoft.VisualBasic.PowerPacks

    ''' <summary>Fill patterns; the hatched ones have the values of HatchStyle.</summary>
    Public Enum FillStyle
        Solid = -1
        Transparent = -2
        Horizontal = 0
        Vertical = 1
        ForwardDiagonal = 2
        BackwardDiagonal = 3
        Cross = 4
        DiagonalCross = 5
    End Enum

    Public MustInherit Class Shape
        Inherits Component

        Friend m_Parent As ShapeContainer
        Private m_BorderColor As Color = Color.Black
        Private m_BorderStyle As DashStyle = DashStyle.Solid
        Private m_BorderWidth As Integer = 1
        Private m_Visible As Boolean = True

        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event MouseEnter As EventHandler

        Public Property Name As String = ""
        Public Property Anchor As AnchorStyles = AnchorStyles.Top Or AnchorStyles.Left
        Public Property Cursor As Cursor = Cursors.Default

        Public ReadOnly Property Parent As ShapeContainer
            Get
                Return m_Parent
            End Get
        End Property

        Public Property BorderColor As Color
            Get
                Return m_BorderColor
            End Get
            Set(value As Color)
                m_BorderColor = value : Invalidate()
            End Set
        End Property

        Public Property BorderStyle As DashStyle
            Get
                Return m_BorderStyle
            End Get
            Set(value As DashStyle)
                m_BorderStyle = value : Invalidate()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return m_BorderWidth
            End Get
            Set(value As Integer)
                m_BorderWidth = value : Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value : Invalidate()
            End Set
        End Property

        Public Sub Invalidate()
            If m_Parent IsNot Nothing Then m_Parent.Invalidate()
        End Sub

        ''' <summary>Index 0 of the container's Shapes is the front.</summary>
        Public Sub BringToFront()
            If m_Parent Is Nothing Then Return
            Dim p = m_Parent
            p.Shapes.Remove(Me) : p.Shapes.Insert(0, Me)
        End Sub

        Public Sub SendToBack()
            If m_Parent Is Nothing Then Return
            Dim p = m_Parent
            p.Shapes.Remove(Me) : p.Shapes.Add(Me)
        End Sub

        Public MustOverride Sub Scale(factor As SizeF)
        Friend MustOverride Sub DrawShape(g As Graphics)
        Friend MustOverride Function HitTest(pt As Point) As Boolean

        Protected Function BorderPen() As Pen
            Return New Pen(m_BorderColor, m_BorderWidth) With {.DashStyle = m_BorderStyle}
        End Function

        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub
        Protected Overridable Sub OnDoubleClick(e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub
        Protected Overridable Sub OnMouseEnter(e As EventArgs)
            RaiseEvent MouseEnter(Me, e)
        End Sub
        Protected Overridable Sub OnMouseClick(e As MouseEventArgs)
        End Sub
        Protected Overridable Sub OnMouseDoubleClick(e As MouseEventArgs)
        End Sub
        Protected Overridable Sub OnMouseDown(e As MouseEventArgs)
        End Sub
        Protected Overridable Sub OnMouseMove(e As MouseEventArgs)
        End Sub
        Protected Overridable Sub OnMouseUp(e As MouseEventArgs)
        End Sub

        ''' <summary>Called by the container with the mouse event that hit this shape.</summary>
        Friend Sub RaiseMouse(kind As String, e As MouseEventArgs)
            Select Case kind
                Case "Down" : OnMouseDown(e)
                Case "Up" : OnMouseUp(e)
                Case "Move" : OnMouseMove(e)
                Case "Enter" : OnMouseEnter(e)
                Case "Click" : OnClick(e) : OnMouseClick(e)
                Case "DoubleClick" : OnDoubleClick(e) : OnMouseDoubleClick(e)
            End Select
        End Sub
    End Class

    ''' <summary>A shape with a bounding rectangle, an optional back color and a fill.</summary>
    Public MustInherit Class SimpleShape
        Inherits Shape

        Private m_Bounds As New Rectangle(0, 0, 75, 75)
        Private m_BackColor As Color = Color.Transparent
        Private m_FillStyle As FillStyle = FillStyle.Transparent
        Private m_FillColor As Color = Color.Black

        Public Property Left As Integer
            Get
                Return m_Bounds.X
            End Get
            Set(value As Integer)
                SetBounds(value, m_Bounds.Y, m_Bounds.Width, m_Bounds.Height)
            End Set
        End Property
        Public Property Top As Integer
            Get
                Return m_Bounds.Y
            End Get
            Set(value As Integer)
                SetBounds(m_Bounds.X, value, m_Bounds.Width, m_Bounds.Height)
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return m_Bounds.Width
            End Get
            Set(value As Integer)
                SetBounds(m_Bounds.X, m_Bounds.Y, value, m_Bounds.Height)
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return m_Bounds.Height
            End Get
            Set(value As Integer)
                SetBounds(m_Bounds.X, m_Bounds.Y, m_Bounds.Width, value)
            End Set
        End Property
        Public Property Location As Point
            Get
                Return m_Bounds.Location
            End Get
            Set(value As Point)
                SetBounds(value.X, value.Y, m_Bounds.Width, m_Bounds.Height)
            End Set
        End Property
        Public Property Size As Size
            Get
                Return m_Bounds.Size
            End Get
            Set(value As Size)
                SetBounds(m_Bounds.X, m_Bounds.Y, value.Width, value.Height)
            End Set
        End Property

        Public Sub SetBounds(x As Integer, y As Integer, width As Integer, height As Integer)
            Dim resized = width <> m_Bounds.Width OrElse height <> m_Bounds.Height
            m_Bounds = New Rectangle(x, y, width, height)
            Invalidate()
            If resized Then OnResize(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnResize(e As EventArgs)
        End Sub

        Public Property BackColor As Color
            Get
                Return m_BackColor
            End Get
            Set(value As Color)
                m_BackColor = value : Invalidate()
            End Set
        End Property
        Public Property FillStyle As FillStyle
            Get
                Return m_FillStyle
            End Get
            Set(value As FillStyle)
                m_FillStyle = value : Invalidate()
            End Set
        End Property
        Public Property FillColor As Color
            Get
                Return m_FillColor
            End Get
            Set(value As Color)
                m_FillColor = value : Invalidate()
            End Set
        End Property

        Public Overrides Sub Scale(factor As SizeF)
            SetBounds(CInt(m_Bounds.X * factor.Width), CInt(m_Bounds.Y * factor.Height), CInt(m_Bounds.Width * factor.Width), CInt(m_Bounds.Height * factor.Height))
        End Sub

        Protected MustOverride Function Outline(r As Rectangle) As GraphicsPath

        Friend Overrides Sub DrawShape(g As Graphics)
            Using path = Outline(New Rectangle(m_Bounds.X, m_Bounds.Y, m_Bounds.Width - 1, m_Bounds.Height - 1))
                If m_BackColor.A <> 0 Then
                    Using b As New SolidBrush(m_BackColor) : g.FillPath(b, path) : End Using
                End If
                If m_FillStyle = FillStyle.Solid Then
                    Using b As New SolidBrush(m_FillColor) : g.FillPath(b, path) : End Using
                ElseIf m_FillStyle <> FillStyle.Transparent Then
                    Using b As New HatchBrush(CType(m_FillStyle, HatchStyle), m_FillColor, Color.Transparent) : g.FillPath(b, path) : End Using
                End If
                Using p = BorderPen() : g.DrawPath(p, path) : End Using
            End Using
        End Sub

        Friend Overrides Function HitTest(pt As Point) As Boolean
            Using path = Outline(m_Bounds), p As New Pen(Color.Black, BorderWidth + 4)
                Return If(m_BackColor.A <> 0 OrElse m_FillStyle <> FillStyle.Transparent, path.IsVisible(pt), path.IsOutlineVisible(pt, p))
            End Using
        End Function
    End Class

    Public Class RectangleShape
        Inherits SimpleShape

        Private m_CornerRadius As Integer

        Public Property CornerRadius As Integer
            Get
                Return m_CornerRadius
            End Get
            Set(value As Integer)
                m_CornerRadius = value : Invalidate()
            End Set
        End Property

        Protected Overrides Function Outline(r As Rectangle) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim d = Math.Min(2 * m_CornerRadius, Math.Min(r.Width, r.Height))
            If d <= 0 Then
                path.AddRectangle(r)
            Else
                path.AddArc(r.X, r.Y, d, d, 180, 90)
                path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                path.CloseFigure()
            End If
            Return path
        End Function
    End Class

    Public Class OvalShape
        Inherits SimpleShape

        Protected Overrides Function Outline(r As Rectangle) As GraphicsPath
            Dim path As New GraphicsPath()
            path.AddEllipse(r)
            Return path
        End Function
    End Class

    Public Class LineShape
        Inherits Shape

        Private m_X1, m_Y1, m_X2, m_Y2 As Integer

        Public Property X1 As Integer
            Get
                Return m_X1
            End Get
            Set(value As Integer)
                m_X1 = value : Invalidate()
            End Set
        End Property
        Public Property Y1 As Integer
            Get
                Return m_Y1
            End Get
            Set(value As Integer)
                m_Y1 = value : Invalidate()
            End Set
        End Property
        Public Property X2 As Integer
            Get
                Return m_X2
            End Get
            Set(value As Integer)
                m_X2 = value : Invalidate()
            End Set
        End Property
        Public Property Y2 As Integer
            Get
                Return m_Y2
            End Get
            Set(value As Integer)
                m_Y2 = value : Invalidate()
            End Set
        End Property

        Public Overrides Sub Scale(factor As SizeF)
            m_X1 = CInt(m_X1 * factor.Width) : m_X2 = CInt(m_X2 * factor.Width)
            m_Y1 = CInt(m_Y1 * factor.Height) : m_Y2 = CInt(m_Y2 * factor.Height)
            Invalidate()
        End Sub

        Friend Overrides Sub DrawShape(g As Graphics)
            Using p = BorderPen() : g.DrawLine(p, m_X1, m_Y1, m_X2, m_Y2) : End Using
        End Sub

        Friend Overrides Function HitTest(pt As Point) As Boolean
            Using path As New GraphicsPath(), p As New Pen(Color.Black, BorderWidth + 4)
                path.AddLine(m_X1, m_Y1, m_X2, m_Y2)
                Return path.IsOutlineVisible(pt, p)
            End Using
        End Function
    End Class

    ''' <summary>The shapes of one container; adding a shape sets its Parent.</summary>
    Public Class ShapeCollection
        Inherits Collection(Of Shape)

        Private ReadOnly m_Owner As ShapeContainer

        Friend Sub New(owner As ShapeContainer)
            m_Owner = owner
        End Sub

        Public Sub AddRange(shapes As Shape())
            For Each s In shapes : Add(s) : Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Shape)
            If item.m_Parent IsNot Nothing Then item.m_Parent.Shapes.Remove(item)
            MyBase.InsertItem(Math.Min(index, Count), item)
            item.m_Parent = m_Owner
            m_Owner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).m_Parent = Nothing
            MyBase.RemoveItem(index)
            m_Owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each s In Me : s.m_Parent = Nothing : Next
            MyBase.ClearItems()
            m_Owner.Invalidate()
        End Sub
    End Class

    ''' <summary>The control that holds the shapes of a form or container: it paints them (the
    ''' last one first, so index 0 is in front) and hands each mouse event to the shape hit.</summary>
    Public Class ShapeContainer
        Inherits UserControl

        Private m_Hover As Shape

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

        Public ReadOnly Property Shapes As ShapeCollection

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            For i = Shapes.Count - 1 To 0 Step -1
                If Shapes(i).Visible Then Shapes(i).DrawShape(e.Graphics)
            Next
        End Sub

        Private Function ShapeAt(pt As Point) As Shape
            For Each s In Shapes
                If s.Visible AndAlso s.HitTest(pt) Then Return s
            Next
            Return Nothing
        End Function

        Private Sub Dispatch(kind As String, e As MouseEventArgs)
            Dim s = ShapeAt(e.Location)
            If s IsNot Nothing Then s.RaiseMouse(kind, e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e) : Dispatch("Down", e)
        End Sub
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e) : Dispatch("Up", e)
        End Sub
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e) : Dispatch("Click", e)
        End Sub
        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e) : Dispatch("DoubleClick", e)
        End Sub
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim s = ShapeAt(e.Location)
            If s IsNot m_Hover AndAlso s IsNot Nothing Then s.RaiseMouse("Enter", e)
            m_Hover = s
            Cursor = If(s Is Nothing, Cursors.Default, s.Cursor)
            If s IsNot Nothing Then s.RaiseMouse("Move", e)
        End Sub
    End Class

End Namespace
