Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events
Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' A minimalistic implementation of a WLOption.
''' </summary>
<VB6Object("MSWLess.WLOption", DefaultPropertyValues:="TabStop=True,BackColor=&H8000000F,ForeColor=&H80000012", DefaultMember:="Value")>
<ToolboxItem(False)>
<DefaultEvent("Click")>
Public Class VB6WLOption
    Inherits RadioButton
    Implements IVB6Control, IClassicDragDrop

#Region " Properties "

    Public Sub New()
        MyBase.New
        ' With AutoCheck off, the base RadioButton neither checks itself on click nor unchecks its
        ' siblings in the same container. Exclusion comes from the Group property through
        ' SetCheckedState instead.
        MyBase.AutoCheck = False
        MyBase.BackColor = System.Drawing.SystemColors.ButtonFace
        MyBase.TabStop = True
    End Sub

    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' Assigning Container moves the control to the given container.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            ' Shadows Parent and returns the VB6 parent, not the direct Windows Forms parent. Code
            ' that needs the latter uses MyBase.Parent.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property NetObject As RadioButton
        Get
            Return Me
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Alignment As MSWLess.AlignmentConstants
        Get
            ' Only MiddleRight reads as wlRight. Any other CheckAlign, including top or bottom
            ' alignments set through the base class, reads as wlLeft.
            If CheckAlign = ContentAlignment.MiddleRight Then
                Return MSWLess.AlignmentConstants.wlRight
            End If
            Return MSWLess.AlignmentConstants.wlLeft
        End Get
        Set(value As MSWLess.AlignmentConstants)
            Select Case value
                Case MSWLess.AlignmentConstants.wlLeft
                    CheckAlign = ContentAlignment.MiddleLeft
                Case MSWLess.AlignmentConstants.wlRight
                    CheckAlign = ContentAlignment.MiddleRight
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' In standard style the text alignment follows Alignment, so it is reapplied here.
            SetControlImage()
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Appearance As MSWLess.AppearanceConstants
        Get
            ' Only Flat maps to wlFlat; Standard, Popup and System all read back as wl3D.
            If Me.FlatStyle = FlatStyle.Flat Then
                Return MSWLess.AppearanceConstants.wlFlat
            End If
            Return MSWLess.AppearanceConstants.wl3D
        End Get
        Set(value As MSWLess.AppearanceConstants)
            Select Case value
                Case MSWLess.AppearanceConstants.wlFlat
                    Me.FlatStyle = FlatStyle.Flat
                Case MSWLess.AppearanceConstants.wl3D
                    Me.FlatStyle = FlatStyle.Standard
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(Image), CStr(Nothing))>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property Picture As Image
        Set(value As Image)
            ' Every picture setter refreshes the displayed image, so a change shows immediately in
            ' graphical style.
            m_Picture = value
            SetControlImage()
        End Set
        Get
            Return m_Picture
        End Get
    End Property
    Private m_Picture As Image = Nothing

#End Region

#Region " Style and Picture behavior "

    <Category("Appearance")>
    <Localizable(True)>
    <RefreshProperties(RefreshProperties.All)>
    <DefaultValue(GetType(MSWLess.StyleConstants), "0")>
    Public Property Style As MSWLess.StyleConstants
        Set(value As MSWLess.StyleConstants)
            ' Only the two style values are accepted. The field is stored before SetControlImage
            ' reads it.
            Select Case value
                Case MSWLess.StyleConstants.wlStandard, MSWLess.StyleConstants.wlGraphical
                    m_Style = value
                    SetControlImage()
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
        Get
            Return m_Style
        End Get
    End Property
    Private m_Style As MSWLess.StyleConstants = MSWLess.StyleConstants.wlStandard

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(Image), CStr(Nothing))>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property DownPicture As Image
        Set(value As Image)
            m_DownPicture = value
            SetControlImage()
        End Set
        Get
            Return m_DownPicture
        End Get
    End Property
    Private m_DownPicture As Image = Nothing

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(Image), CStr(Nothing))>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property DisabledPicture As Image
        Set(value As Image)
            m_DisabledPicture = value
            SetControlImage()
        End Set
        Get
            Return m_DisabledPicture
        End Get
    End Property
    Private m_DisabledPicture As Image = Nothing


#End Region

#Region " Value, Group and Focus behavior "

    ''' <summary>
    ''' In VB6, Value is the long form of the Checked property. In VB.NET, that's CheckState
    ''' which is more complex. To ease migration and since this form is much shorter to type,
    ''' I have added this as the main property for this control, and it's also the default property
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property [Value] As Boolean
        Set(value As Boolean)
            ' Skips the assignment when the value is unchanged, so no CheckedChanged or Click is
            ' triggered.
            If Checked <> value Then
                Checked = value
            End If
        End Set
        Get
            Return Checked
        End Get
    End Property

    ''' <summary>
    ''' In VB6, the tooltip text is a property of the control. To emulate this, the control
    ''' reads and writes the text of the tooltip shown for it.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' VB6 Property: True to allow showing the focus cue if the control has focus.
    ''' </summary>
    <Description("True if a dotted rectangle should be displayed when the control has the input focus")>
    <DefaultValue(False)>
    <Browsable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property DisplayFocusCues As Boolean
        Get
            Return m_DisplayFocusCues
        End Get
        Set
            ' for VB6 controls, this detection should always be enabled
            ' the Set() allows the property browser to write the value,
            ' but ignores it entirely
            m_DisplayFocusCues = True
        End Set
    End Property
    ''' <summary>
    ''' The initial value comes from VB6Config and stays until the first assignment, which always
    ''' stores True.
    ''' </summary>
    Private m_DisplayFocusCues As Boolean = VB6Config.DisplayFocusCues

    ''' <summary>
    ''' Overrides property in base class to repect DisplayFocusCues
    ''' </summary>
    Protected Overrides ReadOnly Property ShowFocusCues As Boolean
        Get
            Return DisplayFocusCues
        End Get
    End Property

    ''' <summary>
    ''' Returns a reference to self, for migration.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' VB6 Property: Specifies to which group the control belongs.
    ''' </summary>
    <Category("Behavior")>
    <DefaultValue("")>
    Public Property Group As String
        Set(value As String)
            m_Group = value
            ' At run time, assigning a Group to an unchecked option checks it and unchecks the
            ' others of that group. In the designer only the name is stored.
            If Not Me.DesignMode Then SetCheckedState()
        End Set
        Get
            Return m_Group
        End Get
    End Property
    Private m_Group As String = ""

    ''' <summary>
    ''' Puts this option into the checked state for its Group. It does nothing when the option is
    ''' already checked or has no parent yet. Otherwise it first unchecks every other VB6WLOption
    ''' under the same VB6 parent whose Group equals this one, then checks this one, so at most one
    ''' of them stays checked.
    ''' </summary>
    Private Sub SetCheckedState()
        If Not Checked AndAlso MyBase.Parent IsNot Nothing Then
            Dim ctl As Control
            Dim wlOpt As VB6WLOption
            ' This scans the controls of the VB6 parent returned by GetControlParent, not only the
            ' direct container. Options with the same Group in different frames on one form
            ' therefore still exclude each other. EnsureTabStop only looks at the direct
            ' container.
            For Each ctl In VB6Utils.GetControlParent(Me).Controls6
                If ctl IsNot Me AndAlso TypeOf ctl Is VB6WLOption Then
                    wlOpt = CType(ctl, VB6WLOption)
                    ' The empty string counts as a group too, so all options left at the default
                    ' Group share one group.
                    If wlOpt.Group = Group AndAlso wlOpt.Checked Then
                        wlOpt.Checked = False
                    End If
                End If
            Next
            ' Checking runs OnCheckedChanged, which raises Click unless IgnoreClickEvents is set.
            Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Returns placeholder object
    ''' </summary>
    <Browsable(False)>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    Public Shadows ReadOnly Property DataBindings As VB6DataBindings
        Get
            ' Callers always get Nothing; the base DataBindings is hidden by this member.
            Return Nothing
        End Get
    End Property

#End Region

#Region " Classic DragDrop "

    ''' <summary>
    ''' Triggered when a manual drag operation starts and gives the developer a chance to modify, redefine or delay the start of a drag operation.
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' Triggered if dragging via OLE started by using the OLEDrag is completed. Useful for example to clean-up after a move operation.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    ''' Triggered while dragging an object over the control while OLEDropMode is enabled.
    ''' </summary>
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    ''' Triggered while an object is being dragged over the control while OLEDropMode is enabled, and gives the dragger the opportunity the change the Effect.
    ''' </summary>
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    ''' Triggered if a drop operation completed, but only if OLEDropMode is enabled. 
    ''' </summary>
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    ''' Triggered when an object is dragged into the drag area of the sender.
    ''' </summary>
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Starts a drag operation for the control based on a DataObject.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Gets/Sets if the control allows for both manual and OLE dropping.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior"), Localizable(True)>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone enables dropping on the base control.
            Me.AllowDrop = Not (value = VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    ''' <summary>
    ''' Redirects events to support OLEDragDrop
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        ' In all four drag overrides the base handlers run before the VB6 OLE events.
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    ''' <summary>
    ''' Redirects events to support OLEDragDrop
    ''' </summary>
    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' Redirects events to support OLEDragDrop
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so handlers get one with no data, key state 0,
        ' position 0,0 and all effects allowed.
        Dim dragevargs As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(dragevargs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ''' <summary>
    ''' Redirects events to support OLEDragDrop
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    <DefaultValue(GetType(Icon), CStr(Nothing))>
    <Category("DragDrop")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As Bitmap = Nothing

    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    <Category("DragDrop")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' The setter does not assign m_DragMode itself. The field is handed to SetDragMode
            ' together with the mouse-move handler used for automatic dragging.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Me.Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub


    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

#Region " MaskColor handling "

    ''' <summary>
    ''' VB6 Property: The color to use for transparency.
    ''' </summary>
    <Category("Appearance")>
    <Localizable(True)>
    Public Property MaskColor As System.Drawing.Color
        Get
            Return m_MaskColor
        End Get
        Set
            m_MaskColor = Value
            SetMaskColor()
        End Set
    End Property
    Private m_MaskColor As System.Drawing.Color = Transparent_Color
    ''' <summary>
    ''' This is a shared field, so it is initialized before the instance field above uses it as a
    ''' default. It also marks "no mask": ShouldSerializeMaskColor skips it and SetMaskColor ignores
    ''' it.
    ''' </summary>
    Private Shared Transparent_Color As Color = Color.FromArgb(12632256)

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean
        Return Not m_MaskColor.Equals(Transparent_Color)
    End Function

    ''' <summary>
    ''' VB6 Property: True to use the MaskColor color as transparency.
    ''' </summary>
    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(False)>
    Public Property UseMaskColor As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set
            m_UseMaskColor = Value
            SetMaskColor()
        End Set
    End Property
    Private m_UseMaskColor As Boolean

    ''' <summary>
    ''' Sets the mask color based on the selected properties
    ''' </summary>
    Private Sub SetMaskColor()
        ' Works on BackgroundImage, not on Picture. The image is replaced by a copy with MaskColor
        ' made transparent. Turning UseMaskColor off later leaves the copy in place, and each call
        ' masks the current image again.
        If UseMaskColor Then
            If Not Me.MaskColor.Equals(Transparent_Color) Then
                If Not Me.BackgroundImage Is Nothing Then
                    Dim bmp As New System.Drawing.Bitmap(Me.BackgroundImage)
                    bmp.MakeTransparent(Me.MaskColor)
                    Me.BackgroundImage = bmp
                End If
            End If
        End If
    End Sub
#End Region

#Region " Caption and Left/Top/Width/Height "

    ''' <summary>
    ''' VB6 property: In VB6, controls with captions (buttons and labels) share both caption and text
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Caption As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            ' Text is set to whatever SetCaption returns, which need not be the string passed in.
            Me.Text = VB6Utils.SetCaption(value)
        End Set
    End Property

#End Region

#Region " RightToLeft "

    ''' <summary>
    ''' VB6 Property: Returns/sets a Boolean value that determines text display direction and control
    '''               visual appearance on a bidirectional system.
    ''' </summary>
    <Browsable(True)>
    <Localizable(True)>
    <DefaultValue(False), Category("Appearance")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

#End Region

#Region " Left, Top, Width and Height "
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Left As Single
        Get
            ' Positions and sizes are in legacy units and are converted to pixels on every get and
            ' set. The third argument is False for positions and True for sizes.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property
    ''' <summary>
    ''' Repositions the control. Omitted positions keep their current value.
    ''' </summary>
    Public Overloads Sub Move(ByVal left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, so it cannot be passed as a real coordinate.
        ' Omitted values are read in legacy units and converted back along with the rest.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' A single SetBounds call applies all four values at once.
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
                         VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Sets the Z-order of this control.
    ''' </summary>
    Public Overloads Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region " Font handling properties "

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            ' Font is immutable, so a change creates a new Font that keeps the other attributes.
            ' An equal value creates nothing.
            If value <> FontName Then
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            ' Same rule as FontName: the name and style are kept, and an equal size is ignored.
            If value <> FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Shadows Property FontBold As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Bold, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Shadows Property FontItalic As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Italic, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Shadows Property FontStrikethru As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Strikeout, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Shadows Property FontUnderline As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Underline, value)
        End Set
    End Property

#End Region

#Region " Mouse/Keyboard Events "

#Region " Click and DblClick "
    Public Shadows Event Click As VB6EventHandler
    Private IgnoreClickEvents As Boolean

    ''' <summary>
    ''' The base handler runs first, so CheckedChanged handlers see the new state before the VB6
    ''' events. Tab stops are always updated; the image and Click are skipped while ResetValue runs.
    ''' </summary>
    Protected Overrides Sub OnClick(e As System.EventArgs)
        MyBase.OnClick(e)
        SetCheckedState()
    End Sub

    Protected Overrides Sub OnCheckedChanged(e As System.EventArgs)
        MyBase.OnCheckedChanged(e)
        EnsureTabStop()
        If Not IgnoreClickEvents Then
            SetControlImage()
            ' Click fires only when the option becomes checked, never when it is cleared.
            If Checked Then
                ' Events are raised by name, so this string must match the event declaration.
                VB6EventDispatcher.Raise(Me, "Click")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forces CheckedChanged to run even if the value already equals newValue, by setting the
    ''' opposite value first and then the requested one. While IgnoreClickEvents is True, no Click
    ''' is raised and the image is not refreshed, but EnsureTabStop still runs.
    ''' </summary>
    Public Sub ResetValue(Optional ByVal newValue As Boolean = False)
        IgnoreClickEvents = True
        Checked = Not newValue
        Checked = newValue
        IgnoreClickEvents = False
    End Sub

    ''' <summary>
    ''' Only a checked option acts here. It sets TabStop on each option of its Group in the direct
    ''' container to that option's Value, so only the checked one stays reachable with Tab. Clearing
    ''' an option leaves the tab stops unchanged.
    ''' </summary>
    Private Sub EnsureTabStop()
        If Value Then
            ' when the checked state is changed or loaded from the designer,
            ' the TabStop state of all option buttons in the same group
            ' follows their value

            Dim containerCtl As Control = TryCast(Container, Control)

            If Not containerCtl Is Nothing AndAlso containerCtl.HasChildren Then
                Dim ctl As Control
                Dim wlOpt As VB6WLOption
                For Each ctl In containerCtl.Controls
                    ' this uses the direct parent-container
                    wlOpt = TryCast(ctl, VB6WLOption)
                    If Not wlOpt Is Nothing AndAlso wlOpt.Group = Me.Group Then
                        wlOpt.TabStop = wlOpt.Value
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies Style, pictures, text alignment and back color together. Every property that affects
    ''' any of them calls this, so the result depends on the current values, not on the order they
    ''' were assigned.
    ''' </summary>
    Private Sub SetControlImage()
        If Not Me.BackColor.Equals(m_AppliedBackColor) Then m_BaseBackColor = Me.BackColor
        Dim buttonColor As Color = m_BaseBackColor

        If Style = MSWLess.StyleConstants.wlStandard Then
            MyBase.Appearance = System.Windows.Forms.Appearance.Normal
            ' Pictures are only shown in graphical style; standard style clears the image.
            Me.Image = Nothing
            If UseTextAlignment Then
                MyBase.TextAlign = TextAlign
            Else
                ' Classic behavior, always left unless the checkalignment is changed
                If Alignment <> MSWLess.AlignmentConstants.wlRight Then
                    MyBase.TextAlign = ContentAlignment.MiddleLeft
                Else
                    MyBase.TextAlign = ContentAlignment.MiddleRight
                End If
            End If
        Else
            MyBase.Appearance = System.Windows.Forms.Appearance.Button
            Me.ImageAlign = ContentAlignment.MiddleCenter
            ' Picture precedence in graphical style is DisabledPicture while disabled, then
            ' DownPicture while checked, then Picture. A missing higher-priority picture falls
            ' through to the next one.
            If Not Me.Enabled AndAlso Not DisabledPicture Is Nothing Then
                Me.Image = DisabledPicture
            Else
                If Value AndAlso Not DownPicture Is Nothing Then
                    Me.Image = DownPicture
                Else
                    Me.Image = Picture
                End If
            End If
            If UseTextAlignment Then
                MyBase.TextAlign = TextAlign
            Else
                If Not Me.Image Is Nothing Then
                    ' Without UseTextAlignment, the caption sits below a picture, or is centred
                    ' when there is none.
                    MyBase.TextAlign = ContentAlignment.BottomCenter
                Else
                    MyBase.TextAlign = ContentAlignment.MiddleCenter
                End If
            End If

            ' A checked, enabled graphical option is drawn lighter: each channel moves halfway
            ' towards 255 using integer division. For R=100, G=150, B=200 this gives
            ' 100+155\2=177, 150+105\2=202 and 200+55\2=227. The starting value is the BackColor
            ' before any lightening.
            If Me.Enabled AndAlso Me.Checked Then
                buttonColor = Color.FromArgb(255, Math.Min(255, buttonColor.R + (255 - buttonColor.R) \ 2),
                                           Math.Min(255, buttonColor.G + (255 - buttonColor.G) \ 2),
                                           Math.Min(255, buttonColor.B + (255 - buttonColor.B) \ 2))
            End If
        End If

        ' In standard style this writes back the unchanged BackColor.
        MyBase.BackColor = buttonColor
        m_AppliedBackColor = MyBase.BackColor

    End Sub
    Private m_BaseBackColor As Color = System.Drawing.SystemColors.ButtonFace
    Private m_AppliedBackColor As Color = Color.Empty

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' The picture choice depends on Enabled, so it is reapplied here.
        SetControlImage()
    End Sub
    ''' <summary>
    ''' A VB6 property to set the horizontal alignment of text. Due to different capabilities
    ''' of VB.NET and VB6, this property will react slightly differently on certain settings.
    ''' </summary>
    <Category("Appearance")>
    <DefaultValue(ContentAlignment.MiddleLeft)>
    Public Shadows Property TextAlign As System.Drawing.ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(value As System.Drawing.ContentAlignment)
            ' The value is stored here but reaches the base control only while UseTextAlignment is
            ' True.
            m_TextAlign = value
            SetControlImage()
        End Set
    End Property
    Private m_TextAlign As ContentAlignment = ContentAlignment.MiddleLeft

    ''' <summary>
    ''' VB.NET has different positioning for text and image.
    ''' In .NET, the white space calculated based on the text alignment and image alignment
    ''' could change the control's appearance. This property decides if the new .NET (true)
    ''' behavior should be used or if the VB6 behavior should be mimicked (false).
    ''' </summary>
    <Category("Appearance")>
    <DefaultValue(False)>
    <Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior")>
    Public Property UseTextAlignment As Boolean
        Get
            Return m_UseTextAlignment
        End Get
        Set(value As Boolean)
            m_UseTextAlignment = value
            SetControlImage()
        End Set
    End Property
    Private m_UseTextAlignment As Boolean
    ''' <summary>
    ''' The VB6 control behaves different from the VB.NET supported classes, as it
    ''' forces a horizontal alignment, and the original text alignment is forgotten
    ''' and cannot be retrieved; changing only return-contentalignment.middleleft will
    ''' snap back to middlecenter. Use this if you want to change the text alignment at runtime; if
    ''' you combine it with the TextAlign property, it will assume a permanent change.
    ''' </summary>
    Public Sub SetTextAlignment(ByVal align As ContentAlignment, Optional force As Boolean = True)
        ' The SetControlImage() method takes the rest of the alignment into account
        UseTextAlignment = force
        ' We need to set the base value as this property is new
        MyBase.TextAlign = align
    End Sub


    ''' <summary>
    ''' Redirect changes to the Parent container to update control properties
    ''' </summary>
    Protected Overrides Sub OnParentChanged(e As System.EventArgs)
        MyBase.OnParentChanged(e)
        SetControlImage()
    End Sub

    Public Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

#End Region

#Region " MouseDown, MouseUp, MouseMove "

    Public Shadows Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The base handlers run first, then the VB6 mouse event is dispatched with the same
        ' arguments.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

#End Region

#Region " MousePointer (MouseIcon)"

    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault
    <Browsable(False)>
    <DefaultValue(GetType(MSWLess.MousePointerConstants), "0")>
    Public Property MousePointer As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set
            ' The cursor is applied before the field is stored, using the current MouseIcon. If
            ' SetMouseCursor throws, the old value is kept.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Private m_MouseIcon As Icon = Nothing
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    <DefaultValue(GetType(Icon), CStr(Nothing))>
    <Browsable(False)>
    Public Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set
            ' Same order as MousePointer, combined with the current pointer.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

#End Region

#Region " KeyDown, KeyUp, KeyPress "
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
#End Region

#End Region

#Region " Focus events "

    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' raise VB6-compatible event:
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(e As System.EventArgs)
        MyBase.OnLostFocus(e)
        ' raise VB6-compatible event:
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Public Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs is passed on, so cancelling in Validate cancels validation.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region " HelpContextID / Whatsthishelpid "

    Public Sub ShowWhatsThis()
        ' Reading Handle creates the window handle if it does not exist yet.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Base HelpRequested handlers run only when ShowHelp returns False, that is, when no VB6
        ' help was shown.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' VB6 property: Returns/sets a context number associated with a topic in a Help file that relates
    '''               to a particular object.
    ''' </summary>
    <DefaultValue(0)>
    <Category("Help")>
    <Localizable(True)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ''' <summary>
    ''' VB6 property: Returns/sets the context number of the What's This help topic for the object.
    ''' </summary>
    <DefaultValue(0)>
    <Category("Help")>
    <Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

#End Region

#Region " Operators "

    ''' <summary>
    ''' Conversions to and from VB6Variant let the control pass through Variant-typed code.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WLOption
        Return VB6Variant.ConvertToType(Of VB6WLOption)(var)
    End Operator

    Public Overloads Shared Widening Operator CType(obj As VB6WLOption) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6WLOption)(obj)
    End Operator
#End Region

End Class
