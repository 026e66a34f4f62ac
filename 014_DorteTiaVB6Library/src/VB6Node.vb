' ===============================================================================
'
' Class:	VB6Node
'
' Description:	
'		VB6 like emulation of the VB6 TreeView.Node class.
'
'	Original API documentation
'		http://msdn.microsoft.com/en-us/library/ms646063.aspx
'
' ===============================================================================
Option Strict On
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Windows.Forms

''' -----------------------------------------------------------------------------
''' Project	 : DorteTia.VB6Library
''' Class	 : VB6Node
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' VB6 like emulation of the VB6 TreeView.Node class.
''' </summary>
''' -----------------------------------------------------------------------------
<VB6Object("MSComctlLib.Node", DefaultMember:="Text")>
Public Class VB6Node
	Inherits VB6ControlItemBase(Of VB6Nodes, TreeNode)

	' ***********************************************************************
	' Declarations
	' ***********************************************************************
	Private m_Key As String
	''' <summary>
	''' The three image fields keep the value exactly as it was assigned: a string key or a 1-based
	''' number. The getters therefore return the VB6 value, not the TreeNode's 0-based index.
	''' </summary>
	Private m_Image As Object
	Private m_SelectedImage As Object
	Private m_ExpandedImage As Object
	''' <summary>
	''' This holds the last value assigned to Expanded. The Expanded getter reports True while this
	''' is set, even for a node with no children that the TreeView cannot expand.
	''' </summary>
	Private m_Expanded As Boolean
	''' <summary>
	''' This is read by VB6Nodes.Add to decide whether new children of this node are inserted in
	''' text order.
	''' </summary>
	Private m_Sorted As Boolean

	' ***********************************************************************
	' Constructors
	' ***********************************************************************
	Friend Sub New(node As TreeNode, parentCollection As VB6Nodes)
		MyBase.New(node, parentCollection)
		m_Key = ""
		m_Sorted = False
	End Sub

	' ***********************************************************************
	' Properties
	' ***********************************************************************
	Public Overrides Property Key As String
		Get
			Return m_Key
		End Get
		Set(value As String)
			' m_Key stores whatever ChangeItemKey returns, not necessarily the raw value.
			m_Key = Collection.ChangeItemKey(Me, value)
		End Set
	End Property

	Public Overrides ReadOnly Property Index As Short
		Get
			' The position comes from the owning collection, not from the TreeNode.
			Return Collection.GetItemIndex(Me)
		End Get
	End Property

	Public Property Image As Object
		Get
			Return m_Image
		End Get
		Set(value As Object)
			' The value is first checked against the tree's ImageList. A string or Nothing is used
			' as an image key; a number is shifted from 1-based to 0-based, so 3 becomes
			' ImageIndex 2. While SelectedImage has never been assigned, the selected image
			' follows this one, so selecting the node keeps its icon.
			VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, True)
			m_Image = value
			If value Is Nothing OrElse TypeOf value Is String Then
				' if we are assigning a zero length string we need to clear the index map, this seems to work in VB6 as well
				[Object].ImageKey = CStr(value)
				If m_SelectedImage Is Nothing Then
					[Object].SelectedImageKey = [Object].ImageKey
				End If
			Else
				[Object].ImageIndex = CInt(value) - 1
				If m_SelectedImage Is Nothing Then
					[Object].SelectedImageIndex = [Object].ImageIndex
				End If
			End If
		End Set
	End Property

	Public Property SelectedImage As Object
		Get
			Return m_SelectedImage
		End Get
		Set(value As Object)
			' Only a String goes to SelectedImageKey. Any other value takes the numeric branch and
			' is shifted down by one.
			VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, True)
			m_SelectedImage = value
			If TypeOf value Is String Then
				[Object].SelectedImageKey = CStr(value)
			Else
				[Object].SelectedImageIndex = CInt(value) - 1
			End If
		End Set
	End Property

	Public Property ExpandedImage As Object
		Get
			Return m_ExpandedImage
		End Get
		Set(value As Object)
			' The value is validated and stored only; this setter leaves the TreeNode untouched.
			VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, True)
			m_ExpandedImage = value
		End Set
	End Property

	Public Property BackColor As Color
		Get
			Return [Object].BackColor
		End Get
		Set(value As Color)
			[Object].BackColor = value
		End Set
	End Property

	Public Property ForeColor As Color
		Get
			Return [Object].ForeColor
		End Get
		Set(value As Color)
			[Object].ForeColor = value
		End Set
	End Property

	Public Property Bold As Boolean
		Get
			' The value is read through GetFont, so a node without its own font reports the
			' boldness of the tree's font.
			Return GetFont().Bold
		End Get
		Set(value As Boolean)
			' A new font is built only when the value changes. Only the Bold bit is toggled and
			' the other style bits are kept, so Bold|Italic cleared becomes Italic. The whole
			' TreeView is then redrawn.
			If value <> Bold Then
				Dim currentFont = GetFont()
				If value Then
					[Object].NodeFont = New Font(currentFont, currentFont.Style Or FontStyle.Bold)
				Else
					[Object].NodeFont = New Font(currentFont, currentFont.Style And Not FontStyle.Bold)
				End If
				APIWrappers.RedrawControl([Object].TreeView, True)
			End If
		End Set
	End Property

	Private Function GetFont() As Font
		' A NodeFont of Nothing means the node draws with the TreeView's font.
		Dim currentFont As Font = [Object].NodeFont
		If currentFont Is Nothing Then
			currentFont = [Object].TreeView.Font
		End If
		Return currentFont
	End Function

	Public Property Checked As Boolean
		Get
			Return [Object].Checked
		End Get
		Set(value As Boolean)
			' DisableNodeCheckEvent is raised around the assignment, which stops a check set from
			' code from firing the tree's node-check event. The Finally block clears the flag even
			' if the assignment throws.
			Try
				Collection.ParentControl.DisableNodeCheckEvent = True
				[Object].Checked = value
			Finally
				Collection.ParentControl.DisableNodeCheckEvent = False
			End Try
		End Set
	End Property

	Public Property Expanded As Boolean
		Get
			' If m_Expanded is False, the getter returns True only when the node has children and
			' the TreeNode is actually expanded. A leaf therefore reports False unless Expanded
			' was set to True.
			If m_Expanded = False Then
				If [Object].Nodes.Count > 0 Then
					If [Object].IsExpanded = False Then
						Return False
					End If
				Else
					Return False
				End If
			End If
			Return True
		End Get
		Set(value As Boolean)
			' The flag is stored before Expand or Collapse is called. For a childless node the
			' call has no visible effect, and VB6Nodes.Add later applies the flag when the first
			' child arrives.
			m_Expanded = value
			If value Then
				[Object].Expand()
			Else
				[Object].Collapse()
			End If
		End Set
	End Property

	Public Property Selected As Boolean
		Get
			' This is a reference comparison with the TreeView's current selection.
			Return [Object].TreeView.SelectedNode Is [Object]
		End Get
		Set(value As Boolean)
			If value Then
				[Object].TreeView.SelectedNode = [Object]
			Else
				' The tree's selection is cleared only if this node is the one selected.
				' Deselecting any other node leaves the selection alone.
				If Selected Then
					[Object].TreeView.SelectedNode = Nothing
				End If
			End If
		End Set
	End Property

	Public ReadOnly Property Visible As Boolean
		Get
			Return [Object].IsVisible
		End Get
	End Property

	Public Property Sorted As Boolean
		Get
			Return m_Sorted
		End Get
		Set(value As Boolean)
			' Sorting happens only on a False-to-True change. Turning Sorted off keeps the current
			' order, and children added later are placed by VB6Nodes.Add.
			If m_Sorted <> value Then
				m_Sorted = value
				If value = True Then
					SortNodes([Object])
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Only the direct children are reordered by Text; deeper levels keep their own order.
	''' </summary>
	Private Sub SortNodes(parentNode As TreeNode)
		Dim nodes As TreeNodeCollection = parentNode.Nodes

		If nodes Is Nothing Then
			Exit Sub
		End If

		If nodes.Count = 0 Then
			Exit Sub
		End If

		Dim treeNodeArray(nodes.Count - 1) As TreeNode
		Dim strArray(nodes.Count - 1) As String

		' The loop walks backwards so that each Remove does not shift the positions of items not
		' yet read. Each child is detached so it can be re-added in the new order.
		For i As Integer = nodes.Count - 1 To 0 Step -1
			treeNodeArray(i) = nodes.Item(i)
			strArray(i) = nodes.Item(i).Text
			nodes.Item(i).Remove()
		Next

		' Array.Sort with a key array moves each TreeNode together with its Text. The sort is not
		' stable, so siblings with equal text may change relative order.
		Array.Sort(strArray, treeNodeArray)

		' Re-adding in array order leaves the children in ascending Text order.
		For j As Integer = 0 To treeNodeArray.Length - 1
			parentNode.Nodes.Add(treeNodeArray(j))
		Next
	End Sub

	Public ReadOnly Property Child As VB6Node
		Get
			Return Collection.FindVB6Item([Object].FirstNode)
		End Get
	End Property

	Public ReadOnly Property Children As Integer
		Get
			' Passing False counts direct children only, not all descendants.
			Return [Object].GetNodeCount(False)
		End Get
	End Property

	Public ReadOnly Property FirstSibling As VB6Node
		Get
			' A node with a parent uses the parent's first child. A root-level node walks PrevNode
			' back to the first root node.
			If Parent IsNot Nothing Then
				Return Collection.FindVB6Item(Parent.Object.FirstNode)
			End If
			Dim node As TreeNode = [Object]
			While node.PrevNode IsNot Nothing
				node = node.PrevNode
			End While
			Return Collection.FindVB6Item(node)
		End Get
	End Property

	Public ReadOnly Property LastSibling As VB6Node
		Get
			' This mirrors FirstSibling: the parent's last child, or a walk along NextNode across
			' the root level.
			If Parent IsNot Nothing Then
				Return Collection.FindVB6Item(Parent.Object.LastNode)
			End If
			Dim node As TreeNode = [Object]
			While node.NextNode IsNot Nothing
				node = node.NextNode
			End While
			Return Collection.FindVB6Item(node)
		End Get
	End Property

	Public ReadOnly Property [Next] As VB6Node
		Get
			Return Collection.FindVB6Item([Object].NextNode)
		End Get
	End Property

	Public ReadOnly Property Previous As VB6Node
		Get
			Return Collection.FindVB6Item([Object].PrevNode)
		End Get
	End Property

	Public Property Parent As VB6Node
		Get
			Return Collection.FindVB6Item([Object].Parent)
		End Get
		Set(value As VB6Node)
			' Nothing raises error 35610, and the current parent returns without moving the node.
			' Any other value detaches the node and appends it as the new parent's last child,
			' which ignores that parent's Sorted setting.
			If value Is Nothing Then
				Err.Raise(35610, , "Invalid object")
			ElseIf value Is Parent Then
				Return
			End If
			[Object].Remove()
			value.Object.Nodes.Add([Object])
		End Set
	End Property

	Public ReadOnly Property Root As VB6Node
		Get
			' The loop climbs Parent links until it reaches the top-level ancestor, which is the
			' node itself if it is at the root.
			Dim node As TreeNode = [Object]
			While node.Parent IsNot Nothing
				node = node.Parent
			End While
			Return Collection.FindVB6Item(node)
		End Get
	End Property

	Public ReadOnly Property FullPath As String
		Get
			' The path is joined with the TreeView's PathSeparator.
			Return [Object].FullPath
		End Get
	End Property

	Public Shadows Property Text As String
		Get
			Return [Object].Text
		End Get
		Set(value As String)
			' The value passes through FixNullString before it reaches the TreeNode.
			[Object].Text = Functions.FixNullString(value)
		End Set
	End Property

	Public Property Tag As Object
		Get
			Return [Object].Tag
		End Get
		Set(value As Object)
			[Object].Tag = value
		End Set
	End Property

	' ***********************************************************************
	' Methods
	' ***********************************************************************
	Public Sub EnsureVisible()
		[Object].EnsureVisible()
	End Sub

	<VB6Annotation(WarningID:=VB6WarningID.TreeView_CreateDragImage)>
	<Obsolete("The CreateDrawImage method isn't supported. Invoking this method throws an exception.")>
	Public Function CreateDragImage() As Image
		' Every call is handed to VB6Errors.UnsupportedMember.
		VB6Errors.UnsupportedMember(Me, "The CreateDrawImage method isn't supported. Invoking this method throws an exception.")
		Return Nothing
	End Function

	' ***********************************************************************
	' Operators
	' ***********************************************************************
	Public Shared Widening Operator CType(var As VB6Variant) As VB6Node
		' Both operators convert through VB6Variant's generic helpers.
		Return VB6Variant.ConvertToType(Of VB6Node)(var)
	End Operator

	Public Shared Widening Operator CType(obj As VB6Node) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Node)(obj)
	End Operator

End Class
