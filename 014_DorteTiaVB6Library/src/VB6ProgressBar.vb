' Wraps the WinForms ProgressBar in the member surface of the VB6 MSComctlLib ProgressBar, so that
' migrated code can keep using the old property, method and event names. Most members map onto a
' base member: Min, Max and Value convert Single to Integer, Scrolling maps to Style, and Align
' maps to Dock. Properties with no .NET equivalent return one fixed value and pass any other
' assignment to VB6Errors.UnsupportedMember. Position and size, cursors, tooltips, help and both
' drag-and-drop models are delegated to VB6Utils, which receives the control itself. The base
' mouse and drag overrides call the base method first and then forward to VB6-style dispatch
' helpers.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.MSComctlLib
Imports DorteTia.VB6Library.Events

''' <summary>
''' DefaultEvent makes MouseDown the event the designer opens. VB6Object ties the class to the
''' MSComctlLib ProgressBar identity with Value as the default member and excludes Negotiate from
''' the matched members.
''' </summary>
<ToolboxItem(True), DefaultEvent("MouseDown")>
<VB6Object("MSComctlLib.ProgressBar", DefaultMember:="Value", AlternateName:="MSComctlLib.ProgCtrl.2", IgnoreMembers:="Negotiate")>
Public Class VB6ProgressBar
    Inherits ProgressBar
    Implements IVB6Control
    Implements IClassicDragDrop

    '/* default property */
    'Value

    '-> replacement for the Name property
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set
            MyBase.Name = Value
        End Set
    End Property

    '-> replacement for the Index property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' The index comes from VB6Utils.GetControlIndex and is not stored, so a control-array
            ' position is recomputed on every read.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    '-> Container property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    '-> Parent control
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    '-> access the .NET base control object
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property [NetObject] As ProgressBar
        Get
            ' Returns the same instance typed as ProgressBar. Through that reference the base
            ' members hidden here by Shadows, such as the Integer Value and the pixel Left, are
            ' reachable again.
            Return Me
        End Get
    End Property

    '-> unsupported property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Negotiate)>
    <Obsolete("The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception.")>
    Public Property Negotiate As Boolean
        Get
            ' Negotiate is never stored, so every read gives False whatever was assigned before.
            Return False
        End Get
        Set
            ' Only True is reported; assigning False is accepted silently, so migrated code that
            ' sets the default value keeps running.
            If Value Then VB6Errors.UnsupportedMember(Me, "The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception.")
        End Set
    End Property

    '-> Min property (mapped to Minimum)
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Min As Single
        Get
            ' The base Integer Minimum is widened to Single, so reads never carry a fractional
            ' part even after a fractional assignment.
            Return Minimum
        End Get
        Set
            ' CInt rounds half to even: 2.5 becomes 2 and 3.5 becomes 4. The base Minimum setter
            ' rejects negative values and raises Maximum when the new Minimum exceeds it.
            Minimum = CInt(Value)
        End Set
    End Property

    '-> Max property (mapped to Maximum)
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Max As Single
        Get
            Return Maximum
        End Get
        Set
            ' Rounded like Min; the base Maximum setter rejects negative values and lowers Minimum
            ' when the new Maximum is below it.
            Maximum = CInt(Value)
        End Set
    End Property

    '-> Orientation property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Orientation)>
    <Obsolete("The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception.")>
    Public Property Orientation As Integer
        Get
            ' Orientation is not stored; reads always give 0.
            Return 0
        End Get
        Set
            ' Zero is accepted silently and any other value is reported as unsupported.
            If Value <> 0 Then VB6Errors.UnsupportedMember(Me, "The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception.")
        End Set
    End Property

    '-> Scrolling property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Scrolling As MSComctlLib.ScrollingConstants
        Get
            ' Only Blocks maps to standard scrolling; Continuous and Marquee both read back as
            ' smooth.
            Return If(Style = ProgressBarStyle.Blocks, MSComctlLib.ScrollingConstants.ccScrollingStandard, MSComctlLib.ScrollingConstants.ccScrollingSmooth)
        End Get
        Set
            Select Case Value
                Case MSComctlLib.ScrollingConstants.ccScrollingStandard
                    Style = ProgressBarStyle.Blocks
                Case MSComctlLib.ScrollingConstants.ccScrollingSmooth
                    Style = ProgressBarStyle.Continuous
                Case Else
                    ' Any other constant leaves Style unchanged and is passed to
                    ' VB6Errors.InvalidPropertyValue with no argument.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    '-> replacement for the Value property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Value As Single
        Get
            ' The base Integer Value is widened, so a Value of 50 reads back as 50.0.
            Return MyBase.Value
        End Get
        Set
            ' CInt rounds half to even before the base range check: 49.5 stores 50 and 50.5 also
            ' stores 50. The result must lie within Minimum..Maximum, or the base setter throws
            ' ArgumentOutOfRangeException.
            MyBase.Value = CInt(Value)
        End Set
    End Property

    '-> Align property
    Public Shadows Property Align As VBRUN.AlignConstants
        Get
            Select Case MyBase.Dock
                Case DockStyle.Top : Return VBRUN.AlignConstants.vbAlignTop
                Case DockStyle.Bottom : Return VBRUN.AlignConstants.vbAlignBottom
                Case DockStyle.Left : Return VBRUN.AlignConstants.vbAlignLeft
                Case DockStyle.Right : Return VBRUN.AlignConstants.vbAlignRight
                ' DockStyle.Fill and None both fall through here and read back as vbAlignNone.
                Case Else : Return VBRUN.AlignConstants.vbAlignNone
            End Select
        End Get
        Set
            Select Case Value
                Case VBRUN.AlignConstants.vbAlignNone : MyBase.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignTop : MyBase.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom : MyBase.Dock = DockStyle.Bottom
                Case VBRUN.AlignConstants.vbAlignLeft : MyBase.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight : MyBase.Dock = DockStyle.Right
                ' Unknown constants leave Dock unchanged and are passed to
                ' VB6Errors.InvalidPropertyValue.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    '-> Appearance property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    <Obsolete("The Appearance property isn't supported. Assigning a zero value throws an exception.")>
    Public Property Appearance As MSComctlLib.AppearanceConstants
        Get
            ' Reads always report the 3D appearance.
            Return MSComctlLib.AppearanceConstants.cc3D
        End Get
        Set
            ' Only cc3D is accepted silently; every other constant goes to UnsupportedMember.
            If Value <> MSComctlLib.AppearanceConstants.cc3D Then VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assigning a zero value throws an exception.")
        End Set
    End Property

    '-> BorderStyle property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)>
    <Obsolete("The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")>
    Public Property BorderStyle As Integer
        Get
            ' Reads always give 1.
            Return 1
        End Get
        Set
            ' Any value other than 1 goes to UnsupportedMember; 1 is accepted and nothing is
            ' stored.
            If Value <> 1 Then VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")
        End Set
    End Property

    '-> Left property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' Converts base pixels to the VB6 coordinate value. Left and Width call the same
            ' helper and differ only in the third argument, False here and True in Width.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    '-> Top property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            ' Top passes False for both flags, while Height passes True then False, so the two
            ' differ only in the first flag.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    '-> Width property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            ' Uses the same pixel helpers as Left but with True as the third argument.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    '-> Height property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            ' Uses the same pixel helpers as Top but with True as the first flag.
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    '-> public method
    Public Sub Move( _
      ByVal left As Single, _
      Optional ByVal top As Single = Single.MinValue, _
      Optional ByVal width As Single = Single.MinValue, _
      Optional ByVal height As Single = Single.MinValue)

        'we need to assign the current values to the missing parameters
        If top = Single.MinValue Then top = Me.Top
        ' Single.MinValue marks an omitted argument. Omitted values are read back through the
        ' shadowed properties in VB6 units, so all four values go through the same conversion that
        ' SetBounds receives in one call. A caller that really passes Single.MinValue gets the
        ' current value instead.
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        'perform the actual move
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    '-> ZOrder method
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' The default position of 0 is passed through unchanged and interpreted by
        ' VB6Utils.ZOrder.
        VB6Utils.ZOrder(Me, position)
    End Sub

    '-> expose the hWnd property as Integer
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' The handle is obtained through VB6Utils.GetControlHandle and returned as a 32-bit
            ' Integer.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    '-> MousePointer property
    Private m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault
    ''' <summary>
    ''' The pointer and MouseIcon together decide the cursor, so each setter passes both to the same
    ''' helper.
    ''' </summary>
    <Browsable(False)> <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")>
    Public Property MousePointer As MSComctlLib.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set
            ' The helper receives the new pointer and the stored icon before the field is updated.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            Me.m_MousePointer = Value
        End Set
    End Property

    '-> MouseIcon property
    Private m_MouseIcon As Drawing.Icon
    ''' <summary>
    ''' MouseIcon has no setting until it is assigned; the binary format attribute governs how the
    ''' icon is read from VB6 form data.
    ''' </summary>
    <Browsable(False)> <DefaultValue(GetType(Drawing.Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property MouseIcon As Drawing.Icon
        Get
            Return m_MouseIcon
        End Get
        Set
            ' Mirrors the MousePointer setter: the stored pointer is paired with the new icon, so
            ' assigning either one in any order reapplies the cursor from both.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            Me.m_MouseIcon = Value
        End Set
    End Property

    '-> emulate the VB6 Click event
    Public Shadows Event Click As VB6EventHandler
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The base handler runs first, so .NET MouseClick subscribers see the click before the VB6
        ' Click event. The string passed names the event declared just above.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    '-> emulate the VB6 DblClick event
    Public Shadows Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' Raised only after the base double-click handling, like Click.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    '-> emulate the VB6 MouseDown event
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' MouseDown, MouseUp and MouseMove go through DispatchMouseEvent with the event arguments,
        ' unlike Click and DblClick, which go through VB6EventDispatcher without them.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    '-> emulate the VB6 MouseUp event
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    '-> emulate the VB6 MouseMove event
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    '-> merge ToolTipText with the underlying ToolTip control, if found
    <Browsable(False) _
      , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText() As String
        Get
            ' The text is held by VB6Utils rather than a field here, so reads reflect whatever the
            ' helper finds for this control.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    '-> an Object property that returns Me
    <Browsable(False) _
      , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public ReadOnly Property [Object] As Object
        Get
            ' Returns the control itself, so code written for the VB6 Object property gets this
            ' instance.
            Return Me
        End Get
    End Property

    '-> support for the HelpContextID property
    <Localizable(True), DefaultValue(0), Category("Help")>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set
            m_HelpContextID = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero matches the DefaultValue attribute, so an unset ID is not serialized.
    ''' </summary>
    Private m_HelpContextID As Integer

    '-> support for the ShowWhatsThis method for controls
    Public Sub ShowWhatsThis()
        ' Both IDs and the App6 help file are passed together with the window handle; VB6Utils
        ' decides which ID to use.
        VB6Utils.ShowWhatsThisHelp(
            Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    '-> support for the WhatsThisHelpID property
    <Localizable(True), DefaultValue(0), Category("Help")>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set
            m_WhatsThisHelpID = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0, matching the DefaultValue attribute.
    ''' </summary>
    Private m_WhatsThisHelpID As Integer

    '-> support for the WhatsThisHelp button in the title bar of a window:
    '   this method is invoked when the user asks for help on the control
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        'exit if help was shown
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            ' When ShowHelp reports success, the base method is skipped, so HelpRequested
            ' subscribers are not notified.
            Return
        Else
            'invoke base method
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    '= backward compatibility members used by VB6 events of OLE drag-and-drop

    '-> replacement for the OLEStartDrag event
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

    '-> replacement for the OLECompleteDrag event
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    '-> replacement for the OLEDragOver event
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

    '-> replacement for the OLEGiveFeedback event
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    '-> replacement for the OLEDragDrop event
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

    '-> replacement for the OLESetData event
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    '-> replacement for public method OLEDrag
    Public Sub OLEDrag()
        ' Starts an OLE drag with Nothing as the second argument, leaving the data to VB6Utils.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    '= OLE drag-and-drop members begin here

    '-> OLEDropMode property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    ''' <summary>
    ''' The default vbOLEDropNone keeps AllowDrop off until a drop mode is chosen.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True), Category("Behavior")>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set
            ' The mode is stored first, and AllowDrop is recomputed on every assignment: any mode
            ' except vbOLEDropNone enables drops.
            m_OLEDropMode = Value
            'map this to .NET AllowDrop property
            AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    '-> handle user-defined OLEDragOver event
    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Enter and Over share ProcessDragOver and differ only in the state constant passed.
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub
    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub
    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        'pass a "default" DragEventArgs object.
        Dim de As New DragEventArgs(Nothing, 0, 0, 0, _
          DragDropEffects.All, DragDropEffects.All)
        ' DragLeave supplies no drag data, so a placeholder is built with no data, key state 0,
        ' position 0,0 and All as both allowed and current effect.
        ProcessDragOver(de, VBRUN.DragOverConstants.vbLeave)
    End Sub

    '-> handle user-defined OLEDragDrop event
    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ' Runs after the base OnDragDrop, so .NET DragDrop subscribers are notified before the VB6
        ' OLEDragDrop dispatch.
        ProcessDragDrop(e)
    End Sub

    '-> make DragOver event visible to the parent
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, state As VBRUN.DragOverConstants)
        ' Every drag-over state passes through this one point into
        ' VB6Utils.DispatchOLEDragOverEvent.
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    '-> make DragDrop event visible to the parent
    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        ' Dispatches the drop with the original event arguments, including their data and effects.
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    '= classic drag-and-drop members begin here

    '------- VB6 properties

    'DragIcon
    <DefaultValue(GetType(Drawing.Icon), Nothing)>
    <Category("DragDrop")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set
            ' Stored as given; there is no validation or conversion.
            m_DragIcon = Value
        End Set
    End Property
    Private m_DragIcon As Drawing.Bitmap = Nothing

    'DragMode
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    <Category("DragDrop")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set
            ' The setter does not assign m_DragMode itself; the helper receives the new value, the
            ' current field and a handler for Control_MouseMoveDD.
            VB6Utils.SetDragMode(Me, Value, m_DragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
        End Set
    End Property
    ''' <summary>
    ''' Starts as vbManual, so no automatic drag happens until DragMode is changed.
    ''' </summary>
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    'Drag method
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        ' With no argument the call begins a drag, as the default action is vbBeginDrag.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    '--- DragDrop event
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    '--- DragOver event
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    '-> this procedure checks whether a drag automation is required
    Private Sub Control_MouseMoveDD(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The mouse arguments are passed to CheckAutomaticDrag with Nothing as the third argument.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    '-> support for VB6Variant
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ProgressBar
        ' Widening makes the conversion implicit in VB even under Option Strict; the actual type
        ' check happens in VB6Variant.ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6ProgressBar)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6ProgressBar) As VB6Variant
        ' Wraps the control in a VB6Variant, so the control can be assigned wherever a variant is
        ' expected.
        Return VB6Variant.ConvertFromType(Of VB6ProgressBar)(obj)
    End Operator

End Class
