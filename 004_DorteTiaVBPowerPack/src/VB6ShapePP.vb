Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports Microsoft.VisualBasic.PowerPacks

Imports DorteTia.VB6Library

''' <summary>
'''   Replacement for the VB.Shape control (generic shape)
''' </summary>
<VB6Object("VB.Shape", DefaultMember:="Visible", DependsOnAssemblies:="Microsoft.VisualBasic.PowerPacks.Vs.dll", Priority:=ControlPriority,
    DefaultPropertyValues:="BackColor=&H80000005")> _
<System.ComponentModel.ToolboxItem(True)> _
Public Class VB6ShapePP
    Inherits RectangleShape
    Implements IVB6Control

    ''' <summary>
    ''' Assigning through the shadowed BorderStyle property rather than the field runs
    ''' SetBorderStyle, so the base dash style matches the VB6 value from the start.
    ''' </summary>
    Public Sub New()

        ' initialize properties with VB6 default values
        BorderStyle = VBRUN.BorderStyleConstants.vbBSSolid

    End Sub

#Region "IVB6Zorder implementation"

    ''' <summary>
    '''   Get the .NET shape implemented by this object, i.e. Rectangle or Square
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As RectangleShape
        Get
            ' Returns the instance itself: this control is both the VB6 wrapper and the Power
            ' Packs shape.
            Return Me
        End Get
    End Property


#End Region


    ''' <summary>
    ''' New on an enum yields its zero value. This matches the DefaultValue of "0" declared
    ''' below, so the designer omits it when unchanged.
    ''' </summary>
    Private m_Shape As New VBRUN.ShapeConstants
    <System.ComponentModel.DefaultValue(GetType(VBRUN.ShapeConstants), "0")>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Localizable(True)>
    Public Property Shape() As VBRUN.ShapeConstants
        Get
            Return m_Shape
        End Get
        Set(ByVal value As VBRUN.ShapeConstants)
            ' account for vbShapeCircle and vbShapeOval
            If value <> VBRUN.ShapeConstants.vbShapeRectangle AndAlso
               value <> VBRUN.ShapeConstants.vbShapeSquare AndAlso
               value <> VBRUN.ShapeConstants.vbShapeRoundedRectangle AndAlso
               value <> VBRUN.ShapeConstants.vbShapeRoundedSquare Then
                ' Only the four rectangular values are accepted because this class derives
                ' from RectangleShape. Circles and ovals belong to VB6ShapeOvalPP. m_Shape
                ' keeps its old value when this throws.
                Throw New ArgumentException("Can't modify a Rectangle/Square shape control into a Circle/Oval shape")
            End If
            ' assign property value and enforce shape
            m_Shape = value
            ' Corner radius and square proportions are applied at once, so a new Shape shows
            ' without waiting for a resize.
            EnforceShape()
        End Set
    End Property
#Region "IVB6Component implementation"

    ''' <summary>
    '''   Get or set the name of the control
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>
    '''   Get the index of the control within its array, if it is member of a control array
    ''' </summary>
    ''' <value>The index of the control within its parent or -1</value>
    ''' <returns>A zero-based value, or -1 if the control doesn't belong to an array</returns>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' Returns -1 when the control is not part of a control array.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

#End Region

#Region "IVB6Control implementation"

    ''' <summary>
    '''   Gets or sets the container object of this control
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6UtilsPP.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            ' The container can never be changed. Any assignment is reported as unsupported
            ' and the control stays in place.
            VB6Errors.UnsupportedMember(Me, "Changing the container of a Line or Shape control isn't supported")
        End Set
    End Property

    ''' <summary>
    '''   Gets the parent container of this control
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property


    ''' <summary>
    '''   Get or set the X coordinate of the control, relative
    '''   to the container, in twips
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Left() As Single
        Get
            ' MyBase.Left holds whole pixels and is converted to twips on every read, so a
            ' value just written may not read back exactly.
            Return VB6UtilsPP.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6UtilsPP.ToPixelX(Me, Value, False)
        End Set
    End Property

    ''' <summary>
    '''   Get or set the Y coordinate of the control, relative
    '''   to the container, in twips
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Top() As Single
        Get
            ' Use the same flags as the matching setter, so a read converts the same way the
            ' write did.
            Return VB6UtilsPP.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6UtilsPP.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ''' <summary>
    '''   Get or set the width of the control, in twips
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Width() As Single
        Get
            ' Sizes pass True as the flag and positions pass False. Getter and setter must use
            ' the same flag so their conversions mirror each other.
            Return VB6UtilsPP.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6UtilsPP.ToPixelX(Me, Value, True)
        End Set
    End Property

    ''' <summary>
    '''   Get or set the height of the control, in twips
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Height() As Single
        Get
            Return VB6UtilsPP.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6UtilsPP.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    '''   Move and optionally resize a control
    ''' </summary>
    ''' <param name="left">The new X coordinate, in twips</param>
    ''' <param name="top">The new Y coordinate, in twips</param>
    ''' <param name="width">AnOptional new width, in twips</param>
    ''' <param name="height">AnOptional new height, in twips</param>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, so passing Single.MinValue explicitly
        ' also keeps the current value. Current values are read in twips, before anything is
        ' converted.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four values reach the base in one SetBounds call after conversion to pixels. The
        ' resulting resize re-enters EnforceShape through OnResize.
        SetBounds(VB6UtilsPP.ToPixelX(Me, left, False), VB6UtilsPP.ToPixelY(Me, top, False, False), VB6UtilsPP.ToPixelX(Me, width, True), VB6UtilsPP.ToPixelY(Me, height, True, False))
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the VB6 value even while a wider border forces the base style to Solid. Returning
    ''' to width 1 then restores the requested dash pattern.
    ''' </summary>
    Private m_BorderStyle As VBRUN.BorderStyleConstants = VBRUN.BorderStyleConstants.vbBSSolid
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(GetType(VBRUN.BorderStyleConstants), "1")>
    <System.ComponentModel.Localizable(True)>
    Public Shadows Property BorderStyle() As VBRUN.BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As VBRUN.BorderStyleConstants)
            m_BorderStyle = Value
            SetBorderStyle()
        End Set
    End Property

    Private Sub SetBorderStyle()
        ' Only a one-pixel border takes a dash pattern; every other width draws solid.
        If MyBase.BorderWidth = 1 Then
            Select Case BorderStyle
                Case VBRUN.BorderStyleConstants.vbBSSolid
                    MyBase.BorderStyle = DashStyle.Solid
                Case VBRUN.BorderStyleConstants.vbBSDash
                    MyBase.BorderStyle = DashStyle.Dash
                Case VBRUN.BorderStyleConstants.vbBSDot
                    MyBase.BorderStyle = DashStyle.Dot
                Case VBRUN.BorderStyleConstants.vbBSDashDot
                    MyBase.BorderStyle = DashStyle.DashDot
                Case VBRUN.BorderStyleConstants.vbBSDashDotDot
                    MyBase.BorderStyle = DashStyle.DashDotDot
                ' VB6 values without a matching DashStyle draw solid.
                Case Else
                    MyBase.BorderStyle = DashStyle.Solid
            End Select
        Else
            MyBase.BorderStyle = DashStyle.Solid
        End If
    End Sub

    ''' <summary>
    '''   Get or set the width of the control's border
    ''' </summary>
    ''' <remarks>
    '''   Unlike the original VB6 control, BorderWidth is expressed in pixels
    ''' </remarks>
    <System.ComponentModel.Category("Layout")>
    <System.ComponentModel.DefaultValue(1)>
    <System.ComponentModel.Localizable(True)>
    Public Shadows Property BorderWidth() As Integer
        Get
            Return MyBase.BorderWidth
        End Get
        Set(ByVal Value As Integer)
            ' Width changes must re-run SetBorderStyle because the dash pattern depends on it.
            ' For example, width 3 with vbBSDash draws solid, and going back to 1 draws dashed
            ' again.
            MyBase.BorderWidth = Value
            SetBorderStyle()
        End Set
    End Property

    ''' <summary>
    '''   Get or set the stipple fill style used to paint, or none, or solid
    ''' </summary>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(GetType(VBRUN.FillStyleConstants), "1")>
    <System.ComponentModel.Localizable(True)>
    Public Shadows Property FillStyle() As VBRUN.FillStyleConstants
        Get
            ' Several base values fold into one VB6 constant, and any base value not listed
            ' reads as vbFSSolid. So this getter cannot tell every base style apart.
            Select Case CInt(MyBase.FillStyle)
                Case -1
                    Return VBRUN.FillStyleConstants.vbFSSolid
                Case -2
                    Return VBRUN.FillStyleConstants.vbFSTransparent
                Case 0
                    Return VBRUN.FillStyleConstants.vbHorizontalLine
                Case 1
                    Return VBRUN.FillStyleConstants.vbVerticalLine
                Case 2, 19, 21
                    Return VBRUN.FillStyleConstants.vbUpwardDiagonal
                Case 3, 18, 30
                    Return VBRUN.FillStyleConstants.vbDownwardDiagonal
                Case 4
                    Return VBRUN.FillStyleConstants.vbCross
                Case 5
                    Return VBRUN.FillStyleConstants.vbDiagonalCross
                Case Else
                    Return VBRUN.FillStyleConstants.vbFSSolid
            End Select
        End Get
        Set(ByVal RHS As VBRUN.FillStyleConstants)
            ' A value not listed here leaves the base fill style unchanged and raises no
            ' error.
            Select Case RHS
                Case VBRUN.FillStyleConstants.vbFSSolid
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Solid
                Case VBRUN.FillStyleConstants.vbFSTransparent
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Transparent
                Case VBRUN.FillStyleConstants.vbHorizontalLine
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Horizontal
                Case VBRUN.FillStyleConstants.vbVerticalLine
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Vertical
                Case VBRUN.FillStyleConstants.vbUpwardDiagonal
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.ForwardDiagonal
                Case VBRUN.FillStyleConstants.vbDownwardDiagonal
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.BackwardDiagonal
                Case VBRUN.FillStyleConstants.vbCross
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Cross
                Case VBRUN.FillStyleConstants.vbDiagonalCross
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.DiagonalCross
            End Select
        End Set
    End Property


    ''' <summary>
    '''   Unsupported property only present for code compatibility
    '''   with existing VB6 code
    ''' </summary>
    <System.Obsolete("DrawMode property is partially supported and only works with the Line method")>
    <VB6AnnotationAttribute(WarningID:=VB6WarningID.PartialImplementation)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property DrawMode As VBRUN.DrawModeConstants
        Get
            ' Always reports vbCopyPen, whatever was assigned.
            Return VBRUN.DrawModeConstants.vbCopyPen
        End Get
        Set(value As VBRUN.DrawModeConstants)
            ' vbCopyPen is accepted silently. Every other mode is reported as unsupported,
            ' and nothing is stored either way.
            If value <> VBRUN.DrawModeConstants.vbCopyPen Then
                VB6Errors.UnsupportedMember(Me, "DrawMode property is partially supported and only works with the Line method")
            End If
        End Set
    End Property

    ''' <summary>
    '''   Change the z-order of the control
    ''' </summary>
    Public Shadows Sub ZOrder(Optional ByVal position As Integer = VBRUN.ZOrderConstants.vbBringToFront)
        ' use common code
        VB6UtilsPP.ZOrder(Me, position)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        ' The base runs first, so Width and Height already hold the new size when EnforceShape
        ' reads them.
        MyBase.OnResize(e)
        EnforceShape()
    End Sub

    ''' <summary>
    '''   Enforce the Shape in VB6ShapePP
    ''' </summary>
    Private Sub EnforceShape()
        ' shape borders
        If Shape = VBRUN.ShapeConstants.vbShapeRoundedRectangle _
        OrElse Shape = VBRUN.ShapeConstants.vbShapeRoundedSquare Then
            ' Rounded variants get a fixed radius of 10, which does not scale with the shape's
            ' size.
            CornerRadius = 10
        Else
            ' Resetting to 0 removes the rounding when switching from a rounded variant back
            ' to a plain one.
            CornerRadius = 0
        End If

        ' force square/ellipses to actually be proportional for squares or circles; in VB6
        ' the shape is normalized to the smallest of height and width
        If Shape = VBRUN.ShapeConstants.vbShapeSquare OrElse Shape = VBRUN.ShapeConstants.vbShapeRoundedSquare Then
            ' Width and Height are in twips here. Each Move below raises OnResize, which calls
            ' this method again with the corrected size.
            Dim diff As Single = Width - Height

            If diff > 0 Then
                ' Shrinks the wider side and shifts by half the difference, so the square
                ' stays centered where the rectangle was. Example: width 1500 and height 900
                ' give diff 600, so Left moves right by 300 and width becomes 900.
                Move(Left + diff / 2, Top, Width - diff, Height)
            ElseIf diff < 0 Then
                ' diff is negative here, so subtracting diff / 2 moves Top down and adding
                ' diff shrinks Height. Example: width 900 and height 1500 give diff -600, so
                ' Top moves down by 300 and height becomes 900.
                Move(Left, Top - diff / 2, Width, Height + diff)
            End If
        End If
    End Sub

    ''' <summary>
    '''   Utility functions to raise VB-like mouse events
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
        ' Base handlers run first, so .NET MouseClick subscribers see the click before the
        ' VB6-style event raised by name.
        MyBase.OnMouseClick(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseClick", e)
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        ' Same order as the click handler: .NET subscribers first, then the VB6-style event.
        MyBase.OnMouseDoubleClick(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseDoubleClick", e)
    End Sub

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseDown", e)
    End Sub

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseMove", e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseUp", e)
    End Sub

    ''' <summary>
    '''   Conversion functions to support VB.Shape as variants
    '''   (support for indexed properties)
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ShapePP
        ' Widening, so a VB6Variant converts implicitly wherever a VB6ShapePP is expected.
        Return VB6Variant.ConvertToType(Of VB6ShapePP)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ShapePP) As VB6Variant
        ' Widening in the other direction, so a shape can be stored in a VB6Variant without an
        ' explicit cast.
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class

''' <summary>
'''   Replacement for the VB.Shape control (oval/circle shape)
''' </summary>
<VB6Object("VB.Shape***", DependsOnAssemblies:="Microsoft.VisualBasic.PowerPacks.Vs.dll",
    DefaultMember:="Visible", DefaultPropertyValues:="BackColor=&H80000005")>
<System.ComponentModel.ToolboxItem(True)> _
Public Class VB6ShapeOvalPP
    Inherits OvalShape
    Implements IVB6Control

    ''' <summary>
    ''' Goes through the shadowed BorderStyle property so the base dash style is synced from the
    ''' start.
    ''' </summary>
    Public Sub New()

        ' initialize properties with VB6 default values
        BorderStyle = VBRUN.BorderStyleConstants.vbBSSolid

    End Sub

#Region "IVB6Zorder implementation"

    ''' <summary>
    '''   Get the .NET shape implemented by this object, i.e. Oval or Circle
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As OvalShape
        Get
            ' Returns the instance itself: this control is both the VB6 wrapper and the Power
            ' Packs oval.
            Return Me
        End Get
    End Property


#End Region


    ''' <summary>
    ''' Starts as vbShapeOval, matching the DefaultValue of "2" declared below.
    ''' </summary>
    Private m_Shape As VBRUN.ShapeConstants = VBRUN.ShapeConstants.vbShapeOval
    <System.ComponentModel.DefaultValue(GetType(VBRUN.ShapeConstants), "2")>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Localizable(True)>
    Public Property Shape() As VBRUN.ShapeConstants
        Get
            Return m_Shape
        End Get
        Set(ByVal value As VBRUN.ShapeConstants)
            ' account for vbShapeCircle and vbShapeOval
            If value <> VBRUN.ShapeConstants.vbShapeCircle AndAlso
               value <> VBRUN.ShapeConstants.vbShapeOval Then
                ' Only circle and oval are accepted because this class derives from OvalShape.
                ' Rectangular values belong to VB6ShapePP. m_Shape keeps its old value when
                ' this throws.
                Throw New ArgumentException("Can't modify a Circle/Oval shape control into a Rectangle/Square shape")
            End If
            ' assign property value and enforce shape
            m_Shape = value
            ' Circle proportions are applied at once, without waiting for a resize.
            EnforceShape()
        End Set
    End Property
#Region "IVB6Component implementation"

    ''' <summary>
    '''   Get or set the name of the control
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>
    '''   Get the index of the control within its array, if it is member of a control array
    ''' </summary>
    ''' <value>The index of the control within its parent or -1</value>
    ''' <returns>A zero-based value, or -1 if the control doesn't belong to an array</returns>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' Returns -1 when the control is not part of a control array.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


#End Region

#Region "IVB6Control implementation"

    ''' <summary>
    '''   Gets or sets the container object of this control
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6UtilsPP.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            ' The container can never be changed. Any assignment is only reported as
            ' unsupported.
            VB6Errors.UnsupportedMember(Me, "Changing the container of a Line or Shape control isn't supported")
        End Set
    End Property

    ''' <summary>
    '''   Gets the parent container of this control
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property


    ''' <summary>
    '''   Get or set the X coordinate of the control, relative
    '''   to the container, in twips
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Left() As Single
        Get
            ' The base stores whole pixels, so a value written in twips may not read back
            ' exactly.
            Return VB6UtilsPP.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6UtilsPP.ToPixelX(Me, Value, False)
        End Set
    End Property

    ''' <summary>
    '''   Get or set the Y coordinate of the control, relative
    '''   to the container, in twips
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top() As Single
        Get
            Return VB6UtilsPP.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6UtilsPP.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ''' <summary>
    '''   Get or set the width of the control, in twips
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Width() As Single
        Get
            Return VB6UtilsPP.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            ' Sizes pass True and positions pass False as the flag, matching the getters.
            MyBase.Width = VB6UtilsPP.ToPixelX(Me, Value, True)
        End Set
    End Property

    ''' <summary>
    '''   Get or set the height of the control, in twips
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Shadows Property Height() As Single
        Get
            Return VB6UtilsPP.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6UtilsPP.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    '''   Move and optionally resize a control
    ''' </summary>
    ''' <param name="left">The new X coordinate, in twips</param>
    ''' <param name="top">The new Y coordinate, in twips</param>
    ''' <param name="width">AnOptional new width, in twips</param>
    ''' <param name="height">AnOptional new height, in twips</param>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, so an explicit Single.MinValue also keeps
        ' the current value.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' A single SetBounds call in pixels. The resize re-enters EnforceShape through
        ' OnResize.
        SetBounds(VB6UtilsPP.ToPixelX(Me, left, False), VB6UtilsPP.ToPixelY(Me, top, False, False), VB6UtilsPP.ToPixelX(Me, width, True), VB6UtilsPP.ToPixelY(Me, height, True, False))
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the VB6 value even while a wider border forces Solid, so width 1 restores the
    ''' dashes.
    ''' </summary>
    Private m_BorderStyle As VBRUN.BorderStyleConstants = VBRUN.BorderStyleConstants.vbBSSolid
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(GetType(VBRUN.BorderStyleConstants), "1")>
    <System.ComponentModel.Localizable(True)>
    Public Shadows Property BorderStyle() As VBRUN.BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As VBRUN.BorderStyleConstants)
            m_BorderStyle = Value
            SetBorderStyle()
        End Set
    End Property

    Private Sub SetBorderStyle()
        ' Only a one-pixel border takes a dash pattern; every other width draws solid.
        If MyBase.BorderWidth = 1 Then
            Select Case BorderStyle
                Case VBRUN.BorderStyleConstants.vbBSSolid
                    MyBase.BorderStyle = DashStyle.Solid
                Case VBRUN.BorderStyleConstants.vbBSDash
                    MyBase.BorderStyle = DashStyle.Dash
                Case VBRUN.BorderStyleConstants.vbBSDot
                    MyBase.BorderStyle = DashStyle.Dot
                Case VBRUN.BorderStyleConstants.vbBSDashDot
                    MyBase.BorderStyle = DashStyle.DashDot
                Case VBRUN.BorderStyleConstants.vbBSDashDotDot
                    MyBase.BorderStyle = DashStyle.DashDotDot
                Case Else
                    MyBase.BorderStyle = DashStyle.Solid
            End Select
        Else
            MyBase.BorderStyle = DashStyle.Solid
        End If
    End Sub

    ''' <summary>
    '''   Get or set the width of the control's border
    ''' </summary>
    ''' <remarks>
    '''   Unlike the original VB6 control, BorderWidth is expressed in pixels
    ''' </remarks>
    <System.ComponentModel.Category("Layout")>
    <System.ComponentModel.DefaultValue(1)>
    <System.ComponentModel.Localizable(True)>
    Public Shadows Property BorderWidth() As Integer
        Get
            Return MyBase.BorderWidth
        End Get
        Set(ByVal Value As Integer)
            ' The dash pattern depends on the width, so SetBorderStyle must run again after
            ' each change.
            MyBase.BorderWidth = Value
            SetBorderStyle()
        End Set
    End Property

    ''' <summary>
    '''   Get or set the stipple fill style used to paint, or none, or solid
    ''' </summary>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(GetType(VBRUN.FillStyleConstants), "1")>
    <System.ComponentModel.Localizable(True)>
    Public Shadows Property FillStyle() As VBRUN.FillStyleConstants
        Get
            ' Several base values fold into one VB6 constant, and unlisted values read as
            ' vbFSSolid.
            Select Case CInt(MyBase.FillStyle)
                Case -1
                    Return VBRUN.FillStyleConstants.vbFSSolid
                Case -2
                    Return VBRUN.FillStyleConstants.vbFSTransparent
                Case 0
                    Return VBRUN.FillStyleConstants.vbHorizontalLine
                Case 1
                    Return VBRUN.FillStyleConstants.vbVerticalLine
                Case 2, 19, 21
                    Return VBRUN.FillStyleConstants.vbUpwardDiagonal
                Case 3, 18, 30
                    Return VBRUN.FillStyleConstants.vbDownwardDiagonal
                Case 4
                    Return VBRUN.FillStyleConstants.vbCross
                Case 5
                    Return VBRUN.FillStyleConstants.vbDiagonalCross
                Case Else
                    Return VBRUN.FillStyleConstants.vbFSSolid
            End Select
        End Get
        Set(ByVal RHS As VBRUN.FillStyleConstants)
            ' A value not listed here leaves the base fill style unchanged and raises no
            ' error.
            Select Case RHS
                Case VBRUN.FillStyleConstants.vbFSSolid
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Solid
                Case VBRUN.FillStyleConstants.vbFSTransparent
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Transparent
                Case VBRUN.FillStyleConstants.vbHorizontalLine
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Horizontal
                Case VBRUN.FillStyleConstants.vbVerticalLine
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Vertical
                Case VBRUN.FillStyleConstants.vbUpwardDiagonal
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.ForwardDiagonal
                Case VBRUN.FillStyleConstants.vbDownwardDiagonal
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.BackwardDiagonal
                Case VBRUN.FillStyleConstants.vbCross
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Cross
                Case VBRUN.FillStyleConstants.vbDiagonalCross
                    MyBase.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.DiagonalCross
            End Select
        End Set
    End Property


    ''' <summary>
    '''   Unsupported property only present for code compatibility
    '''   with existing VB6 code
    ''' </summary>
    <System.Obsolete("DrawMode property is partially supported and only works with the Line method")>
    <VB6AnnotationAttribute(WarningID:=VB6WarningID.PartialImplementation)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property DrawMode As VBRUN.DrawModeConstants
        Get
            ' Always reports vbBlackness, whatever was assigned.
            Return VBRUN.DrawModeConstants.vbBlackness
        End Get
        Set(value As VBRUN.DrawModeConstants)
            ' Only vbBlackness passes silently. Nothing is stored for any mode.
            If value <> VBRUN.DrawModeConstants.vbBlackness Then
                VB6Errors.UnsupportedMember(Me, "DrawMode property is partially supported and only works with the Line method")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Tag is kept in this field. The StringConverter lets the designer edit it as text, while
    ''' code may assign any object.
    ''' </summary>
    Private m_Tag As Object = Nothing
    <System.ComponentModel.DefaultValue(CType(Nothing, String))>
    <System.ComponentModel.Category("Misc")>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.StringConverter))>
    Public Property Tag As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal varValue As Object)
            m_Tag = varValue
        End Set
    End Property

    ''' <summary>
    '''   Change the z-order of the control
    ''' </summary>
    Public Shadows Sub ZOrder(Optional ByVal position As Integer = VBRUN.ZOrderConstants.vbBringToFront)
        ' use common code
        VB6UtilsPP.ZOrder(Me, position)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        ' The base runs first, so EnforceShape reads the new Width and Height.
        MyBase.OnResize(e)
        EnforceShape()
    End Sub

    ''' <summary>
    '''   Enforce the Shape in VB6ShapeOvalPP
    ''' </summary>
    Private Sub EnforceShape()
        ' force ellipses to actually be proportional for circles; in VB6
        ' the shape is normalized to the smallest of height and width
        If Shape = VBRUN.ShapeConstants.vbShapeCircle Then
            ' In twips. Ovals have no corner radius, so only the circle proportions are
            ' enforced, and only for vbShapeCircle.
            Dim diff As Single = Width - Height

            If diff > 0 Then
                ' Centers the circle horizontally. Example: width 1500 and height 900 give
                ' diff 600, so Left moves right by 300 and width becomes 900.
                Move(Left + diff / 2, Top, Width - diff, Height)
            ElseIf diff < 0 Then
                ' diff is negative here. Example: width 900 and height 1500 give diff -600, so
                ' Top moves down by 300 and height becomes 900.
                Move(Left, Top - diff / 2, Width, Height + diff)
            End If
        End If
    End Sub

    ''' <summary>
    '''   Utility functions to raise VB-like mouse events
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
        ' Base handlers run first, then the VB6-style event raised by name.
        MyBase.OnMouseClick(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseClick", e)
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseDoubleClick", e)
    End Sub

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseDown", e)
    End Sub

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseMove", e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseUp", e)
    End Sub

    ''' <summary>
    '''   Conversion functions to support VB.Shape as variants
    '''   (support for indexed properties)
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ShapeOvalPP
        ' Widening, so a VB6Variant converts implicitly wherever a VB6ShapeOvalPP is expected.
        Return VB6Variant.ConvertToType(Of VB6ShapeOvalPP)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ShapeOvalPP) As VB6Variant
        ' Widening in the other direction, so the oval can be stored in a VB6Variant without a
        ' cast.
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class
