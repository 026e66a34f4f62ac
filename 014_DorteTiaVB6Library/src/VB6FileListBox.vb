' Lists the files of one directory in a list box, filtered by semicolon-separated wildcard
' patterns and by file attribute flags, and puts VB6-style properties, events and methods on top
' of a WinForms ListBox. Path, Pattern, FileName and the five attribute flags all feed
' RefreshFileList, which reads the directory and replaces the items. Nothing is read while
' ObjectIsInitializing is True or in design mode, so EndInit must run before the first listing
' appears. WinForms overrides become VB6 events through VB6EventDispatcher and VB6Utils: selection
' changes raise Click, top-row movement raises Scroll, and mouse, key, focus and drag
' notifications are forwarded by name. Geometry, fonts, cursors, help and drag-and-drop go through
' VB6Utils, and OLE drags offer the selected files as full paths plus a text list of names.
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events
Imports System.Drawing

''' <summary>
''' Provides a VB6-like replacement for the standard FileListBox.
''' </summary>
<VB6Object("VB.FileListBox", DefaultMember:="Path"), ToolboxItem(True), DefaultEvent("Click")>
Public Class VB6FileListBox
    Inherits ListBox
    Implements IVB6Control, ISupportInitialize, IVB6DragDropSource, IClassicDragDrop
    '---- member variables --------------------------------------------------------


    Protected ObjectIsInitializing As Boolean = True
    ''' <summary>
    ''' Attribute filters read by RefreshFileList. Archive, Normal and ReadOnly start True and
    ''' Hidden and System start False, so by default hidden and system files are left out.
    ''' </summary>
    Private m_Archive As Boolean = True
    Private m_Hidden As Boolean
    Private m_Normal As Boolean = True
    Private m_ReadOnly As Boolean = True
    Private m_System As Boolean
    ''' <summary>
    ''' Set only by the FileName setter, and preferred by its getter over the selection. Nothing in
    ''' this class clears it, so once set it keeps taking precedence over Text.
    ''' </summary>
    Private m_FileName As String = ""
    Private m_Path As String = ""
    ''' <summary>
    ''' One or more wildcard patterns separated by semicolons; each one is passed to
    ''' Directory.GetFiles on its own.
    ''' </summary>
    Private m_Pattern As String = "*.*"

    ''' <summary>
    ''' SetBorderStyle combines these two to choose the WinForms border; the defaults give a Fixed3D
    ''' border.
    ''' </summary>
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle

    ''' <summary>
    ''' Last TopIndex seen by CheckScroll. Starting at 0 matches an unscrolled list, so Scroll is
    ''' first raised when the top row moves.
    ''' </summary>
    Private SaveTopIndex As Integer = 0

    ''' <summary>
    ''' Both MousePointer and MouseIcon rebuild the cursor from this pointer together with the
    ''' stored icon.
    ''' </summary>
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    Private m_MouseIcon As Icon

    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer

    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

    ''' <summary>
    ''' The OLEDropMode setter keeps AllowDrop in step with this value.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Private m_DragIcon As Bitmap = Nothing
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual


    '---- constructor -------------------------------------------------------------


    Public Sub New()
        ' An empty value makes the Path setter fall back to an assembly directory. The listing
        ' itself is deferred, because ObjectIsInitializing is still True here.
        Me.Path = ""
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    ''' <summary>
    ''' The flag must be cleared before Refresh, since RefreshFileList skips the disk until then;
    ''' every property set during initialization therefore causes no directory reads.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ObjectIsInitializing = False
        Refresh()
    End Sub

    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <DefaultValue(True), Category("Behavior")>
    Public Property Archive() As Boolean
        Get
            Return m_Archive
        End Get
        Set(ByVal value As Boolean)
            ' Changing any attribute filter rebuilds the whole list through Refresh, using the
            ' current Path and Pattern; setting the same value does nothing.
            If m_Archive <> value Then
                m_Archive = value
                Refresh()
            End If
        End Set
    End Property

    <DefaultValue(False), Category("Behavior")>
    Public Property Hidden() As Boolean
        Get
            Return m_Hidden
        End Get
        Set(ByVal value As Boolean)
            If m_Hidden <> value Then
                m_Hidden = value
                Refresh()
            End If
        End Set
    End Property

    <DefaultValue(True), Category("Behavior")>
    Public Property Normal() As Boolean
        Get
            Return m_Normal
        End Get
        Set(ByVal value As Boolean)
            If m_Normal <> value Then
                m_Normal = value
                Refresh()
            End If
        End Set
    End Property

    <DefaultValue(True), Category("Behavior")>
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            If m_ReadOnly <> value Then
                m_ReadOnly = value
                Refresh()
            End If
        End Set
    End Property

    <DefaultValue(False), Category("Behavior")>
    Public Shadows Property System() As Boolean
        Get
            Return m_System
        End Get
        Set(ByVal value As Boolean)
            If m_System <> value Then
                m_System = value
                Refresh()
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FileName() As String
        Get
            ' Order of preference: a name set through FileName, then Text, then, for a
            ' multi-select list with items and empty Text, the first item. For example, with
            ' simple multi-select, empty Text and items a.txt and b.txt, the result is a.txt.
            If m_FileName <> "" Then
                Return m_FileName
            ElseIf Text <> "" OrElse MultiSelect = VBRUN.MultiSelectConstants.vbMultiSelectNone OrElse ListCount = 0 Then
                Return Text
            Else
                Return List(0)
            End If
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                ' A value without * or ? names one specific file, so RefreshFileList is asked to
                ' report FileNotFound when nothing matches; a wildcard value just lists what
                ' matches. The list is rebuilt before the fields are stored. m_Pattern is written
                ' directly, so PatternChange is not raised. Null or empty values are ignored.
                RefreshFileList(value, Not Regex.IsMatch(value, "[*?]"))
                m_FileName = value
                m_Pattern = value
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Path() As String
        Get
            Return m_Path
        End Get
        Set(ByVal value As String)
            ' A null or empty value falls back to the directory of the assembly returned by
            ' GetCallingAssembly, so Path never ends up empty.
            If String.IsNullOrEmpty(value) Then value = IO.Path.GetDirectoryName(Reflection.Assembly.GetCallingAssembly.Location)
            If m_Path <> value Then
                m_Path = value
                ' Refresh runs before PathChange is raised, so handlers see the rebuilt list
                ' unless initialization or design mode suppressed it.
                Refresh()
                VB6EventDispatcher.Raise(Me, NameOf(PathChange))
            End If
        End Set
    End Property

    <DefaultValue("*.*"), Category("Behavior")>
    Public Property Pattern() As String
        Get
            Return m_Pattern
        End Get
        Set(ByVal value As String)
            ' An empty value means all files. Unlike FileName, this path never asks for
            ' FileNotFound, so a pattern with no matches just leaves an empty list.
            If String.IsNullOrEmpty(value) Then value = "*.*"
            If m_Pattern <> value Then
                m_Pattern = value
                RefreshFileList(value, False)
                VB6EventDispatcher.Raise(Me, NameOf(PatternChange))
            End If
        End Set
    End Property

    Public Event PathChange As VB6EventHandler
    Public Event PatternChange As VB6EventHandler

    Public Overrides Sub Refresh()
        ' The base Refresh only repaints; the items are then rebuilt from the current Path and
        ' Pattern. The attribute setters and EndInit reload the list this way.
        MyBase.Refresh()
        RefreshFileList(Pattern, False)
    End Sub

    Private Sub RefreshFileList(patterns As String, throwIfNoFiles As Boolean)
        ' While ObjectIsInitializing is True (from construction until EndInit) or in the designer,
        ' the method returns at once and Items keeps its old contents.
        If ObjectIsInitializing Or VB6Utils.IsDesignMode Then Exit Sub

        Try
            Dim files As New List(Of String)
            ' Each pattern is matched separately and the results are appended. A file that matches
            ' two patterns, such as a.txt under "*.txt;a.*", is therefore added twice.
            For Each pattern1 As String In patterns.Split(";"c)
                files.AddRange(Directory.GetFiles(Path, pattern1))
            Next
            ' With throwIfNoFiles False, an empty result simply clears the list below.
            If files.Count = 0 Then
                If throwIfNoFiles Then VB6Errors.FileNotFound(Nothing)
            End If

            ' Items are cleared only after every GetFiles call has succeeded, so a missing drive
            ' or directory leaves the previous items in place.
            Me.Items.Clear()
            For Each sFile As String In files
                Dim add As Boolean = True
                Dim nameOnly As String = IO.Path.GetFileName(sFile)
                Dim attr As FileAttributes = IO.File.GetAttributes(sFile)
                ' When Normal is False, files are dropped by exact attribute equality. For
                ' example, with Archive also False, a file whose attributes are exactly Archive is
                ' dropped, but one with Archive plus NotContentIndexed is kept because the value
                ' is not equal. When Normal is True, none of these four tests apply.
                If Not Me.Normal Then
                    If attr = FileAttributes.Normal Then add = False
                    If Not Me.Archive AndAlso attr = FileAttributes.Archive Then add = False
                    If Not Me.ReadOnly AndAlso attr = FileAttributes.ReadOnly Then add = False
                    If Not Me.Archive AndAlso Not Me.ReadOnly AndAlso attr = (FileAttributes.ReadOnly Or FileAttributes.Archive) Then add = False
                End If

                ' Hidden and System are tested as single bits, independently of Normal. A hidden
                ' read-only file is dropped unless Hidden is True.
                If Not Me.Hidden AndAlso (attr And FileAttributes.Hidden) <> 0 Then add = False
                If Not Me.System AndAlso (attr And FileAttributes.System) <> 0 Then add = False
                ' Only the bare name is stored; OLEStart rebuilds full paths by combining it with
                ' Path.
                If add Then Me.Items.Add(nameOnly)
            Next
        Catch exDrv As DriveNotFoundException
            VB6Errors.DeviceUnavailable(Nothing)
        Catch ex As DirectoryNotFoundException
            VB6Errors.PathNotFound(Nothing)
        End Try
    End Sub

    <Localizable(True), DefaultValue(GetType(VB6AppearanceConstants), "1"), Category("Appearance")>
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Values other than Flat and ThreeD go to VB6Errors.InvalidPropertyValue before the
            ' comparison below.
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_Appearance <> value Then
                m_Appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <DefaultValue(GetType(VB6BorderStyleConstants), "1"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Browsable(False)>
    Public Shadows Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    Private Sub SetBorderStyle()
        ' BorderStyle None wins over Appearance. Otherwise Flat gives a single-line border and
        ' ThreeD gives a 3D border.
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property MultiSelect() As VBRUN.MultiSelectConstants
        Get
            ' None and One both report vbMultiSelectNone, and setting vbMultiSelectNone picks One,
            ' so a single item can still be selected.
            Select Case MyBase.SelectionMode
                Case SelectionMode.None, SelectionMode.One
                    Return VBRUN.MultiSelectConstants.vbMultiSelectNone
                Case SelectionMode.MultiSimple
                    Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
                Case SelectionMode.MultiExtended
                    Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
            End Select
        End Get
        Set(ByVal value As VBRUN.MultiSelectConstants)
            Select Case value
                Case VBRUN.MultiSelectConstants.vbMultiSelectNone
                    MyBase.SelectionMode = SelectionMode.One
                Case VBRUN.MultiSelectConstants.vbMultiSelectSimple
                    MyBase.SelectionMode = SelectionMode.MultiSimple
                Case VBRUN.MultiSelectConstants.vbMultiSelectExtended
                    MyBase.SelectionMode = SelectionMode.MultiExtended
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Default Public Property Selected(ByVal index As Integer) As Boolean
        Get
            Return MyBase.GetSelected(index)
        End Get
        Set(ByVal value As Boolean)
            ' SetSelected is skipped when the item already has the requested state.
            If MyBase.GetSelected(index) <> value Then
                MyBase.SetSelected(index, value)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property List(index As Integer) As String
        Get
            ' Items holds only file names added by RefreshFileList, so the cast to String holds.
            Return DirectCast(Items(index), String)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListCount() As Integer
        Get
            ' Wraps the count into the signed 16-bit range of a VB6 Integer. For example, 40000
            ' items gives 40000 - 65536 = -25536, while counts up to 32767 pass through unchanged.
            Dim v As Integer = Me.Items.Count Mod &H10000
            If v > &H7FFF Then v -= &H10000
            Return CShort(v)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ListIndex() As Integer
        Get
            ' if no item is selected for multiselect, VB6 returns 0 instead of -1
            If SelectedIndex < 0 AndAlso MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone Then Return 0
            ' Otherwise the index is narrowed through VB6Utils, so -1 still means that nothing is
            ' selected in single-select mode.
            Return VB6Utils.GetConvertIndexIntegerToShort(MyBase.SelectedIndex, False)
        End Get
        Set(ByVal value As Integer)
            ' The value goes to the base SelectedIndex without conversion.
            MyBase.SelectedIndex = value
        End Set
    End Property

    Public Shadows Event Scroll As VB6EventHandler

    Protected Overrides Sub DefWndProc(ByRef m As Message)
        ' Default processing runs first, so TopIndex already reflects a wheel scroll when
        ' CheckScroll compares it.
        MyBase.DefWndProc(m)
        ' WM_SETCURSOR is sent as the cursor moves over the window, giving CheckScroll frequent
        ' chances to notice scrolling; WM_MOUSEWHEEL covers wheel scrolling.
        Const WM_SETCURSOR As Integer = &H20
        Const WM_MOUSEWHEEL As Integer = &H20A

        Select Case m.Msg
            Case WM_SETCURSOR, WM_MOUSEWHEEL
                CheckScroll()
        End Select
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' Click follows every selection change, whether it comes from the mouse, the keyboard or
        ' code. Keyboard moves can also scroll the list, so CheckScroll runs here too.
        VB6EventDispatcher.Raise(Me, NameOf(Click))
        CheckScroll()
    End Sub

    Private Sub CheckScroll()
        ' Scroll is raised once per change of TopIndex, not once per message.
        If SaveTopIndex <> TopIndex Then
            SaveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, NameOf(Scroll))
        End If
    End Sub

    Public Shadows Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs is passed to VB6Utils.DispatchValidate after the base handler.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left() As Single
        Get
            ' VB6Utils converts between pixels and the VB6 scale. Width and Height pass True as
            ' the third argument, while Left and Top pass False.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, which is replaced by the current value in VB6
        ' units. All four values are then converted and applied in one SetBounds call, so the
        ' control moves and resizes in a single step.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' A Font cannot be changed in place, so a new one is built from the current size and
            ' style; nothing happens when the name is unchanged.
            If value <> FontName Then
                MyBase.Font = New Font(value, Font.Size, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> FontSize Then
                MyBase.Font = New Font(Font.Name, value, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold() As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontItalic() As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    Public Shadows Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            ' The cursor is rebuilt with the stored icon before the new pointer is stored;
            ' MouseIcon does the same with the stored pointer.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Shadows Property MouseIcon() As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Icon)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If Items.Count > 0 Then
            ' The row under the pointer is TopIndex plus Y integer-divided by ItemHeight. For
            ' example, TopIndex 5, ItemHeight 16 and Y 40 give row 7, and DblClick is raised only
            ' if row 7 exists. Double-clicks on the empty area below the last item therefore raise
            ' nothing.
            If TopIndex + e.Y \ ItemHeight < Items.Count Then
                VB6EventDispatcher.Raise(Me, NameOf(DblClick))
            End If
        End If
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The base handler runs first and the VB6 event is raised by name afterwards; the key and
        ' focus overrides below follow the same order.
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            Call VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), e)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), e)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     DefaultValue(False),
     Localizable(True),
     Browsable(True),
     Category("Appearance")>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Overloads Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Overloads Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' Base HelpRequested processing runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), Localizable(True)>
    Public Overloads Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            ' VB6Utils.SetOLEDragMode receives the field together with Control_MouseMove; this
            ' setter never assigns m_OLEDragMode itself.
            VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True)>
    Public Overloads Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on WinForms drop support, without which the
            ' drag overrides below are never called.
            MyBase.AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so one is built with no data, zero key state and
        ' coordinates, and all effects, only to report vbLeave.
        ProcessDragOver(New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All), VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        ' Passes the current OLEDragMode so VB6Utils can decide whether this mouse move starts an
        ' OLE drag.
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        ' construct filenames
        Dim sb As New StringBuilder
        ' Every selected index is visited. Each name goes on its own line of the text, and its
        ' full path (Path combined with the name, for example Docs and a.txt give Docs\a.txt) is
        ' added to data.Files.
        If SelectedIndices.Count > 0 Then
            For Each selIndex As Short In SelectedIndices
                Dim sFile As String = List(selIndex)
                sb.AppendLine(sFile)
                data.Files.Add(IO.Path.Combine(Path, sFile))
            Next
        ElseIf SelectedIndex >= 0 Then
            Dim sFile As String = List(CShort(SelectedIndex))
            sb.Append(sFile)
            data.Files.Add(IO.Path.Combine(Path, sFile))
        End If

        ' no files, no drag
        If sb.Length = 0 Then Exit Sub

        ' text (ANSI)
        data.SetData(sb.ToString(), 1)

        ' Effects are set only when at least one file was added; copy, move and link are all
        ' offered.
        effects = DragDropEffects.Copy Or DragDropEffects.Move Or DragDropEffects.Link
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        ' Feedback always reports the same three effects, whatever the effects value passed in.
        effects = DragDropEffects.Copy Or DragDropEffects.Move Or DragDropEffects.Link
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    End Sub

    <DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' Works like OLEDragMode: the helper receives the field and Control_MouseMoveDD, and
            ' this setter does not assign m_DragMode.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    '---- VB6Variant ------------------------------------------------------------------


    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FileListBox
        ' Conversion to and from VB6Variant goes through its generic helpers, so the control can
        ' be held in a variant and read back from one.
        Return VB6Variant.ConvertToType(Of VB6FileListBox)(var)
    End Operator


    Public Shared Widening Operator CType(ByVal obj As VB6FileListBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6FileListBox)(obj)
    End Operator

End Class
