' Wraps the .NET masked text box so it behaves like a classic masked edit control. The classic
' mask is kept as assigned and also converted to .NET mask syntax. The converted mask, plus any
' saved text, is put on the base control when it gains focus or becomes visible. After a complete
' entry loses focus with a Format set, the mask is removed and the formatted string is shown,
' while the raw text waits in SaveFocusText for the next Enter. The shared ignoreChange flag keeps
' these internal text swaps from raising Change or setting DataChanged. Keys, rejected input,
' focus, validation, help, binding and drag-and-drop are forwarded to helper dispatchers as
' classic-style events.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Imports Events = DorteTia.VB6Library.Events

''' <include file='Help.xml' path='Help/Control[@name="MaskEdBox"]/*'/>
<VB6Object("MSMask.MaskEdBox", DefaultMember:="Text", IgnoreMembers:="Bindings|ClipText|PromptInclude", DefaultPropertyValues:="AllowPrompt=False,ResetOnPrompt=False,ResetOnSpace=False", TranslateProperties:="AllowPrompt=AllowPromptAsInput")> _
<DefaultEvent("Change")> _
<ToolboxItem(True)> _
Public Class VB6MaskEdBox
    Inherits MaskedTextBox
    Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

    Public Sub New()
        ' Starts in step with HideSelection, whose default is True; the HideSelection setter keeps
        ' the two flags equal from then on.
        HidePromptOnLeave = True
    End Sub

    '--- exposing the underlying control

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property NetObject() As MaskedTextBox
        Get
            ' The control is itself the .NET masked text box, so the underlying object is this
            ' same instance.
            Return Me
        End Get
    End Property

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        ' At design time the Mask setter shows the raw classic mask as text, so no text or mask
        ' swapping is done here.
        If VB6Utils.IsDesignMode Then Exit Sub

        If Me.Visible Then
            Try
                '// Restore the text when the control is made visible again
                '// (i.e., at construction time)
                ignoreChange = True
                ' A pending SaveFocusText, for example the empty prompt layout stored by the Mask
                ' setter before the control was first shown, becomes the real base text. It is
                ' then cleared so the Text getter reads the base text again.
                If SaveFocusText IsNot Nothing Then
                    MyBase.Text = SaveFocusText
                    SaveFocusText = Nothing
                End If
                '// Restore the .NET mask
                SetNetMask()
            Finally
                ' Reset in Finally so that a failure while restoring never leaves Change events
                ' suppressed.
                ignoreChange = False
            End Try
        End If
    End Sub

    '-- IVB6Control
    Public Overloads Property Name() As String _
        Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short _
        Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Container() As Object _
        Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Parent() As Object _
        Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    '-- other VB6 properties and methods

    Private m_AutoTab As Boolean = False
    ''' <include file='Help.xml' path='Help/Control/Property[@name="AutoTab"]/*'/>
    <Localizable(True)> _
    <DefaultValue(False)> _
    <Category("Behavior")> _
    Public Property AutoTab() As Boolean
        Get
            Return m_AutoTab
        End Get
        Set(ByVal Value As Boolean)
            ' Only OnTextChanged reads this flag; it moves focus to the next control once the mask
            ' is full.
            m_AutoTab = Value
        End Set
    End Property

    <Localizable(True), RefreshProperties(RefreshProperties.All)> _
    <DefaultValue(False)> _
    <Category("Behavior")> _
    Public Property AllowPrompt() As Boolean
        Get
            ' Reads True only when both base flags are set, so a state where just one was changed
            ' elsewhere reads as False. The setter always writes both together.
            Return AllowPromptAsInput AndAlso ResetOnPrompt
        End Get
        Set(ByVal value As Boolean)
            AllowPromptAsInput = value
            ResetOnPrompt = value
        End Set
    End Property

    Private m_MaxLength As Short = 0
    ''' <include file='Help.xml' path='Help/Control/Property[@name="MaxLength"]/*'/>
    <VB6Annotation(WarningID:=VB6WarningID.MaskEditBox_MaxLength)> _
    <Obsolete("The MaxLength property isn't supported. This replacement property always returns 0; assigning a non-zero value to it throws an exception.")> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property MaxLength() As Short
        Get
            Return m_MaxLength
        End Get
        Set(ByVal Value As Short)
            ' Zero is accepted silently; any other value is reported as unsupported and is not
            ' stored.
            If Value = 0 Then
                m_MaxLength = Value
                Exit Property
            End If
            VB6Errors.UnsupportedMember(Me, "The MaxLength property isn't supported. This replacement property always returns 0; assigning a non-zero value to it throws an exception.")
        End Set
    End Property

    <Localizable(True)> _
    <DefaultValue("_")> _
    <Category("Behavior")> _
    Public Overloads Property PromptChar() As String
        Get
            ' The base prompt is a Char, and comparing it with Nothing tests for the null char.
            ' That case is returned as an empty string instead of a one-character string.
            Return If(MyBase.PromptChar = Nothing, "", MyBase.PromptChar.ToString)
        End Get
        Set(ByVal value As String)
            ' An empty or null value falls back to the underscore, and only the first character of
            ' a longer string is kept; for example "*#" sets '*'.
            If String.IsNullOrEmpty(value) Then
                MyBase.PromptChar = "_"c
            Else
                MyBase.PromptChar = value(0)
            End If
        End Set
    End Property

    Private m_PromptInclude As Boolean = True
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PromptInclude() As Boolean
        Get
            ' Mapped onto TextMaskFormat. Any format other than IncludePromptAndLiterals, such as
            ' IncludeLiterals alone, reads back as False.
            Return (TextMaskFormat = MaskFormat.IncludePromptAndLiterals)
        End Get
        Set(ByVal value As Boolean)
            ' True makes the base Text include prompts and literals; False drops both.
            TextMaskFormat = Functions.IIF(Of MaskFormat)(value, MaskFormat.IncludePromptAndLiterals, MaskFormat.ExcludePromptAndLiterals)
        End Set
    End Property

    Private m_ClipMode As MSMask.ClipModeConstants = MSMask.ClipModeConstants.mskIncludeLiterals
    ''' <include file='Help.xml' path='Help/Control/Property[@name="ClipMode"]/*'/>
    <Localizable(True)> _
    <DefaultValue(GetType(MSMask.ClipModeConstants), "0")> _
    <Category("Behavior")> _
    Public Property ClipMode() As MSMask.ClipModeConstants
        Get
            Return m_ClipMode
        End Get
        Set(ByVal value As MSMask.ClipModeConstants)
            ' Decides what the base control puts on the clipboard for cut and copy. SelText also
            ' reads ClipMode, to choose between the raw base selection and the filtered one.
            Select Case value
                Case MSMask.ClipModeConstants.mskIncludeLiterals
                    Me.CutCopyMaskFormat = Windows.Forms.MaskFormat.IncludePromptAndLiterals
                Case MSMask.ClipModeConstants.mskExcludeLiterals
                    Me.CutCopyMaskFormat = Windows.Forms.MaskFormat.ExcludePromptAndLiterals
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            m_ClipMode = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ClipText() As String
        Get
            ' Returns only the characters typed into input positions, without literals or prompts;
            ' 9999 is a length wide enough to cover the whole text. Example: mask "##-##" with
            ' text "12-3_" gives "123".
            Return GetFilteredText(0, 9999)
        End Get
        Set(ByVal Value As String)
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Last printable key recorded by the KeyPress handler. The null char means a control key or
    ''' nothing pending, and then a typing rejection raises no ValidationError.
    ''' </summary>
    Private invalidChar As Char = ChrW(0)
    ''' <summary>
    ''' Doubles as a flag and as the text to report. The Text setter stores the value here before
    ''' assigning it, and the rejection handler reports a non-null value as the invalid text.
    ''' </summary>
    Private invalidText As String = Nothing
    ''' <summary>
    ''' Raw text to hand back while the base control shows something else: the masked text saved on
    ''' leave, or the empty prompt layout set before the first focus. Nothing means the base Text is
    ''' current.
    ''' </summary>
    Private SaveFocusText As String = Nothing
    ''' <include file='Help.xml' path='Help/Control/Property[@name="Text"]/*'/>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Localizable(True)> _
    <Category("Appearance")> _
    Public Overloads Property Text() As String
        Get
            ' While focused, or when nothing is saved, the base text is current. Otherwise the
            ' saved raw text is returned, so callers never get the formatted display string.
            If Me.Focused OrElse SaveFocusText Is Nothing Then
                Return MyBase.Text
            End If
            Return SaveFocusText
        End Get
        Set(ByVal Value As String)
            Value = VB6Support.FixNullString0(Value)
            If m_MaxLength > 0 AndAlso Value.Length > m_MaxLength Then
                Value = Value.Remove(m_MaxLength)
            End If
            Try
                invalidText = Value
                ' Assigning the empty layout itself is turned into an empty assignment. Example:
                ' mask "##-##" stores a null, a null, '-', a null and a null; with prompt '_'
                ' these become "__-__", so assigning "__-__" sets "".
                If Value = m_MaskWithoutPlaceholders.Replace(ChrW(0), PromptChar) Then
                    '// Suppress a potential invalid character exception
                    Value = ""
                End If
                MyBase.Text = Value
                ' An explicit assignment replaces anything saved, so the getter returns the new
                ' value.
                SaveFocusText = Nothing
            Catch
                invalidText = Nothing
            End Try
            ' invalidText also becomes Nothing when the base control rejects the value during the
            ' assignment, because the rejection handler raises ValidationError and then clears the
            ' field. In that case, as after an exception, the property error is reported.
            If invalidText Is Nothing Then
                '// A validation error occurred
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelLength() As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            MyBase.SelectionLength = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelStart() As Integer
        Get
            Return Me.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            ' Setting the start scrolls the caret into view and collapses the selection, so
            ' SelLength has to be set after SelStart.
            Me.SelectionStart = Value
            ScrollToCaret()
            MyBase.SelectionLength = 0
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelText() As String
        Get
            ' With literals included the base selection is returned as is; otherwise only the
            ' typed characters inside it are returned. Example: selecting "2-3" in "12-34" with
            ' mask "##-##" (start 1, length 3) yields "23".
            If ClipMode = MSMask.ClipModeConstants.mskIncludeLiterals Then
                Return MyBase.SelectedText
            Else
                Return GetFilteredText(SelStart, SelLength)
            End If
        End Get
        Set(ByVal Value As String)
            If ClipMode = MSMask.ClipModeConstants.mskIncludeLiterals Then
                MyBase.SelectedText = Value
            Else
                SetFilteredText(SelStart, SelLength, Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Walks the classic mask and the current text in step, one text position per mask symbol. The
    ''' case markers '&lt;' and '&gt;' take no position. Characters at input positions inside
    ''' [startIndex, startIndex + length) are kept unless they equal the prompt; literals only
    ''' advance the text position. An empty mask returns the whole text.
    ''' </summary>
    Private Function GetFilteredText(ByVal startIndex As Integer, ByVal length As Integer) As String
        If Me.Mask.Length = 0 Then Return Me.Text
        Dim maskString As String
        Dim maskIndex As Integer
        Dim sb As New System.Text.StringBuilder
        Dim currentText As String = Me.Text
        maskString = Me.Mask
        Dim textIndex As Integer = 0
        maskIndex = 0
        ' Stops at whichever runs out first, so a text shorter than the mask simply ends the
        ' result early.
        Do While maskIndex < maskString.Length AndAlso textIndex < currentText.Length
            Dim ch As Char = maskString(maskIndex)
            maskIndex += 1
            Select Case ch
                Case "<"c
                Case ">"c
                ' An escape pair uses two mask characters but only one literal text position.
                Case "\"c
                    '// Skip the next char
                    maskIndex += 1
                    '// This characters represents a literal
                    '// -> Concatenate it if pos matches
                    textIndex += 1
                Case Else
                    ' The characters '#', '9', '.', '&', 'C', 'A', 'a' and '?' are treated as
                    ' positions holding user input.
                    If "#9.&CAa?".IndexOf(ch) >= 0 Then
                        '// This is a prompt character
                        '// -> Concatenate it to the clip its is withing the
                        ' specified start and length limits
                        If textIndex >= startIndex AndAlso _
                            textIndex < startIndex + length AndAlso _
                            currentText(textIndex) <> CType(PromptChar, Char) Then

                            sb.Append(currentText(textIndex))
                        End If
                        textIndex += 1

                    Else
                        '// This characters represents a literal
                        '// -> Concatenate it if pos matches
                        textIndex += 1
                    End If
            End Select
        Loop
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' First removes the selected range from the current text. It then walks the classic mask,
    ''' inserting each literal at its position and the next character of newText at each input
    ''' position at or after startIndex. The result goes straight to the base text.
    ''' </summary>
    Private Sub SetFilteredText(ByVal startIndex As Integer, _
        ByVal length As Integer, ByVal newText As String)

        Dim maskString As String
        Dim maskIndex As Integer
        Dim currentText As String = Me.Text
        If length > 0 Then
            ' The removal count is clamped, so a selection running past the end removes only the
            ' characters that exist.
            currentText = currentText.Remove(startIndex, Math.Min(length, currentText.Length - startIndex))
        End If
        maskString = Me.Mask
        Dim textIndex As Integer = 0
        maskIndex = 0
        ' The loop ends as soon as newText is used up, leaving the rest of the remaining text as
        ' it is.
        Do While maskIndex < maskString.Length AndAlso newText.Length > 0
            Dim ch As Char = maskString(maskIndex)
            maskIndex += 1
            Select Case ch
                Case "<"c
                Case ">"c
                Case "\"c
                    '// Skip the next char
                    maskIndex += 1
                    '// This characters represents a literal
                    '// -> Concatenate it if pos matches
                    textIndex += 1
                Case Else
                    If "#9.&CAa?".IndexOf(ch) < 0 Then
                        '// This characters represents a literal
                        '// -> Concatenate it if pos matches
                        currentText = currentText.Insert(textIndex, ch)
                        textIndex += 1
                    Else
                        '// This is a prompt character
                        '// -> Concatenate it to the clip its is within the
                        ' specified start and length limits
                        If textIndex >= startIndex Then
                            ' Uses newText one character at a time; input positions before
                            ' startIndex are passed over without using any of it.
                            currentText = currentText.Insert(textIndex, newText(0))
                            newText = newText.Substring(1)
                        End If
                        textIndex += 1
                    End If
            End Select
        Loop

        ' The base text is written directly, so the Text setter's empty-layout and
        ' validation-error handling does not apply here.
        MyBase.Text = currentText
    End Sub

    ''' <summary>
    ''' One entry per pass of the conversion loop: a null char for each '#' or '9', otherwise the
    ''' character read. The Text setter uses it to recognize the empty layout.
    ''' </summary>
    Private m_MaskWithoutPlaceholders As String = ""
    ''' <summary>
    ''' Classic mask exactly as assigned; the Mask getter returns it and the filtering helpers walk
    ''' it.
    ''' </summary>
    Private m_Mask As String = ""
    ''' <summary>
    ''' Converted .NET mask; only SetNetMask puts it on the base control.
    ''' </summary>
    Private m_NetMask As String = ""
    Public Overloads Property Mask() As String
        Get
            Return m_Mask
        End Get
        Set(ByVal Value As String)
            ' Only the classic mask and its conversion are stored here. The base mask is applied
            ' now only if the control is focused, otherwise at the next Enter or when it becomes
            ' visible.
            m_Mask = Functions.FixNullString(Value)
            m_NetMask = ConvertMaskToNET(m_Mask, m_MaskWithoutPlaceholders)
            If MyBase.Focused Then
                SetNetMask()
            ElseIf MyBase.Text = "" AndAlso SaveFocusText Is Nothing Then
                SaveFocusText = StripMaskPlaceholders(m_Mask)
            End If
            If VB6Utils.IsDesignMode Then
                ' At design time the classic mask string itself is displayed as the text.
                MyBase.Text = m_Mask
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds how an empty classic mask looks on screen. Example with prompt '_': "(###) ###-####"
    ''' becomes "(___) ___-____", and "\#99" becomes "#__" because the escaped '#' is kept as a
    ''' literal and its backslash removed.
    ''' </summary>
    Private Function StripMaskPlaceholders(ByVal vb6Mask As String) As String
        '// Replace valid mask characters with the prompt character,
        '// but ignore any masking character preceded by a backslash
        Dim newMask As String = Regex.Replace(vb6Mask, "(?<!(?<!\\)\\)[9#&CAa?]", PromptChar)
        '// Remove single backslashes and all "<" and ">" characters
        newMask = Regex.Replace(newMask, "(?<!\\)\\(?!\\)|<|>", "")
        '// Convert "\\" sequences to "\"
        newMask = Regex.Replace(newMask, "\\\\", "\")
        Return newMask
    End Function

    ''' <summary>
    ''' Converts a classic mask to .NET syntax: '#' becomes '0' and '9' becomes '#'. The characters
    ''' '0', 'L', '|' and ':' are escaped so the .NET mask treats them as literals. Escape pairs are
    ''' copied and everything else passes through. Example: "##:99" gives "00\:##", with a layout of
    ''' null, null, ':', null, null.
    ''' </summary>
    Private Function ConvertMaskToNET(ByVal vb6Mask As String, ByRef maskWithoutPlaceholders As String) As String
        Dim newMask As String = ""
        Dim maskIndex As Integer
        Dim changeChar As Boolean = False
        maskWithoutPlaceholders = ""
        maskIndex = 0
        Do While maskIndex < vb6Mask.Length
            Dim ch As Char = vb6Mask(maskIndex)
            Dim isPlaceholder As Boolean = False
            maskIndex += 1
            Select Case ch
                Case "\"c
                    '// Reproduce this escape and the next character
                    newMask &= "\" & vb6Mask(maskIndex)
                    maskIndex += 1
                Case "#"c
                    '// This is a required digit
                    newMask &= "0"
                    isPlaceholder = True
                Case "9"c
                    '// This is a digit or a space
                    newMask &= "#"
                    isPlaceholder = True
                Case "0"c, "L"c, "|"c
                    '// This is a literal
                    newMask &= "\" & ch
                Case ":"c
                    newMask &= "\:"
                Case Else
                    '// All the other chars are equals
                    newMask &= ch
            End Select
            maskWithoutPlaceholders &= Functions.IIF(Of Char)(isPlaceholder, ChrW(0), ch)
        Loop
        Return newMask
    End Function

    Private m_Format As String = ""
    Private m_FormatPortions() As String = New String() {}
    ''' <include file='Help.xml' path='Help/Control/Property[@name="Format"]/*'/>
    <Localizable(True)> _
    <DefaultValue("")> _
    <Category("Behavior")> _
    Public Property Format() As String
        Get
            Return m_Format
        End Get
        Set(ByVal Value As String)
            m_Format = Functions.FixNullString(Value)
            ' Split on ';' into sections. When there are exactly four, FormattedText uses the
            ' fourth as the text for an empty value.
            m_FormatPortions = m_Format.Split(";"c)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property FormattedText() As String
        Get
            ' With empty base text and four format sections, the fourth is returned directly; for
            ' example "#,##0;(#,##0);0;None" shows "None".
            If MyBase.Text = "" AndAlso m_FormatPortions.Length = 4 Then
                Return m_FormatPortions(3)
            End If
            ' The saved raw text comes first, because after OnLeave the base text already holds
            ' the formatted value.
            Dim displayText As String = SaveFocusText
            If displayText Is Nothing Then
                displayText = GetTextWithPromptAndLiterals()
            End If
            ' Without a Format, prompts are shown as spaces; for example "12-3_" reads "12-3 ".
            If Me.Format.Length = 0 Then
                displayText = displayText.Replace(PromptChar, " ")
            ElseIf MaskFull Then
                Dim newText As String = VB6Methods.Format6(displayText, m_Format, 0, 0)
                If Not newText.Equals(m_Format) Then displayText = newText
            End If
            Return displayText
        End Get
    End Property

    ''' <summary>
    ''' Reads the base text with prompts and literals whatever TextMaskFormat is, by switching the
    ''' format for a moment. ignoreChange is saved and restored rather than reset, so a call made
    ''' inside another suppressed block leaves suppression on.
    ''' </summary>
    Private Function GetTextWithPromptAndLiterals() As String
        If TextMaskFormat = MaskFormat.IncludePromptAndLiterals Then
            Return MyBase.Text
        End If
        Dim fullText As String
        Dim savedFormat As MaskFormat = TextMaskFormat
        Dim ignore As Boolean = ignoreChange
        ignoreChange = True
        Try
            TextMaskFormat = MaskFormat.IncludePromptAndLiterals
            fullText = MyBase.Text
        Finally
            TextMaskFormat = savedFormat
            ignoreChange = ignore
        End Try
        Return fullText
    End Function

    <Category("Behavior")> _
    <DefaultValue(True)> _
    <RefreshProperties(RefreshProperties.All)> _
    Public Overloads Property HideSelection() As Boolean
        Get
            Return MyBase.HideSelection
        End Get
        Set(ByVal Value As Boolean)
            ' OnLeave swaps in the formatted text only while HideSelection is True.
            MyBase.HideSelection = Value
            HidePromptOnLeave = Value
        End Set
    End Property

    '--- Events

    'Event Change()
    Public Event Change As Events.VB6EventHandler

    'Event ValidationError(ByVal InvalidText As String, ByVal StartPosition As Short)
    Public Event ValidationError As Events.VB6ValidationErrorEventHandler

    'Event Validate(ByVal KeepFocus As Boolean)
    Public Event Validate As Events.VB6CancelEventHandler

    'Event KeyDown(KeyCode As Integer, Shift As Integer)
    Public Shadows Event KeyDown As Events.VB6KeyEventHandler

    'Event KeyUp(KeyCode As Integer, Shift As Integer)
    Public Shadows Event KeyUp As Events.VB6KeyEventHandler

    'Event KeyPress(KeyAscii As Integer)
    Public Shadows Event KeyPress As Events.VB6KeyPressEventHandler

    ''' <include file='Help.xml' path='Help/Control/Event[@name="GotFocus"]/*'/>
    Public Shadows Event GotFocus As Events.VB6EventHandler

    ''' <include file='Help.xml' path='Help/Control/Event[@name="LostFocus"]/*'/>
    Public Shadows Event LostFocus As Events.VB6EventHandler

    '--- Event procedures

    Private ignoreChange As Boolean = False
    ''' <summary>
    ''' Each text change not caused by an internal swap marks the bound data as changed and raises
    ''' Change.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If ignoreChange Then Exit Sub

        DataChanged = True
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Change")
        ' With AutoTab on and every required position filled, focus moves to the next control in
        ' tab order. The shadowed Parent returns Object, so it is cast back to Control; an empty
        ' mask never triggers the move.
        If AutoTab AndAlso Mask.Length > 0 AndAlso Me.MaskFull Then
            Dim parentControl As Control = TryCast(Me.Parent, Control)
            If parentControl IsNot Nothing Then
                Dim c As Control = TryCast(Me.Parent, Control).GetNextControl(Me, True)
                If c IsNot Nothing Then c.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Undoes OnLeave: the raw text saved when focus left is put back and the converted mask is
    ''' reapplied. Change stays suppressed so that entering the control does not count as an edit.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)

        If VB6Utils.IsDesignMode Then Exit Sub

        Try
            '// Restore the text when this control receive the focus
            ignoreChange = True
            If SaveFocusText IsNot Nothing Then
                MyBase.Text = SaveFocusText
                SaveFocusText = Nothing
            End If
            '// Restore the .NET mask
            SetNetMask()
        Finally
            ignoreChange = False
        End Try
    End Sub

    ''' <summary>
    ''' Puts the converted mask on the base control. Mono's base control builds a new text provider
    ''' when its mask is set: the text is emptied and TextMaskFormat goes back to IncludeLiterals
    ''' (an empty "##:## ??" then reads "  :   ", not "__:__ __"), so both are put back.
    ''' </summary>
    Private Sub SetNetMask()
        Dim shown As String = MyBase.Text
        Dim textFormat As MaskFormat = TextMaskFormat
        MyBase.Mask = m_NetMask
        TextMaskFormat = textFormat
        If MyBase.Text <> shown Then MyBase.Text = shown
    End Sub

    ''' <summary>
    ''' When the entry is complete, a Format is set and HideSelection is on, the raw text is saved
    ''' and the mask removed, so the base control can display the formatted string. Otherwise any
    ''' saved text is dropped.
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        MyBase.OnLeave(e)

        If VB6Utils.IsDesignMode Then Exit Sub

        If MaskFull AndAlso Me.Format.Length > 0 AndAlso Me.HideSelection Then
            ignoreChange = True
            Try
                SaveFocusText = MyBase.Text
                ' The mask is cleared before the formatted string is assigned, since the mask
                ' could reject that string.
                MyBase.Mask = ""
                ' FormattedText reads SaveFocusText, which is why the raw text is saved first.
                MyBase.Text = Me.FormattedText
            Finally
                ignoreChange = False
            End Try
        Else
            SaveFocusText = Nothing
        End If
    End Sub

    Private Sub Control_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles MyBase.KeyPress

        ' Records the key so that a rejection raised for it can report which character was
        ' refused; control keys are stored as the null char. Clearing invalidText marks any
        ' following rejection as coming from typing, not from the Text setter.
        invalidChar = Functions.IIF(Of Char)(Char.IsControl(e.KeyChar), ChrW(0), e.KeyChar)
        invalidText = Nothing
    End Sub

    ''' <summary>
    ''' Rejections have two sources. From the Text setter, invalidText already holds the rejected
    ''' value and the position stays 0. From typing, a recorded printable key is required and the
    ''' reported text is rebuilt around it at the rejected position. Both fields are reset
    ''' afterwards.
    ''' </summary>
    Private Sub Control_MaskInputRejected(ByVal sender As Object, ByVal e As System.Windows.Forms.MaskInputRejectedEventArgs) _
        Handles Me.MaskInputRejected

        Dim errorPos As Short = 0

        If invalidText Is Nothing Then
            ' A rejection with no recorded printable key, such as one from a control key, raises
            ' nothing.
            If invalidChar.Equals(ChrW(0)) Then Exit Sub
            errorPos = CShort(e.Position)
            invalidText = GetInvalidText(e.Position)
        End If
        DorteTia.VB6Library.Events.VB6ValidationErrorEventDispatcher.Raise(Me, "ValidationError", invalidText, errorPos)
        invalidChar = ChrW(0)
        invalidText = Nothing
    End Sub

    ''' <summary>
    ''' Builds the text as it would look had the key been accepted: the full text up to the
    ''' position, the rejected char, then the rest of the empty layout. Example: mask "##-##", text
    ''' "1_-__", 'x' rejected at 1 gives "1x-__".
    ''' </summary>
    Private Function GetInvalidText(ByVal errorPos As Integer) As String
        Dim partialText As String = GetTextWithPromptAndLiterals()
        If invalidChar.Equals(ChrW(0)) Then Return partialText
        Dim length As Integer = Math.Min(errorPos, partialText.Length)
        Dim resultText As String = partialText.Substring(0, length)
        If errorPos < partialText.Length Then
            resultText &= invalidChar
            Dim emptyText As String = GetEmptyText()
            If resultText.Length < emptyText.Length Then
                resultText &= emptyText.Substring(resultText.Length)
            End If
        End If
        Return resultText
    End Function

    ''' <summary>
    ''' Builds the empty layout by a plain scan of the classic mask. Case markers are dropped and
    ''' escaped characters copied. Each character of "#9.&amp;CAa?" becomes the prompt, and other
    ''' characters are copied.
    ''' </summary>
    Private Function GetEmptyText() As String
        Dim emptyText As String = ""
        Dim maskString As String = Me.Mask
        Dim maskIndex As Integer
        For maskIndex = 0 To maskString.Length - 1
            Dim ch As Char = maskString(maskIndex)
            Select Case ch
                Case "<"c
                Case ">"c
                Case "\"c
                    maskIndex += 1
                    If maskIndex < maskString.Length Then
                        emptyText &= maskString(maskIndex)
                    End If
                Case Else
                    If "#9.&CAa?".IndexOf(ch) >= 0 Then
                        emptyText &= Functions.IIF(Of String)(Me.PromptChar Is Nothing, "_", Me.PromptChar)
                    Else
                        emptyText &= maskString(maskIndex)
                    End If
            End Select
        Next
        Return emptyText
    End Function

    '// Appearance
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    ''' <include file='Help.xml' path='Help/Control/Property[@name="Appearance"]/*'/>
    <Category("Appearance")> _
    <Localizable(True)> _
    <DefaultValue(GetType(VB6AppearanceConstants), "1")> _
    Public Overloads Property Appearance() As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            If Value <> VB6AppearanceConstants.Flat AndAlso _
                Value <> VB6AppearanceConstants.ThreeD Then

                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' The border is recomputed only when the value really changes.
            If m_Appearance <> Value Then
                m_Appearance = Value
                SetBorderStyle()
            End If
        End Set
    End Property

    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    ''' <include file='Help.xml' path='Help/Control/Property[@name="BorderStyle"]/*'/>
    <Localizable(True)> _
    <DefaultValue(GetType(VB6BorderStyleConstants), "1")> _
    <Category("Appearance")> _
    Public Overloads Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As VB6BorderStyleConstants)
            If Value <> VB6BorderStyleConstants.None AndAlso _
                Value <> VB6BorderStyleConstants.FixedSingle Then

                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle <> Value Then
                m_BorderStyle = Value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Merges the two classic properties into one base border. BorderStyle None always wins;
    ''' otherwise Flat gives a single line and 3D the sunken border.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        Else
            If Appearance = VB6AppearanceConstants.Flat Then
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Else
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            End If
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' Base Validating handlers run first, and the same CancelEventArgs then goes to the
        ' classic Validate dispatch.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    '// Position
    ''' <include file='Help.xml' path='Help/Control/Property[@name="Left"]/*'/>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' Positions and sizes are exposed in classic units and converted to and from pixels by
            ' the helpers. Left and Top pass False where Width and Height pass True to the same
            ' converters.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <include file='Help.xml' path='Help/Control/Method[@name="Move"]/*'/>
    Public Sub Move(ByVal left As Single, _
        Optional ByVal top As Single = Single.MinValue, _
        Optional ByVal width As Single = Single.MinValue, _
        Optional ByVal height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument, so the current value in classic units is
        ' used. All four values are then converted and applied together in one SetBounds call.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <include file='Help.xml' path='Help/Control/Method[@name="ZOrder"]/*'/>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    '// Font
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            ' An unchanged name creates no new Font; size and style are carried over from the
            ' current font.
            If Value = Me.FontName Then Exit Property
            MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            If Value = Me.FontSize Then Exit Property
            MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    '// Mouse
    Private m_MousePointer As MSMask.MousePointerConstants = MSMask.MousePointerConstants.mskDefault
    ''' <include file='Help.xml' path='Help/Control/Property[@name="MousePointer"]/*'/>
    <DefaultValue(GetType(MSMask.MousePointerConstants), "0")> _
    <Browsable(False)> _
    Public Shadows Property MousePointer() As MSMask.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As MSMask.MousePointerConstants)
            ' Each of MousePointer and MouseIcon passes the pair to the cursor helper before
            ' storing, using the other property's current value.
            VB6Utils.SetMouseCursor(CInt(Value), m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Private m_MouseIcon As Icon
    <DefaultValue(GetType(Icon), Nothing)> _
    <Browsable(False)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Overloads Property MouseIcon() As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Icon)
            VB6Utils.SetMouseCursor(CInt(m_MousePointer), Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Base handlers run first, then the classic KeyDown is dispatched with the same arguments.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    '-- System.Windows.Forms.Control
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <include file='Help.xml' path='Help/Control/Method[@name="SetFocus"]/*'/>
    Public Shadows Sub SetFocus()
        '// **NOTE** SetFocus method has to call the Focus() method
        Me.Focus()
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    '-- Backward compatibility property
    ''' <include file='Help.xml' path='Help/Control/Property[@name="Object"]/*'/>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public Overloads ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    '-- IVB6BoundControl
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    Private m_DataChanged As Boolean = False
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal Value As Boolean)
            m_DataChanged = Value
        End Set
    End Property

    Private m_DataField As String = ""
    <DefaultValue("")> _
    <Category("Data")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            m_DataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    Private m_DataFormat As VB6StdDataFormat
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing, even after Nothing has
            ' been assigned.
            If m_DataFormat Is Nothing Then
                m_DataFormat = New VB6StdDataFormat()
            End If
            Return m_DataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            m_DataFormat = Value
        End Set
    End Property

    Private m_DataMember As String = ""
    <DefaultValue("")> _
    <Category("Data")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal Value As String)
            m_DataMember = VB6Support.FixNullString0(Value)
            ' Changing either DataMember or DataSource recomputes the resolved source from both
            ' current values.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Private m_DataSource As Object = Nothing
    <DefaultValue(GetType(Object), Nothing)> _
    <Category("Data")> _
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(DataSourceConverter))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Private m_DataFormatValues As String = ""
    <DefaultValue("")> _
    <Browsable(False)> _
    Public Property DataFormatValues() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal Value As String)
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property

    Private m_RealDataSource As IVB6DataSource = Nothing
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            m_RealDataSource = Value
        End Set
    End Property

    '-- Help support
    Private m_HelpContextID As Integer
    ''' <include file='Help.xml' path='Help/Control/Property[@name="HelpContextID"]/*'/>
    <Localizable(True)> _
    <Category("Help")> _
    <DefaultValue(0)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer
    <Localizable(True)> _
    <Category("Help")> _
    <DefaultValue(0)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, _
            HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' Falls back to the base help handling only when the helper reports that it showed
        ' nothing.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, _
                HelpContextID, WhatsThisHelpID) Then

            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <include file='Help.xml' path='Help/Control/Property[@name="BoundValue"]/*'/>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' With PromptInclude on, the bound value keeps prompts and literals; otherwise it is
            ' ClipText, the typed characters only.
            If PromptInclude Then Return GetTextWithPromptAndLiterals()
            Return ClipText
        End Get
        Set(ByVal value As Object)
            ' Writes through the Text setter, so the empty-layout check and validation errors
            ' apply to bound values too.
            Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    ' used to notify the data-source whenever the user modifies the control value
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Me.Leave

        ' Changes go to the data source when focus leaves the control, not on each keystroke.
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    '-- OLE drag-and-drop support

    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
    ''' <include file='Help.xml' path='Help/Control/Property[@name="OLEDragMode"]/*'/>
    <Category("Behavior")> _
    <DefaultValue(GetType(VBRUN.OLEDragConstants), "0")> _
    <Localizable(True)> _
    Public Overloads Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            ' The setter does not assign the field itself; the new value, the current field and
            ' the mouse-move handler all go to the helper.
            VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    Public Event OLEStartDrag As Events.VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As Events.VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As Events.VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As Events.VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As Events.VB6OLEDragDropEventHandler
    Public Event OLESetData As Events.VB6OLESetDataEventHandler

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    ''' <include file='Help.xml' path='Help/Control/Property[@name="OLEDropMode"]/*'/>
    <Localizable(True)> _
    <Category("Behavior")> _
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any drop mode other than none turns on base drops.
            Me.AllowDrop = Not (m_OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ' catches this event in order to call ProcessDragOver
    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    ' catches this event in order to call ProcessDragOver
    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ' catches this event in order to call ProcessDragOver
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no drag data, so an args object with no data and all effects allowed
        ' is built to reuse the drag-over path.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ' raises old-style DragOver event
    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, DataFormats.Text, e, state)
    End Sub

    ' catches this event in order to raise the OLEDragDrop event
    ' if OLEDropMode=vbOleDropManual
    ' if OLEDropMode=vbODropAutomatic... set the SelText automatically
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        If VB6Utils.IsDesignMode Then Exit Sub

        ' Automatic mode replaces the current selection with the dropped text; any other mode
        ' raises the classic OLEDragDrop event instead.
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            If e.Data.GetDataPresent(DataFormats.Text, True) Then
                Me.SelectedText = CType(e.Data.GetData(DataFormats.Text, True), String)
            End If
        Else
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    ' used to support automatic drag drop, raises OLEDrag.Start event
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        ' Only a non-empty selection offers data, as text allowing move or copy; otherwise data
        ' and effects are left as passed in.
        If Me.SelectedText.Length > 0 Then
            data.SetData(Me.SelectedText, VBRUN.ClipBoardConstants.vbCFText)
            effects = VBRUN.OLEDropEffectConstants.vbDropEffectMove Or VBRUN.OLEDropEffectConstants.vbDropEffectCopy
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        ' A completed move deletes the dragged selection from this control.
        If effects = VBRUN.OLEDropEffectConstants.vbDropEffectMove Then Me.SelectedText = ""
    End Sub

    '-- IClassicDragDrop

    Private m_DragIcon As Bitmap = Nothing
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            m_DragIcon = Value
        End Set
    End Property

    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            VB6Utils.SetDragMode(Me, Value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Event DragDrop As Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ' used to support automatic drag drop, raises DragDrop.Start event
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MaskEdBox
        ' Lets the control pass through VB6Variant values; the reverse conversion follows.
        Return VB6Variant.ConvertToType(Of VB6MaskEdBox)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6MaskEdBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6MaskEdBox)(obj)
    End Operator
End Class
