Imports System.Windows.Forms

<System.ComponentModel.ToolboxItem(True),
 System.ComponentModel.DefaultEvent("Click"),
 VB6Object("VB.CommandButton", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", DefaultMember:="Value", IgnoreMembers:="")>
Public Class VB6CommandButton
    Inherits Button
    Implements IVB6Control
    Implements IClassicDragDrop

#Region "Implemented properties, functions, events"
    ''' <summary>
    ''' Returns or sets the name used in code to identify an object. 
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Name = MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the Index of this control in its control array. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Index = VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Return or sets the container object 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Container = VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            Call VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns a reference to the form or frame that contains a control. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Parent = VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Allows access to underlying .NET object in addition to VB6 object. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.Button
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets whether or not an object is painted at run time with three-dimensional effects.
    ''' Not supported in VB6 but added for VB6 form designer compatibility.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Appearance() As VB6AppearanceConstants
        Get
            ' Any FlatStyle other than Flat, including Popup and System, reads back as ThreeD.
            If MyBase.FlatStyle = System.Windows.Forms.FlatStyle.Flat Then
                Appearance = VB6AppearanceConstants.Flat
            Else
                Appearance = VB6AppearanceConstants.ThreeD
            End If
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' ThreeD maps to FlatStyle.Standard. Values outside the two constants report an error
            ' and leave FlatStyle unchanged.
            Select Case value
                Case VB6AppearanceConstants.Flat
                    MyBase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD
                    MyBase.FlatStyle = System.Windows.Forms.FlatStyle.Standard
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a value that determines whether a command button is the Cancel button on a form. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Cancel() As Boolean
        Get
            Cancel = DorteTia.VB6Library.VB6Utils.GetButtonCancelProperty(Me)
        End Get
        Set(ByVal Value As Boolean)
            DorteTia.VB6Library.VB6Utils.SetButtonCancelProperty(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a value that determines whether a command button is the default button on a form. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property [Default]() As Boolean
        Get
            [Default] = DorteTia.VB6Library.VB6Utils.GetButtonDefaultProperty(Me)
        End Get
        Set(ByVal Value As Boolean)
            DorteTia.VB6Library.VB6Utils.SetButtonDefaultProperty(Me, Value)
        End Set
    End Property

    Private m_Picture As System.Drawing.Image = Nothing
    ''' <summary>
    ''' Returns or sets a graphic to be displayed on a control. 
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), System.ComponentModel.Localizable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), Nothing)> Public Shadows Property Picture() As System.Drawing.Image
        Get
            Return m_Picture
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_Picture = Value
            SetControlImage()
        End Set
    End Property

    Private m_Style As VBRUN.ButtonConstants = VBRUN.ButtonConstants.vbButtonStandard
    ''' <summary>
    ''' Returns or sets a value indicating whether the button is displayed as a standard or a graphical button. 
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True), System.ComponentModel.DefaultValue(GetType(VBRUN.ButtonConstants), "0")> Public Shadows Property Style() As VBRUN.ButtonConstants
        Get
            Return m_Style
        End Get
        Set(ByVal Value As VBRUN.ButtonConstants)
            ' Only the two known styles are accepted. Any other value reports an error and leaves
            ' m_Style unchanged.
            Select Case Value
                Case VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical
                    m_Style = Value
                    SetControlImage()
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Re-applies the picture so that DisabledPicture is shown or removed as soon as Enabled
    ''' changes.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Kept separately from the base BackColor, so the getter returns the assigned colour even
    ''' while Standard style is painting ButtonFace.
    ''' </summary>
    Private m_BackColor As System.Drawing.Color = System.Drawing.SystemColors.ButtonFace
    ''' <summary>
    ''' Returns or sets the color used to display the background in a control. 
    ''' </summary>
    Public Shadows Property BackColor() As System.Drawing.Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BackColor = Value
            SetControlImage()
        End Set
    End Property

    Private m_DownPicture As System.Drawing.Image
    ''' <summary>
    ''' Returns or sets a graphic to be displayed on a control that is activated when the user presses and holds down the left mouse button. 
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), System.ComponentModel.Localizable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), Nothing)> Public Property DownPicture() As System.Drawing.Image
        Get
            Return m_DownPicture
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_DownPicture = Value
            SetControlImage()
        End Set
    End Property

    Private m_DisabledPicture As System.Drawing.Image
    ''' <summary>
    ''' Returns or sets a graphic to be displayed on a control when the control is disabled.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), System.ComponentModel.Localizable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(GetType(System.Drawing.Image), Nothing)> Public Property DisabledPicture() As System.Drawing.Image
        Get
            Return m_DisabledPicture
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_DisabledPicture = Value
            SetControlImage()
        End Set
    End Property

    Private m_Value As Boolean
    ''' <summary>
    ''' Sets or returns a Boolean value specifying the state of a control.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Value() As Boolean
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Boolean)
            ' Click is raised only on a False-to-True change, so setting Value to False, or to
            ' True while it is already True, raises nothing. A handler that sets Value = True
            ' again from inside Click is ignored rather than recursing.
            If Value And Not m_Value Then
                ' Value reads True while the Click handlers run. The Finally block puts it back to
                ' False even when a handler throws, so the button never stays logically pressed.
                Try
                    m_Value = True
                    VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")
                Finally
                    m_Value = False
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any mouse button marks the control as pressed, because the button is not checked.
    ''' SetControlImage then shows DownPicture for as long as it is held.
    ''' </summary>
    Private Sub Button_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        m_Value = True
        SetControlImage()
    End Sub

    Private Sub Button_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        m_Value = False
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Rebuilds the colour, image and text alignment from the stored properties. Every setter that
    ''' affects appearance calls it, so it must read only stored state and must not change any of
    ''' it.
    ''' </summary>
    Protected Overridable Sub SetControlImage()
        ' only set the backcolor of the control if style is graphical
        If Me.Style = VBRUN.ButtonConstants.vbButtonStandard Then
            MyBase.BackColor = System.Drawing.SystemColors.ButtonFace
        Else
            MyBase.BackColor = Me.BackColor
        End If

        ' set image according to style and state
        Dim img As System.Drawing.Image = Nothing
        ' Picture order is DisabledPicture when disabled, then DownPicture while pressed, then
        ' Picture. A missing DisabledPicture or DownPicture falls back to Picture. Standard style
        ' always clears the image.
        If Me.Style <> VBRUN.ButtonConstants.vbButtonStandard Then
            If Not Me.Enabled AndAlso Not Me.DisabledPicture Is Nothing Then
                img = Me.DisabledPicture
            ElseIf Me.Value AndAlso Not Me.DownPicture Is Nothing Then
                img = Me.DownPicture
            Else
                img = Me.Picture
            End If
        End If
        MyBase.Image = img
        ' SetMaskColor works on whatever image the base control currently shows, so it must run
        ' after the image has been chosen.
        SetMaskColor()

        ' set text alignment
        If Me.UseTextAlignment Then
            MyBase.TextAlign = Me.TextAlign
        ElseIf Me.Style = VBRUN.ButtonConstants.vbButtonStandard OrElse Me.Image Is Nothing Then
            MyBase.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Else
            MyBase.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        End If
    End Sub

    ''' <summary>
    ''' MiddleLeft is used only when UseTextAlignment is True. Otherwise SetControlImage picks the
    ''' alignment.
    ''' </summary>
    Private m_TextAlign As System.Drawing.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
    ''' <summary>
    ''' Returns or sets the alignment of the text in a command button.
    ''' The setting is used only when UseTextAlignment is True; otherwise
    ''' the text is centered in the control or (if a custom image is set)
    ''' placed at the bottom, similar to VB6's behavior.
    ''' </summary>
    <System.ComponentModel.DefaultValue(System.Drawing.ContentAlignment.MiddleLeft)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Shadows Property TextAlign() As System.Drawing.ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            m_TextAlign = value
            SetControlImage()
        End Set
    End Property

    Private m_UseTextAlignment As Boolean
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior")> _
    Public Property UseTextAlignment() As Boolean
        Get
            Return m_UseTextAlignment
        End Get
        Set(ByVal value As Boolean)
            m_UseTextAlignment = value
            SetControlImage()
        End Set
    End Property

    Public Sub SetTextAlignment(ByVal align As System.Drawing.ContentAlignment, Optional ByVal force As Boolean = True)
        m_TextAlign = align
        Me.UseTextAlignment = force
    End Sub

    ''' <summary>
    ''' Re-applies the appearance when the control is placed in a new container.
    ''' </summary>
    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        SetControlImage()
    End Sub

    Private m_MaskColor As System.Drawing.Color = Transparent_Color
    ''' <summary>
    ''' Returns or sets the color to be used as the mask color for a picture assigned to a graphical CommandButton control.
    ''' </summary>
    <System.ComponentModel.Localizable(True), System.ComponentModel.Category("Appearance")> Public Property MaskColor() As System.Drawing.Color
        Get
            Return m_MaskColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_MaskColor = Value
            SetMaskColor()
        End Set
    End Property

    ''' <summary>
    ''' Follows the designer's ShouldSerialize convention. MaskColor is written to designer code
    ''' only when it differs from Transparent_Color, because a Color default cannot be stated in
    ''' DefaultValue.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Function ShouldSerializeMaskColor() As Boolean
        Return Not m_MaskColor.Equals(Transparent_Color)
    End Function

    Private m_UseMaskColor As Boolean
    ''' <summary>
    ''' Returns or sets a value determining whether or not a mask color is used to 
    ''' indicate the transparent parts of a Graphical command button.
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), System.ComponentModel.DefaultValue(False), System.ComponentModel.Localizable(True)> Public Property UseMaskColor() As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set(ByVal Value As Boolean)
            m_UseMaskColor = Value
            SetMaskColor()
        End Set
    End Property

    ''' <summary>
    ''' MaskColor and UseMaskColor call only this method. Their changes act on the image currently
    ''' shown and do not pick a different picture.
    ''' </summary>
    Private m_MaskedImage As System.Drawing.Bitmap = Nothing

    Private Sub SetMaskColor()
        If Me.UseMaskColor Then
            ' make transparent and set
            If Not Me.MaskColor.Equals(Transparent_Color) AndAlso Not Me.Image Is Nothing Then
                ' The mask is applied to a new Bitmap copy, so the Image objects stored in
                ' Picture, DownPicture and DisabledPicture are never modified. Each call creates
                ' another bitmap and disposes the one it created before.
                Dim bmp As New System.Drawing.Bitmap(Me.Image)
                bmp.MakeTransparent(Me.MaskColor)
                Dim oldBmp As System.Drawing.Bitmap = m_MaskedImage
                m_MaskedImage = bmp
                MyBase.Image = bmp
                If oldBmp IsNot Nothing Then oldBmp.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as Text but converts the caption VB6 style.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            ' The caption is converted before it becomes Text, and the getter returns Text, so
            ' reading Caption back may not equal the assigned string.
            Me.Text = VB6Utils.SetCaption(Value)
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Localizable(True)> _
    Public Shadows Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetRightToLeft(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns Single value indicating the distance between the internal 
    ''' left edge of an object and the left edge of its container. 
    ''' </summary>
    ''' <remarks>unit as in ScaleMode</remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns Single value indicating the distance between the internal 
    ''' top edge of an object and the top edge of its container. 
    ''' </summary>
    ''' <remarks>unit as in ScaleMode</remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns Single value indicating the width of an object. 
    ''' </summary>
    ''' <remarks>unit as in ScaleMode</remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    ''' <summary>
    ''' Returns Single value indicating the height of an object. 
    ''' </summary>
    ''' <remarks>unit as in ScaleMode</remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Moves a form or control. 
    ''' </summary>
    ''' <remarks>unit as in ScaleMode</remarks>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, which keeps the current value read in legacy
        ' units. Passing Single.MinValue explicitly therefore also means "keep". Left is always
        ' required.
        If (top = Single.MinValue) Then top = Me.Top
        If (width = Single.MinValue) Then width = Me.Width
        If (height = Single.MinValue) Then height = Me.Height
        ' A single SetBounds call applies all four values together, instead of four separate moves
        ' and resizes.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' Returns or sets a value indicating the name of the font used for displayed text. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            ' A new Font is created only when the name actually changes. It keeps the current size
            ' and style.
            If Value <> Me.FontName Then
                MyBase.Font = New System.Drawing.Font(Value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a value indicating the size (in points) of the displayed text font. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Same rule as FontName: a new Font is built only for a different size, keeping the
            ' name and style.
            If Value <> Me.FontSize Then
                MyBase.Font = New System.Drawing.Font(MyBase.Font.Name, Value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Specifies bold font style. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    ''' <summary>
    ''' Specifies italic font style. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    ''' <summary>
    ''' Specifies strikethrough font style. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    ''' <summary>
    ''' Specifies underline font style. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    ''' <summary>
    ''' Returns or sets a value indicating the style of cursor displayed when the user positions a particular object over a part of the screen. 
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(VBRUN.MousePointerConstants), "0"), System.ComponentModel.Browsable(False)> Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return Me.m_MousePointer
        End Get
        Set(ByVal Value As VBRUN.MousePointerConstants)
            ' The cursor is built from the new pointer and the current icon before m_MousePointer
            ' is stored.
            VB6Utils.SetMouseCursor(Value, Me.m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Private m_MouseIcon As System.Drawing.Icon
    ''' <summary>
    ''' Returns or sets a custom mouse icon. 
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), System.ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing), System.ComponentModel.Browsable(False)> Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return Me.m_MouseIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ' The cursor is built from the current pointer and the new icon before m_MouseIcon is
            ' stored.
            VB6Utils.SetMouseCursor(Me.m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Occurs when the user presses and then releases a mouse button over an object.
    ''' </summary>
    Public Shadows Event Click As Events.VB6EventHandler

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
        ' The check applies only when Alt is the sole modifier held, so Alt+Shift does not
        ' qualify. In that case focus is moved to the button before the legacy Click is raised, if
        ' it can take focus.
        If Not Me.Focused AndAlso Me.CanFocus AndAlso System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Alt Then
            Me.Focus()
        End If
        ' Click is raised here and also from the Value setter, so code that sets Value = True gets
        ' Click without a real press.
        VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' Occurs when the user presses and releases a mouse button and then presses and releases it again over an object.
    ''' </summary>
    Public Event DblClick As Events.VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6Library.Events.VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' Occurs when the user presses the mouse button over a form, Frame, PictureBox; or a control contained on a form, Frame or Picture-Box. 
    ''' </summary>
    Public Shadows Event MouseDown As Events.VB6MouseEventHandler

    ''' <summary>
    ''' The base call raises the base MouseDown event, and Button_MouseDown handles that event. So
    ''' Value is already True and the down picture is already shown before the legacy MouseDown
    ''' handlers run.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a mouse button over a form, Frame, PictureBox; or a control contained on a form, Frame or PictureBox. 
    ''' </summary>
    Public Shadows Event MouseUp As Events.VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Occurs when the user positions a mouse cursor over an object.
    ''' </summary>
    Public Shadows Event MouseMove As Events.VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>
    ''' Returns or sets the text displayed when the mouse is positioned over a control. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns a handle value to the control. 
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Occurs when the user presses a key while an object has the focus. 
    ''' </summary>
    Public Shadows Event KeyDown As Events.VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a key while an object has the focus. 
    ''' </summary>
    Public Shadows Event KeyUp As Events.VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    ''' <summary>
    ''' Occurs when the user presses and releases an ANSI key. 
    ''' </summary>
    Public Shadows Event KeyPress As Events.VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Moves the focus to the specified object (form, control or data access page). 
    ''' </summary>
    Public Sub SetFocus()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Occurs when an object receives the focus, either when the user tabs to it or when the SetFocus method moves the focus to it. 
    ''' </summary>
    Public Shadows Event GotFocus As Events.VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6Library.Events.VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' Occurs when an object loses the focus. 
    ''' </summary>
    Public Shadows Event LostFocus As Events.VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6Library.Events.VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' Returns or sets an associated context number for an object. 
    ''' </summary>
    <System.ComponentModel.Category("Help"), System.ComponentModel.Localizable(True), System.ComponentModel.DefaultValue(0)> Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ''' <summary>
    ''' Advanced Help context property (VB.NET only).
    ''' </summary>
    ''' <returns>Help context ID to use for WhatsThis Help</returns>
    ''' <remarks>Use this for UI components with multiple
    ''' different WhatsThis help text messages depending
    ''' on location.</remarks>
    <System.ComponentModel.Category("Help"), System.ComponentModel.Localizable(True), System.ComponentModel.DefaultValue(0)> Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Automatically show WhatsThis mode for control (.NET only).
    ''' </summary>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, DorteTia.VB6Library.VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base handler, and with it the HelpRequested event, runs only when the legacy help
        ' could not be shown.
        If Not VB6Utils.ShowHelp(Me, DorteTia.VB6Library.VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Public Event OLEStartDrag As Events.VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As Events.VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As Events.VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As Events.VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As Events.VB6OLEDragDropEventHandler

    Public Event OLESetData As Events.VB6OLESetDataEventHandler

    ''' <summary>
    ''' Begins an OLE drag-and-drop operation on a specified control
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    <System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            m_OLEDropMode = Value
            ' Any drop mode other than None turns on AllowDrop. Without it, the drag overrides
            ' below never fire.
            MyBase.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        Me.ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        Me.ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' no information available
        Dim arg As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, System.Windows.Forms.DragDropEffects.All, System.Windows.Forms.DragDropEffects.All)
        Me.ProcessDragOver(arg, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        Me.ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
#End Region

#Region "Native properties, functions, events"

#Region "Drag&Drop"
    Private m_DragIcon As Bitmap = Nothing
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    <System.ComponentModel.DefaultValue(GetType(Icon), Nothing)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
    <System.ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' The setter does not assign m_DragMode itself. The mode, the field and the mouse-move
            ' handler used for automatic dragging are all passed to SetDragMode.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Event DragDrop As VB6Library.Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6Library.Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Used as the mouse-move handler for automatic dragging, which is handed to SetDragMode.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Inheritance helper functions"
    ''' <summary>
    ''' FromArgb with one integer takes the top byte as alpha, so this colour has alpha 0 and RGB
    ''' C0, C0, C0. Equals compares the full value, so an opaque colour with the same RGB is treated
    ''' as a real mask colour. It is a Shared field, so it is initialised before any instance field
    ''' that reads it.
    ''' </summary>
    Private Shared Transparent_Color As Drawing.Color = System.Drawing.Color.FromArgb(&HC0C0C0)
#End Region

#Region "Operator overloading"
    ''' <summary>
    ''' Lets a VB6Variant that holds a command button be assigned straight to a VB6CommandButton.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal [var] As DorteTia.VB6Library.VB6Variant) As VB6CommandButton
        Return DorteTia.VB6Library.VB6Variant.ConvertToType(Of VB6CommandButton)(var)
    End Operator

    ''' <summary>
    ''' Wraps the button in a VB6Variant so it can be passed where legacy code expects a Variant.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal [obj] As VB6CommandButton) As DorteTia.VB6Library.VB6Variant
        Return DorteTia.VB6Library.VB6Variant.ConvertFromType(Of VB6CommandButton)(obj)
    End Operator
#End Region

#End Region
End Class
