' Adapts a WinForms GroupBox to the classic lightweight frame's properties, events and methods.
' Values the base control has no slot for (appearance, border style, mouse pointer and icon, drop
' and drag modes, drag icon) live in private fields, and their setters push the visible effect
' into the base control through FlatStyle, Cursor or AllowDrop. Each WinForms mouse and drag
' override calls its base method first and then hands off to VB6EventDispatcher or a VB6Utils
' helper, which raises the matching classic event. Position, size and font parts are shadowed so
' callers read and write converted units or single font attributes while the base Font and Bounds
' hold the real values.
Imports System.ComponentModel
Imports DorteTia.VB6Library.MSWLess
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.Events

''' <summary>
''' WLFrame replacement for WindowsForms.
''' </summary>
<VB6Object("MSWLess.WLFrame", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", DefaultMember:="Caption"),
 DefaultEvent("Click"),
 System.ComponentModel.ToolboxItem(False)>
Public Class VB6WLFrame
    Inherits GroupBox
    Implements IVB6Control, IClassicDragDrop

#Region "Abstract Control Implementation"

    '---******************************************************---
    '---         Abstract Control Implementation              ---
    '---******************************************************---

    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and from serialization, so nothing is persisted; VB6Utils computes
    ''' the value again on every read.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden),
    Browsable(False)>
    Public ReadOnly Property Index() As Int16 Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden),
    Browsable(False)>
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            ' Assigning a container goes through VB6Utils.ChangeContainer rather than setting the
            ' WinForms Parent directly.
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden),
    Browsable(False)>
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            ' Returns whatever VB6Utils.GetControlParent yields as an Object, not the WinForms
            ' Parent control.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden),
     Browsable(False)>
    Public ReadOnly Property NetObject() As GroupBox
        Get
            ' Returns the instance typed as GroupBox, which reaches the base members hidden here
            ' by shadowing (Left, Top, Width, Height, the mouse events and so on).
            Return Me
        End Get
    End Property

#End Region

#Region "WLFrame Implementation"

    '---******************************************************---
    '---             WLFrame Implementation                   ---
    '---******************************************************---

    Private m_Appearance As AppearanceConstants = AppearanceConstants.wl3D
    ''' <summary>
    ''' FlatStyle is recomputed only when a setter changes one of these two fields, so it keeps the
    ''' GroupBox's own value until then.
    ''' </summary>
    Private m_BorderStyle As MSWLess.BorderStyleConstants = MSWLess.BorderStyleConstants.wlFixedSingle


    ''' <summary>
    ''' Collapses both settings into one FlatStyle: wl3D with wlNone gives Standard, while wl3D with
    ''' wlFixedSingle, or wlFlat with either border, gives Flat.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = MSWLess.BorderStyleConstants.wlFixedSingle OrElse Appearance = AppearanceConstants.wlFlat Then
            FlatStyle = Windows.Forms.FlatStyle.Flat
        Else
            FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub

    '--- Implements new Appearance property.
    <Category("Appearance"),
     Localizable(True),
     DefaultValue(GetType(AppearanceConstants), "1")>
    Public Property Appearance() As AppearanceConstants
        Get
            Appearance = m_Appearance
        End Get
        Set(ByVal Value As AppearanceConstants)
            ' Only wl3D and wlFlat are accepted; any other value is reported through
            ' VB6Errors.InvalidPropertyValue before the field is compared.
            If Value <> AppearanceConstants.wl3D AndAlso Value <> AppearanceConstants.wlFlat Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' Setting the current value again skips SetBorderStyle, so FlatStyle is not reassigned
            ' needlessly.
            If m_Appearance <> Value Then
                m_Appearance = Value
                SetBorderStyle()
            End If
        End Set
    End Property


    '--- Implements new BorderStyle property
    <Category("Appearance"),
     DefaultValue(GetType(MSWLess.BorderStyleConstants), "1"),
     Localizable(True)>
    Public Property BorderStyle() As MSWLess.BorderStyleConstants
        Get
            BorderStyle = m_BorderStyle
        End Get
        Set(ByVal Value As MSWLess.BorderStyleConstants)
            ' Only wlFixedSingle and wlNone are accepted; other values go to
            ' VB6Errors.InvalidPropertyValue.
            If (Value <> MSWLess.BorderStyleConstants.wlFixedSingle) AndAlso (Value <> MSWLess.BorderStyleConstants.wlNone) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            If m_BorderStyle <> Value Then
                m_BorderStyle = Value
                SetBorderStyle()
            End If
        End Set
    End Property

#Region "Mouse Events"

    '--- Implements WLFrame Click event
    Public Shadows Event Click As VB6EventHandler

    ''' <summary>
    ''' The base call runs first so WinForms MouseClick handlers still fire; the classic Click is
    ''' then raised by its name, which matches the shadowing event declared above. Because this
    ''' hangs on OnMouseClick, only mouse clicks raise it.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    '--- Implements WLFrame DblClick event
    Public Shadows Event DblClick As VB6EventHandler

    ''' <summary>
    ''' Same pattern as Click: base handlers first, then the classic DblClick by name.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    '--- Implements WLFrame MouseDown event
    Public Shadows Event MouseDown As VB6MouseEventHandler
    ''' <summary>
    ''' MouseDown, MouseUp and MouseMove all pass the WinForms arguments and the event name to
    ''' VB6Utils.DispatchMouseEvent, so any change in argument handling belongs there.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    '--- Implements WLFrame MouseUp event
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    '--- Implements WLFrame MouseMove event
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

#End Region

#Region "MousePointer"

    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault

    '--- Implement new WLFrame MousePointer property.
    <DefaultValue(GetType(MSWLess.MousePointerConstants), "0"),
    Browsable(False)>
    Public Property MousePointer() As MSWLess.MousePointerConstants
        Get
            MousePointer = m_MousePointer
        End Get
        Set(ByVal Value As MSWLess.MousePointerConstants)
            ' The cursor depends on both the pointer and the icon, so each setter passes its new
            ' value together with the other property's stored value. The field is updated after
            ' the cursor is set.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Private m_MouseIcon As Icon = Nothing

    '--- Implement new WLFrame MouseIcon property.
    <Browsable(False),
     DefaultValue(GetType(Icon), Nothing),
     VB6BinaryProperty(VB6BinaryFormat.ByteArray1)>
    Public Property MouseIcon() As Icon
        Get
            MouseIcon = m_MouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' Mirrors the MousePointer setter: the stored pointer is combined with the new icon.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

#End Region

#End Region 'WLFrame Implementation

#Region "Classic DragDrop Implementation"

    '---******************************************************---
    '---                 Classic DragDrop Implementation      ---
    '---******************************************************---

#Region "OLE Drag Drop"

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Starts an OLE drag with this control as the source and no extra argument.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <Localizable(True),
    DefaultValue(GetType(VBRUN.OLEDropConstants), "0"),
    Category("Behavior")>
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            ' AllowDrop is true for every mode except vbOLEDropNone. WinForms delivers DragEnter,
            ' DragOver and DragDrop only when it is true, so this gates the overrides below.
            m_OLEDropMode = value
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property

    ''' <summary>
    ''' Enter and over share ProcessDragOver and differ only in the state constant passed on.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no drag data, so an empty DragEventArgs (no data, zero key state and
        ' coordinates, all effects allowed) is built to reuse the same dispatch path with vbLeave.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    ''' <summary>
    ''' Every drag-over state reaches VB6Utils.DispatchOLEDragOverEvent from here.
    ''' </summary>
    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region "DragDrop"

    ''' <summary>
    ''' Only stored and returned here; the class does not read it elsewhere.
    ''' </summary>
    Private m_DragIcon As Bitmap = Nothing

    <DefaultValue(GetType(Icon), Nothing),
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0),
     Category("DragDrop")>
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    Private m_DragMode As DragModeConstants = DragModeConstants.vbManual

    <Category("DragDrop"),
     DefaultValue(GetType(DragModeConstants), "0")>
    Public Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As DragModeConstants)
            ' The setter does not assign m_DragMode itself; it hands the new value, the current
            ' field and the Control_MouseMoveDD handler to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' With no argument, this begins a drag.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Handler given to SetDragMode; it forwards mouse moves to VB6Utils.CheckAutomaticDrag with no
    ''' extra argument.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub


#End Region

#End Region 'Classic DragDrop Implementation

#Region "Units"

    '--- Pixel to Twip conversion ------------------------------

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left() As Single
        Get
            ' The boolean passed to the X and Y helpers is False for position (Left, Top) and True
            ' for size (Width, Height); the Y helpers take a second flag that is False in every
            ' call here.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property


    ''' <summary>
    ''' Single.MinValue marks an omitted argument, so Move(120) keeps the current top, width and
    ''' height. Those are read through the converted properties and converted back, so all four
    ''' reach SetBounds in pixels in one call. An explicit Single.MinValue is also treated as
    ''' omitted.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)

        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
             VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

#End Region

#Region "Font"

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontName() As String
        Get
            Return Font.Name
        End Get
        Set(ByVal Value As String)
            ' A Font cannot be changed in place, so a new one is built with the new name and the
            ' current size and style. Equal names skip replacing Font.
            If Value <> Me.FontName Then
                Font = New Font(Value, Font.Size, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Setting 12 builds New Font(current name, 12, current style), in the constructor's
            ' default point unit. An unchanged size does nothing.
            If Value <> FontSize Then
                Font = New Font(Font.Name, Value, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' Bold, Italic, Strikethru and Underline all go through VB6Utils.SetVB6FontStyle with
            ' their own flag, while the getters read the current Font directly.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontStrikethru() As Boolean
        Get
            ' The classic Strikethru name maps to the WinForms Strikeout flag.
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

#End Region 'Font

#Region "Misc"

    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Caption() As String
        Get
            ' Caption is the class's declared default member and is stored in the WinForms Text;
            ' the setter first passes the value through VB6Support.FixNullString0.
            Caption = Text
        End Get
        Set(ByVal Value As String)
            Text = VB6Support.FixNullString0(Value)
        End Set
    End Property

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Ordering is delegated to VB6Utils.ZOrder; position defaults to 0.
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region 'Misc

#Region "Control Arrays"

    ''' <summary>
    ''' Widening lets a VB6Variant be assigned to a VB6WLFrame without an explicit cast;
    ''' VB6Variant.ConvertToType does the conversion.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WLFrame
        Return VB6Variant.ConvertToType(Of VB6WLFrame)(var)
    End Operator

    ''' <summary>
    ''' The reverse implicit conversion wraps the frame through VB6Variant.ConvertFromType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6WLFrame) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6WLFrame)(obj)
    End Operator

#End Region 'Control Arrays

End Class
