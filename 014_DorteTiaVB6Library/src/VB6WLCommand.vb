' Wraps a WinForms Button so it exposes a VB6-style windowless command button object model. The
' setters for Style, BackColor, Picture, DownPicture, DisabledPicture, TextAlign, UseTextAlignment
' and UseMaskColor store into private fields and then call SetControlImage. SetControlImage
' recomputes the base button's BackColor, Image and TextAlign from those fields plus Enabled and
' Value. Mouse down and up toggle the Value field, so the down picture shows only while the button
' is held, and Enabled or parent changes rerun the same refresh. Positions, fonts, drag and drop,
' help and tooltips go through VB6Utils, and the overridden mouse, key, focus and drag handlers
' call the base first and then raise the VB6-style event by name.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events

''' <summary>
''' ToolboxItem(False) keeps the control out of the designer toolbox. The VB6Object attribute
''' records the default BackColor and ForeColor, makes Value the default member and lists ForeColor
''' as a member to ignore.
''' </summary>
<ToolboxItem(False), DefaultEvent("Click"),
 VB6Object("MSWLess.WLCommand", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", DefaultMember:="Value", IgnoreMembers:="ForeColor")>
Public Class VB6WLCommand
    Inherits Button
    Implements IVB6Control
    Implements IClassicDragDrop

#Region "Private Variables"
    ''' <summary>
    ''' Shared default for MaskColor and also the "no mask" marker: SetMaskColor skips masking and
    ''' ShouldSerializeMaskColor skips writing while MaskColor equals this color.
    ''' </summary>
    Private Shared Transparent_Color As Color = Color.FromArgb(&HC0C0C0)
    ''' <summary>
    ''' Holds the requested back color; it reaches the base button only when Style is graphical (see
    ''' SetControlImage).
    ''' </summary>
    Private m_BackColor As Color = SystemColors.ButtonFace
    Private m_Picture As Image = Nothing
    Private m_Style As MSWLess.StyleConstants = MSWLess.StyleConstants.wlStandard
    Private m_DownPicture As Image
    Private m_DisabledPicture As Image
    ''' <summary>
    ''' True only while a mouse button is held on the control or while the Value setter is raising
    ''' Click; it picks DownPicture in SetControlImage.
    ''' </summary>
    Private m_Value As Boolean
    ''' <summary>
    ''' Used only when UseTextAlignment is True; otherwise SetControlImage chooses the alignment
    ''' itself.
    ''' </summary>
    Private m_TextAlign As ContentAlignment = ContentAlignment.MiddleLeft
    Private m_UseTextAlignment As Boolean
    Private m_MaskColor As Color = Transparent_Color
    Private m_UseMaskColor As Boolean
    ''' <summary>
    ''' Owned copy of the currently displayed masked bitmap, kept so the previous copy can be
    ''' disposed when a new one replaces it.
    ''' </summary>
    Private m_MaskedImage As Image
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    Private m_DragIcon As Bitmap = Nothing
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
    ''' <summary>
    ''' These shadow the base drag events with VB6 signatures and satisfy IClassicDragDrop.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    ''' <summary>
    ''' Raised by name from OnClick and from the Value setter; the NameOf strings must stay in step
    ''' with these declarations.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault
    Private m_MouseIcon As Icon
    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer

#End Region

    ''' <summary>
    ''' Runs from the base MouseDown event, which OnMouseDown raises before dispatching the VB6
    ''' MouseDown, so VB6 handlers already see Value True and the down picture.
    ''' </summary>
    Private Sub Button_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        m_Value = True
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Clears the pressed state and switches back from DownPicture to Picture once the mouse button
    ''' is released.
    ''' </summary>
    Private Sub Button_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        m_Value = False
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Single refresh point for everything derived from Style, BackColor, the three pictures,
    ''' Enabled, Value, MaskColor and the alignment settings; any setter that changes one of these
    ''' calls it.
    ''' </summary>
    Private Sub SetControlImage()

        ' BackColor
        If Style = MSWLess.StyleConstants.wlStandard Then
            ' Standard style ignores the stored BackColor. For example, BackColor set to red with
            ' Style wlStandard still shows ButtonFace, and switching Style to wlGraphical then
            ' shows red.
            MyBase.BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
        Else
            MyBase.BackColor = BackColor
        End If

        ' Image
        Dim img As Image = Nothing
        ' Priority is DisabledPicture (only when disabled), then DownPicture (only while Value is
        ' True), then Picture. For example, a disabled graphical button with no DisabledPicture,
        ' Value True and a DownPicture shows the DownPicture. Standard style leaves img as
        ' Nothing, so no picture is shown.
        If Style <> MSWLess.StyleConstants.wlStandard Then
            If Not Enabled AndAlso DisabledPicture IsNot Nothing Then img = DisabledPicture : GoTo SetPicture
            If Value AndAlso DownPicture IsNot Nothing Then img = DownPicture : GoTo SetPicture
            img = Picture
        End If
SetPicture:
        ' The unmasked picture is assigned first so SetMaskColor below always masks a fresh copy
        ' of the source picture.
        MyBase.Image = img

        ' MaskColor
        SetMaskColor()

        ' TextAlign
        If UseTextAlignment Then
            MyBase.TextAlign = TextAlign
        Else
            ' Automatic alignment centers the caption when there is no picture and puts it at the
            ' bottom center when a graphical button shows one, so the text sits under the image.
            If Style = MSWLess.StyleConstants.wlStandard OrElse MyBase.Image Is Nothing Then
                MyBase.TextAlign = ContentAlignment.MiddleCenter
            Else
                MyBase.TextAlign = ContentAlignment.BottomCenter
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reruns the refresh so DisabledPicture appears or disappears as soon as Enabled changes.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Reapplies the derived colors, image and alignment once the control is placed in or moved to
    ''' a parent.
    ''' </summary>
    Protected Overrides Sub OnParentChanged(e As EventArgs)
        MyBase.OnParentChanged(e)
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Works on whatever image the base button currently shows. It does nothing unless UseMaskColor
    ''' is True, MaskColor differs from Transparent_Color and an image is present.
    ''' </summary>
    Private Sub SetMaskColor()
        If UseMaskColor Then
            If Not MaskColor.Equals(Transparent_Color) Then
                If MyBase.Image IsNot Nothing Then
                    ' Masks a copy so the user-supplied picture object is not altered.
                    Dim tmp As New Bitmap(MyBase.Image)
                    tmp.MakeTransparent(MaskColor)
                    MyBase.Image = tmp
                    ' The old masked bitmap is disposed only after the base button has been given
                    ' the new one, so the control never shows a disposed image.
                    Dim oldMasked As Image = m_MaskedImage
                    m_MaskedImage = tmp
                    If oldMasked IsNot Nothing Then oldMasked.Dispose()
                End If
            End If
        End If
    End Sub

#Region "Properties"

    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' The index comes from VB6Utils.GetControlIndex rather than a stored field.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property NetObject As Button
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Appearance As MSWLess.AppearanceConstants
        Get
            ' Any FlatStyle other than Flat, including Popup and System, reads back as wl3D.
            If Me.FlatStyle <> System.Windows.Forms.FlatStyle.Flat Then
                Return MSWLess.AppearanceConstants.wl3D
            End If
            Return MSWLess.AppearanceConstants.wlFlat
        End Get
        Set(value As MSWLess.AppearanceConstants)
            ' Only wl3D and wlFlat are accepted; wl3D maps to FlatStyle.Standard and wlFlat to
            ' FlatStyle.Flat.
            If value <> MSWLess.AppearanceConstants.wl3D AndAlso value <> MSWLess.AppearanceConstants.wlFlat Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If value = MSWLess.AppearanceConstants.wl3D Then
                Me.FlatStyle = System.Windows.Forms.FlatStyle.Standard
            Else
                Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Cancel As Boolean
        Get
            ' False whenever the parent is not a VB6Form.
            Dim frm As VB6Form = TryCast(Parent, VB6Form)
            Return frm IsNot Nothing AndAlso frm.CancelButton Is Me
        End Get
        Set(value As Boolean)
            Dim frm As VB6Form = TryCast(Parent, VB6Form)
            If frm IsNot Nothing Then
                If value Then
                    frm.CancelButton = Me
                ElseIf frm.CancelButton Is Me Then
                    frm.CancelButton = Nothing
                End If
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property [Default] As Boolean
        Get
            Dim frm As VB6Form = TryCast(Parent, VB6Form)
            ' Maps to the form's AcceptButton in the same way Cancel maps to CancelButton.
            Return frm IsNot Nothing AndAlso frm.AcceptButton Is Me
        End Get
        Set(value As Boolean)
            Dim frm As VB6Form = TryCast(Parent, VB6Form)
            If frm IsNot Nothing Then
                If value Then
                    frm.AcceptButton = Me
                ElseIf frm.AcceptButton Is Me Then
                    frm.AcceptButton = Nothing
                End If
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False),
     VB6Annotation(WarningID:=VB6WarningID.[Object]),
     Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.DataBindings),
     Obsolete("The DataBindings property isn't supported and always returns Nothing."),
     Browsable(False)>
    Public Shadows ReadOnly Property DataBindings As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    Public Shadows Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            ' Stores the color and reruns the refresh, which decides by Style whether the color is
            ' actually applied.
            m_BackColor = value
            SetControlImage()
        End Set
    End Property

    <DefaultValue(GetType(Image), CStr(Nothing)), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), Category("Appearance"), Localizable(True)>
    Public Shadows Property Picture As Image
        Get
            Return m_Picture
        End Get
        Set
            ' Takes effect only in graphical style; in standard style SetControlImage shows no
            ' image.
            m_Picture = Value
            SetControlImage()
        End Set
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(MSWLess.StyleConstants), "0")>
    Public Shadows Property Style As MSWLess.StyleConstants
        Get
            Return m_Style
        End Get
        Set
            ' Only wlStandard and wlGraphical are stored; any other value goes to
            ' VB6Errors.InvalidPropertyValue and leaves m_Style unchanged.
            Select Case Value
                Case MSWLess.StyleConstants.wlStandard, MSWLess.StyleConstants.wlGraphical
                    m_Style = Value
                    SetControlImage()
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(Image), CStr(Nothing)), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), Localizable(True)>
    Public Shadows Property DownPicture As Image
        Get
            Return m_DownPicture
        End Get
        Set
            ' Shown only while Value is True and the button is enabled (or has no DisabledPicture)
            ' in graphical style.
            m_DownPicture = Value
            SetControlImage()
        End Set
    End Property

    <DefaultValue(GetType(Image), CStr(Nothing)), Localizable(True), Category("Appearance"), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Shadows Property DisabledPicture As Image
        Get
            Return m_DisabledPicture
        End Get
        Set
            ' Shown only when the control is disabled in graphical style.
            m_DisabledPicture = Value
            SetControlImage()
        End Set
    End Property

    ' This simulates the hidden event Button.Click raised by VB6
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Value As Boolean
        Get
            Return m_Value
        End Get
        Set
            ' Only a False-to-True change does anything; assigning False, or True while the mouse
            ' already holds the button down, raises nothing.
            If Value And Not m_Value Then
                Try
                    ' m_Value is True during the Click dispatch so handlers that read Value see
                    ' the pressed state; the Finally resets it even if a handler throws.
                    m_Value = True
                    VB6EventDispatcher.Raise(Me, NameOf(Click))
                Finally
                    ' Restore Value to False regardless of button state
                    m_Value = False
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' 16 is ContentAlignment.MiddleLeft, matching the field's initial value.
    ''' </summary>
    <Category("Appearance"), DefaultValue(16)>
    Public Shadows Property TextAlign As ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            m_TextAlign = value
            SetControlImage()
        End Set
    End Property

    <Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior"), DefaultValue(False), Category("Appearance")>
    Public Property UseTextAlignment As Boolean
        Get
            Return m_UseTextAlignment
        End Get
        Set(value As Boolean)
            m_UseTextAlignment = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' With force True, it stores align and turns UseTextAlignment on, so later refreshes keep
    ''' align. With force False, m_TextAlign is untouched, UseTextAlignment is turned off and its
    ''' refresh picks an automatic alignment. The base alignment is then overwritten with align,
    ''' which lasts only until the next SetControlImage call, for example the next mouse down.
    ''' </summary>
    Public Sub SetTextAlignment(ByVal align As ContentAlignment, Optional ByVal force As Boolean = True)
        If force Then m_TextAlign = align
        UseTextAlignment = force
        MyBase.TextAlign = align
    End Sub

    <Category("Appearance"), Localizable(True)>
    Public Property MaskColor As Color
        Get
            Return m_MaskColor
        End Get
        Set
            ' Applies the mask directly to the currently shown image without rerunning
            ' SetControlImage; it has no visible effect unless UseMaskColor is True.
            m_MaskColor = Value
            SetMaskColor()
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean
        Return Not m_MaskColor.Equals(Transparent_Color)
    End Function

    <Localizable(True), Category("Appearance"), DefaultValue(False)>
    Public Property UseMaskColor As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set
            ' Goes through SetControlImage so the picture is reloaded unmasked and then masked if
            ' this is now True.
            m_UseMaskColor = Value
            SetControlImage()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Caption As String
        Get
            Return MyBase.Text
        End Get
        Set
            ' The stored Text is the result of VB6Utils.SetCaption, so reading Caption back may
            ' differ from the string assigned.
            MyBase.Text = VB6Utils.SetCaption(Value)
        End Set
    End Property

    <Category("Appearance"), Browsable(True), DefaultValue(False), Localizable(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

#End Region

#Region "IVB6Control Implementation"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' Position getters pass False and size getters pass True as the third argument to the
            ' VB6Utils pixel conversions; the setters mirror each getter.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument. For example, Move(120) keeps the current Top,
    ''' Width and Height, which are read through the converting properties and converted back to
    ''' pixels before one SetBounds call.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Shadows Sub ZOrder(Optional position As Integer = 0)
        ' Position defaults to 0; the reordering itself is done by VB6Utils.ZOrder.
        VB6Utils.ZOrder(Me, position)
    End Sub

    '
    ' Font properties
    '

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set
            ' A new Font is built only when the name differs, keeping the current size and style.
            If Value <> FontName Then
                MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set
            ' A new Font is built only when the size differs, keeping the current name and style.
            If Value <> FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set
            ' Each style flag is set or cleared through VB6Utils.SetVB6FontStyle; the getters read
            ' the current Font directly.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    '
    ' DragDrop Events
    '

    <Category("Behavior"), Localizable(True), DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Every drop mode other than vbOLEDropNone enables WinForms drop events, which the
            ' OnDrag overrides below turn into VB6 OLE events.
            Me.AllowDrop = Not (value = VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Sub OLEDrag()
        ' Starts an OLE drag from this control with no data object supplied.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Entering, moving over and leaving are all reported through the same dispatcher, told
        ' apart by the vbEnter, vbOver and vbLeave state.
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' WinForms passes no DragEventArgs on leave, so a placeholder with no data, zero
        ' coordinates and all effects is built for the dispatcher.
        Dim dragArgs As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, dragArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    '
    ' Classic DragDrop Events
    '

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), CStr(Nothing)), Category("DragDrop")>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    <Category("DragDrop"), DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' m_DragMode is handed to SetDragMode together with the mouse-move handler, which is
            ' the only route by which this setter can update it.
            VB6Utils.SetDragMode(Me, value, m_DragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
        End Set
    End Property

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        ' Defaults to beginning a classic drag when no action is given.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Hooked up through SetDragMode; VB6Utils decides on each mouse move whether an automatic
        ' drag should start.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    '
    ' Mouse Events
    '

    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)
        ' Raising Click by name here, after the base click, is what VB6-style Click handlers
        ' receive from real clicks.
        VB6EventDispatcher.Raise(Me, NameOf(Click))
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The base call runs first, which fires Button_MouseDown and updates Value before the VB6
        ' event is dispatched.
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String
        Get
            ' Tooltip text is kept by VB6Utils, not in a field of this class.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    '
    ' KeyDown, KeyUp and KeyPress Events
    '

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Key events reach VB6 handlers only after the base WinForms processing.
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    '
    ' Focus Events and Methods
    '

    Public Sub SetFocus()
        ' Just forwards to Control.Focus; the result of that call is discarded.
        MyBase.Focus()
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        ' Focus changes are reported to VB6 handlers after the base events.
        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    '
    ' Other Properties
    '

    <Browsable(False), DefaultValue(GetType(MSWLess.MousePointerConstants), "0")>
    Public Property MousePointer As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set
            ' The cursor is updated from the new pointer and the current icon before the pointer
            ' is stored.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), Browsable(False), DefaultValue(GetType(Icon), CStr(Nothing))>
    Public Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set
            ' Mirrors MousePointer: the cursor is rebuilt from the current pointer and the new
            ' icon, then the icon is stored.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set
            ' Stored only; it is read when help is shown by ShowWhatsThis and OnHelpRequested.
            m_HelpContextID = Value
        End Set
    End Property

    <Localizable(True), DefaultValue(0), Category("Help")>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set
            m_WhatsThisHelpID = Value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Uses the application help file with both help IDs; reading MyBase.Handle creates the
        ' window handle if it does not exist yet.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(hevent As HelpEventArgs)
        ' The base handler, and so the HelpRequested event, runs only when VB6Utils.ShowHelp
        ' reports that it did not show help.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(hevent)
        End If
    End Sub

#End Region

#Region "Operators"

    Public Shared Widening Operator CType(var As VB6Variant) As VB6WLCommand
        ' Lets a VB6Variant be assigned directly to a variable of this control type, using
        ' VB6Variant.ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6WLCommand)(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6WLCommand) As VB6Variant
        ' Wraps the control in a VB6Variant through VB6Variant.ConvertFromType.
        Return VB6Variant.ConvertFromType(obj)
    End Operator

#End Region

End Class
