' Shows the machine's drives in a read-only combo box that mimics a classic drive list, drawing an
' icon and a label for each drive. BuildDriveList fills a private list of DriveItem records, and
' Refresh copies them into the base Items in the same order, so OnDrawItem and the Drive property
' can index both lists with one index. Labels come from the volume label, or for network drives
' from a share path looked up through WMI and cached until the next rebuild. Selection, scrolling,
' mouse, key, focus, help and drag events are forwarded to VB6-style events through
' VB6EventDispatcher and VB6Utils. Layout and font properties convert between VB6 units and the
' underlying WinForms values.
Option Strict On
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports DorteTia.VB6Library.Events

''' <summary>
''' Change is the designer's default event and Drive is the default member, so code that uses the
''' control as a plain value reads or writes the selected drive.
''' </summary>
<System.ComponentModel.DefaultEventAttribute("Change"), VB6Object("VB.DriveListBox", IgnoreMembers:="Appearance", DefaultMember:="Drive"), System.ComponentModel.ToolboxItem(True)> _
Public Class VB6DriveListBox
    Inherits System.Windows.Forms.ComboBox
    Implements IVB6Control, System.ComponentModel.ISupportInitialize, IClassicDragDrop


    ''' <summary>
    ''' The constructor fixes the combo to a non-editable list that is drawn by OnDrawItem; the
    ''' shadowed DropDownStyle and DrawMode properties below keep these values from being changed
    ''' later.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()


        ' Initialisierungen nach dem InitializeComponent() Aufruf hinzufügen.
        MyBase.DropDownStyle = ComboBoxStyle.DropDownList
        MyBase.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed

    End Sub
    ''' <summary>
    ''' DriveItemList holds one record per drive in the same order as the base Items, so an index
    ''' into one is valid in the other. It stays Nothing until the first Refresh at runtime.
    ''' </summary>
    Private DriveItemList As List(Of DriveItem)
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub
    ''' <summary>
    ''' At runtime the list is filled only once designer initialization has finished; in design mode
    ''' it is left empty.
    ''' </summary>
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        If Me.DesignMode Then Return
        Refresh()
    End Sub
    ''' <summary>
    ''' Rebuilds the drive list while keeping the user's selection. The saved text may include a
    ''' label, such as "c: [System]", but the Drive setter cuts it to "c:" and reselects that entry
    ''' after the rebuild.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        If Me.DesignMode Then Return
        'save current selection
        Dim drvText As String = Me.Drive
        BuildDriveList()
        ' The base collection is used because the public Items property is shadowed to return
        ' Nothing.
        MyBase.Items.Clear()
        For Each entry As DriveItem In DriveItemList
            MyBase.Items.Add(entry)
        Next
        'reassign current selection
        Try
            ' If the old drive no longer exists the setter matches nothing and leaves
            ' SelectedIndex at -1, which the check below turns into the first entry.
            Me.Drive = drvText
        Catch ex As Exception
            ' An empty value makes the setter fall back to the drive of the calling assembly's
            ' folder.
            Me.Drive = ""
        End Try
        If Me.SelectedIndex < 0 Then
            Me.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Maps the first letter of a network drive to its share path in lower case. It is reset on
    ''' each rebuild and filled lazily by GetNetworkDriveLabel, so WMI is queried at most once per
    ''' rebuild.
    ''' </summary>
    Private NetworkDriveDictionary As StringDictionary(Of String)

    ''' <summary>
    ''' Enumerates every drive the system reports, including ones that are not ready. Each drive
    ''' keeps its letter and icon, but only ready drives with a volume label get a bracketed label
    ''' added.
    ''' </summary>
    Private Sub BuildDriveList()
        DriveItemList = New List(Of DriveItem)
        ' Clearing the cache makes network mappings that were added or removed since the last
        ' rebuild visible on the next lookup.
        NetworkDriveDictionary = Nothing

        Dim drvInfo As DriveInfo
        For Each drvInfo In DriveInfo.GetDrives
            Dim item As New DriveItem
            ' The item is added before its fields are set, so a drive that is skipped by the
            ' Continue below still appears in the list.
            DriveItemList.Add(item)
            ' A root such as "C:\" becomes the key "c:", which is the form the Drive setter
            ' compares against.
            item.Name = drvInfo.Name.ToLower.Substring(0, 2)
            item.Label = item.Name.ToUpper
            ' Drive types not listed here keep ImageIndex 0, so they show the same icon as
            ' removable drives.
            Select Case drvInfo.DriveType
                Case DriveType.Removable
                    item.ImageIndex = 0
                Case DriveType.Fixed, DriveType.Unknown
                    item.ImageIndex = 1
                Case DriveType.CDRom
                    item.ImageIndex = 2
                Case DriveType.Network
                    item.ImageIndex = 3
            End Select

            ' Reading VolumeLabel on a drive that is not ready would throw, so such drives keep
            ' just the letter, for example "A:".
            If Not drvInfo.IsReady Then Continue For

            If drvInfo.VolumeLabel.Length > 0 Then
                ' For a network drive the bracketed text is the share path rather than the volume
                ' label, for example "Z: [\\server\share]".
                item.Label &= GetDriveLabel(item.Name, drvInfo)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Draws the selection background and focus rectangle first, then the drive icon and label on
    ''' top of them.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        MyBase.OnDrawItem(e)

        e.DrawBackground()
        e.DrawFocusRectangle()

        ' The index is negative when there is no item to draw, for example with an empty
        ' selection; only the background is painted then.
        If e.Index < 0 Then Exit Sub

        ' This relies on DriveItemList and the base Items being in the same order, which Refresh
        ' guarantees.
        Dim item As DriveItem = DriveItemList(e.Index)
        Dim pos_X As Integer = e.Bounds.Left
        Dim pos_Y As Integer = e.Bounds.Top


        'Image zeichnen:
        Me.ImageList1.Draw(e.Graphics, pos_X, pos_Y, item.ImageIndex)

        Using br As New SolidBrush(e.ForeColor)
            ' The text starts right after the icon, so its x position is the left bound plus the
            ' image width.
            e.Graphics.DrawString(item.Label, Me.Font, br, _
                                  pos_X + Me.ImageList1.ImageSize.Width, pos_Y _
                                  )
        End Using
    End Sub

#Region "Properties"


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Appearance is only stored and returned here; no drawing code in this class reads it.
    ''' </summary>
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            m_Appearance = Value
        End Set
    End Property

    ''' <summary>
    ''' Read and set only in code, because the value depends on the drives present when the program
    ''' runs.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Drive() As String
        Get
            ' With no selection an empty string is returned rather than reading the list.
            If SelectedIndex < 0 Then Return ""
            Dim drv As String = DriveItemList(Me.SelectedIndex).Name
            ' The label is fetched again, so a network drive is reported with its share path, for
            ' example "z: [\\server\share]".
            Return drv & GetDriveLabel(drv)
        End Get
        Set(ByVal value As String)
            ' An empty or null value selects the drive that holds the calling assembly, taken from
            ' the folder of its location.
            If String.IsNullOrEmpty(value) Then
                value = System.IO.Path.GetDirectoryName( _
                System.Reflection.Assembly.GetCallingAssembly.Location)
            End If
            value = value.ToLower()
            ' Only the first two characters are compared, so "C:\Windows" and "c: [System]" both
            ' become "c:". A value shorter than two characters is compared as it is and usually
            ' matches nothing.
            If value.Length > 2 Then
                value = value.Substring(0, 2)
            End If
            ' When no entry matches, the selection is left as it was and no exception is raised.
            For i As Integer = 0 To Me.DriveItemList.Count - 1
                If Me.DriveItemList(i).Name = value Then
                    Me.SelectedIndex = i
                    Exit For
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Builds the bracketed suffix for a drive and returns an empty string when there is nothing to
    ''' show. A DriveInfo that is passed in is reused; otherwise one is created from the name.
    ''' </summary>
    Private Function GetDriveLabel(ByVal driveName As String, _
                                   Optional ByVal drInfo As DriveInfo = Nothing) As String
        ' Any failure, such as a drive that is not ready or a WMI error, ends in an empty suffix
        ' rather than an exception.
        Try
            If drInfo Is Nothing Then
                drInfo = New DriveInfo(driveName)
            End If
            Dim label As String = drInfo.VolumeLabel
            ' For a network drive the volume label is replaced by the share path, even when the
            ' volume label is not empty.
            If drInfo.DriveType = DriveType.Network Then
                label = GetNetworkDriveLabel(drInfo.Name)
            End If
            If String.IsNullOrEmpty(label) Then Return ""

            Return " [" & label & "]"
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Looks up the share path by the first character of the drive name. On the first call after a
    ''' rebuild it fills the cache from WMI.
    ''' </summary>
    Private Function GetNetworkDriveLabel(ByVal driveName As String) As String
        '----------------------------
        'This routine returns the   '
        'UNC path to a mapped drive '
        '----------------------------
        If NetworkDriveDictionary Is Nothing Then
            NetworkDriveDictionary = New StringDictionary(Of String)

            'Get a wmi object related to Network Drives.
            Using objWMI As New Management.ManagementClass("Win32_LogicalDisk")

            'Get an object collection of all logical drives.
            Using objDrives As Management.ManagementObjectCollection = objWMI.GetInstances()

            'Enumerate through the collection, looking for network drives and their shares.
            For Each objDrive As Management.ManagementObject In objDrives
                ' Each management object is disposed once it has been read, and the enumeration
                ' and class objects are disposed by the enclosing Using blocks.
                Using objDrive
                'Get a string for the provider name property of each drive
                'NOTE: provider name property is only defined for network drives.
                Dim strProvider As String

                strProvider = CStr(objDrive("ProviderName"))
                ' Local drives have no provider name, so only network mappings are stored.
                If Not String.IsNullOrEmpty(strProvider) Then
                    'Get a character for the Network drive letter
                    Dim strDriveLetter As String
                    ' WMI names look like "Z:", so the key is the drive letter alone, which
                    ' matches the first character used in the lookup below.
                    strDriveLetter = CStr(objDrive("Name")).Substring(0, 1)

                    NetworkDriveDictionary.Add(strDriveLetter, strProvider.ToLower())
                End If
                End Using
            Next
            End Using
            End Using
        End If

        Dim result As String = Nothing
        ' A drive with no mapping in the cache gives an empty string, which GetDriveLabel turns
        ' into no suffix.
        If NetworkDriveDictionary.TryGetValue(driveName.Substring(0, 1), result) Then
            Return result
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Default indexed property that returns the label shown for an entry, such as "C: [System]".
    ''' An index outside the list throws.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Default Public ReadOnly Property [List](ByVal index As Integer) As String
        Get
            Return DriveItemList(index).Label
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ListCount() As Short
        Get
            ' This counts the base items, which after Refresh always equal the records in
            ' DriveItemList.
            Return CShort(MyBase.Items.Count)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ListIndex() As Short
        Get
            ' Returns -1 when nothing is selected.
            Return CShort(SelectedIndex)
        End Get
        Set(ByVal value As Short)
            SelectedIndex = value
        End Set
    End Property
    Private m_saveTopIndex As Short = 0
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TopIndex() As Short
        Get
            ' The message is sent straight to the default window procedure, and its result is
            ' returned as the index of the first visible row. Reading the Handle creates the
            ' window if it does not exist yet.
            Dim m As New System.Windows.Forms.Message
            m.HWnd = Me.Handle
            m.Msg = &H15B
            Me.DefWndProc(m)
            Return CShort(m.Result)
        End Get
        Set(ByVal Value As Short)
            Dim m As New System.Windows.Forms.Message
            m.HWnd = Me.Handle
            m.Msg = &H15C
            ' The new top row is passed in WParam.
            m.WParam = New System.IntPtr(Value)
            Me.DefWndProc(m)
        End Set
    End Property


#End Region


#Region "Events"

    Public Event Change As VB6EventHandler
    Public Event Scroll As VB6EventHandler

    ''' <summary>
    ''' Remembers the last index reported through Change and starts at -1, so the first real
    ''' selection always raises Change.
    ''' </summary>
    Private m_SelectedIndex As Integer = -1
    ''' <summary>
    ''' Raises Change only when the index actually differs, so selecting the same entry again stays
    ''' silent. Scrolling is checked on every call because a change of selection can scroll the
    ''' list.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' The library-wide design-mode flag is checked here, not the control's own DesignMode.
        If VB6Utils.IsDesignMode Then Exit Sub

        If m_SelectedIndex <> Me.SelectedIndex Then
            m_SelectedIndex = Me.SelectedIndex
            VB6EventDispatcher.Raise(Me, "Change")
        End If
        CheckScroll()
    End Sub
    ''' <summary>
    ''' The drop-down list is subclassed each time it opens, so that scroll-bar and mouse-wheel
    ''' messages from it can be watched.
    ''' </summary>
    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        MyBase.OnDropDown(e)
        SubclassListArea()
    End Sub

    Private saveTopIndex As Integer = 0
    ''' <summary>
    ''' Raises Scroll when the top row differs from the last value seen. TopIndex is read twice
    ''' here, which sends the window message twice.
    ''' </summary>
    Private Sub CheckScroll()
        If saveTopIndex <> TopIndex Then
            saveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If

    End Sub

    Private WithEvents ListBoxSubclasser As WindowSubclasser
    ''' <summary>
    ''' Keeps the existing subclasser if it already wraps the current list window, and otherwise
    ''' disposes it before wrapping the new handle.
    ''' </summary>
    Private Sub SubclassListArea()
        Dim handle As IntPtr = APIWrappers.GetComboBoxListAreaHandle(Me.Handle)
        If ListBoxSubclasser IsNot Nothing Then
            If ListBoxSubclasser.Handle.Equals(handle) Then Exit Sub
            ListBoxSubclasser.Dispose()
        End If
        ' When no list window handle can be found, no new subclasser is created.
        If handle.Equals(IntPtr.Zero) Then Exit Sub

        ListBoxSubclasser = New WindowSubclasser(handle)

    End Sub

    ''' <summary>
    ''' Only scroll-bar and mouse-wheel messages can move the list without changing the selection,
    ''' so just those trigger a scroll check.
    ''' </summary>
    Private Sub ListBoxSubclasser_CallBackProc(ByRef m As System.Windows.Forms.Message) Handles ListBoxSubclasser.CallBackProc
        If (m.Msg = &H115) OrElse (m.Msg = &H20A) Then ' WM_VSCROLL / WM_MOUSEWHEEL
            CheckScroll()
        End If
    End Sub
#End Region

#Region "Rarely used properties"

    ''' <summary>
    ''' The style is fixed to DropDownList: the getter always returns it and the setter ignores any
    ''' value.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), _
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
            Public Shadows Property DropDownStyle() As Windows.Forms.ComboBoxStyle
        Get
            Return ComboBoxStyle.DropDownList
        End Get
        Set(ByVal Value As Windows.Forms.ComboBoxStyle)
        End Set
    End Property

    ''' <summary>
    ''' Owner drawing must stay on for OnDrawItem to run, so assignments are ignored.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), _
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DrawMode() As System.Windows.Forms.DrawMode
        Get
            Return System.Windows.Forms.DrawMode.OwnerDrawFixed
        End Get
        Set(ByVal value As System.Windows.Forms.DrawMode)

        End Set
    End Property

    ''' <summary>
    ''' Hides the item collection from callers, who should use List and ListCount. Code inside this
    ''' class uses MyBase.Items.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
    Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Items() As Windows.Forms.ComboBox.ObjectCollection
        Get
            Return Nothing
        End Get
    End Property

    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' The base validation runs first, and then VB6Utils can raise Validate with the same cancel
    ''' arguments.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region "VB6 Layout"

    ''' <summary>
    ''' The position and size properties convert between VB6 units and the pixel values of the base
    ''' control through VB6Utils, in both directions.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal left As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, left, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal top As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, top, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal width As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, width, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal height As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, height, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, which is replaced by the current value in VB6
    ''' units. Everything is then converted to pixels and applied in one SetBounds call.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
      Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
          VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

#End Region

#Region "VB6 Appearance"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            ' Setting the same name does nothing, so no new Font is created; otherwise the size
            ' and style are kept.
            If Value = FontName Then Exit Property
            MyBase.Font = New System.Drawing.Font(Value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Setting the same size does nothing; otherwise the name and style are kept.
            If Value = FontSize Then Exit Property
            MyBase.Font = New System.Drawing.Font(MyBase.Font.Name, Value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Underline, Value)
        End Set
    End Property

    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0"), Browsable(False)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As VBRUN.MousePointerConstants)
            ' The cursor is built from the new pointer and the stored icon before the pointer is
            ' saved.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Private m_MouseIcon As System.Drawing.Icon
    <DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0), Browsable(False)> _
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' The cursor is built from the stored pointer and the new icon before the icon is
            ' saved.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, Cursor)
            m_MouseIcon = Value
        End Set
    End Property

#End Region

#Region "VB6 Mouse Interaction"

    Public Shadows Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler

    ''' <summary>
    ''' Click is raised on every mouse click, after the base handler has run.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' The WinForms mouse arguments are passed to VB6Utils, which raises the VB6-style MouseDown
    ''' with them.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' Key events are forwarded to VB6Utils after the base handler has run, with the event name
    ''' chosen by the caller.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

#End Region

#Region "VB6 Methods"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' SetFocus just calls Focus.
    ''' </summary>
    Public Shadows Sub SetFocus()
        Focus()
    End Sub

#End Region

#Region "VB6 Focus events"

    Public Shadows Event GotFocus As VB6EventHandler

    ''' <summary>
    ''' The VB6-style focus events are raised after the base handlers.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#End Region

#Region "VB6 Expandability namespace"


    ''' <summary>
    ''' The help IDs are only stored here and are passed to VB6Utils when help is requested.
    ''' </summary>
    Private m_HelpContextID As Integer
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The default help handling runs only when VB6Utils reports that it did not show help for this
    ''' control.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "VB6 Drag And Drop"

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler


    ''' <summary>
    ''' Starts an OLE drag from this control through VB6Utils, passing no data.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    <Category("Behavior"), Localizable(True), DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            ' Dropping is allowed for every mode except vbOLEDropNone.
            m_OLEDropMode = Value
            Me.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property


    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' The leave event carries no drag data, so empty arguments that allow all effects are built,
    ''' letting the leave be reported through the same OLEDragOver path with state vbLeave.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        Dim dragEvent As New System.Windows.Forms.DragEventArgs( _
            Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(dragEvent, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub
    ''' <summary>
    ''' Passes the drag state to VB6Utils, which raises OLEDragOver.
    ''' </summary>
    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, _
       ByVal state As VBRUN.DragOverConstants)

        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)

    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)

        VB6Utils.DispatchOLEDragDropEvent(Me, e)

    End Sub

    Private m_DragIcon As Bitmap = Nothing
    <DefaultValue(GetType(System.Drawing.Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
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
            ' The current mode and the handler for automatic dragging go to VB6Utils; the field is
            ' not assigned in this setter.
            VB6Utils.SetDragMode(Me, Value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' The action defaults to beginning a drag.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Mouse-move handler used in automatic drag mode; it lets VB6Utils decide whether a drag
    ''' should start.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' Record for one drive. Name is the lower-case key such as "c:", Label is the displayed text,
    ''' and ImageIndex selects the icon in ImageList1.
    ''' </summary>
    Private Class DriveItem


        Public Name As String
        Public Label As String
        Public ImageIndex As Integer

        ''' <summary>
        ''' The base combo shows ToString, so its text is the drive key, for example "c:".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Converts a VB6Variant to this control through VB6Variant.ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DriveListBox
        Return VB6Variant.ConvertToType(Of VB6DriveListBox)(var)
    End Operator


    ''' <summary>
    ''' Wraps this control in a VB6Variant through VB6Variant.ConvertFromType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6DriveListBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DriveListBox)(obj)
    End Operator
End Class
