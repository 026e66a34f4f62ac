' Virtual-tree node for locks and their latches, holding a Lock, a Latch or, at the root, nothing.
' Each non-root node adds itself to its parent's child list when constructed, so building the
' nodes builds the tree. A latch row's check box reflects whether the owning form's Ar list holds
' an AccessRight for that latch.
Imports DevExpress.XtraTreeList
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms
Public Class LockLatchesTreeList
    Implements TreeList.IVirtualTreeListData
    ''' <summary>
    ''' Filled only by the child constructors below.
    ''' </summary>
    Public ChildrenCore As New List(Of Object)
    Public Obj As Object
    Public Parent As LockLatchesTreeList
    Public Page As AccessControlForm

    ''' <summary>
    ''' Root node: Obj stays Nothing, so it reports no cell data.
    ''' </summary>
    Public Sub New()
        Parent = Nothing
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' Registers itself with parentNode at once; parentNode must not be Nothing.
    ''' </summary>
    Public Sub New(parentNode As LockLatchesTreeList, ByRef lockItem As Lock, ByRef ownerPage As AccessControlForm)
        Parent = parentNode
        Obj = lockItem
        Page = ownerPage
        Parent.ChildrenCore.Add(Me)
    End Sub

    Public Sub New(node As LockLatchesTreeList, ByRef latchItem As Latch, ByRef ownerPage As AccessControlForm)
        Parent = node
        Obj = latchItem
        Page = ownerPage
        Parent.ChildrenCore.Add(Me)
    End Sub

    ''' <summary>
    ''' Lock rows show LockName with no check value. Latch rows show LName, and their check state is
    ''' True when Page.Ar holds a right with the same LatchID, so Page must be set. Example: an
    ''' AccessRight with LatchID 7 checks latch 7.
    ''' </summary>
    Public Sub VirtualTreeGetCellValue(info As VirtualTreeGetCellValueInfo) Implements TreeList.IVirtualTreeListData.VirtualTreeGetCellValue
        If TypeOf Obj Is Lock Then
            Dim lockItem As Lock = TryCast(Obj, Lock)
            If info.IsCheckState Then
                info.CellData = Nothing
                Return
            End If
            info.CellData = lockItem.LockName
            Return
        End If
        If TypeOf Obj Is Latch Then
            Dim latchItem As Latch = TryCast(Obj, Latch)
            If info.IsCheckState Then
                info.CellData = Page.Ar.Exists(Function(e As AccessRight) e.LatchID = latchItem.LatchID)
                Return
            End If
            info.CellData = latchItem.LName
        End If
    End Sub

    Public Sub VirtualTreeGetChildNodes(info As VirtualTreeGetChildNodesInfo) Implements TreeList.IVirtualTreeListData.VirtualTreeGetChildNodes
        info.Children = ChildrenCore
    End Sub

    ''' <summary>
    ''' Edits and check toggles are not stored here.
    ''' </summary>
    Public Sub VirtualTreeSetCellValue(info As VirtualTreeSetCellValueInfo) Implements TreeList.IVirtualTreeListData.VirtualTreeSetCellValue
    End Sub
End Class
End Namespace
