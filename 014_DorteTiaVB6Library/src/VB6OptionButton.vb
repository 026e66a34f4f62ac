Option Explicit On
Option Strict On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events

''' <summary>
''' A basic wrapper to provide the functionally for a VB6 OptionButton.
''' </summary>
<DefaultEvent("Click"), VB6Object("VB.OptionButton", DefaultPropertyValues:="TabStop=True,BackColor=&H8000000F,ForeColor=&H80000012", DefaultMember:="Value"), ToolboxItem(True)>
Public Class VB6OptionButton
    Inherits System.Windows.Forms.RadioButton
    Implements IVB6Control

#Region "Implement Drag and Drop"
    Implements IClassicDragDrop
#End Region


#Region "Declarations"
    ''' <summary>
    ''' The picture shown on the button if the button style is graphical.
    ''' </summary>
    Private m_Picture As System.Drawing.Image = Nothing

    ''' <summary>
    ''' The VB6-style assigned to the button (standard or graphical).
    ''' </summary>
    Private m_Style As VBRUN.ButtonConstants = VBRUN.ButtonConstants.vbButtonStandard

    ''' <summary>
    ''' The alternate picture shown when the button state is down if the button
    ''' style is graphical.
    ''' </summary>
    Private m_DownPicture As System.Drawing.Image

    ''' <summary>
    ''' The alternate picture to show when the button is disabled.
    ''' </summary>
    Private m_DisabledPicture As System.Drawing.Image

    ''' <summary>
    ''' The current background color of the button.
    ''' </summary>
    Private m_BackColor As Color

    ''' <summary>
    ''' The coordinate for the text alignment.
    ''' </summary>
    Private m_TextAlign As ContentAlignment = ContentAlignment.MiddleLeft

    ''' <summary>
    ''' Indicates whether the button will use mimic-style text alignment to
    ''' mimic the VB6 type.
    ''' </summary>
    Private m_UseTextAlignment As Boolean

    ''' <summary>
    ''' Indicates whether the control should display a dotted rectangle if it
    ''' has the input focus.
    ''' </summary>
    Private m_DisplayFocusCues As Boolean = VB6Config.DisplayFocusCues

    ''' <summary>
    ''' The color to be treated as Transparent in a bitmap with a backcolor.
    ''' </summary>
    Private m_MaskColor As Color = Transparent_Color

    ''' <summary>
    ''' Indicates whether the control should use the mask color when drawing.
    ''' </summary>
    Private m_UseMaskColor As Boolean

    ''' <summary>
    ''' The current mouse pointer type for the control. If the type is vbCustom,
    ''' the pointer displayed is MouseIcon. The user can create custom mouse
    ''' pointers by loading an icon into the MouseIcon property.
    ''' </summary>
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

    ''' <summary>
    ''' The current icon in use if the current mouse pointer is vbCustom
    ''' </summary>
    Private m_MouseIcon As System.Drawing.Icon

#Region "Event Handlers"
    ''' <summary>
    ''' Event handler for the Click event. The click event occurs whenever the
    ''' left mouse button is pressed and released.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    ''' <summary>
    ''' Allows the event handlers for checked changed to be disabled.
    ''' </summary>
    Private IgnoreClickEvents As Boolean

    ''' <summary>
    ''' Event handler for the DblClick event. The DblClick event occurs when
    ''' the left mouse button is pressed, released, pressed and released again
    ''' (typical mouse double-click sequence) while the pointer is over an
    ''' an object. DblClick event procedures offer an alternative to two Click
    ''' procedures. Because the double-click sequence involves two clicks,
    ''' Visual Basic invokes the Click procedure and then the DblClick
    ''' procedure.
    ''' </summary>
    Public Event DblClick As VB6EventHandler

    ''' <summary>
    ''' Event handler for the MouseDown event. A MouseDown event occurs when a
    ''' mouse button is pressed. MouseDown differs from the Click event in the
    ''' complexity of the information returned by the event procedures for
    ''' MouseDown. In Click, specifics about the mouse are not returned to
    ''' the procedure; however, they are returned by MouseDown.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' Event handler for the MouseUp event. A MouseUp event occurs when a
    ''' mouse button is released. MouseUp differs from the Click event in the
    ''' complexity of the information returned by the event procedures for
    ''' MouseUp. In Click, specifics about the mouse are not returned to the
    ''' procedure; however, they are returned by MouseUp.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <summary>
    ''' Event handler for the MouseMove event. The MouseMove event occurs
    ''' continually as the mouse pointer moves over an object.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    ''' <summary>
    ''' Event handler for the KeyDown event. The KeyDown event occurs when a
    ''' key is pressed when an object has the input focus. KeyDown applies only
    ''' to objects that receive information from the keyboard, or input
    ''' focus-a control or a form with no enabled controls on it. To use the
    ''' KeyDown and KeyUp events to identify function keys, arrow keys, or
    ''' other special keys, use the KeyCode argument. It indicates which
    ''' physical key was pressed. A Shift argument also indicates whether the
    ''' SHIFT, CTRL, or ALT keys are pressed.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' Event handler for the KeyUp event. The KeyUp event occurs when a key is
    ''' released while an object has the input focus. KeyUp applies only to
    ''' objects that receive information from the keyboard, or input focus-a
    ''' control or a form with no enabled controls on it. To use the KeyDown
    ''' and KeyUp events to identify function keys, arrow keys, or other special
    ''' keys, use the KeyCode argument. It indicates which physical key was
    ''' pressed. A Shift argument also indicates whether the SHIFT, CTRL, or
    ''' ALT keys are pressed.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    ''' <summary>
    ''' Event handler for the KeyPress event. The KeyPress event occurs when you
    ''' press and release a key on the keyboard. The event returns the character
    ''' that was entered. It occurs when an object or control has the focus.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    ''' <summary>
    ''' Event handler for the GotFocus event. The GotFocus event occurs when an
    ''' object receives the focus, either when the user tabs to the object or
    ''' when the SetFocus method is invoked in code.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    ''' <summary>
    ''' Event handler for the LostFocus event. The LostFocus event occurs when
    ''' an object loses the focus, either when the user tabs away from it or
    ''' the SetFocus method is invoked on the other object.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    ''' <summary>
    ''' Event handler for the Validate event. The Validate event occurs when a
    ''' control loses the focus.
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler
#End Region

#Region "Context Help"
    ''' <summary>
    ''' Context id for a context PopUp help.
    ''' </summary>
    Private m_HelpContextID As Integer

    ''' <summary>
    ''' Help context ID for a context "What is this?" help.
    ''' </summary>
    Private m_WhatsThisHelpID As Integer
#End Region

#Region "Drag/Drop"
    ''' <summary>
    ''' Internal storage of the property OLEDropMode.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    ''' <summary>
    ''' Storage for the manual drag icon.
    ''' </summary>
    Private m_DragIcon As System.Drawing.Bitmap = Nothing

    ''' <summary>
    ''' Storage for property DragMode.
    ''' </summary>
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
#End Region

    ''' <summary>
    ''' Storage for the shared AutoCheckOnFocus property.
    ''' </summary>
    Private Shared m_AutoCheckOnFocus As Boolean = False

    ''' <summary>
    ''' The color treated as "no mask color".
    ''' </summary>
    Private Shared Transparent_Color As Color = Color.FromArgb(12632256)
#End Region

#Region "Implement IComponent"
    ''' <summary>
    ''' Access to the control name.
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
    ''' Returns the current control index of the component.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The index is looked up on every read and is not stored in the control.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Access to the container.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Access the parent of the component.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns the public control interface.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.RadioButton
        Get
            ' This returns the same instance typed as the .NET RadioButton, so callers can reach
            ' base members that this class shadows.
            Return Me
        End Get
    End Property
#End Region

#Region "Properties"
    ''' <summary>
    ''' The Alignment property determines where true-style option buttons are
    ''' displayed in relation to the descriptive text. The default setting is
    ''' 0 - Left Justify. One of the few times you might want to change this
    ''' setting is when the Style property is set to 1 - Graphical and there
    ''' is a caption (in that case, Alignment has no effect).
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property Alignment() As VBRUN.AlignmentConstants
        Get
            ' Only MiddleRight reads as right-justified. Every other CheckAlign value, including
            ' the top and bottom variants, reads as left-justified.
            If(Me.CheckAlign = ContentAlignment.MiddleRight) Then
                Return VBRUN.AlignmentConstants.vbRightJustify
            Else
                Return VBRUN.AlignmentConstants.vbLeftJustify
            End If
        End Get
        Set(ByVal Value As VBRUN.AlignmentConstants)
            Select Case Value
                Case VBRUN.AlignmentConstants.vbLeftJustify
                    Me.CheckAlign = ContentAlignment.MiddleLeft
                Case VBRUN.AlignmentConstants.vbRightJustify
                    Me.CheckAlign = ContentAlignment.MiddleRight
                Case Else
                    ' Values outside the two constants leave CheckAlign unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' This refresh is needed because standard-style text alignment follows Alignment when
            ' UseTextAlignment is off.
            Me.SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' The VB6 Appearance property (flat or 3D).
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property Appearance() As VB6AppearanceConstants
        Get
            ' Only Flat maps to the VB6 flat appearance. Popup and System read as 3D.
            If FlatStyle = System.Windows.Forms.FlatStyle.Flat Then
                Return VB6AppearanceConstants.Flat
            Else
                Return VB6AppearanceConstants.ThreeD
            End If
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            Select Case (Value)
                Case VB6AppearanceConstants.Flat
                    Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD
                    Me.FlatStyle = System.Windows.Forms.FlatStyle.Standard
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The picture shown on the button if the button style is graphical.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(GetType(Image), Nothing)>
    Public Property Picture() As System.Drawing.Image
        Get
            Return m_Picture
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_Picture = Value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' The Style of the control affects how the control is drawn and how
    ''' it appears to the user.
    ''' </summary>
    <Category("Appearance")>
    <Localizable(True)>
    <RefreshProperties(RefreshProperties.All)>
    <DefaultValue(GetType(VBRUN.ButtonConstants), "0")>
    Public Property Style() As VBRUN.ButtonConstants
        Get
            Return m_Style
        End Get
        Set(ByVal Value As VBRUN.ButtonConstants)
            Select Case Value
                ' Only the two VB6 constants are accepted, and m_Style is stored before
                ' SetControlImage reads it through Style.
                Case VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical
                    m_Style = Value
                    If Value = VBRUN.ButtonConstants.vbButtonStandard Then
                        MyBase.Appearance = System.Windows.Forms.Appearance.Normal
                    Else
                        MyBase.Appearance = System.Windows.Forms.Appearance.Button
                    End If
                    SetControlImage()
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The button image shown when the button is actually pressed.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(GetType(Image), Nothing)>
    Public Property DownPicture() As System.Drawing.Image
        Get
            Return m_DownPicture
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_DownPicture = Value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' The button image shown when the button is disabled.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(GetType(Image), Nothing)>
    Public Property DisabledPicture() As System.Drawing.Image
        Get
            Return m_DisabledPicture
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_DisabledPicture = Value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' The background color of the control.
    ''' </summary>
    Public Shadows Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            ' The colour shown is derived from this stored value by SetControlImage and may be
            ' lighter, so it must be stored before the refresh.
            m_BackColor = Value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' The default member on the option control is the value. In a collection
    ''' of controls, one and only one should be True at a time. .NET requires
    ''' this to be part of the same parent and share TabStop conventions.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Value() As Boolean
        Get
            Return Me.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning only on a real change keeps CheckedChanged, and with it Click, from firing
            ' when Value is set to its current value.
            If Me.Checked <> Value Then
                Me.Checked = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Correct the tabstop value on VB6-like controls.
    ''' </summary>
    Private Sub EnsureTabStop()
        ' Only a checked button rebuilds the tab stops. Every VB6OptionButton in the same
        ' container then has TabStop equal to its Value, so only checked buttons can be reached
        ' with Tab.
        If Not Value Then Exit Sub
        ' A container that is not a Windows Forms control is skipped, and tab stops stay
        ' unchanged.
        Dim ctlVB6OptionButton = TryCast(Me.Container, System.Windows.Forms.Control)
        If ctlVB6OptionButton IsNot Nothing AndAlso ctlVB6OptionButton.HasChildren Then
            For Each ctl As System.Windows.Forms.Control In ctlVB6OptionButton.Controls
                Dim oOptionButton = TryCast(ctl, VB6OptionButton)
                If oOptionButton IsNot Nothing Then
                    oOptionButton.TabStop = oOptionButton.Value
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Simulates the VB6 behavior of an option button.
    ''' </summary>
    Private Sub SetControlImage()
        ' The colour is read from the shadowed BackColor, which is the stored m_BackColor, never
        ' from MyBase.BackColor. Repeated calls therefore start from the same base colour and do
        ' not lighten an already lightened colour.
        Dim clrBackColor As Color = Me.BackColor

        If Me.Style = VBRUN.ButtonConstants.vbButtonStandard Then
            ' The default UI on a Win32 application is the style of VB6
            MyBase.Appearance = System.Windows.Forms.Appearance.Normal

            ' The standard style canot have a graphic
            MyBase.Image = Nothing

            ' Make the checkbox text alignment the checkalign to get the same
            ' behavior as VB6.
            If Me.UseTextAlignment Then
                ' With UseTextAlignment the stored TextAlign wins over the VB6 rules in both
                ' styles.
                MyBase.TextAlign = Me.TextAlign
            ElseIf Me.Alignment <> VBRUN.AlignmentConstants.vbRightJustify Then
                ' Without UseTextAlignment, standard-style text follows Alignment: right-justified
                ' text for vbRightJustify, and left for anything else.
                MyBase.TextAlign = ContentAlignment.MiddleLeft  ' Force standard
            Else
                MyBase.TextAlign = ContentAlignment.MiddleRight
            End If
        Else
            MyBase.Appearance = System.Windows.Forms.Appearance.Button
            MyBase.ImageAlign = ContentAlignment.MiddleCenter

            ' Set the image on the button
            If Not Me.Enabled AndAlso Not Me.DisabledPicture Is Nothing Then
                MyBase.Image = Me.DisabledPicture
            ElseIf Me.Value AndAlso Not Me.DownPicture Is Nothing Then
                MyBase.Image = Me.DownPicture
            Else
                MyBase.Image = Me.Picture
            End If
            
            ' The default ImageAlign is center, and the text should appear
            ' below the image if there is one.
            If Me.UseTextAlignment Then
                MyBase.TextAlign = Me.TextAlign
            ElseIf (Not Me.Image Is Nothing) Then
                MyBase.TextAlign = ContentAlignment.BottomCenter
            Else
                MyBase.TextAlign = ContentAlignment.MiddleCenter
            End If

            ' Lighten the background color of a checked graphical button.
            If Me.Enabled AndAlso Me.Checked Then
                ' Each channel moves halfway toward 255, using integer division, and alpha is
                ' forced to 255. For example, R = 100 becomes 100 + (155 \ 2) = 177, and R = 240
                ' becomes 240 + 7 = 247. This applies only to an enabled, checked, graphical
                ' button.
                clrBackColor = Color.FromArgb( _
                        255, _
                         Math.Min(255, clrBackColor.R + (255 - clrBackColor.R) \ 2), _
                         Math.Min(255, clrBackColor.G + (255 - clrBackColor.G) \ 2), _
                         Math.Min(255, clrBackColor.B + (255 - clrBackColor.B) \ 2))
            End If
        End If
        ' Make sure to set the underlying control color so that it appears.
        MyBase.BackColor = clrBackColor
    End Sub

    ''' <summary>
    ''' VB6 option controls changed the available picture when disabled.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        ' The refresh runs after the base handler so that Enabled is already updated when
        ' DisabledPicture is chosen or the tint is applied.
        SetControlImage()
    End Sub

    ''' <summary>
    ''' The TextAlign method is used in place of the regular .NET text align
    ''' method in order for VB6's default positioning in standard mode and
    ''' default behavior when a picture is present.
    ''' </summary>
    <Category("Appearance")>
    <DefaultValue(ContentAlignment.MiddleLeft)>
    Shadows Property TextAlign() As ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            m_TextAlign = Value
            Me.SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Force using the UseTextAlignment property setting instead of the
    ''' VB6-style text alignment settings. The UseTextAlignment setting sync's
    ''' with the regular .NET property setting when changed; however, the
    ''' programmer's intention is taken to reflect VB6 behavior until this
    ''' property is set to True.
    ''' </summary>
    <Category("Appearance")>
    <Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior")>
    <DefaultValue(False)>
    Property UseTextAlignment() As Boolean
        Get
            Return m_UseTextAlignment
        End Get
        Set(ByVal Value As Boolean)
            m_UseTextAlignment = Value
            Me.SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' The SetTextAlignment method replaces the use of the TextAlign property
    ''' to set the option text alignment. If the Force parameter is True and
    ''' the UseTextAlignment is False (default setting), the TextAlign property
    ''' is set and UseTextAlignment is true in order to force the text align.
    ''' </summary>
    Public Sub SetTextAlignment(ByVal align As ContentAlignment, _
                  Optional ByVal force As Boolean = True)
        ' The UseTextAlignment setter reruns SetControlImage, which recomputes MyBase.TextAlign
        ' from the stored TextAlign or from the VB6 rules.
        Me.TextAlign = align
        Me.UseTextAlignment = force
    End Sub

    ''' <summary>
    ''' Do the default control heirarchy, then update the image controls.
    ''' </summary>
    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        ' Appearance, image, text alignment and colour are reapplied after the control moves to a
        ' new parent.
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Do the VB6 focus rectangle
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(False)>
    <Description("True if a dotted rectangle should be displayed when the control has the input focus")>
    Public Property DisplayFocusCues() As Boolean
        Get
            Return m_DisplayFocusCues
        End Get
        Set(ByVal value As Boolean)
            m_DisplayFocusCues = value
        End Set
    End Property

    ''' <summary>
    ''' Do the VB6 focus rectangle
    ''' </summary>
    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' The dotted focus rectangle follows only DisplayFocusCues, not the keyboard-cue state
            ' the base control would use.
            Return Me.DisplayFocusCues
        End Get
    End Property

    ''' <summary>
    ''' The color to be treated as Transparent in a bitmap with a backcolor.
    ''' </summary>
    <Category("Appearance")>
    <Localizable(True)>
    Public Property MaskColor() As Color
        Get
            Return m_MaskColor
        End Get
        Set(ByVal Value As Color)
            m_MaskColor = Value
            SetMaskColor()
        End Set
    End Property

    ''' <summary>
    ''' Default serialization for the MaskColor.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean
        ' The designer writes MaskColor only when it differs from Transparent_Color, which serves
        ' as the unset value.
        Return Not m_MaskColor.Equals(Transparent_Color)
    End Function

    ''' <summary>
    ''' Indicates whether the control should use the mask color when drawing.
    ''' </summary>
    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(False)>
    Public Property UseMaskColor() As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set(ByVal Value As Boolean)
            m_UseMaskColor = Value
            SetMaskColor()
        End Set
    End Property

    ''' <summary>
    ''' Sets the mask color for a transparent bitmap background.
    ''' </summary>
    Private Sub SetMaskColor()
        ' Check to see if masking is on
        If Me.UseMaskColor Then
            ' Masking needs three things: UseMaskColor on, a MaskColor different from
            ' Transparent_Color, and a BackgroundImage. It acts on BackgroundImage, not on Picture
            ' or the button image.
            Dim bmpMask As Bitmap

            ' Make sure there is a "real" mask color set, and a
            ' bitmap from which to get the image
            If Not Me.MaskColor.Equals(Transparent_Color) AndAlso _
                            Not (MyBase.BackgroundImage Is Nothing) Then
                ' Make a copy of the bitmap image
                bmpMask = New Bitmap(MyBase.BackgroundImage)

                ' Set the transparent color
                bmpMask.MakeTransparent(Me.MaskColor)
                ' The copy is masked, not the original bitmap. Each call masks the current
                ' BackgroundImage again, which after the first call is the previous copy.
                MyBase.BackgroundImage = bmpMask
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Caption property is set to the text that appears alongside the
    ''' option button by default.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = VB6Utils.SetCaption(Value)
        End Set
    End Property

    ''' <summary>
    ''' Set or return a value determining whether a control's text and
    ''' ClientRectangle are displayed from right to left instead of from
    ''' left to right.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(False), Localizable(True), Category("Appearance")>
    Public Shadows Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetRightToLeft(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' The Left, Top, Width and Height properties are in Twips by default
    ''' in VB6.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    ''' <summary>
    ''' The Left, Top, Width and Height properties are in Twips by default
    ''' in VB6.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' The Left, Top, Width and Height properties are in Twips by default
    ''' in VB6.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    ''' <summary>
    ''' The Left, Top, Width and Height properties are in Twips by default
    ''' in VB6.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Simulates the VB6 move method.
    ''' </summary>
    Public Sub Move(ByVal left As Single, _
            Optional ByVal top As Single = Single.MinValue, _
            Optional ByVal width As Single = Single.MinValue, _
            Optional ByVal height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument and keeps the current twip value, so that
        ' exact value can never be passed as a real coordinate or size.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        ' All four values are converted to pixels and applied in a single SetBounds call, so the
        ' control is moved and resized in one step.
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), _
                    VB6Utils.ToPixelY(Me, top, False, False), _
                    VB6Utils.ToPixelX(Me, width, True), _
                    VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Simulate the VB6 ZOrder method.
    ''' </summary>
    ''' <param name="position">False (or omitted) to place the object at the
    ''' front of the ZOrder. You can omit this argument only when using ZOrder
    ''' as a method; you cannot omit it if using ZOrder as a property. True to
    ''' place the object at the back of the ZOrder.</param>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' The default font for the given control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            ' A Font cannot be changed in place, so a new one is built with the current size and
            ' style. Nothing is built when the name is unchanged.
            If Value <> Me.FontName Then
                MyBase.Font = New System.Drawing.Font(Value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The size of the control font.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            ' The font is rebuilt only when the size changes, and the current name and style are
            ' kept.
            If Value <> Me.FontSize Then
                MyBase.Font = New System.Drawing.Font(MyBase.Font.Name, Value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether VB6-style bold italic is on or off.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property FontBold() As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether VB6-style italics is on or off.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether VB6-style strikethrough underline is on or off.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether VB6-style underline text is on or off.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    ''' <summary>
    ''' The current mouse pointer type for the control. If the type is vbCustom,
    ''' the pointer displayed is MouseIcon. The user can create custom mouse
    ''' pointers by loading an icon into the MouseIcon property. The default is
    ''' pointer type vbDefault.
    ''' </summary>
    <Browsable(False)>
    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As VBRUN.MousePointerConstants)
            ' The cursor is updated from the new pointer and the current icon before the pointer
            ' is stored.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    ''' <summary>
    ''' The current icon in use if the current mouse pointer is vbCustom
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <Browsable(False)>
    <DefaultValue(GetType(Icon), Nothing)>
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ' The cursor is updated from the current pointer and the new icon before the icon is
            ' stored.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property
#End Region

#Region "Dispatch Type Events"
    ''' <summary>
    ''' The Click event occurs when a user presses and then releases a
    ''' mouse button over an object.
    ''' </summary>
    Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
        ' Do the needed change for radiocontrol
        MyBase.OnCheckedChanged(e)

        ' Only the checked option button keeps the tab stop
        Me.EnsureTabStop()

        ' Skip the rest while the value is being reset
        If Me.IgnoreClickEvents Then Exit Sub

        ' Reset the image
        SetControlImage()

        ' The Click event is only dispatched when the value is checked
        If Me.Checked Then
            ' Click is raised only for the button that becomes checked. The sibling that is
            ' unchecked at the same time gets CheckedChanged but no Click.
            Me.OnClickEvent()
        End If
    End Sub

    ''' <summary>
    ''' The value of an option is only set one time, so to force it to use the
    ''' CheckChanged event the value has to be changed and then reset.
    ''' </summary>
    Public Sub ResetValue(Optional ByVal newValue As Boolean = False)
        ' While this flag is set, OnCheckedChanged still runs EnsureTabStop but skips both
        ' SetControlImage and the Click event for the two changes below.
        Me.IgnoreClickEvents = True
        ' Setting Checked to the opposite value first guarantees that the second assignment is a
        ' real change, so CheckedChanged runs even when the value already equals newValue.
        Me.Checked = Not newValue   ' Force a CheckChanged event
        Me.Checked = newValue
        ' The flag is cleared only after both assignments, so neither assignment raises Click.
        Me.IgnoreClickEvents = False
    End Sub

    ''' <summary>
    ''' The OnClick event.
    ''' </summary>
    Protected Overridable Sub OnClickEvent()
        ' The dispatcher raises events by name, so this string must match a declared event name
        ' exactly. The same applies to the other names passed to Raise and the Dispatch helpers.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' The DblClick event occurs when the left mouse button is pressed,
    ''' released, pressed and released again (typical mouse double-click
    ''' sequence) while the pointer is over an an object. DblClick event
    ''' procedures offer an alternative to two Click procedures.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        ' DblClick is raised after the base handler, matching the VB6 order of Click followed by
        ' DblClick.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' The MouseDown event occurs when a mouse button is pressed. MouseDown
    ''' differs from the Click event in the complexity of the information
    ''' returned by the event procedures for MouseDown. In Click, specifics
    ''' about the mouse are not returned to the procedure; however, they are
    ''' returned by MouseDown.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ''' <summary>
    ''' The MouseUp event occurs when a mouse button is released. MouseUp
    ''' differs from the Click event in the complexity of the information
    ''' returned by the event procedures for MouseUp. In Click, specifics
    ''' about the mouse are not returned to the procedure; however, they are
    ''' returned by MouseUp.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' The MouseMove event occurs continually as the mouse pointer moves over
    ''' an object.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
#End Region

#Region "Tool Tips"
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property
#End Region

#Region "StdCtrl"
    ''' <summary>
    ''' The hWnd property identifies the current control handle for the
    ''' underlying control.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property hWnd() As Integer
        Get
            ' The window handle is returned as an Integer, as VB6 code expects.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

#Region "Key Press Events"
    ''' <summary>
    ''' The KeyDown event occurs when a key is pressed when an object has the
    ''' input focus. KeyDown applies only to objects that receive information
    ''' from the keyboard, or input focus-a control or a form with no enabled
    ''' controls on it. To use the KeyDown and KeyUp events to identify
    ''' function keys, arrow keys, or other special keys, use the KeyCode
    ''' argument. It indicates which physical key was pressed. A Shift argument
    ''' also indicates whether the SHIFT, CTRL, or ALT keys are pressed.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    ''' <summary>
    ''' The KeyUp event occurs when a key is released while an object has the input
    ''' focus. KeyUp applies only to objects that receive information from the
    ''' keyboard, or input focus-a control or a form with no enabled controls on
    ''' it. To use the KeyDown and KeyUp events to identify function keys, arrow
    ''' keys, or other special keys, use the KeyCode argument. It indicates which
    ''' physical key was pressed. A Shift argument also indicates whether the SHIFT,
    ''' CTRL, or ALT keys are pressed.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    ''' <summary>
    ''' The KeyPress event occurs when you press and release a key on the keyboard.
    ''' The event returns the character that was entered. It occurs when an object
    ''' or control has the focus.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
#End Region

    ''' <summary>
    ''' The SetFocus method moves the focus to the specified form or control.
    ''' </summary>
    Public Sub SetFocus()
        ' The result of Focus is discarded, so callers cannot tell whether the focus moved.
        MyBase.Focus()
    End Sub

    ''' <summary>
    ''' The GotFocus event occurs when an object receives the focus, either when
    ''' the user tabs to the object or when the SetFocus method is invoked in code.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        ' AutoCheckOnFocus is shared, so this applies to every option button in the process.
        ' Checking happens before GotFocus is raised, so CheckedChanged and Click reach handlers
        ' ahead of GotFocus.
        If (AutoCheckOnFocus AndAlso Me.Enabled) Then Checked = True
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' The auto check on focus property can be set to true to force the control
    ''' to automatically check the value of the option control when the control
    ''' receives the focus. In VB6 the OptionButton.Value property is set when
    ''' the control receives the focus; however, when you emulate this behavior
    ''' in a .NET environment the underlining CheckChanged event is not mimicked
    ''' because changing the focus does not change the value of the OptionButton.
    ''' </summary>
    Public Shared Property AutoCheckOnFocus() As Boolean
        Get
            ' The value is shared by all instances and defaults to False.
            Return m_AutoCheckOnFocus
        End Get
        Set(ByVal value As Boolean)
            m_AutoCheckOnFocus = value
        End Set
    End Property

    ''' <summary>
    ''' The LostFocus event occurs when an object loses the focus, either when the
    ''' user tabs away from it or the SetFocus method is invoked on the other object.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' The Validate event occurs when a control loses the focus and its
    ''' contents are being validated.
    ''' <remarks>If the CausesValidation property has been set to false for the
    ''' control at design time, validation is not performed and the Validating event
    ''' is not fired for the control when the focus shifts to the control.</remarks>
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        ' The base handler runs first, so anything it sets on e, such as Cancel, is seen by the
        ' VB6 Validate subscribers.
        MyBase.OnValidating(e)

        ' Dispatch the Validate event to all monitoring subscribers
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Context Help"
    ''' <summary>
    ''' Context id for a context PopUp help.
    ''' </summary>
    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    ''' <summary>
    ''' Help context ID for a context "What is this?" help.
    ''' </summary>
    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the "What is This?" help for this control.
    ''' </summary>
    Public Sub ShowWhatsThis()
        ' The help file comes from the application setting, and both help IDs are passed so that
        ' the helper can choose between them.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The .NET framework sends a helprequested message for all help check
    ''' methods - popup help, F1, ToolTips, "what's this"), etc. Each one of
    ''' the others can be processed through a different event - ToolTip for
    ''' ToolTips, QueryUnload for the close box and WM_HELP for Popup, F1,
    ''' "What's This", etc. To simplify the use of the different help
    ''' techniques, "Whats This" and Popup checks are always done. If the ID
    ''' is non-zero, then that help is assumed to be active. 
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' ShowHelp returning True means the help was handled. The base HelpRequested event is
        ' raised only when it returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle,
                Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region "Drag/Drop"
    ''' <summary>
    ''' Fires when a user drags data out of a control.
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' Fires when the last packet of OLE data has been accepted by a target
    ''' component.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    ''' Occurs when the mouse moves over a window in a drag-and-drop operation.
    ''' </summary>
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    ''' Allows the source component to give visual feedback to the user during
    ''' an OLE drag-and-drop action.
    ''' </summary>
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    ''' Occurs when a component receives data when an OLE drag/drop operation
    ''' occurs.
    ''' </summary>
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    ''' Supports the implementation of drag-and-drop and OLE drag-and-drop
    ''' operations.
    ''' </summary>
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Use this method to manually initiate an OLE drag/drop operation. For
    ''' more information see Automatic OLE drag and drop.
    ''' </summary>
    Public Shadows Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Sets or returns a value (or constant) that controls drop (target)
    ''' operations in drag-and-drop situations
    ''' </summary>
    <Localizable(True)>
    <Category("Behavior")>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value

            ' Any drop mode other than vbOLEDropNone turns on AllowDrop, so drag events only reach
            ' this control when a mode is set.
            Me.AllowDrop = _
                        (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ''' <summary>
    ''' The .NET DragEnter event is analogous to the VB6 DragOver event.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        Me.ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    ''' <summary>
    ''' The .NET DragOver event is dispatched as a VB6 drag over with the
    ''' vbOver state.
    ''' </summary>
    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        Me.ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' The DragLeave event does not have drag args in .NET, so an empty
    ''' DragEventArgs is passed on.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' The leave state carries no data, a zero key state and coordinates (0, 0), and allows all
        ' effects. Handlers must not read Data for vbLeave.
        Dim e2 As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        Me.ProcessDragOver(e2, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ''' <summary>
    ''' Dispatches the drop of the dragged data on the control.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        Me.ProcessDragDrop(e)
    End Sub

    ''' <summary>
    ''' Dispatches the VB6 OLE drag over event for the given state.
    ''' </summary>
    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, _
                    ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' Dispatches the VB6 OLE drag drop event when the objects are dropped
    ''' on the control.
    ''' </summary>
    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    ''' <summary>
    ''' The icon displayed while the control is dragged.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <DefaultValue(GetType(Icon), Nothing)>
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            m_DragIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Indicate if manual or automatic drag-and-drop is to be used with
    ''' a specific control. For more information see DragMode on ALT-F1 help.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            ' The current mode and the mouse-move handler used for automatic dragging are passed
            ' to SetDragMode, and m_DragMode is not assigned in this setter.
            VB6Utils.SetDragMode(Me, Value, m_DragMode, _
                                AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' Simulates/implements the VB6 Drag method call.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Fires when a drop occurs on the control from the drag operation after
    ''' automatic drag behavior or after manual drag behavior is initiated.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ''' <summary>
    ''' Fires when in automatic drag-and-drop behavior and a drag operation
    ''' lands on the control.
    ''' </summary>
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Used to automatically initiate a drag and drop process if enabled.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' This is the mouse-move handler passed to SetDragMode, used to start an automatic drag.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Widening Operators"
    ''' <summary>
    ''' Converts a Variant to a component.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6OptionButton
        ' Converts a VB6Variant holding an option button back to this type.
        Return VB6Variant.ConvertToType(Of VB6OptionButton)(var)
    End Operator

    ''' <summary>
    ''' Converts a component to a Variant
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6OptionButton) As VB6Variant
        ' Wraps this control in a VB6Variant so that it can be passed where VB6 code expects a
        ' Variant.
        Return VB6Variant.ConvertFromType(Of VB6OptionButton)(obj)
    End Operator
#End Region

End Class
