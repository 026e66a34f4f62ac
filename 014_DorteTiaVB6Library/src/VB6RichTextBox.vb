' Wraps the Windows Forms RichTextBox so that code written against the VB6 rich text control keeps
' working. VB6-named properties, methods and events sit on top of the base members, and
' measurements pass through VB6Utils between VB6 units and the base control's pixels. Formatting
' of the selection goes through SelectionFont when the selection has one font. When it has
' several, a character-format message is sent straight to the window, so only one attribute
' changes across the mixed text. The overridden base handlers run the base code first and then
' raise the VB6-style event through VB6EventDispatcher or VB6Utils. Text edits set DataChanged,
' bound values flow through TextRTF, and leaving the control pushes the value back to its data
' source.
Imports System.Windows.Forms, System.ComponentModel, System.Drawing
Imports System.Runtime.InteropServices
Imports System.Drawing.Design
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.VBRUN

''' <summary>
''' A replacement for the RichTextBox control found in VB6 project components.
''' </summary>
<VB6Object("RichTextLib.RichTextBox",
    DefaultMember:="Rtf",
    AlternateName:="RichTextLib.RichtextCtrl.1",
    IgnoreMembers:="",
    DefaultPropertyValues:="ScrollBars=0,OLEDragMode=1,OLEDropMode=2",
    TranslateProperties:="Locked:=ReadOnly,MultiLine=Multiline"),
DefaultEvent("Change"), ToolboxItem(True)>
Public Class VB6RichTextBox
    Inherits RichTextBox
    Implements IVB6BoundControl, IVB6DragDropSource, ISupportInitialize
    Implements IClassicDragDrop
    Implements IVB6Control

    ''' <summary>
    ''' Managed mirror of the Win32 character-format structure read by EM_SETCHARFORMAT. The field
    ''' order and sizes must stay as they are, because Marshal.StructureToPtr copies the fields in
    ''' sequence into unmanaged memory. The Apply helpers fill only cbSize, dwMask and the field the
    ''' mask names. The control ignores unmasked fields, so their zero values change nothing.
    ''' </summary>
    Private Structure CHARFORMAT
        Public cbSize As Integer
        Public dwMask As UInteger
        Public dwEffects As UInteger
        Public yHeight As Integer
        Public yOffset As Integer
        Public crTextColor As Integer
        Public bCharSet As Byte
        Public bPitchAndFamily As Byte

        ''' <summary>
        ''' The face name is a fixed 32-character buffer. ApplyFontName pads shorter names with null
        ''' characters, so "Arial" becomes 5 letters followed by 27 nulls.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
        Public szFaceName As Char()

        Public wWeight As Short
        Public sSpacing As Short
        Public crBackColor As Integer
        Public LCID As Integer
        Public dwReserved As UInteger
        Public sStyle As Short
        Public wKerning As Short
        Public bUnderlineType As Byte
        Public bAnimation As Byte
        Public bRevAuthor As Byte
    End Structure

    ''' <summary>
    ''' True between BeginInit and EndInit. While it is set, the BulletIndent and RightMargin
    ''' setters only store their VB6-unit value and leave the base control as it is.
    ''' </summary>
    Private ObjectIsInitializing As Boolean = False
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ObjectIsInitializing = True
    End Sub

    ''' <summary>
    ''' The flag is cleared before the two reassignments below so that the setters take their
    ''' conversion branch. If they ran while the flag was still True, they would only store the same
    ''' value again and the base control would never receive it.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ObjectIsInitializing = False
        ' force update to all properties dependent on the Dpi etc 
        BulletIndent = m_BulletIndent
        RightMargin = m_RightMargin
    End Sub

#Region "Properties and methods reproducing the original VB6 control interface"

    ''' <summary>
    ''' Overloads the base Name only to satisfy IVB6Component. Reads and writes go straight to the
    ''' base property.
    ''' </summary>
    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Computed on every read by VB6Utils.GetControlIndex. Nothing is stored, so it is hidden from
    ''' designer serialization.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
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
    Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns this same instance typed as the base RichTextBox. Callers can then reach base
    ''' members that the Shadows and Overloads VB6 members of this class hide, such as the base
    ''' ScrollBars enumeration.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As System.Windows.Forms.RichTextBox
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Only Flat and ThreeD are accepted; any other value goes to VB6Errors.InvalidPropertyValue.
    ''' An unchanged value exits before SetBorderStyle, so repeated assignments leave the base
    ''' border alone.
    ''' </summary>
    <Category("Appearance"), Localizable(True)>
    <DefaultValue(GetType(VB6AppearanceConstants), "1")>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_Appearance = value Then Exit Property

            m_Appearance = value
            SetBorderStyle()
        End Set
    End Property
    Dim m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD

    ''' <summary>
    ''' Only None and FixedSingle are accepted. The real base border also depends on Appearance,
    ''' which is why both setters end in SetBorderStyle.
    ''' </summary>
    <Category("Appearance"), Localizable(True)>
    <DefaultValue(GetType(VB6BorderStyleConstants), "1")>
    Public Property BorderStyle As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle = value Then Exit Property

            m_BorderStyle = value
            SetBorderStyle()
        End Set
    End Property
    Dim m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle

    ''' <summary>
    ''' Combines the two VB6 properties into one base BorderStyle. None wins whatever Appearance is.
    ''' Otherwise Flat gives FixedSingle and ThreeD gives Fixed3D. For example, BorderStyle
    ''' FixedSingle with Appearance ThreeD yields Fixed3D.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    '''<exclude/>
    <VB6Annotation(WarningID:=VB6WarningID.RichTextBox_AutoVerbMenu),
     Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The AutoVerb property isn't supported. This replacement property always returns False. Assigning a True value throws an exception.")>
    Public Overloads Property AutoVerbMenu As Boolean
        Get
            ' The getter is a constant. The setter accepts False silently, so code that assigns
            ' False keeps running, and only True is reported as invalid.
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                VB6Errors.InvalidPropertyValue("The AutoVerb property isn't supported. This replacement property always returns False. Assigning a True value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the base pixel value with FromPixelX, while the setter keeps the
    ''' VB6-unit value in m_BulletIndent. During initialization only the field changes, so a read
    ''' before EndInit returns the old base value and not the one just assigned.
    ''' </summary>
    <Localizable(True)>
    <Category("Behavior")>
    Public Overloads Property BulletIndent As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.BulletIndent, False)
        End Get
        Set(value As Single)
            m_BulletIndent = value
            If Not ObjectIsInitializing Then
                MyBase.BulletIndent = VB6Utils.ToPixelX(Me, value, False)
            End If
        End Set
    End Property
    Private m_BulletIndent As Single

    ''' <summary>
    ''' Same deferred pattern as BulletIndent. m_RightMargin holds the value that EndInit reapplies
    ''' once the control can convert it.
    ''' </summary>
    <Localizable(True)>
    <Category("Behavior")>
    Public Overloads Property RightMargin As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.RightMargin, False)
        End Get
        Set(value As Single)
            m_RightMargin = value
            If Not ObjectIsInitializing Then
                MyBase.RightMargin = VB6Utils.ToPixelX(Me, value, False)
            End If
        End Set
    End Property
    Private m_RightMargin As Single

    ''' <summary>
    ''' Typed as Object so that the getter can return Nothing. Each of the three HorizontalAlignment
    ''' values maps to the matching rtf constant.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelAlignment As Object
        Get
            Select Case MyBase.SelectionAlignment
                Case HorizontalAlignment.Left
                    Return RichTextLib.SelAlignmentConstants.rtfLeft
                Case HorizontalAlignment.Right
                    Return RichTextLib.SelAlignmentConstants.rtfRight
                Case HorizontalAlignment.Center
                    Return RichTextLib.SelAlignmentConstants.rtfCenter
                Case Else
                    Return Nothing
            End Select
        End Get
        Set(value As Object)
            ' 0, 1 and 2 map to left, right and center, and any other number is ignored. CInt
            ' turns Nothing into 0, so assigning Nothing aligns the selection left.
            Select Case CInt(value)
                Case 0
                    MyBase.SelectionAlignment = HorizontalAlignment.Left
                Case 1
                    MyBase.SelectionAlignment = HorizontalAlignment.Right
                Case 2
                    MyBase.SelectionAlignment = HorizontalAlignment.Center
            End Select
        End Set
    End Property

    ''' <summary>
    ''' CBool lets VB6 numeric truth values through: -1 or 1 become True and 0 becomes False.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelBullet As Object
        Get
            Return MyBase.SelectionBullet
        End Get
        Set(value As Object)
            MyBase.SelectionBullet = CBool(value)
        End Set
    End Property

    ''' <summary>
    ''' Uses the same X-axis helpers as the indents. CSng throws for a value that cannot become a
    ''' Single, so bad input fails before the base property is touched.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelCharOffset As Object
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.SelectionCharOffset, False)
        End Get
        Set(value As Object)
            MyBase.SelectionCharOffset = VB6Utils.ToPixelX(Me, CSng(value), False)
        End Set
    End Property

    ''' <summary>
    ''' The base returns Color.Empty when the selection holds several colours, and this getter
    ''' reports that as Nothing. Otherwise it returns a System.Drawing.Color, while the setter
    ''' expects an OLE colour value, which VB6Support.FromOleColor6 converts.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelColor As Object
        Get
            If MyBase.SelectionColor.Equals(Color.Empty) Then Return Nothing
            Return MyBase.SelectionColor
        End Get
        Set(value As Object)
            MyBase.SelectionColor = VB6Support.FromOleColor6(value)
        End Set
    End Property

    ''' <summary>
    ''' Converted like SelIndent. The base value is in pixels and callers see VB6 units.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelHangingIndent As Object
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.SelectionHangingIndent, False)
        End Get
        Set(value As Object)
            MyBase.SelectionHangingIndent = VB6Utils.ToPixelX(Me, CSng(value), False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelIndent As Object
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.SelectionIndent, False)
        End Get
        Set(value As Object)
            MyBase.SelectionIndent = VB6Utils.ToPixelX(Me, CSng(value), False)
        End Set
    End Property

    ''' <summary>
    ''' CBool accepts VB6 numeric truth values. The getter returns the base Boolean boxed as Object.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelProtected As Object
        Get
            Return SelectionProtected
        End Get
        Set(value As Object)
            SelectionProtected = CBool(value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelRightIndent As Object
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.SelectionRightIndent, False)
        End Get
        Set(value As Object)
            MyBase.SelectionRightIndent = VB6Utils.ToPixelX(Me, CSng(value), False)
        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing when the selection mixes fonts, and True or False otherwise. Assignment goes
    ''' through SetSelFontStyle, which also handles mixed selections.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelBold As Object
        Get
            Return GetSelFontStyle(FontStyle.Bold)
        End Get
        Set(value As Object)
            SetSelFontStyle(FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelItalic As Object
        Get
            Return GetSelFontStyle(FontStyle.Italic)
        End Get
        Set(value As Object)
            SetSelFontStyle(FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelStrikeThru As Object
        Get
            Return GetSelFontStyle(FontStyle.Strikeout)
        End Get
        Set(value As Object)
            SetSelFontStyle(FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelUnderline As Object
        Get
            Return GetSelFontStyle(FontStyle.Underline)
        End Get
        Set(value As Object)
            SetSelFontStyle(FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' SelectionFont is Nothing when the selection spans more than one font. The name is then
    ''' unknown and Nothing is returned.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelFontName As String
        Get
            Return If(SelectionFont Is Nothing, Nothing, SelectionFont.Name)
        End Get
        Set(value As String)
            ' A Nothing value is dropped here so that it reaches neither New Font nor
            ' ApplyFontName.
            If value Is Nothing Then
                Return
            End If
            ' With a single font, a new Font keeps the current size and style and changes only the
            ' family. With mixed fonts, ApplyFontName changes only the face and leaves each run's
            ' size and style.
            If SelectionFont IsNot Nothing Then
                SelectionFont = New Font(value, SelectionFont.Size, SelectionFont.Style)
            Else
                ApplyFontName(value)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelFontSize As Object
        Get
            ' CObj makes the If operator yield Object. Without it the result type would be Single
            ' and a mixed selection would come back as 0 instead of Nothing.
            Return If(SelectionFont Is Nothing, CObj(Nothing), SelectionFont.Size)
        End Get
        Set(value As Object)
            If value Is Nothing Then
                Return
            End If
            ' With one font, the size is replaced on a copy of it. With mixed fonts, ApplyFontSize
            ' changes only the size of every run; CSng turns "12" or 12 into 12.0.
            If SelectionFont IsNot Nothing Then
                SelectionFont = New Font(SelectionFont.Name, CSng(value), SelectionFont.Style)
            Else
                ApplyFontSize(CSng(value))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Tests one style bit against the selection font. A Bold|Italic font tested for Bold gives a
    ''' non-zero And, so the result is True. Nothing signals a mixed selection, so callers can tell
    ''' "unknown" from False.
    ''' </summary>
    Private Function GetSelFontStyle(style As FontStyle) As Object
        If SelectionFont Is Nothing Then Return Nothing
        Return (SelectionFont.Style And style) <> 0
    End Function

    ''' <summary>
    ''' Returns early when value is Nothing or already matches the current state. For a mixed
    ''' selection GetSelFontStyle gives Nothing, so Object.Equals is False and the change still goes
    ''' ahead.
    ''' </summary>
    Private Sub SetSelFontStyle(style As FontStyle, value As Object)
        Try
            If value Is Nothing OrElse
                    Object.Equals(GetSelFontStyle(style), value) Then Return

            Dim fontVal = CBool(value)
            Dim vFont As Font = SelectionFont
            If vFont IsNot Nothing Then
                ' Adds or removes only the requested bit. For example, a Bold|Italic font with
                ' Bold set to False becomes Italic alone.
                If fontVal = True Then
                    vFont = New Font(vFont, vFont.Style Or style)
                Else
                    vFont = New Font(vFont, vFont.Style And Not style)
                End If
                SelectionFont = vFont
            Else
                ApplyFontStyle(style, fontVal)
            End If

        Catch ex As Exception ' can throw if current character uses symbol font etc 
        End Try
    End Sub

    ''' <summary>
    ''' Sets only the face name of every run in the selection. Because the mask carries only the
    ''' face bit, existing sizes and effects in the text are kept.
    ''' </summary>
    Private Sub ApplyFontName(fontName As String)
        Dim fmt As New CHARFORMAT()
        fmt.dwMask = &H20000000UI ' CFM_FACE
        fmt.szFaceName = fontName.PadRight(32, ControlChars.NullChar).ToCharArray()

        SendSetCharFormat(fmt)
    End Sub

    ''' <summary>
    ''' yHeight is in twips, 20 per point, so 12 points gives 240 and 10.5 points gives 210. Only
    ''' the size bit is in the mask, so faces and effects stay unchanged.
    ''' </summary>
    Private Sub ApplyFontSize(points As Single)
        Dim fmt As New CHARFORMAT()
        fmt.dwMask = &H80000000UI ' CFM_SIZE = &H80000000
        fmt.yHeight = CInt(CSng(20 * points))

        SendSetCharFormat(fmt)
    End Sub

    ''' <summary>
    ''' With value True, Italic (2) sets both mask and effects to 2. With False the mask still names
    ''' Italic, but dwEffects stays 0, which switches that effect off while leaving the other
    ''' effects alone.
    ''' </summary>
    Private Sub ApplyFontStyle(style As FontStyle, value As Boolean)
        Dim fmt As New CHARFORMAT()
        fmt.dwMask = CUInt(style)
        If value Then fmt.dwEffects = CUInt(style) ' effects values use same constant values

        SendSetCharFormat(fmt)
    End Sub

    ''' <summary>
    ''' Sends EM_SETCHARFORMAT with SCF_SELECTION, so the format applies only to the current
    ''' selection. The structure is copied into unmanaged memory for the message, and that memory is
    ''' freed in Finally even when sending fails.
    ''' </summary>
    Private Sub SendSetCharFormat(fmt As CHARFORMAT)
        Const WM_USER = &H400,
                EM_SETCHARFORMAT = WM_USER + 68,
                SCF_SELECTION = &H1

        ' The control reads cbSize to learn which layout it was given, so it must equal the
        ' marshaled size and not a managed size.
        fmt.cbSize = Marshal.SizeOf(fmt)
        Dim lParam = IntPtr.Zero
        Try
            lParam = Marshal.AllocHGlobal(fmt.cbSize)
            Marshal.StructureToPtr(fmt, lParam, False)

            Dim m As Message = Message.Create(Handle, EM_SETCHARFORMAT, New IntPtr(SCF_SELECTION), lParam)
            ' DefWndProc hands the message to the window's default procedure directly instead of
            ' routing it through this control's WndProc.
            DefWndProc(m)
        Finally
            ' Skips the free when AllocHGlobal threw before lParam received a pointer.
            If Not lParam.Equals(IntPtr.Zero) Then
                Marshal.FreeHGlobal(lParam)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A plain pass-through to SelectedRtf. Unlike SelText, there is no header check and no
    ''' plain-text fallback.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelRtf As String
        Get
            Return MyBase.SelectedRtf
        End Get
        Set(value As String)
            MyBase.SelectedRtf = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the base has no tab array, otherwise the number of stops.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelTabCount As Object
        Get
            If MyBase.SelectionTabs Is Nothing Then Return Nothing
            Return MyBase.SelectionTabs.Length
        End Get
        Set(value As Object)
            If value Is Nothing Then Return

            Dim arr = MyBase.SelectionTabs
            ' ReDim Preserve resizes to the requested count and keeps existing stops. A count of 3
            ' gives indices 0 to 2, growing adds zero entries, shrinking drops the tail, and 0
            ' leaves an empty array.
            ReDim Preserve arr(CInt(value) - 1)

            MyBase.SelectionTabs = arr
        End Set
    End Property

    ''' <summary>
    ''' The default member, so rtb(1) reads the second tab stop. The getter returns Nothing when no
    ''' tab array exists, and otherwise checks the index before converting the pixel value.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Default Public Property SelTabs(index As Integer) As Object
        Get
            If MyBase.SelectionTabs Is Nothing Then Return Nothing

            CheckSelTabIndex(index)

            Dim arr = MyBase.SelectionTabs
            Return VB6Utils.FromPixelX(Me, arr(index), False)
        End Get
        Set(value As Object)
            ' The index check runs first, so it also reports an error when there is no tab array
            ' yet. The array is copied out, changed and assigned back, because the assignment back
            ' is what applies the new stop.
            CheckSelTabIndex(index)

            Dim arr = MyBase.SelectionTabs
            arr(index) = VB6Utils.ToPixelX(Me, CInt(value), False)

            MyBase.SelectionTabs = arr
        End Set
    End Property

    ''' <summary>
    ''' Valid indices run from 0 to Length - 1. With 3 stops, index 3 or -1 goes to
    ''' InvalidPropertyArrayIndex.
    ''' </summary>
    Private Sub CheckSelTabIndex(index As Integer)
        If MyBase.SelectionTabs Is Nothing OrElse
            index < 0 OrElse index >= MyBase.SelectionTabs.Length Then

            VB6Errors.InvalidPropertyArrayIndex(Nothing)
        End If
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TextRTF As String
        Get
            Return Me.Rtf
        End Get
        Set(value As String)
            ' A value that begins with a null character is reported as an out-of-memory error
            ' before any other handling.
            If value IsNot Nothing AndAlso value.StartsWith(ControlChars.NullChar, StringComparison.Ordinal) Then
                VB6Errors.OutOfMemory(Nothing)
            End If
            value = Functions.FixNullString(value)
            Try
                ' Only strings that start with the RTF header are tried as RTF. If the Rtf
                ' assignment throws, the VB6-style error is raised when ErrorOnInvalidRtf is True;
                ' otherwise execution falls through and the string is shown as plain text.
                If IsRtfString(value) Then
                    Me.Rtf = value
                    Return
                End If
            Catch
                If ErrorOnInvalidRtf Then Err.Raise(-2147417848, Nothing, "Method 'TextRTF' of object 'IRichText' failed")
            End Try
            ' Writes MyBase.Text directly, so the MaxLength truncation in this class's Text
            ' override does not run on this path.
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' With the default False, malformed RTF given to TextRTF turns into visible plain text instead
    ''' of an error.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False)>
    Public Property ErrorOnInvalidRtf As Boolean
        Get
            Return m_ErrorOnInvalidRtf
        End Get
        Set(value As Boolean)
            m_ErrorOnInvalidRtf = value
        End Set
    End Property
    Private m_ErrorOnInvalidRtf As Boolean

    ''' <summary>
    ''' A non-empty path is loaded at once through LoadFile, and load errors reach the caller of
    ''' this setter. An empty value or Nothing only changes the stored name and leaves the text as
    ''' it is.
    ''' </summary>
    <Category("Behavior"), Localizable(True)>
    Public Property FileName As String
        Get
            Return m_FileName
        End Get
        Set(value As String)
            m_FileName = value
            If Not String.IsNullOrEmpty(value) Then
                LoadFile(value)
            End If
        End Set
    End Property
    Private m_FileName As String

    ''' <summary>
    ''' Integer.MinValue means no type was given. In that case a failed RTF load retries once as
    ''' plain text (type 1), and error 75 is raised only if that fails too. An explicit type that
    ''' fails raises error 75 directly, with no retry.
    ''' </summary>
    Public Sub LoadFile(fileName As String, Optional fileType As Integer = Integer.MinValue)
        Try
            ' Only 1 selects plain text. Any other number, including 0, loads as RTF.
            Dim t = If(fileType = 1, RichTextBoxStreamType.PlainText, RichTextBoxStreamType.RichText)
            MyBase.LoadFile(fileName, t)
        Catch ex As Exception
            If fileType = Integer.MinValue Then
                LoadFile(fileName, 1)
            Else
                Err.Raise(75, Nothing, "The specified Path/file name cannot be accessed or is invalid")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Unlike LoadFile, any failure with a type other than 1, including an explicit 0, retries as
    ''' plain text. Only a failed plain-text save raises error 75.
    ''' </summary>
    Public Sub SaveFile(fileName As String, Optional fileType As Integer = Integer.MinValue)
        Try
            Dim t = If(fileType = 1, RichTextBoxStreamType.PlainText, RichTextBoxStreamType.RichText)
            MyBase.SaveFile(fileName, t)
        Catch ex As Exception
            If fileType <> 1 Then
                SaveFile(fileName, 1)
            Else
                Err.Raise(75, Nothing, "The specified Path/file name cannot be accessed or is invalid")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A negative vStart starts at the caret, and a negative vEnd searches to the end of the text.
    ''' Option bit 2 maps to WholeWord, 4 to MatchCase and 8 to NoHighlight, and bit 1 is ignored,
    ''' so 6 gives WholeWord plus MatchCase. The result is the base Find result: the match position,
    ''' or -1 when nothing is found.
    ''' </summary>
    Public Function Find(text As String,
        Optional vStart As Integer = -1, Optional vEnd As Integer = -1, Optional vOptions As Integer = 0) As Integer
        If vStart < 0 Then vStart = MyBase.SelectionStart
        If vEnd < 0 Then vEnd = MyBase.TextLength

        Dim t As RichTextBoxFinds = RichTextBoxFinds.None
        If (vOptions And 8) <> 0 Then t = t Or RichTextBoxFinds.NoHighlight
        If (vOptions And 4) <> 0 Then t = t Or RichTextBoxFinds.MatchCase
        If (vOptions And 2) <> 0 Then t = t Or RichTextBoxFinds.WholeWord

        Return MyBase.Find(text, vStart, vEnd, t)
    End Function

    ''' <summary>
    ''' Returns the zero-based line index that the base reports for the character position.
    ''' </summary>
    Public Function GetLineFromChar(charIndex As Integer) As Integer
        Return MyBase.GetLineFromCharIndex(charIndex)
    End Function

    ''' <summary>
    ''' Selects the run of characters next to the caret as decided by FindChar. Going forward in
    ''' "aaab" from caret 0 with charSet "a", FindChar returns 3 and the selection covers "aaa".
    ''' </summary>
    Public Sub Span(charSet As String, Optional vForward As Boolean = True, Optional vNegate As Boolean = False)
        Dim t = MyBase.SelectionStart
        Dim ret = FindChar(charSet, vForward, vNegate)
        If ret >= 0 Then
            ' Going backward, ret is the stopping character to the left of the caret, so the
            ' selection starts just after it. In "x123" with the caret at 4 and charSet
            ' "0123456789", ret is 0 and the selection starts at 1 with length 3.
            If vForward Then MyBase.Select(t, ret - t) Else MyBase.Select(ret + 1, t - ret - 1)
        Else
            ' Going backward with no stopping character selects from the start of the text to the
            ' caret. Going forward with none leaves the selection unchanged.
            If Not vForward Then MyBase.Select(0, t)
        End If
    End Sub

    ''' <summary>
    ''' Passes Not vNegate, so by default the scan stops on the first character that is in charSet.
    ''' In "abc;def" from caret 0 with charSet ";", the caret moves to 3. When nothing is found the
    ''' caret does not move.
    ''' </summary>
    Public Sub UpTo(charSet As String, Optional vForward As Boolean = True, Optional vNegate As Boolean = False)
        Dim ret = FindChar(charSet, vForward, Not vNegate)
        If ret >= 0 Then MyBase.SelectionStart = ret
    End Sub

    ''' <summary>
    ''' Forward, pos starts one before the caret because the loop increments before reading. With 5
    ''' characters and the caret at 2, positions 2, 3 and 4 are checked. Backward from caret 2,
    ''' positions 1 and 0 are checked. Empty text or no stop returns -1.
    ''' </summary>
    Private Function FindChar(charSet As String, Optional vForward As Boolean = True, Optional vNegate As Boolean = False) As Integer
        Dim pos As Integer = MyBase.SelectionStart
        If vForward Then pos -= 1
        Do While If(vForward, pos < MyBase.TextLength - 1, pos > 0)
            If vForward Then pos += 1 Else pos -= 1

            Dim c = Me.Text(pos)
            Dim v = charSet.IndexOf(c) >= 0
            ' With vNegate False, this stops on the first character not in charSet. With vNegate
            ' True, it stops on the first character in charSet.
            If v = vNegate Then Return pos
        Loop
        Return -1
    End Function

    ''' <summary>
    ''' Forced variants read back as the plain constants, so the forced state is lost on a round
    ''' trip. The setter never selects a forced mode, and any value beyond the first three becomes
    ''' Both.
    ''' </summary>
    <Category("Appearance"), Localizable(True)>
    <DefaultValue(RichTextLib.ScrollBarsConstants.rtfNone)>
    Public Shadows Property ScrollBars As RichTextLib.ScrollBarsConstants
        Get
            Select Case MyBase.ScrollBars
                Case RichTextBoxScrollBars.None
                    Return RichTextLib.ScrollBarsConstants.rtfNone
                Case RichTextBoxScrollBars.Horizontal, RichTextBoxScrollBars.ForcedHorizontal
                    Return RichTextLib.ScrollBarsConstants.rtfHorizontal
                Case RichTextBoxScrollBars.Vertical, RichTextBoxScrollBars.ForcedVertical
                    Return RichTextLib.ScrollBarsConstants.rtfVertical
                Case Else ' ForcedBoth, Both 
                    Return RichTextLib.ScrollBarsConstants.rtfBoth
            End Select
        End Get
        Set(value As RichTextLib.ScrollBarsConstants)
            Select Case value
                Case RichTextLib.ScrollBarsConstants.rtfNone
                    MyBase.ScrollBars = RichTextBoxScrollBars.None
                Case RichTextLib.ScrollBarsConstants.rtfHorizontal
                    MyBase.ScrollBars = RichTextBoxScrollBars.Horizontal
                Case RichTextLib.ScrollBarsConstants.rtfVertical
                    MyBase.ScrollBars = RichTextBoxScrollBars.Vertical
                Case Else ' rtfBoth 
                    MyBase.ScrollBars = RichTextBoxScrollBars.Both
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The getter is a constant. Only True is routed to VB6Errors.UnsupportedMember; False passes
    ''' silently.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.RichTextBox_DisableNoScroll),
     Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DisableNoScroll property isn't supported. It always returns False, assigning True to it throws an exception.")>
    Public Overloads Property DisableNoScroll As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            If value = True Then VB6Errors.UnsupportedMember(Me, "The DisableNoScroll property isn't supported. It always returns False, assigning True to it throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' A new, empty collection is built on every read, so anything added to one result does not
    ''' show up in the next.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.RichTextBox_OleObjects),
     Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The OLEObjects property isn't supported and always returns an empty collection of System.Object objects.")>
    Public ReadOnly Property OLEObjects() As VB6OLEObjects
        Get
            Return New VB6OLEObjects()
        End Get
    End Property

    ''' <summary>
    ''' Every call, whatever its arguments, is routed to VB6Errors.UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.RichTextBox_SelPrint),
     Obsolete("The SelPrint method isn't supported. Invoking this method throws an exception.")>
    Public Sub SelPrint(hDC As Integer, Optional startDoc As Boolean = True)
        VB6Errors.UnsupportedMember(Me, "The SelPrint method isn't supported. Invoking this method throws an exception.")
    End Sub

    Public Event SelChange As VB6EventHandler

    ''' <summary>
    ''' Control.MouseButtons reads the live button state. A selection changed by the keyboard or by
    ''' code raises SelChange at once, while a left-button drag only sets the flag, so many changes
    ''' during one drag yield a single event.
    ''' </summary>
    Protected Overrides Sub OnSelectionChanged(e As System.EventArgs)
        MyBase.OnSelectionChanged(e)
        If (Control.MouseButtons And MouseButtons.Left) <> 0 Then
            ' dispatch SelChangeEvent on next Click, not immediately
            PendingSelChange = True
        Else
            VB6EventDispatcher.Raise(Me, NameOf(SelChange))
        End If
    End Sub
    ''' <summary>
    ''' Set in OnSelectionChanged and cleared only in OnMouseClick after the deferred SelChange is
    ''' raised.
    ''' </summary>
    Private PendingSelChange As Boolean

    ''' <summary>
    ''' Maps straight to the base ReadOnly.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Locked As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(value As Boolean)
            MyBase.ReadOnly = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelLength As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(value As Integer)
            MyBase.SelectionLength = value
        End Set
    End Property

    ''' <summary>
    ''' The caret is placed, scrolled into view, and then the length is zeroed. Assigning SelStart
    ''' therefore always leaves an empty selection at that position.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelStart As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(value As Integer)
            MyBase.SelectionStart = value
            MyBase.ScrollToCaret()
            MyBase.SelectionLength = 0
        End Set
    End Property

    ''' <summary>
    ''' Text that starts with the RTF header is inserted at the selection as formatted content. If
    ''' that throws, the error is swallowed and the raw string is inserted as plain text;
    ''' ErrorOnInvalidRtf plays no part here.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property SelText As String
        Get
            Return MyBase.SelectedText
        End Get
        Set(value As String)
            value = Functions.FixNullString(value)
            Try
                If IsRtfString(value) Then
                    MyBase.SelectedRtf = value
                    Return
                End If
            Catch ex As Exception
            End Try
            MyBase.SelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' Only the exact, case-sensitive prefix "{\rtf1" counts, so "{\RTF1" or text with leading
    ''' spaces is treated as plain. Nothing gives False. The rest of the string is not checked, so
    ''' validity is left to the Rtf or SelectedRtf assignment.
    ''' </summary>
    Private Function IsRtfString(value As String) As Boolean
        If value Is Nothing OrElse Not value.StartsWith("{\rtf1", StringComparison.Ordinal) Then
            Return False
        End If
        Return True
    End Function

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            If value IsNot Nothing AndAlso value.StartsWith(ControlChars.NullChar, StringComparison.Ordinal) Then
                VB6Errors.OutOfMemory(Nothing)
            End If
            value = Functions.FixNullString(value)
            ' MaxLength 0 means no limit. With MaxLength 5, "abcdefgh" is cut to "abcde" before
            ' reaching the base.
            If MyBase.MaxLength > 0 AndAlso value.Length > MyBase.MaxLength Then
                value = value.Remove(MyBase.MaxLength)
            End If
            MyBase.Text = value
        End Set
    End Property

    Public Event Change As VB6EventHandler

    ''' <summary>
    ''' DataChanged is set before Change is raised, so a Change handler already sees True. Nothing
    ''' in this class sets it back to False.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(e As System.EventArgs)
        MyBase.OnTextChanged(e)

        DataChanged = True

        VB6EventDispatcher.Raise(Me, NameOf(Change))
    End Sub

    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Base Validating handlers run first on the same CancelEventArgs, then the VB6 Validate event
    ''' is dispatched by VB6Utils.DispatchValidate.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' The base stores pixels and this property exposes VB6 units. Top uses the Y-axis helpers in
    ''' the same way.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Passes True to the X-axis helpers where Left passes False; Height does the same with the
    ''' Y-axis helpers.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument. Omitted values are read through this class's
    ''' VB6-unit properties and converted again, so one SetBounds call changes position and size
    ''' together instead of four separate assignments.
    ''' </summary>
    Public Overloads Sub Move(left As Single, Optional top As Single = Single.MinValue,
        Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)

        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        MyBase.SetBounds(
            VB6Utils.ToPixelX(Me, left, False),
            VB6Utils.ToPixelY(Me, top, False, False),
            VB6Utils.ToPixelX(Me, width, True),
            VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Delegates to VB6Utils.ZOrder with the VB6 position argument, which defaults to 0.
    ''' </summary>
    Public Overloads Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' Changes the whole control's font, unlike SelFontName. An equal name exits early, and
    ''' otherwise a new Font keeps the current size and style.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            If value = FontName Then Exit Property

            MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            ' An equal size exits before a new Font is built, and the family and style carry over
            ' from the current font.
            If value = FontSize Then Exit Property

            MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the base Font. The setter hands the single style bit to
    ''' VB6Utils.SetVB6FontStyle, as FontItalic, FontStrikethru and FontUnderline do.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontBold As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontItalic As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontStrikethru As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontUnderline As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' MousePointer and MouseIcon both feed VB6Utils.SetMouseCursor. Each setter passes its new
    ''' value together with the other property's stored value, and only then stores its own field.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(RichTextLib.MousePointerConstants), "0")>
    Public Property MousePointer As RichTextLib.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As RichTextLib.MousePointerConstants)
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Dim m_MousePointer As RichTextLib.MousePointerConstants = RichTextLib.MousePointerConstants.rtfDefault

    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(value As Icon)
            ' Passes the current MousePointer with the new icon, so the cursor is rebuilt from
            ' both values before m_MouseIcon changes.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Dim m_MouseIcon As Icon

    Public Event Click As VB6EventHandler
    ''' <summary>
    ''' Click is raised first. A SelChange deferred during a left-button drag follows once, and the
    ''' flag is then cleared.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)

        VB6EventDispatcher.Raise(Me, NameOf(Click))
        If PendingSelChange Then
            VB6EventDispatcher.Raise(Me, NameOf(SelChange))
            PendingSelChange = False
        End If
    End Sub

    Public Event DblClick As VB6EventHandler
    ''' <summary>
    ''' Base handlers run before the VB6 DblClick event is dispatched.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    Public Event MouseDown As VB6MouseEventHandler
    ''' <summary>
    ''' Base handlers run first. VB6Utils.DispatchMouseEvent then raises the VB6 event named by the
    ''' string, which must match the declared event name.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e) : VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e) : VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e) : VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>
    ''' Delegates reads and writes to VB6Utils, so no tooltip text is stored in this class.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        ' Base handlers run first, then VB6Utils.DispatchKeyEvent raises the VB6 event named by
        ' the string.
        MyBase.OnKeyDown(e) : VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e) : VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        ' Base handlers run first, then VB6Utils.DispatchKeyPressEvent raises KeyPress for the
        ' same event arguments.
        MyBase.OnKeyPress(e) : VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Returns the window handle as an Integer through VB6Utils.GetControlHandle, matching the VB6
    ''' type instead of IntPtr.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' A VB6-named alias for the base Focus call.
    ''' </summary>
    Public Overloads Sub SetFocus()
        Focus()
    End Sub

    Public Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' Both focus events run base handlers first and then raise the VB6 event by name.
        MyBase.OnGotFocus(e) : VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    Public Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e) : VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    ''' <summary>
    ''' Replaces the base RightToLeft enumeration with a Boolean. Reads and writes go through
    ''' VB6Utils.
    ''' </summary>
    <Category("Appearance"), Localizable(True), Browsable(True),
     DefaultValue(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

#End Region

#Region "Bound controls support"

    ''' <summary>
    ''' Set to True by OnTextChanged. Binding code reads and resets it through IVB6BoundControl.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(value As Boolean)
            m_DataChanged = value
        End Set
    End Property
    Private m_DataChanged As Boolean = False

    <Category("Data"), DefaultValue("")>
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(value As String)
            ' FixNullString0 normalizes the value before VB6Utils.SetDataField acts on the new
            ' field name.
            m_DataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily, so the getter never returns Nothing, even right after Nothing was
            ' assigned.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
            Return m_DataFormat
        End Get
        Set(value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat

    <Category("Data"), DefaultValue("")>
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(value As String)
            m_DataMember = VB6Support.FixNullString0(value)
            ' DataMember and DataSource both call SetRealDataSource with the current pair, so
            ' either order of assignment ends with the source resolved from both values.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    <Category("Data")>
    <TypeConverter(GetType(DataSourceConverter)), Editor(GetType(DataSourceEditor), GetType(UITypeEditor))>
    <DefaultValue(GetType(Object), Nothing)>
    Public Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataSource As Object = Nothing

    <DefaultValue(""), Browsable(False)>
    Public Property DataFormatValues As String
        Get
            Return m_DataFormatValues
        End Get
        Set(value As String)
            ' The stored string is whatever VB6Utils.SetDataFormatValues returns, not necessarily
            ' the assigned value.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""

    ''' <summary>
    ''' Private and reachable only through IVB6BoundControl; it holds the source that
    ''' BoundPropertyChanged updates.
    ''' </summary>
    Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property
    Private m_RealDataSource As IVB6DataSource = Nothing

    Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            ' Bound reads return the RTF of the whole content. Writes go through TextRTF, so
            ' strings beginning with the RTF header load formatted and all others load as plain
            ' text.
            Return TextRTF
        End Get
        Set(value As Object)
            TextRTF = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    ''' <summary>
    ''' Runs on Leave, so the data source is updated when focus leaves the control and not on each
    ''' edit. Without a RealDataSource nothing happens.
    ''' </summary>
    Private Sub BoundPropertyChanged(sender As Object, e As EventArgs) Handles Me.Leave
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

#End Region

#Region "HTML/WhatsThis help"

    <DefaultValue(0), Category("Help"), Localizable(True)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <DefaultValue(0), Category("Help"), Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Passes the application help file, the window handle and both help IDs to
    ''' VB6Utils.ShowWhatsThisHelp.
    ''' </summary>
    Public Overloads Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        Dim isHandled = VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
        ' The base OnHelpRequested, and so any HelpRequested handlers, runs only when
        ' VB6Utils.ShowHelp reports that it did not handle the request.
        If Not isHandled Then MyBase.OnHelpRequested(e)
    End Sub

#End Region

#Region "Manual drag and drop"

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            ' Only stored here. Manual drag code reads it through IClassicDragDrop.
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As Bitmap = Nothing

    <DefaultValue(GetType(DragModeConstants), "0")>
    Public Property DragMode As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As DragModeConstants)
            ' The new mode, the current m_DragMode and the mouse-move handler go to
            ' VB6Utils.SetDragMode. This setter does not assign m_DragMode itself.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As DragModeConstants = DragModeConstants.vbManual

    Public Sub Drag(Optional action As DragConstants = DragConstants.vbBeginDrag)
        ' Delegates the VB6 drag action, vbBeginDrag by default, to VB6Utils.StartDragDrop.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' The handler registered through SetDragMode. Each mouse move goes to
        ' VB6Utils.CheckAutomaticDrag.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

#Region "OLE drag and drop"

    ' NOTE: we don't implement ClearSelection, since it should not be used
    ' (in VB6, its OLE implementation is non-functional and never worked)

    <Localizable(True), DefaultValue(GetType(OLEDragConstants), "0"), Category("Behavior")>
    Public Property OLEDragMode As OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(value As OLEDragConstants)
            ' In manual mode EnableAutoDragDrop is switched off, and drags start only from code
            ' through OLEDrag.
            m_OLEDragMode = value

            ' only turn on auto drag/drop: users decide with this property when they want this behaviour
            EnableAutoDragDrop = value = OLEDragConstants.vbOLEDragAutomatic
        End Set
    End Property
    Private m_OLEDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    Public Sub OLEDrag()
        ' Starts the drag with no data. OLEStart later fills the data object from the selection.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    <DefaultValue(GetType(OLEDropConstants), "0"), Category("Behavior"), Localizable(True)>
    Public Property OLEDropMode As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As OLEDropConstants)
            ' Both manual and automatic modes turn on AllowDrop. What happens to dropped data is
            ' decided in ProcessDragDrop.
            m_OLEDropMode = value

            ' we don't use manual drop - simply enable or disable dropping
            AllowDrop = value <> OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' The enter, over and leave overrides all feed ProcessDragOver, differing only in the
        ' state constant.
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no data, so synthetic arguments with no data object are built.
        ' ProcessDragOver then falls back to the text format.
        Dim evt As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(evt, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    ' IMPORTANT: the auto OLE drag&drop has no mouse pointer by default, and the cursor has no visual feedback even if allowed
    Private Sub ProcessDragOver(e As DragEventArgs, state As DragOverConstants)
        Dim ft As String = DataFormats.Text
        ' The format defaults to text and switches to file drop when file names are present, with
        ' conversion allowed.
        If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(DataFormats.FileDrop, True) Then ft = DataFormats.FileDrop
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, ft, e, state)
    End Sub

    Private Sub ProcessDragDrop(e As DragEventArgs)
        ' Drops are ignored entirely in design mode.
        If VB6Utils.IsDesignMode Then Return

        ' RichTextBox supports only automatic OLE drop
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            ' File drops take priority over RTF and text. Only the first file is loaded, through
            ' LoadFile, which replaces the whole content, while RTF or text is inserted at the
            ' selection.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim files = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
                If files IsNot Nothing AndAlso files.Length > 0 Then
                    LoadFile(files(0))
                End If
            ElseIf e.Data.GetDataPresent(DataFormats.Rtf) Then
                SelectedRtf = CType(e.Data.GetData(DataFormats.Rtf), String)
            ElseIf e.Data.GetDataPresent(DataFormats.Text, True) Then
                SelectedText = CType(e.Data.GetData(DataFormats.Text, True), String)
            End If
        Else
            ' In manual mode nothing is inserted automatically, and the drop is handed to code as
            ' a VB6 OLEDragDrop event.
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) _
        Implements IVB6DragDropSource.OLEStart

        ' With no selected text, data and effects are left as they were passed in, so no content
        ' is offered for the drag.
        If SelectedText.Length > 0 Then
            ' VB6 puts both the default format and the RTF format on the clipboard
            data.SetData(SelectedText, 1)
            data.SetData(SelectedRtf, -16639)
            effects = 3 ' vbDropEffectMove Or vbDropEffectCopy
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) _
        Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    ''' <summary>
    ''' Any other effect, including a Copy, leaves the source selection in place.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) _
        Implements IVB6DragDropSource.OLECompleteDrag

        ' In VB6, the text box text is only updated upon OLECompleteDrag
        ' when the Move effect was selected. In stock VB6 controls, this is
        ' the only action hardcoded, other changes are done via custom OLE
        ' drag&drop code in the drop event handler.
        If effects = 2 Then SelectedText = ""
    End Sub

#End Region

    ''' <summary>
    ''' A widening conversion, so a VB6Variant can be assigned to this type without a cast. The
    ''' actual conversion happens in VB6Variant.ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6RichTextBox
        Return VB6Variant.ConvertToType(Of VB6RichTextBox)(var)
    End Operator

    ''' <summary>
    ''' The reverse widening conversion, wrapping the control through VB6Variant.ConvertFromType.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6RichTextBox) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

End Class
