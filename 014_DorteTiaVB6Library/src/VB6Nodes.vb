' ===============================================================================
'
' Class:	VB6Nodes
'
' Description:	
'		VB6 like emulation of the VB6 TreeView.Nodes Collection class.
'
'	Original API documentation
'		http://msdn.microsoft.com/en-us/library/ms646069.aspx
'
' ===============================================================================
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Forms

''' -----------------------------------------------------------------------------
''' Project	 : DorteTia.VB6Library
''' Class	 : VB6Nodes
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' VB6 like emulation of the VB6 TreeView.Nodes Collection class.
''' </summary>
''' -----------------------------------------------------------------------------
<VB6Object("MSComctlLib.Nodes", DefaultMember:="Item")>
Public Class VB6Nodes
	Inherits VB6ControlItemCollectionBase(Of VB6TreeView, VB6Node, TreeNodeCollection, TreeNode)

	' ***********************************************************************
	' Constructors
	' ***********************************************************************
	Friend Sub New(control As VB6TreeView)
		' The base index of 1 makes the collection's item indexes 1-based, as in VB6.
		MyBase.New(control, control.Nodes_, 1)
	End Sub

	' ***********************************************************************
	' Public Methods
	' ***********************************************************************
	Public Function Add(Optional relative As Object = Nothing, Optional relationship As Integer = MSComctlLib.TreeRelationshipConstants.tvwNext, Optional key As String = Nothing, Optional text As String = Nothing, Optional image As Object = 0, Optional selectedImage As Object = 0) As VB6Node
		' OnAddItem receives -1 and the key before any TreeNode is created, so whatever it checks
		' runs before the tree is changed.
		OnAddItem(-1, key)
		' reset the ImageList associations if its set
		ParentControl.ImageList = ParentControl.ImageList

		' Both image arguments are converted the same way before being applied through the VB6Node
		' setters further down.
		image = VB6Utils.ConvertImageListIndex(image, True)
		selectedImage = VB6Utils.ConvertImageListIndex(selectedImage, True)

		Dim node As TreeNode = New TreeNode(text)
		Dim index As Integer
		Dim outItems = Me.Collection
		' An index of -1 means append to the end of the target collection.
		index = -1
		' Root-level additions follow the tree's Sorted setting; the branches below switch to the
		' relevant node's setting.
		Dim outSorted = ParentControl.Sorted
		' With a relative, tvwChild targets the relative's children. Every other relationship
		' targets the relative's siblings: its parent's children, or the root collection when the
		' relative is at the root.
		If relative IsNot Nothing AndAlso Not VB6VariantMethods.IsNull6(relative) Then
			Dim itemRel = FindItem(relative, True).Object
			If relationship = MSComctlLib.TreeRelationshipConstants.tvwChild Then
				outItems = itemRel.Nodes
				outSorted = FindVB6Item(itemRel).Sorted
			Else
				If itemRel.Parent IsNot Nothing Then
					outItems = itemRel.Parent.Nodes
					outSorted = FindVB6Item(itemRel.Parent).Sorted
				End If
			End If
			' tvwChild and tvwLast keep -1 and append, and tvwFirst inserts at 0. tvwNext and
			' tvwPrevious use the relative's 0-based sibling position, so a relative at position 2
			' gives 3 or 2.
			Select Case relationship
				Case MSComctlLib.TreeRelationshipConstants.tvwChild
				Case MSComctlLib.TreeRelationshipConstants.tvwFirst
					index = 0
				Case MSComctlLib.TreeRelationshipConstants.tvwLast
				Case MSComctlLib.TreeRelationshipConstants.tvwNext
					index = itemRel.Index + 1
				Case MSComctlLib.TreeRelationshipConstants.tvwPrevious
					index = itemRel.Index
			End Select
		Else
			' Without a relative, only tvwFirst changes the position; the default tvwNext appends
			' at the root.
			If relationship = MSComctlLib.TreeRelationshipConstants.tvwFirst Then
				index = 0
			End If
		End If
		' A sorted target overrides the requested position: the node goes before the first sibling
		' whose text is greater. For example, existing "A","C" plus "B" gives index 1, and no
		' greater sibling gives an append.
		If outSorted Then
			index = -1
			For i = 0 To outItems.Count - 1
				If outItems.Item(i).Text > text Then
					index = i
					Exit For
				End If
			Next
		End If
		If index = -1 Then
			outItems.Add(node)
		Else
			outItems.Insert(index, node)
		End If
		' The wrapper is created only after the TreeNode is already in the tree.
		Dim outItem = New VB6Node(node, Me)

		' force a reevaluation
		If key IsNot Nothing Then outItem.Key = key
		' Going through the VB6Node setters applies the ImageList check and the 1-based to 0-based
		' shift.
		If image IsNot Nothing Then outItem.Image = image
		If selectedImage IsNot Nothing Then outItem.SelectedImage = selectedImage

		' The 0-based insert position is made 1-based for UpdateTables, so 0 becomes 1, while -1
		' stays as the append marker.
		If index <> -1 Then
			index += BaseIndex
		End If
		UpdateTables(index, node, outItem)

		' auto expand the node if it was the first node added to the parent node
		If outItems.Count = 1 Then
			' When this is the parent's first child, a parent whose Expanded flag was set while it
			' was still a leaf is now really expanded.
			If node.Parent IsNot Nothing Then
				If FindVB6Item(node.Parent).Expanded Then
					node.Parent.Expand()
				End If
			End If
		End If

		Return outItem
	End Function

	''' <summary>
	''' Children are removed first, last to first, each by key when it has one and otherwise by
	''' index. The recursion clears every descendant from the collection before the node itself, and
	''' walking backwards copes with node.Nodes shrinking.
	''' </summary>
	Public Overrides Sub Remove(indexOrKey As Object)
		Dim targetNode = FindItem(indexOrKey, False)
		Dim node As TreeNode = targetNode.Object
		For i = node.Nodes.Count - 1 To 0 Step -1
			Dim vb6ChildNode = FindVB6Item(node.Nodes.Item(i))
			If Not String.IsNullOrEmpty(vb6ChildNode.Key) Then
				Remove(vb6ChildNode.Key)
			Else
				Remove(vb6ChildNode.Index)
			End If
		Next
		' The target is removed by key when it has one, otherwise by index.
		If Not String.IsNullOrEmpty(targetNode.Key) Then
			MyBase.Remove(targetNode.Key)
		Else
			MyBase.Remove(targetNode.Index)
		End If
	End Sub

	' ***********************************************************************
	' Public Properties
	' ***********************************************************************
	<EditorBrowsable(EditorBrowsableState.Never)>
	<Browsable(False)>
	Public Default Shadows ReadOnly Property ControlDefault(indexOrKey As Object) As VB6Node
		Get
			' This default property lets VB6-style code write Nodes(x); it simply forwards to the
			' base Item lookup.
			Return MyBase.Item(indexOrKey)
		End Get
	End Property

	' ***********************************************************************
	' Public Operators
	' ***********************************************************************
	Public Shared Widening Operator CType(var As VB6Variant) As VB6Nodes
		' Both operators convert through VB6Variant's generic helpers.
		Return VB6Variant.ConvertToType(Of VB6Nodes)(var)
	End Operator

	Public Shared Widening Operator CType(obj As VB6Nodes) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Nodes)(obj)
	End Operator

End Class
