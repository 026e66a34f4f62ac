Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports DorteTia.VB6Library.Events

''' <summary>
''' This maps to the classic "VB.Frame" class, with Caption as the default member and the listed
''' BackColor/ForeColor values as defaults.
''' </summary>
<ToolboxItem(True), VB6Object("VB.Frame", DefaultMember:="Caption", _
    DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012"), DefaultEvent("Click")> _
Public Class VB6Frame
    Inherits GroupBox
    Implements IVB6Control, IVB6ControlContainer, IClassicDragDrop

#Region "Public Methods"

    ' The standard constructor
    Public Sub New()
        MyBase.New()
    End Sub

    ' Name property
    Public Overloads Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ' Index property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' The index is computed on every read rather than stored, so it cannot be
            ' assigned.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ' Container property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ' NOTE: without the following cast it's not possible to choose between Array and Object overloads at runtime
            VB6Utils.ChangeContainer(Me, CObj(value))
        End Set
    End Property

    ' Parent property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ' NetObject property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property NetObject() As GroupBox
        Get
            ' This returns this same instance typed as the underlying GroupBox.
            Return Me
        End Get
    End Property

    ' AllocateGraphics method
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        ' NOTE: make sure to release the graphics
        If defaultGraphics IsNot Nothing Then
            m_BorrowedGraphics.Add(defaultGraphics)
            Return defaultGraphics
        End If
        Return Me.CreateGraphics()
    End Function
    Private m_BorrowedGraphics As New List(Of Graphics)

    ' ReleaseGraphics method
    Protected Sub ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        ' This must receive a Graphics obtained from AllocateGraphics, and it must be called
        ' exactly once for each allocation.
        If m_BorrowedGraphics.Remove(gr) Then Return
        gr.Dispose()
    End Sub

    ' Appearance property
    <Browsable(False), Obsolete("The Appearance property isn't supported. Assigning a zero value throws an exception."), _
    VB6Annotation(WarningID:=VB6WarningID.Appearance), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Appearance() As VB6AppearanceConstants
        Get
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' ThreeD is the only value accepted silently, and any other value goes to
            ' UnsupportedMember. The getter always reports ThreeD.
            If value <> VB6AppearanceConstants.ThreeD Then
                ' Not supported
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assigning a zero value throws an exception.")
            End If
        End Set
    End Property

    ' BorderStyle property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.Frame_BorderStyle), _
    Obsolete("Assigning the BorderStyle property might cause a runtime error.")> _
    Public Shadows Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return VB6BorderStyleConstants.FixedSingle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' FixedSingle is the only value accepted silently, and any other value goes to
            ' UnsupportedMember. The getter always reports FixedSingle.
            If value <> VB6BorderStyleConstants.FixedSingle Then
                ' Not supported
                VB6Errors.UnsupportedMember(Me, "Assigning the BorderStyle property might cause a runtime error.")
            End If
        End Set
    End Property

    ' Caption property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Caption() As String
        Get
            ' Caption and Text are the same value.
            Return Text
        End Get
        Set(ByVal value As String)
            ' Assigning a null string has no effect
            value = VB6Support.FixNullString0(value)
            ' The text is only assigned and repainted when it actually differs, so assigning
            ' the same caption causes no repaint.
            If Me.Text <> value Then
                Text = value
                ' Refresh repaints at once, which also redraws the lightweight controls
                ' through OnPaint.
                Refresh()
            End If
        End Set
    End Property

    ' Repaints the control
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The base frame (border and caption) is painted first, so the lightweight controls
        ' drawn afterwards appear on top of it.
        MyBase.OnPaint(e)
        ' Render the lightweight controls residing in this container
        Dim gr As Graphics = AllocateGraphics(e.Graphics)
        VB6Utils.RefreshLightweightControls(Me, gr)
        ' Release the graphics object
        ReleaseGraphics(gr)
    End Sub

    ' The collection of transparent controls belonging to this container
    ' Internally it caches the result but the cache is reset when new
    ' controls are added
    Protected Friend Property TransparentControls() As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            ' The cached list and the live Controls collection are both handed over. A Nothing
            ' field is what the ControlAdded/ControlRemoved handler leaves behind to force the
            ' list to be rebuilt.
            Return VB6Utils.GetTransparentControls(m_TransparentControls, Controls)
        End Get
        Set(ByVal value As List(Of IVB6TransparentControl))
            m_TransparentControls = value
        End Set
    End Property
    Private m_TransparentControls As List(Of IVB6TransparentControl)

    ' Reset the cache when new controls are added
    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            ' Only VB6Image and VB6Label children clear the cached list, and this handler runs
            ' on both add and remove. Adding or removing any other control type keeps the
            ' existing cache.
            m_TransparentControls = Nothing
        End If
    End Sub

    ' ClipControls property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.ClipControls), _
    Obsolete("The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")> _
    Public Shadows Property ClipControls() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Only True goes to UnsupportedMember, and assigning False has no effect. The
            ' getter always reports False.
            If value Then
                VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")
            End If
        End Set
    End Property

    ' Invalidates the control, so that the lightweight controls residing inside of us are repainted too
    Public Overloads Sub Invalidate() Implements IVB6ControlContainer.Invalidate
        ' This parameterless overload hides the base overloads for interface callers and
        ' invalidates the whole control.
        MyBase.Invalidate()
    End Sub

#Region "ScaleMode, ScaleX, ScaleY, To/Fromxxx methods"

    ' Current scale mode is always twips
    Private Property ScaleMode() As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            ' The setter ignores the value, so assignments from migrated code never change the
            ' unit used by ScaleX and ScaleY.
            Return VBRUN.ScaleModeConstants.vbTwips
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
            ' Do nothing
        End Set
    End Property
    Private m_ScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips

    ' Convert a horizontal value between different scale modes
    Private Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        ' When in design mode, the scale is always TWIPS
        If Me.DesignMode Then Return width
        ' Any negative scale means the current ScaleMode, which is always twips.
        If fromScale < 0 Then fromScale = ScaleMode
        If toScale < 0 Then toScale = ScaleMode
        ' Convert to TWIPS then to toScale
        Return width / VB6Utils.UnitToPixelRatio(fromScale, True) * VB6Utils.UnitToPixelRatio(toScale, True)
    End Function

    ' Convert a vertical value between different scale modes
    Private Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        ' When in design mode, the scale is always TWIPS
        If Me.DesignMode Then Return height
        If fromScale < 0 Then fromScale = ScaleMode
        If toScale < 0 Then toScale = ScaleMode
        ' Convert to TWIPS then to toScale
        Return height / VB6Utils.UnitToPixelRatio(fromScale, False) * VB6Utils.UnitToPixelRatio(toScale, False)
    End Function

    ' Convert a horizontal value in twips to pixels
    ' NOTE: Use only in save/restore property routines, never in event handler
    '       (Use VB6Utils.ToPixelX in other cases)
    Friend Overloads Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        ' CInt rounds to the nearest integer with ties to even, so 2.5 becomes 2 and 3.5
        ' becomes 4.
        Return CInt(ScaleX(x, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    ' Convert a vertical value in twips to pixels
    ' NOTE: Use only in save/restore property routines, never in event handler
    '       (Use VB6Utils.ToPixelY in other cases)
    Friend Overloads Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return CInt(ScaleY(y, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    ' Convert a horizontal value from pixels to twips
    ' NOTE: Use only in save/restore property routines, never in event handler
    '       (Use VB6Utils.FromPixelX in other cases)
    Friend Overloads Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return ScaleX(x, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

    ' Convert a vertical value from pixels to twips
    ' NOTE: use only in save/restore property routines, never in event handler
    '       (Use VB6Utils.FromPixelY in other cases)
    Friend Overloads Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return ScaleY(y, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

#End Region

    ' Left property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' The base pixel value is converted with False for a position; Width and Height
            ' pass True because they are sizes.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ' Top property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ' Width property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ' Height property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ' Move method
    Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, _
                       Optional ByVal height As Single = Single.MinValue)
        ' Vb6 allows to skip arguments at the end of the list
        If top = Single.MinValue Then top = Me.Top
        ' Single.MinValue marks an omitted argument. An explicit Single.MinValue is therefore
        ' treated as omitted too, and the current value is read back in twips and then
        ' converted to pixels again.
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' A single SetBounds call applies all four values at once, instead of moving and
        ' resizing in four separate steps.
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ' ZOrder method
    Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ' FontName property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return Font.Name
        End Get
        Set(ByVal Value As String)
            ' Check whether the value is actually changed
            If Value <> FontName Then Font = New Font(Value, Font.Size, Font.Style)
        End Set
    End Property

    ' FontSize property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Check whether the value is actually changed
            If Value <> FontSize Then Font = New Font(Font.Name, Value, Font.Style)
        End Set
    End Property

    ' FontBold property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    ' FontItalic property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    ' FontStrikethru property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    ' FontUnderline property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    ' MousePointer property
    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0"), Browsable(False)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            ' Emulation of the MousePointer property
            VB6Utils.SetMouseCursor(value, m_MouseIcon, Me.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

    ' MouseIcon property
    <DefaultValue(GetType(Icon), CStr(Nothing)), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), Browsable(False)> _
    Public Property MouseIcon() As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Icon)
            ' Emulation of the MousePointer property
            VB6Utils.SetMouseCursor(m_MousePointer, value, Me.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Icon

    ' hWnd property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ' RightToLeft property
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(False), Localizable(True), Category("Appearance")> _
    Public Overloads Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ' ToolTipText property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

#Region "Mouse Events"

    ' Click event
    Public Shadows Event Click As VB6EventHandler
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' This is raised from OnMouseClick after the base handlers, so only mouse clicks
        ' produce it. The event is named by a string that has to match the declaration above.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ' DblClick event
    Public Shadows Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' This is raised after the base MouseDoubleClick handlers have run, and the name
        ' string has to match the declaration above.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ' MouseDown event
    Public Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Button, shift state and coordinates are taken from e after the base MouseDown
        ' handling.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ' MouseUp event
    Public Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ' MouseMove event
    Public Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

#End Region

#Region "Help Handling"

    ' The help context Id for this control
    <DefaultValue(0), Localizable(True), Category("Help")> _
    Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ' The WhatsThisHelpID property
    <DefaultValue(0), Localizable(True), Category("Help")> _
    Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ' The ShowWhatsThis method
    Public Sub ShowWhatsThis()
        ' Reading Handle creates the window if it does not exist yet.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ' This displays the custom Whats'This help for this control
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base HelpRequested handling only runs when ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "OLE Drag & Drop"

    ' OLEStartDrag event
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ' OLECompleteDrag event
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ' OLEDragOver event
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ' OLEGiveFeedback event
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ' OLEDragDrop event
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ' OLESetData event
    Public Event OLESetData As VB6OLESetDataEventHandler

    ' OLEDrag method
    Sub OLEDrag()
        ' Nothing is passed as the initial data, so the data is left to the OLEStartDrag
        ' handling.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ' OLEDropMode property
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True), Category("Behavior")> _
    Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            ' We need to intercept setting the property
            m_OLEDropMode = value
            ' Copy to the base class property
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    ' Overrides corresponding events of base class Control to simulate VB6 events
    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no DragEventArgs, so a placeholder is built with no data, zero key
        ' state and position, and all effects allowed. OLEDragOver handlers must cope with
        ' Nothing data when the state is vbLeave.
        Dim ea As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(ea, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    ' Dispatches the OLEDragOver event
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ' Dispatches the OLEDragDrop event
    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region "Classic Drag & Drop"

    ' DragIcon property
    <DefaultValue(GetType(Icon), CStr(Nothing)), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
     Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As Bitmap = Nothing

    ' DragMode property
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' This setter never assigns m_DragMode itself. The field, the new value and the
            ' mouse-move handler that checks for automatic dragging are all handed to
            ' SetDragMode together.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    ' drag method
    Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        ' Calling this with no argument starts a drag.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ' DragDrop event
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ' DragOver event
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ' The following proc checks whether an automatic drag operation must start
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' The automatic-drag check receives Nothing as its extra argument.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' The leave notification is sent after the base MouseLeave handlers.
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    ' Implicit cast to a VB6Frame
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Frame
        ' The conversion from a variant is delegated to VB6Variant.ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6Frame)(var)
    End Operator

    ' Implicit cast from a VB6Frame
    Public Shared Widening Operator CType(ByVal obj As VB6Frame) As VB6Variant
        ' The conversion to a variant is delegated to VB6Variant.ConvertFromType.
        Return VB6Variant.ConvertFromType(Of VB6Frame)(obj)
    End Operator

#End Region

End Class
