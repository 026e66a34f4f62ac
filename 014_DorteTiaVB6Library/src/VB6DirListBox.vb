' Emulates the classic VB6 directory list box on top of a TreeView. It shows the chain of folders
' from a drive root down to the current Path, with that folder's visible subfolders as its
' children. Assigning Path normalizes the text and calls Refresh, which rebuilds every node and
' the NodeIndices dictionary mapping VB6-style list indices to nodes; List, ListIndex and TopIndex
' all read or write through that dictionary. NodeIndices exists only after the first Refresh,
' which EndInit triggers by assigning an empty Path. User actions are forwarded to VB6-style
' events by name through VB6EventDispatcher and VB6Utils.
#Region "Imports directives"
Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events
#End Region

<VB6Object("VB.DirListBox", DefaultMember:="Text")> _
<ToolboxItem(True)> _
<DefaultEvent("Change")> _
Partial Public Class VB6DirListBox
	Inherits TreeView
	Implements IVB6Control, ISupportInitialize, IVB6DragDropSource, IClassicDragDrop

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		' Sets the base TreeView directly because the public Overloads versions further down
		' ignore assignments and return fixed values. Refresh uses image index 1 for the folder
		' chain and image index 0 for subfolders.
		MyBase.ImageList = ImageList1
		MyBase.ShowLines = False
		MyBase.ShowPlusMinus = False
		MyBase.ShowRootLines = False
		MyBase.Indent = 5
		MyBase.FullRowSelect = True
		MyBase.HideSelection = False
	End Sub

	''' <summary>
	''' Cancelling every collapse keeps the chain from root to current folder expanded, so the user
	''' can never hide the current folder or its subfolders.
	''' </summary>
	Protected Overrides Sub OnBeforeCollapse(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
		e.Cancel = True
		MyBase.OnBeforeCollapse(e)
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit
	End Sub

	Public Sub EndInit() Implements ISupportInitialize.EndInit
		' While m_Path is still empty, an empty assignment makes the Path setter choose a default
		' folder and build the tree. Once a path exists, the same assignment does nothing.
		Path = ""
	End Sub

	Public Overloads Property Name() As String Implements IVB6Component.Name
		Get
			Return MyBase.Name
		End Get
		Set(ByVal Value As String)
			MyBase.Name = Value
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property Index() As Short Implements IVB6Component.Index
		Get
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public Property Container() As Object Implements IVB6Control.Container
		Get
			Return VB6Utils.GetControlContainer(Me)
		End Get
		Set(ByVal Value As Object)
			VB6Utils.ChangeContainer(Me, Value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
	Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
		Get
			Return VB6Utils.GetControlParent(Me)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property Path() As String
		Get
			Return m_Path
		End Get
		Set(ByVal Value As String)
			' Normalization runs in a fixed order: regex extraction, trimming, the default-folder
			' fallback, then drive-root and trailing-slash fixes. For example, "xyz c: abc"
			' matches "c: ", trims to "c:", and becomes "c:\".
			Value = Functions.FixNullString(Value)

			' extract the drive from a value containing title/error message text (VB6 compatibility)
			Dim m As Match
			' The match can be anywhere in the string and takes only the first drive-letter, colon
			' and space sequence. Everything else in the value is discarded when it matches.
			m = m_RegExFilterPath.Match(Value)
			If m.Success Then
				Value = m.Value
			End If

			Value = Value.TrimEnd
			' default value (VB6 compatibility)
			If (Value.Length = 0) AndAlso (m_Path.Length = 0) Then
				' This fallback applies only to the very first assignment. It uses the folder of
				' the assembly returned by GetCallingAssembly.
				Value = System.IO.Path.GetDirectoryName(Assembly.GetCallingAssembly.Location)
			End If
			' "d:" becomes "d:\" so it names the drive root. "d:\foo\" becomes "d:\foo". "d:\"
			' (length 3) keeps its slash because the root needs it.
			If (Value.Length = 2) AndAlso (Value.Chars(1) = ":"c) Then
				' root of the drive
				Value += "\"
			ElseIf (Value.Length > 3) AndAlso Value.EndsWith("\") Then
				' remove the end slash
				Value = Value.Substring(0, Value.Length - 1)
			End If
			' Assigning the current path, or an empty value once a path is set, neither rebuilds
			' the tree nor raises Change.
			If m_Path <> Value AndAlso Value.Length > 0 Then
				Dim oldPath As String = m_Path
				m_Path = Value
				Try
					' preserve the node selection
					DisableAfterSelect = True
					Try
						Refresh()
					Catch
						' keep the previous path and tree when the new folder can't be listed
						m_Path = oldPath
						If oldPath.Length > 0 Then Refresh()
						Throw
					End Try
					' Change is raised only after the new folder was listed successfully.
					VB6EventDispatcher.Raise(Me, "Change")
				Finally
					' The flag is cleared even when an error escapes, so later user selections
					' still raise Click.
					DisableAfterSelect = False
				End Try
			End If
		End Set
	End Property


#Region "Raised events"
	Public Event Change As VB6EventHandler
#End Region

	'--- protected and private members
	Private m_Path As String = ""
	''' <summary>
	''' Matches a drive letter in either case, then a colon and a space. Used only by the Path
	''' setter.
	''' </summary>
	Private m_RegExFilterPath As Regex = New Regex("[a-z]: ", RegexOptions.Compiled Or RegexOptions.IgnoreCase)

	Protected Overrides Sub OnDoubleClick(e As System.EventArgs)
		MyBase.OnDoubleClick(e)
		If VB6Utils.IsDesignMode Then
			Return
		End If

		' Double-clicking a node navigates to it. The path is rebuilt from the node texts, so
		' clicking an ancestor moves up and clicking a subfolder moves down.
		Path = GetNodeFullPath(SelectedNode)
	End Sub

	Public Overrides Sub Refresh()
		MyBase.Refresh()
		' In the designer, only the base repaint happens and the disk is not read.
		If Me.DesignMode Then
			Exit Sub
		End If
		Try
			Dim stack As Stack(Of String) = New Stack(Of String)
			Dim listarray As List(Of String) = New List(Of String)
			NodeIndices = New Dictionary(Of Integer, TreeNode)
			' Walks up from Path, pushing each level until a value equals its own root. For
			' "C:\a\b", the stack holds "C:\a\b" and "C:\a", and curpath ends as "C:\".
			Dim curpath As String = Path
			' until root directory
			While Not Functions.EqualStrings(System.IO.Path.GetPathRoot(curpath), curpath)
				stack.Push(curpath)
				curpath = System.IO.Path.GetDirectoryName(curpath)
			End While
			' Ancestors get negative indices that end at -1 for Path itself. With two stacked
			' levels, this gives -3 for "C:\", -2 for "a" and -1 for "b".
			Dim lastIndex As Integer = -(stack.Count + 1)
			' create root
			MyBase.Nodes.Clear()
			' The root text keeps its trailing backslash, for example "C:\". GetNodeFullPath
			' corrects the doubled separator this produces.
			Dim node As TreeNode = MyBase.Nodes.Add(curpath)
			node.ImageIndex = 1
			node.SelectedImageIndex = 1
			node.Tag = lastIndex
			NodeIndices.Add(lastIndex, node)
			' create intermediate folders
			While stack.Count > 0
				' Popping returns the shallowest level first, because the deepest was pushed
				' first. Each new node therefore nests under the previous one, and node ends at
				' the current folder.
				curpath = System.IO.Path.GetFileName(stack.Pop)
				node = node.Nodes.Add(curpath)
				node.ImageIndex = 1
				node.SelectedImageIndex = 1
				lastIndex += 1
				node.Tag = lastIndex
				NodeIndices.Add(lastIndex, node)
			End While
			' add subdirectories of the current directory
			Dim dirs() As String = VB6Utils.GetDirectories(Path)
			' Subfolders are numbered from 0 upward. Hidden and system folders are skipped without
			' using up a number, so the indices stay contiguous.
			lastIndex = 0
			For Each folder As String In dirs
				Dim attr As FileAttributes = File.GetAttributes(folder)
				If (attr And (FileAttributes.Hidden Or FileAttributes.System)) = 0 Then
					Dim childNode As TreeNode = node.Nodes.Add(System.IO.Path.GetFileName(folder))
					childNode.ImageIndex = 0
					childNode.SelectedImageIndex = 0
					childNode.Tag = lastIndex
					NodeIndices.Add(lastIndex, childNode)
					lastIndex += 1
				End If
			Next
			' ListCount counts only the visible subfolders, not the ancestor chain with its
			' negative indices.
			m_ListCount = lastIndex
			' set the selected and top nodes
			SelectedNode = node
			node.EnsureVisible()
			node.Expand()
			' init the top node
			m_SaveTopIndex = TopIndex
		Catch ex As DirectoryNotFoundException
			' Turns file-system exceptions into the VB6 run-time errors for a missing path and an
			' unavailable device.
			VB6Errors.PathNotFound(Nothing)
		Catch ex2 As IOException
			VB6Errors.DeviceUnavailable(Nothing)
		End Try
	End Sub

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Default Public ReadOnly Property List(ByVal index As Integer) As String
		Get
			Dim node As TreeNode = Nothing
			If NodeIndices.TryGetValue(index, node) Then
				Return GetNodeFullPath(node)
			End If
			Return ""
		End Get
	End Property

	Private Function GetNodeFullPath(ByVal node As TreeNode) As String
		' FullPath joins node texts with a backslash, and the root text already ends in one. For
		' example, root "C:\" and child "a" give "C:\\a", which this turns into "C:\a".
		Return node.FullPath.Replace(":\\", ":\")
	End Function

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property ListCount() As Short
		Get
			' Holds the subfolder count computed by the last Refresh.
			Return CShort(m_ListCount)
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property ListIndex() As Short
		Get
			If SelectedNode IsNot Nothing Then
				' The node's Tag holds the same integer key used in NodeIndices, so this returns a
				' negative value for the chain and 0 or more for subfolders.
				Return CType(SelectedNode.Tag, Short)
			End If
			Return -1
		End Get
		Set(ByVal Value As Short)
			Dim node As TreeNode = Nothing
			' Only moves the selection, which raises Click through OnAfterSelect. Path does not
			' change; only a double-click or a Path assignment navigates.
			If (NodeIndices.TryGetValue(Value, node)) Then
				SelectedNode = node
			Else
				' ensure a run-time error is thrown
				VB6Errors.InvalidPropertyArrayIndex(Nothing)
			End If
		End Set
	End Property

	Private m_ListCount As Integer
	''' <summary>
	''' Re-entrancy guard shared by the Path setter and OnAfterSelect. While it is set, selection
	''' changes raise no Click.
	''' </summary>
	Private DisableAfterSelect As Boolean
	''' <summary>
	''' Rebuilt from scratch by every Refresh. Keys are the node Tags.
	''' </summary>
	Private NodeIndices As Dictionary(Of Integer, TreeNode)

	Protected Overrides Sub OnAfterSelect(e As System.Windows.Forms.TreeViewEventArgs)
		MyBase.OnAfterSelect(e)
		If VB6Utils.IsDesignMode Then
			Return
		End If

		' The guard stays set while the Click handler runs, so a handler that changes the
		' selection does not raise Click again recursively.
		If Not DisableAfterSelect Then
			Try
				DisableAfterSelect = True
				VB6EventDispatcher.Raise(Me, "Click")
				' A selection change can scroll the tree, so a Scroll event is checked for here as
				' well.
				CheckScroll()
			Finally
				DisableAfterSelect = False
			End Try
		End If
	End Sub

#Region " newly implemented APIs "
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property TopIndex As Integer
		Get
			If TopNode IsNot Nothing Then
				' Returns the index of the first visible node, using the same numbering as List.
				Return CType(TopNode.Tag, Integer)
			End If
			Return -1
		End Get
		Set(ByVal value As Integer)
			Dim node As TreeNode = Nothing
			' Scrolls so the node with that index is at the top. Indices outside the current tree
			' raise the VB6 invalid-property-value error.
			If (NodeIndices.TryGetValue(value, node)) Then
				TopNode = node
			Else
				' ensure a run-time error is thrown
				VB6Errors.InvalidPropertyValue(Nothing)
			End If
		End Set
	End Property

#Region " Scroll event simulation "
	Public Event Scroll As VB6EventHandler

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.WndProc(m)
		' detect scrolling (VB6 compatibility)
		Const WM_SETCURSOR As Integer = &H20
		Const WM_MOUSEWHEEL As Integer = &H20A
		' TreeView gives no scroll notification here. Instead, each cursor-set or mouse-wheel
		' message prompts a comparison of TopIndex with the saved value.
		If (m.Msg = WM_SETCURSOR) OrElse (m.Msg = WM_MOUSEWHEEL) Then
			CheckScroll()
		End If
	End Sub

	Private m_SaveTopIndex As Integer
	Private Sub CheckScroll()
		' Raises Scroll only when the top visible node has changed since the last check, then
		' stores the new value as the baseline.
		If TopIndex <> m_SaveTopIndex Then
			m_SaveTopIndex = TopIndex
			VB6EventDispatcher.Raise(Me, "Scroll")
		End If
	End Sub

#End Region

#End Region

#Region "Unsupported properties"
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads ReadOnly Property Nodes() As TreeNodeCollection
		Get
			' Hides the node collection from callers so the tree can only change through Path. The
			' class itself always uses MyBase.Nodes.
			Return Nothing
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property Indent() As Integer
		Get
			' The fixed values here and below match what the constructor sets on the base control.
			' Assignments are ignored.
			Return 5
		End Get
		Set(ByVal value As Integer)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property ImageList() As ImageList
		Get
			Return Nothing
		End Get
		Set(ByVal value As System.Windows.Forms.ImageList)

		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property ImageIndex() As Integer
		Get
			Return 0
		End Get
		Set(ByVal value As Integer)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property SelectedImageIndex() As Integer
		Get
			Return 0
		End Get
		Set(ByVal value As Integer)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property ShowRootLines() As Boolean
		Get
			Return False
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property ShowLines() As Boolean
		Get
			Return False
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property ShowPlusMinus() As Boolean
		Get
			Return False
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property HideSelection() As Boolean
		Get
			Return False
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Property FullRowSelect() As Boolean
		Get
			Return True
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property

	<Obsolete("The Appearance property isn't supported. Assigning a zero value throws an exception."), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<VB6Annotation(WarningID:=VB6WarningID.Appearance)>
	Public Property Appearance() As VB6AppearanceConstants
		Get
			Return VB6AppearanceConstants.ThreeD
		End Get
		Set(ByVal Value As VB6AppearanceConstants)
			' only value 1(ThreeD) is supported
			If Value <> VB6AppearanceConstants.ThreeD Then
				VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assigning a zero value throws an exception.")
			End If
		End Set
	End Property
#End Region

#Region "Geometry properties"

#Region " Raised events "
	Public Event Validate As VB6CancelEventHandler
	Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
		MyBase.OnValidating(e)
		' The base event runs first, then the VB6 Validate event is dispatched with the same
		' cancel arguments.
		VB6Utils.DispatchValidate(Me, e)
	End Sub


#End Region

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property Left() As Single
		Get
			' VB6Utils converts between pixels and VB6 units. The Boolean flag is True for sizes
			' (Width, Height) and False for positions (Left, Top).
			Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
		End Get
		Set(ByVal value As Single)
			MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property Top() As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
		End Get
		Set(ByVal value As Single)
			MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
		End Set
	End Property


	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property Width() As Single
		Get
			Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
		End Get
		Set(ByVal value As Single)
			MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property Height() As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
		End Get
		Set(ByVal value As Single)
			MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
		End Set
	End Property

	Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
		' Single.MinValue marks an omitted argument, which keeps the current value. All four
		' bounds are then applied in one SetBounds call.
		If top = Single.MinValue Then top = Me.Top
		If width = Single.MinValue Then width = Me.Width
		If height = Single.MinValue Then height = Me.Height
		MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
	End Sub

	Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
		VB6Utils.ZOrder(Me, position)
	End Sub

#End Region

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property FontName() As String
		Get
			Return MyBase.Font.Name
		End Get
		Set(ByVal value As String)
			' Font objects can't be changed, so a new Font keeps the size and style and swaps only
			' the name. It is rebuilt only when the name actually changes.
			If value <> Me.FontName Then MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property FontSize() As Single
		Get
			Return MyBase.Font.Size
		End Get
		Set(ByVal value As Single)
			If value <> Me.FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property FontBold() As Boolean
		Get
			Return Me.Font.Bold
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property FontItalic() As Boolean
		Get
			Return Me.Font.Italic
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property FontStrikethru() As Boolean
		Get
			Return Me.Font.Strikeout
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property FontUnderline() As Boolean
		Get
			Return Me.Font.Underline
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
		End Set
	End Property

	'--- protected and private members
	Private m_MouseIcon As Icon
	Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
	Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
	Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
	Private m_DragIcon As Bitmap = Nothing
	Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

	<DefaultValue(GetType(VBRUN.MousePointerConstants), "0"), Browsable(False)>
	Public Property MousePointer() As VBRUN.MousePointerConstants
		Get
			Return m_MousePointer
		End Get
		Set(ByVal value As VBRUN.MousePointerConstants)
			' The cursor depends on both the pointer and the icon. Each setter passes the other
			' property's stored value.
			VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
			m_MousePointer = value
		End Set
	End Property

	<VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
	<DefaultValue(GetType(Icon), Nothing), Browsable(False)>
	Public Property MouseIcon() As Icon
		Get
			Return m_MouseIcon
		End Get
		Set(ByVal Value As Icon)
			VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
			m_MouseIcon = Value
		End Set
	End Property

#Region "Raised events"

#Region " Click and DblClick "
	Public Event Click As VB6EventHandler
	Public Event DblClick As VB6EventHandler
	Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseDoubleClick(e)
		' DblClick is raised separately from OnDoubleClick, which also changes Path when the user
		' double-clicks.
		VB6EventDispatcher.Raise(Me, "DblClick")
	End Sub

#End Region

#Region " MouseDown, MouseUp, and MouseMove "
	Public Event MouseDown As VB6MouseEventHandler
	Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseDown(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
	End Sub

	Public Event MouseUp As VB6MouseEventHandler
	Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseUp(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
	End Sub

	Public Event MouseMove As VB6MouseEventHandler
	Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseMove(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
	End Sub

#End Region

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Overloads Property ToolTipText() As String
		Get
			Return VB6Utils.GetTooltip(Me)
		End Get
		Set(ByVal value As String)
			VB6Utils.SetTooltip(Me, value)
		End Set
	End Property

#Region " KeyDown, KeyUp, KeyPress "
	Public Event KeyDown As VB6KeyEventHandler
	Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyDown(e)
		VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
	End Sub

	Public Event KeyUp As VB6KeyEventHandler
	Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyUp(e)
		VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
	End Sub

	Public Event KeyPress As VB6KeyPressEventHandler
	Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
		MyBase.OnKeyPress(e)
		VB6Utils.DispatchKeyPressEvent(Me, e)
	End Sub
#End Region

#End Region

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property hWnd As Integer
		Get
			Return VB6Utils.GetControlHandle(Me)
		End Get
	End Property

	Public Overloads Sub SetFocus()
		MyBase.Focus()
	End Sub

#Region " GotFocus and LostFocus "
	Public Event GotFocus As VB6EventHandler
	Protected Overrides Sub OnGotFocus(e As System.EventArgs)
		MyBase.OnGotFocus(e)
		VB6EventDispatcher.Raise(Me, "GotFocus")
	End Sub

	Public Event LostFocus As VB6EventHandler
	Protected Overrides Sub OnLostFocus(e As System.EventArgs)
		MyBase.OnLostFocus(e)
		VB6EventDispatcher.Raise(Me, "LostFocus")
	End Sub
#End Region

#Region "HelpContextID and WhatsThisHelpID support"
	'--- protected and private members
	Private m_HelpContextID As Integer
	Private m_WhatsThisHelpID As Integer

	<Category("Help"), Localizable(True), DefaultValue(0)>
	Public Property HelpContextID() As Integer
		Get
			Return m_HelpContextID
		End Get
		Set(ByVal Value As Integer)
			m_HelpContextID = Value
		End Set
	End Property

	<Category("Help"), Localizable(True), DefaultValue(0)>
	Public Property WhatsThisHelpID() As Integer
		Get
			Return m_WhatsThisHelpID
		End Get
		Set(ByVal Value As Integer)
			m_WhatsThisHelpID = Value
		End Set
	End Property

	Public Sub ShowWhatsThis()
		VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
	End Sub

	Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
		If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
			MyBase.OnHelpRequested(e)
		End If
	End Sub
#End Region

#Region " OLE drag-and-drop support "
	<Category("Behavior"), Localizable(True), DefaultValue(GetType(VBRUN.OLEDragConstants), "0")>
	Public Property OLEDragMode() As VBRUN.OLEDragConstants
		Get
			Return m_OLEDragMode
		End Get
		Set(ByVal Value As VBRUN.OLEDragConstants)
			' The current mode and Control_MouseMove are handed to the helper, which uses that
			' handler for automatic OLE dragging.
			VB6Utils.SetOLEDragMode(Me, Value, m_OLEDragMode, AddressOf Control_MouseMove)
		End Set
	End Property

#Region " Raised events "
	Public Event OLEStartDrag As VB6OLEStartDragEventHandler
	Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
	Public Event OLEDragOver As VB6OLEDragOverEventHandler
	Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
	Public Event OLEDragDrop As VB6OLEDragDropEventHandler
	Public Event OLESetData As VB6OLESetDataEventHandler
#End Region

	Public Sub OLEDrag()
		VB6Utils.StartOLEDragDrop(Me, Nothing)
	End Sub

	<DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior"), Localizable(True)>
	Public Property OLEDropMode() As VBRUN.OLEDropConstants
		Get
			Return m_OLEDropMode
		End Get
		Set(ByVal Value As VBRUN.OLEDropConstants)
			' this value determines the value of AllowDrop
			m_OLEDropMode = Value
			' Any drop mode other than none turns on the base control's AllowDrop, so drag events
			' reach this control.
			MyBase.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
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

	Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
		MyBase.OnDragLeave(e)
		' Leave supplies no drag arguments, so an empty set with no data and zero coordinates is
		' built for the vbLeave notification.
		Dim e2 As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
		ProcessDragOver(e2, VBRUN.DragOverConstants.vbLeave)
	End Sub

	Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
		MyBase.OnDragDrop(e)
		ProcessDragDrop(e)
	End Sub

	' this routine is called while the mouse is inside this control
	Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
		VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
	End Sub

	' this routine is called when a DragDrop event fires
	Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
		VB6Utils.DispatchOLEDragDropEvent(Me, e)
	End Sub

	' manage automatic OLE dragging
	Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
		VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
	End Sub

	' allow programmatic access of the IVB6DragDropSource interface
	Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
		' Offers the selected node's text, which is the folder name only and not its full path, as
		' plain text. With no selection, data and effects are left unchanged.
		If SelectedNode IsNot Nothing Then
			data.SetData(SelectedNode.Text, VBRUN.ClipBoardConstants.vbCFText)
			effects = VBRUN.DragDropConstants.vbDropEffectMove Or VBRUN.DragDropConstants.vbDropEffectCopy
		End If
	End Sub

	Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
		' Move and copy are always reported as the allowed effects.
		effects = VBRUN.DragDropConstants.vbDropEffectMove Or VBRUN.DragDropConstants.vbDropEffectCopy
	End Sub

	Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag

	End Sub
#End Region

#Region " Classic drag-and-drop support "
	<VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
	<DefaultValue(GetType(Icon), Nothing)>
	Public Overloads Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
		Get
			Return m_DragIcon
		End Get
		Set(ByVal value As Bitmap)
			m_DragIcon = value
		End Set
	End Property

	<DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
	Public Overloads Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
		Get
			Return m_DragMode
		End Get
		Set(ByVal value As VBRUN.DragModeConstants)
			' The current mode and Control_MouseMoveDD are handed to the helper, which uses that
			' handler for automatic classic dragging.
			VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
		End Set
	End Property


	Public Overloads Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
		VB6Utils.StartDragDrop(Me, action)
	End Sub

	Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
	Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

	' manage automatic drag-and-dropping
	Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
		VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
	End Sub
#End Region

	Public Shared Widening Operator CType(var As VB6Variant) As VB6DirListBox
		' Converts a VB6Variant to this control through VB6Variant's generic converter. The
		' operator below converts the other way.
		Return VB6Variant.ConvertToType(Of VB6DirListBox)(var)
	End Operator

	Public Shared Widening Operator CType(obj As VB6DirListBox) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6DirListBox)(obj)
	End Operator

End Class
