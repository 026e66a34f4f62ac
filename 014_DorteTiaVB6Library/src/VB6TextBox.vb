' Adapts a Windows Forms TextBox to a classic VB-style programming surface: properties take VB
' constants, VB units and VB string conventions and are mapped onto the base TextBox members,
' while events are raised through VB6EventDispatcher or VB6Utils after the base handlers have run.
' Text edits flow through OnTextChanged, which sets DataChanged and raises Change. When focus
' leaves, the Leave handler pushes the value to the real data source, which the DataSource and
' DataMember setters resolve from their pair of values. Appearance and BorderStyle share one
' derivation of the base border. MousePointer and MouseIcon feed one cursor computation. Classic
' drag, OLE drag-and-drop and DDE are delegated to VB6Utils helpers and to a DDEHelper that is
' created on first use.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.VBRUN

''' <summary>
''' Implements the VBTextBox control
''' </summary>
<ToolboxItem(True),
VB6Object("VB.TextBox", DefaultMember:="Text", IgnoreMembers:="", TranslateProperties:="Locked=ReadOnly,PasswordChar=PasswordChar_,MultiLine=Multiline,IMEMode=ImeMode")> _
<DefaultEvent("Change")> _
Public Class VB6TextBox
    Inherits TextBox
    Implements IVB6Control
    Implements IVB6BoundControl
    Implements IVB6DragDropSource
    Implements IClassicDragDrop

    ''' <summary>
    ''' Returns the instance typed as a plain TextBox, so callers reach the base members that this
    ''' class shadows, such as the pixel-based Integer Left instead of the Single Left declared
    ''' here.
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property NetObject() As TextBox
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Alignment() As AlignmentConstants
        Get
            ' Each of the three HorizontalAlignment values has its own case, so every base
            ' alignment maps back to one VB alignment constant.
            Select Case MyBase.TextAlign
                Case HorizontalAlignment.Left : Return AlignmentConstants.vbLeftJustify
                Case HorizontalAlignment.Right : Return AlignmentConstants.vbRightJustify
                Case HorizontalAlignment.Center : Return AlignmentConstants.vbCenter
            End Select
        End Get
        Set(ByVal value As AlignmentConstants)
            ' Assigning the current alignment returns early, so a no-op assignment neither touches
            ' TextAlign nor raises Change.
            If value = Me.Alignment Then Exit Property
            Select Case value
                Case AlignmentConstants.vbLeftJustify : MyBase.TextAlign = HorizontalAlignment.Left
                Case AlignmentConstants.vbRightJustify : MyBase.TextAlign = HorizontalAlignment.Right
                Case AlignmentConstants.vbCenter : MyBase.TextAlign = HorizontalAlignment.Center
                ' Constants other than the three handled ones are reported through
                ' VB6Errors.InvalidPropertyValue instead of being mapped.
                Case Else : VB6Errors.InvalidPropertyValue()
            End Select
            ' Change is raised here even though the text is untouched, so Change handlers also run
            ' after an alignment change.
            VB6EventDispatcher.Raise(Me, "Change")
        End Set
    End Property

#Region "Borders"
    ''' <summary>
    ''' Appearance and BorderStyle are stored separately from the base BorderStyle because the base
    ''' value is derived from both of them together in SetBorderStyle.
    ''' </summary>
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    ''' <summary>
    ''' Indicates whether the control should be painted flat or 3D.
    ''' </summary>
    <DefaultValue(GetType(VB6AppearanceConstants), "1"), Category("Appearance"), Localizable(True)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            ' Only Flat and ThreeD are accepted as values; anything else goes to
            ' InvalidPropertyValue.
            If Value <> VB6AppearanceConstants.Flat AndAlso Value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue()
            End If
            ' An unchanged value skips the recomputation of the base border.
            If m_Appearance = Value Then Exit Property
            m_Appearance = Value
            SetBorderStyle()
        End Set
    End Property

    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    ''' <summary>
    ''' Indicates whether the control should have a border or not.
    ''' </summary>
    <DefaultValue(GetType(VB6BorderStyleConstants), "1"), Category("Appearance"), Localizable(True)> _
    Public Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are accepted, which matches the two border states that
            ' SetBorderStyle distinguishes.
            If Value <> VB6BorderStyleConstants.None AndAlso Value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue()
            End If
            If m_BorderStyle = Value Then Exit Property
            m_BorderStyle = Value
            SetBorderStyle()
        End Set
    End Property

    ''' <summary>
    ''' None wins regardless of Appearance. Otherwise, Flat yields a single-line border and ThreeD
    ''' yields the sunken 3D border. For example, BorderStyle FixedSingle with Appearance Flat gives
    ''' FixedSingle, and the same BorderStyle with ThreeD gives Fixed3D.
    ''' </summary>
    Private Sub SetBorderStyle()
        If Me.BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        ElseIf Me.Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Locked is a direct alias of the base ReadOnly flag, and the class attribute's
    ''' TranslateProperties maps Locked to ReadOnly as well.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property [Locked]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' SelLength is a pass-through to SelectionLength, measured from the current SelStart.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelLength() As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            MyBase.SelectionLength = Value
        End Set
    End Property

    ''' <summary>
    ''' In the setter, the caret moves to the new start, the caret is scrolled into view, and the
    ''' selection then collapses to zero length. A caller that wants a range therefore sets SelStart
    ''' first and SelLength afterwards.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelStart() As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            MyBase.SelectionStart = Value
            MyBase.ScrollToCaret()
            MyBase.SelectionLength = 0
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelText() As String
        Get
            Return MyBase.SelectedText
        End Get
        Set(ByVal Value As String)
            ' The current selection is replaced, or the text is inserted at the caret when nothing
            ' is selected. A Nothing value is normalized by FixNullString first.
            MyBase.SelectedText = Functions.FixNullString(Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the base text unchanged. The setter normalizes Nothing and enforces
    ''' MaxLength, because the base MaxLength limits only typed input and not assigned text.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            value = VB6Support.FixNullString0(value)
            ' With MaxLength 0 there is no limit. With MaxLength 5, assigning "abcdefg" stores
            ' "abcde", because Remove(5) drops everything from index 5 onward.
            If Me.MaxLength > 0 AndAlso value.Length > Me.MaxLength Then
                value = value.Remove(Me.MaxLength)
            End If
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates which type of scrollbar should show up in the textbox.
    ''' </summary>
    <DefaultValue(GetType(ScrollBarConstants), "0")> _
    <Category("Appearance")> _
    <Localizable(True)> _
    Public Shadows Property ScrollBars() As ScrollBarConstants
        Get
            ' Both falls into Case Else, which covers the one base value that is not listed.
            Select Case MyBase.ScrollBars
                Case Windows.Forms.ScrollBars.None : Return ScrollBarConstants.vbSBNone
                Case Windows.Forms.ScrollBars.Horizontal : Return ScrollBarConstants.vbHorizontal
                Case Windows.Forms.ScrollBars.Vertical : Return ScrollBarConstants.vbVertical
                Case Else : Return ScrollBarConstants.vbBoth
            End Select
        End Get
        Set(ByVal value As ScrollBarConstants)
            ' Unknown constants are reported as invalid. In that case the word-wrap line below
            ' reads whatever ScrollBars value is already set.
            Select Case value
                Case ScrollBarConstants.vbSBNone : MyBase.ScrollBars = Windows.Forms.ScrollBars.None
                Case ScrollBarConstants.vbHorizontal : MyBase.ScrollBars = Windows.Forms.ScrollBars.Horizontal
                Case ScrollBarConstants.vbVertical : MyBase.ScrollBars = Windows.Forms.ScrollBars.Vertical
                Case ScrollBarConstants.vbBoth : MyBase.ScrollBars = Windows.Forms.ScrollBars.Both
                Case Else : VB6Errors.InvalidPropertyValue()
            End Select
            ' Word wrap is on when no horizontal bar is shown, that is with None or with the
            ' vertical bar alone. With Horizontal or Both it is off so the horizontal bar can
            ' scroll.
            MyBase.WordWrap = MyBase.ScrollBars = Windows.Forms.ScrollBars.Vertical OrElse MyBase.ScrollBars = Windows.Forms.ScrollBars.None
        End Set
    End Property

    ''' <summary>
    ''' Fires when the text of the TextBox changes.
    ''' </summary>
    Public Event Change As VB6EventHandler

    ''' <summary>
    ''' The base runs first, so TextChanged subscribers fire before Change. Any actual text change
    ''' marks DataChanged, whether it comes from typing, from the Text setter, or from BoundValue
    ''' writes made by the data source.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        Me.DataChanged = True
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

#Region "Text and caption"
    ''' <summary>
    ''' Exposes the mask as a VB string. A null character in the base property reads back as an
    ''' empty string, and any other character reads back as a one-character string.
    ''' </summary>
    <Browsable(False)> _
    Public Shadows Property PasswordChar() As String
        Get
            If Asc(MyBase.PasswordChar) <> 0 Then Return MyBase.PasswordChar
            Return ""
        End Get
        Set(ByVal Value As String)
            ' Only the first character is kept: "*#" sets '*'. An empty string or Nothing sets the
            ' base mask to the null character, which turns masking off.
            Value = Functions.FixNullString(Value)
            If Value.Length > 0 Then
                MyBase.PasswordChar = Value.Chars(0)
            Else
                MyBase.PasswordChar = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' This Char-typed form is the one the designer serializes, because TranslateProperties maps
    ''' PasswordChar to PasswordChar_. It is hidden from the editor, and it shares the same base
    ''' storage as the string PasswordChar.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(ControlChars.NullChar)> _
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Shadows Property PasswordChar_() As Char
        Get
            Return MyBase.PasswordChar
        End Get
        Set(ByVal value As Char)
            MyBase.PasswordChar = value
        End Set
    End Property

    ''' <summary>
    ''' Re-declared only so that it can implement IVB6Component.Name; it reads and writes the base
    ''' Name.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Not stored on the control; VB6Utils.GetControlIndex computes it on every read.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Both reading and moving the container are delegated to VB6Utils, so the control has no
    ''' container field of its own.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
#End Region

    Public Event Validate As VB6CancelEventHandler
    ''' <summary>
    ''' The base Validating handlers run first. The same CancelEventArgs then goes to
    ''' DispatchValidate, so both the .NET and the VB-style handlers act on a single Cancel flag.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#Region "Size and position"
    ''' <summary>
    ''' Positions and sizes are exposed in VB units. The getters convert from pixels with FromPixelX
    ''' or FromPixelY, and the setters convert back with ToPixelX or ToPixelY.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            ' The size conversions pass True as a third argument, as the size arguments in Move
            ' do, while the position conversions omit it.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True)
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always)> _
    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Omitted values are read back through the VB-unit properties. For example, Move(100)
        ' keeps the current Top, Width and Height and changes only Left.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four values are converted back to pixels and applied in one SetBounds call, instead
        ' of as four separate property assignments.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left), VB6Utils.ToPixelY(Me, top), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True))
    End Sub

    ''' <summary>
    ''' Position 0 is the default and is passed straight to VB6Utils.ZOrder.
    ''' </summary>
    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub
#End Region

#Region "Font handling"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            ' Returning early on an unchanged name avoids building a new Font object.
            If Value = Me.FontName Then Exit Property
            ' Fonts are immutable, so a new Font is built that copies the current size and style
            ' and uses the new name.
            Me.Font = New Font(Value, Me.Font.Size, Me.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            If Value = Me.FontSize Then Exit Property
            ' Same approach as FontName: a new Font with the current name and style and the new
            ' size.
            Me.Font = New Font(Me.Font.Name, Value, Me.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows Property FontBold() As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' Each style flag setter delegates to SetVB6FontStyle with its own FontStyle bit,
            ' which leaves the other style bits to that helper.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows Property FontItalic() As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows Property FontStrikethru() As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Shadows Property FontUnderline() As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property
#End Region

#Region "Mouse handling"
    ''' <summary>
    ''' Cursor style that will be shown when the mouse will be over the control.
    ''' </summary>
    <DefaultValue(GetType(MousePointerConstants), "0")> _
    <Browsable(False)> _
    Public Shadows Property MousePointer() As MousePointerConstants
        Get
            ' Pointer and icon are stored in their own fields because the cursor depends on both.
            ' Each setter passes the other's stored value to SetMouseCursor.
            Return m_MousePointer
        End Get
        Set(ByVal Value As MousePointerConstants)
            ' SetMouseCursor gets the new pointer together with the current icon, and only then is
            ' the new pointer stored.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault

    ''' <summary>
    ''' Icon that will be shown as cursor when the mouse will be over the control.
    ''' </summary>
    <DefaultValue(GetType(Icon), Nothing)> _
    <Browsable(False)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    Public Shadows Property MouseIcon() As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' SetMouseCursor gets the current pointer together with the new icon before the icon
            ' field is updated.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Icon

    ''' <summary>
    ''' Fires when the user clicks the control.
    ''' </summary>
    Public Event Click As VB6EventHandler
    ''' <summary>
    ''' Click is raised from OnMouseClick, so it follows the mouse clicks that the base control
    ''' reports.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Event KeyDown As VB6KeyEventHandler
    ''' <summary>
    ''' Key events follow the same order as the mouse events: the base handlers first, then VB6Utils
    ''' dispatches the VB-style event under the given name with the same KeyEventArgs.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Event KeyPress As VB6KeyPressEventHandler
    ''' <summary>
    ''' KeyPress uses its own dispatcher, because the VB KeyPress handler type differs from the
    ''' KeyDown/KeyUp one.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Event MouseDown As VB6MouseEventHandler
    ''' <summary>
    ''' Mouse events pass the original MouseEventArgs and the VB event name to DispatchMouseEvent
    ''' after the base handling.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
#End Region

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String
        Get
            ' The tooltip is not stored on the control; VB6Utils both reads and writes it.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property hWnd() As Integer
        Get
            ' The handle is obtained through VB6Utils and returned as an Integer, not as the base
            ' IntPtr.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Set the focus to the control.
    ''' </summary>
    Public Overloads Sub SetFocus()
        ' The Boolean result of Focus is discarded, so a caller cannot tell whether focus was
        ' actually taken.
        MyBase.Focus()
    End Sub

    Public Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' GotFocus and LostFocus are raised after the base focus handling.
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#Region "RightToLeft"
    <Category("Appearance"), _
    DefaultValue(False), _
    Localizable(True), _
    Browsable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overloads Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Set to True by OnTextChanged. Nothing in this class sets it back to False, so clearing it is
    ''' left to users of IVB6BoundControl.
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal Value As Boolean)
            m_DataChanged = Value
        End Set
    End Property
    Private m_DataChanged As Boolean = False

    <DefaultValue(""), Category("Data")> _
    Public Overloads Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            ' DataField normalizes Nothing and then calls SetDataField on every assignment,
            ' including when the value is unchanged.
            m_DataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily on first read. Assigning Nothing makes the next read create a fresh
            ' VB6StdDataFormat.
            If Me.m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat

    <DefaultValue(""), Category("Data")> _
    Public Overloads Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            ' DataMember and DataSource both re-resolve the real data source from the current
            ' pair. Either one can therefore be set first, and the resolution is redone after each
            ' assignment.
            m_DataMember = VB6Support.FixNullString0(value)
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    <TypeConverter(GetType(DataSourceConverter)), Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue(GetType(Object), Nothing), Category("Data")> _
    Public Shadows Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private m_DataSource As Object = Nothing

    <Browsable(False), _
    DefaultValue("")> _
     Property DataFormatValues() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' Stores whatever SetDataFormatValues returns, which need not be the string that was
            ' passed in.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""

    ''' <summary>
    ''' Holds the resolved source used by BoundPropertyChanged. It is also passed to
    ''' SetRealDataSource by both the DataSource and DataMember setters.
    ''' </summary>
    Private m_RealDataSource As IVB6DataSource = Nothing
    ''' <summary>
    ''' Private, yet it implements an interface member, so only code holding the control as
    ''' IVB6BoundControl can read or replace it.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Reads return the current text. Writes convert the value to String and then go through the
    ''' Text setter, so null normalization and MaxLength truncation apply. With MaxLength 3, a value
    ''' converting to "12345" becomes "123". Because the text changes, DataChanged becomes True.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    ''' <summary>
    ''' Runs on Leave, so edits reach the data source when focus leaves the control, not on every
    ''' keystroke. The call is skipped while no real data source has been resolved, and DataChanged
    ''' is not checked first.
    ''' </summary>
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If Me.RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

#Region "Help"
    ''' <summary>
    ''' ID for the current context help topic.
    ''' </summary>
    <Localizable(True)> _
        <DefaultValue(0)> _
    <Category("Help")> _
    Public Overloads Property HelpContextID() As Integer
        Get
            ' Stored only here. ShowWhatsThis and OnHelpRequested pass it, along with
            ' WhatsThisHelpID, to the help helpers.
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ''' <summary>
    ''' ID for the What's this help topic.
    ''' </summary>
    <Localizable(True)> _
    <DefaultValue(0)> _
    <Category("Help")> _
    Public Overloads Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Show the control's "What's This" help topic from the help file.
    ''' </summary>
    Public Overloads Sub ShowWhatsThis()
        ' Uses the application help file and the control's window handle. Reading Handle creates
        ' the window if it does not exist yet.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Falls back to the base handling, which raises the .NET HelpRequested event, only when
        ' VB6Utils.ShowHelp reports False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region "Drag and drop"
    <Category("DragDrop")> _
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    Public Shadows Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            ' The icon is only stored here; the drag helpers read it through
            ' IClassicDragDrop.DragIcon.
            Return m_DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            m_DragIcon = Value
        End Set
    End Property
    Private m_DragIcon As Bitmap = Nothing

    <Category("DragDrop")> _
    <DefaultValue(GetType(DragModeConstants), "0")> _
    Public Shadows Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As DragModeConstants)
            ' The setter does not assign m_DragMode directly. It passes the current mode and the
            ' Control_MouseMoveDD callback to SetDragMode.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As DragModeConstants = DragModeConstants.vbManual

    ''' <summary>
    ''' Calling Drag with no argument begins a drag; other DragConstants are passed to StartDragDrop
    ''' unchanged.
    ''' </summary>
    Public Shadows Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Mouse moves are passed to CheckAutomaticDrag, which makes the decision with no extra data
    ''' argument.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "OLE Drag and Drop"
    <DefaultValue(GetType(OLEDragConstants), "0"), _
    Localizable(True), _
    Category("Behavior")> _
    Public Shadows Property OLEDragMode() As OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal Value As OLEDragConstants)
            ' Follows the DragMode pattern, with Control_MouseMove as the callback and the current
            ' OLE mode passed to SetOLEDragMode.
            VB6Utils.SetOLEDragMode(Me, Value, m_OLEDragMode, AddressOf Control_MouseMove)
        End Set
    End Property
    Private m_OLEDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    Public Shadows Sub OLEDrag()
        ' Starts an OLE drag with no data object; the data is filled in later through the OLEStart
        ' implementation below.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    <DefaultValue(GetType(OLEDropConstants), "0"), _
    Category("Behavior"), _
    Localizable(True)> _
    Public Shadows Property OLEDropMode() As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As OLEDropConstants)
            m_OLEDropMode = Value
            ' Any mode other than None turns on AllowDrop. Without it, the base would not raise
            ' the drag events that feed ProcessDragOver and ProcessDragDrop.
            Me.AllowDrop = (Value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Enter and Over share one path and differ only in the state constant passed.
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no drag arguments, so a placeholder is built with no data, zero key
        ' state and zero coordinates, and All as both allowed and current effect. This lets the
        ' leave state reuse ProcessDragOver.
        Dim e2 As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(e2, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As DragOverConstants)
        ' Text is the format that ProcessOLEDragOver receives for this control, along with the
        ' drop mode and the state.
        VB6Utils.ProcessOLEDragOver(Me, Me.OLEDropMode, DataFormats.Text, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' Drops are ignored in design mode, so neither the text nor the events are affected there.
        If VB6Utils.IsDesignMode Then Exit Sub
        ' In automatic mode, dropped text replaces the current selection or is inserted at the
        ' caret. Data without a text format is silently ignored. In the other modes the drop is
        ' handed to the VB OLEDragDrop dispatch instead.
        If Me.OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            If e.Data.GetDataPresent(DataFormats.Text, True) Then
                Me.SelectedText = CStr(e.Data.GetData(DataFormats.Text, True))
            End If
        Else
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, Me.OLEDragMode, e)
    End Sub


    ''' <summary>
    ''' Offers data only when something is selected. The selected text goes in as text format, with
    ''' copy and move both allowed. With an empty selection, the data and effects are left as
    ''' received.
    ''' </summary>
    Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If Me.SelectedText.Length > 0 Then
            data.SetData(Me.SelectedText, VBRUN.ClipBoardConstants.vbCFText)
            effects = DragDropEffectsConstants.vbDropEffectCopy Or DragDropEffectsConstants.vbDropEffectMove
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        ' Removing the selection completes a move. Only an effect equal to Move alone clears it;
        ' copy and other values leave the text intact.
        If effects = VBRUN.DragDropEffectsConstants.vbDropEffectMove Then Me.SelectedText = ""
    End Sub
#End Region

#Region "DDE"
    ''' <summary>
    ''' DDE automatic info management object.
    ''' </summary>
    Friend ReadOnly Property DDEHelper() As DDEHelper
        Get
            ' Created on first access, so the DDEHelper exists only once one of the Link members
            ' is used.
            If m_DDEHelper Is Nothing Then m_DDEHelper = New DDEHelper(Me)
            Return m_DDEHelper
        End Get
    End Property
    Private m_DDEHelper As DDEHelper

    <DefaultValue(CShort(0)), _
    Category("DDE")> _
    Public Shadows Property LinkMode() As Short
        Get
            ' The Link properties keep no state of their own; each one reads and writes the
            ' DDEHelper.
            Return Me.DDEHelper.LinkMode
        End Get
        Set(ByVal Value As Short)
            Me.DDEHelper.LinkMode = Value
        End Set
    End Property

    <DefaultValue(""), _
    Category("DDE")> _
    Public Shadows Property LinkTopic() As String
        Get
            Return Me.DDEHelper.LinkTopic
        End Get
        Set(ByVal Value As String)
            Me.DDEHelper.LinkTopic = Value
        End Set
    End Property

    Public Event LinkClose As VB6EventHandler
    Public Event LinkOpen As VB6ByrefShortEventHandler
    <Obsolete("The LinkError event isn't supported. This event never fires in converted .NET projects."), _
    VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
    Public Event LinkError As VB6ByrefShortEventHandler

    <DefaultValue(""), _
    Category("DDE")> _
    Public Shadows Property LinkItem() As String
        Get
            Return Me.DDEHelper.LinkItem
        End Get
        Set(ByVal Value As String)
            Me.DDEHelper.LinkItem = Value
        End Set
    End Property

    <DefaultValue(CShort(50)), _
    Category("DDE")> _
    Public Shadows Property LinkTimeout() As Short
        Get
            Return Me.DDEHelper.LinkTimeout
        End Get
        Set(ByVal Value As Short)
            Me.DDEHelper.LinkTimeout = Value
        End Set
    End Property

    ''' <summary>
    ''' The Link methods forward straight to the DDEHelper; this class adds no checks of its own.
    ''' </summary>
    Public Shadows Sub LinkExecute(ByVal command As String)
        Me.DDEHelper.LinkExecute(command)
    End Sub

    Public Shadows Sub LinkPoke()
        Me.DDEHelper.LinkPoke()
    End Sub

    Public Shadows Sub LinkRequest()
        Me.DDEHelper.LinkRequest()
    End Sub

    Public Shadows Sub LinkSend()
        Me.DDEHelper.LinkSend()
    End Sub

    Public Event LinkNotify As VB6EventHandler
#End Region

#Region "Operator overloading"
    ''' <summary>
    ''' Converts a VB6Variant to this control through ConvertToType. Because it is declared
    ''' Widening, the conversion is implicit even under Option Strict.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6TextBox
        Return VB6Variant.ConvertToType(Of VB6TextBox)(var)
    End Operator
    ''' <summary>
    ''' Wraps the control in a VB6Variant through ConvertFromType, so the control can be assigned
    ''' where a VB6Variant is expected.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6TextBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6TextBox)(obj)
    End Operator
#End Region

End Class
