Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.PowerPacks
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VBRUN
Imports System.Windows.Forms
Imports DorteTia.VBMigrationEngine

''' <summary>
''' Maps the Line control of the VB6 PowerPack add-in
''' </summary>
<System.ComponentModel.ToolboxItem(True), _
 VB6ObjectAttribute("VB.Line", DefaultMember:="Visible", _
 DependsOnAssemblies:="Microsoft.VisualBasic.PowerPacks.Vs.dll", _
 Priority:=ControlPriority)> _
Public Class VB6LinePP
    Inherits LineShape
    Implements IVB6Control

    Public Sub New()
        ' Assigning through the property runs SetBorderStyle, so the base dash style matches
        ' m_BorderStyle from construction on.
        BorderStyle = BorderStyleConstants.BorderSolidLine
    End Sub

#Region "IVB6Control"

    ''' <summary>
    ''' In a VB6 form, this property accesses the .NET control
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As LineShape
        Get
            ' The control is itself the LineShape, so there is no separate .NET object behind
            ' it.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the value from the Name property of the control.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the value from the Index property of the control.
    ''' </summary>
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the value from the Container property of the control.
    ''' </summary>
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6UtilsPP.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ' The container is fixed. Every assignment is reported as unsupported and nothing
            ' is moved.
            VB6Errors.UnsupportedMember(Me, "Changing the container of a Line or Shape control isn't supported")
        End Set
    End Property

    ''' <summary>
    ''' Gets the value from the Parent property of the control.
    ''' </summary>
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Shadows Property X1_() As Integer
        Get
            ' Raw pixel coordinate, with no scale conversion.
            Return MyBase.X1
        End Get
        Set(ByVal value As Integer)
            MyBase.X1 = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Shadows Property X2_() As Integer
        Get
            Return MyBase.X2
        End Get
        Set(ByVal value As Integer)
            MyBase.X2 = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Shadows Property Y1_() As Integer
        Get
            Return MyBase.Y1
        End Get
        Set(ByVal value As Integer)
            MyBase.Y1 = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Shadows Property Y2_() As Integer
        Get
            Return MyBase.Y2
        End Get
        Set(ByVal value As Integer)
            MyBase.Y2 = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Category("Layout"), _
     System.ComponentModel.Localizable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property X1() As Single
        Get
            ' X1, X2, Y1 and Y2 work in the container's VB6 scale units and convert to and
            ' from the pixel values that LineShape stores. X1_ through Y2_ expose the raw
            ' pixels and are hidden from the property browser.
            Return VB6UtilsPP.FromPixelX(Me, MyBase.X1, False)
        End Get
        Set(ByVal value As Single)
            MyBase.X1 = VB6UtilsPP.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Category("Layout"), _
     System.ComponentModel.Localizable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property X2() As Single
        Get
            Return VB6UtilsPP.FromPixelX(Me, MyBase.X2, False)
        End Get
        Set(ByVal value As Single)
            MyBase.X2 = VB6UtilsPP.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Category("Layout"), _
     System.ComponentModel.Localizable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows Property Y1() As Single
        Get
            Return VB6UtilsPP.FromPixelY(Me, MyBase.Y1, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Y1 = VB6UtilsPP.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Category("Layout"), _
    System.ComponentModel.Localizable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Y2() As Single
        Get
            Return VB6UtilsPP.FromPixelY(Me, MyBase.Y2, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Y2 = VB6UtilsPP.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), _
    DefaultValue(GetType(BorderStyleConstants), "1"), _
    Localizable(True)> _
    Property BorderStyle() As BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As BorderStyleConstants)
            m_BorderStyle = value
            ' Keeps the base DashStyle in step. Without this call the new style would appear
            ' only after the next BorderWidth change.
            SetBorderStyle()
        End Set
    End Property
    ''' <summary>
    ''' m_BorderStyle keeps the VB6 style apart from the base DashStyle. A wide line forces the
    ''' base to Solid, and the requested style must survive so it can come back when the width
    ''' returns to 1.
    ''' </summary>
    Dim m_BorderStyle As BorderStyleConstants = BorderStyleConstants.BorderSolidLine

    ''' <summary>
    ''' Derives the base DashStyle from BorderStyle and BorderWidth. Dash patterns are drawn
    ''' only at width 1, and any wider line is solid. Example: BorderStyle = BorderDash with
    ''' BorderWidth = 3 draws solid; setting BorderWidth back to 1 draws dashed again without
    ''' touching BorderStyle.
    ''' </summary>
    Private Sub SetBorderStyle()
        If MyBase.BorderWidth = 1 Then
            Select Case BorderStyle
                Case BorderStyleConstants.BorderSolidLine
                    MyBase.BorderStyle = DashStyle.Solid
                Case BorderStyleConstants.BorderDash
                    MyBase.BorderStyle = DashStyle.Dash
                Case BorderStyleConstants.BorderDot
                    MyBase.BorderStyle = DashStyle.Dot
                Case BorderStyleConstants.BorderDashDot
                    MyBase.BorderStyle = DashStyle.DashDot
                Case BorderStyleConstants.BorderDashDotDot
                    MyBase.BorderStyle = DashStyle.DashDotDot
                ' Any other value, including one outside the enumeration, draws a solid line.
                Case Else
                    MyBase.BorderStyle = DashStyle.Solid
            End Select
        Else
            MyBase.BorderStyle = DashStyle.Solid
        End If
    End Sub

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Category("Layout"), _
       DefaultValue(1), _
       Localizable(True)> _
        Shadows Property BorderWidth() As Integer
        Get
            Return MyBase.BorderWidth
        End Get
        Set(ByVal value As Integer)
            MyBase.BorderWidth = value
            ' Must come after the width assignment, because SetBorderStyle reads
            ' MyBase.BorderWidth to choose between the stored style and Solid.
            SetBorderStyle()
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 property
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("DrawMode property is partially supported and only works with the Line method"), _
     VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Shadows Property DrawMode() As DrawModeConstants
        Get
            ' Always reads vbCopyPen and stores nothing. Setting any other value is reported
            ' as unsupported.
            Return DrawModeConstants.vbCopyPen
        End Get
        Set(ByVal value As DrawModeConstants)
            If value <> DrawModeConstants.vbCopyPen Then
                VB6Errors.UnsupportedMember(Me, "DrawMode property is partially supported and only works with the Line method")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the homonymous VB6 method
    ''' </summary>
    Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6UtilsPP.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' Forwards the MouseClick event to the Form that owns the control
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The base handler runs first, so LineShape's own MouseClick subscribers see the event
        ' before the owning form does. The string tells RaiseMouseEvent which event to raise.
        MyBase.OnMouseClick(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseClick", e)
    End Sub

    ''' <summary>
    ''' Forwards the MouseDoubleClick event to the Form that owns the control
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseDoubleClick", e)
    End Sub

    ''' <summary>
    ''' Forwards the MouseDown event to the Form that owns the control
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Same order as OnMouseClick: base subscribers first, then the form.
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseDown", e)
    End Sub

    ''' <summary>
    ''' Forwards the MouseMove event to the Form that owns the control
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseMove", e)
    End Sub

    ''' <summary>
    ''' Forwards the MouseUp event to the Form that owns the control
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6UtilsPP.RaiseMouseEvent(Me, "MouseUp", e)
    End Sub

    ''' <summary>
    ''' Future support for type safety
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6LinePP
        Return VB6Variant.ConvertToType(Of VB6LinePP)(var)
    End Operator

    ''' <summary>
    ''' Future support for type safety
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6LinePP) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6LinePP)(obj)
    End Operator
End Class
