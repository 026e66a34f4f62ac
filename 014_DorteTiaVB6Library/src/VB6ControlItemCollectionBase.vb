''' <summary>
''' Base class for all the Collection classes associated to various controls:
''' TreeView (where the item is the VB6 Node), ListView (item is ListItem), etc.
''' </summary>
<VB6Object("*anyname*", DefaultMember:="Item")> _
Public Class VB6ControlItemCollectionBase(Of VB6Control, VB6Item As VB6ControlItemBase, NETCollection As ICollection, NETItem)
    Implements IEnumerable(Of VB6Item)

    Public ReadOnly ParentControl As VB6Control
    Public ReadOnly Collection As NETCollection
    Protected ItemList As New List(Of VB6Item)
    Protected ItemDict As New Dictionary(Of String, VB6Item)
    Protected ItemTable As New Dictionary(Of NETItem, VB6Item)
    ' the base index for the collection (1 for ListItem, nodes; 0 for MenuItem and generally controls)
    Protected BaseIndex As Integer

    Protected Sub New(ByVal parentControl As VB6Control, ByVal collection As NETCollection, _
        Optional ByVal baseIndex As Integer = 1)
        Me.ParentControl = parentControl
        Me.Collection = collection
        Me.BaseIndex = baseIndex
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return ItemList.Count
        End Get
    End Property

    ' enable For Each support
    Public Shadows Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return ItemList.GetEnumerator()
    End Function

    Default Public Overloads ReadOnly Property Item(ByVal index As Object) As VB6Item
        Get
            Return FindItem(index)
        End Get
    End Property

    Public Overridable Sub Clear()
        ' ICollection declares no Clear or Remove, so these are invoked by name.
        If Collection IsNot Nothing Then
            Functions.InvokeMethod(Collection, "Clear")
        End If
        ItemList.Clear()
        ItemTable.Clear()
        ItemDict.Clear()
    End Sub

    Public Overridable Sub Remove(ByVal indexOrKey As Object)
        Dim item As VB6Item = FindItem(indexOrKey)
        Dim netObj As NETItem = CType(item.Object, NETItem)

        If Collection IsNot Nothing Then
            Functions.InvokeMethod(Collection, "Remove", netObj)
        End If
        ' remove from lists too
        ItemList.RemoveAt(item.Index - BaseIndex)
        If item.Key IsNot Nothing AndAlso ItemDict.ContainsKey(item.Key) Then ItemDict.Remove(item.Key)
        If ItemTable.ContainsKey(netObj) Then ItemTable.Remove(netObj)
    End Sub

    ' this checks the key uniqueness/index within bounds
    ' throws if something is wrong
    Protected Overridable Sub OnAddItem(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing)
        ' The index is bounds-checked whether or not a key is given.
        If key IsNot Nothing Then
            ' check for key uniqueness
            If ItemDict.ContainsKey(key) Then
                Err.Raise(35602, , "Key is not unique in the collection")
            End If
            ' only numbers are disallowed
            If Integer.TryParse(key, Nothing) Then
                ' Keys that parse as an Integer, such as "12", raise 35603, while "a12" is
                ' accepted.
                Err.Raise(35603, , "Invalid Key")
            End If
        End If
        If index <> -1 Then
            ' check that the index is within bounds
            If index < BaseIndex OrElse (Collection IsNot Nothing AndAlso index > BaseIndex + Collection.Count) Then
                ' An index one past the end is allowed, so an item can be appended. With BaseIndex
                ' 1 and a Count of 3, indexes 1 to 4 pass.
                Err.Raise(35600, , "Index out of bounds")
            End If
        End If
    End Sub

    ' locate a NETitem in the various collections
    Friend Overridable Function FindItem(ByVal indexOrKey As Object, Optional ByVal itemObjIsOK As Boolean = False) As VB6Item
        ' transform the item to index/key or does nothing if already a string or numeric
        If Not TypeOf indexOrKey Is VB6Item Then
            indexOrKey = VB6SpecialMethods.GetDefaultMember6(indexOrKey)
        End If

        Dim result As VB6Item = Nothing
        Dim key As String
        Dim index As Integer

        ' An item object is returned directly only when itemObjIsOK is set; otherwise it goes on
        ' to the other branches.
        If TypeOf indexOrKey Is VB6Item AndAlso itemObjIsOK Then
            ' a VB6Node
            result = DirectCast(indexOrKey, VB6Item)
        ElseIf TypeOf indexOrKey Is String Then
            key = CStr(indexOrKey)
            ' search key
            If Not ItemDict.TryGetValue(key, result) Then
                Err.Raise(35601, , "Element not found")
            End If
        ElseIf IsNumeric(indexOrKey) Then
            ' CInt rounds fractional indexes rather than rejecting them.
            index = CInt(indexOrKey)
            ' check index bounds
            If index < BaseIndex OrElse index - BaseIndex >= ItemList.Count Then
                Err.Raise(35600, , "Index out of bounds")
            End If
            result = ItemList.Item(index - BaseIndex)
        Else
            Err.Raise(35603, , "Invalid key")
        End If

        Return result
    End Function

    ' This version of FindItem() accepts only a .NET item and is used internally
    Friend Overridable Function FindVB6Item(ByVal netObj As NETItem) As VB6Item
        Dim result As VB6Item = Nothing

        If Not netObj Is Nothing Then
            ' A missing or Nothing item gives Nothing instead of raising an error.
            ItemTable.TryGetValue(netObj, result)
        End If
        Return result
    End Function

    Public Function GetItemIndex(ByVal item As VB6Item) As Short
        Dim index As Integer = ItemList.IndexOf(item)
        If index >= 0 Then
            index += BaseIndex
        End If
        ' Returns -1 when the item is absent; CShort overflows above 32767.
        Return CShort(index)
    End Function

    ' change key of a given node; raise an error if invalid
    ' return the fixed, new key
    Friend Function ChangeItemKey(ByVal item As VB6Item, ByVal newKey As String) As String
        newKey = VB6Support.FixNullString0(newKey)
        Dim key As String = item.Key

        ' remove any existing key
        If key <> newKey Then
            ' The old key is removed before the new one is added. If newKey already belongs to
            ' another item, error 35602 is raised before that removal. An empty newKey leaves the
            ' item without a key.
            If newKey.Length > 0 AndAlso ItemDict.ContainsKey(newKey) Then
                Err.Raise(35602, , "Key is not unique in the collection")
            End If
            If ItemDict.ContainsKey(key) Then ItemDict.Remove(key)
            ' add a new key, if specified
            If newKey.Length > 0 Then ItemDict.Add(newKey, item)
        End If

        ' item.Key is not changed here; the caller stores the returned key.
        Return newKey
    End Function

    Friend Sub UpdateTables(ByVal index As Integer, ByVal item As NETItem, ByVal controlItem As VB6Item)
        ' -1 appends. Other indexes are collection indexes and are shifted by BaseIndex.
        If index = -1 Then
            ItemList.Add(controlItem)
        Else
            ItemList.Insert(index - BaseIndex, controlItem)
        End If
        If Not ItemTable.ContainsKey(item) Then
            ItemTable.Add(item, controlItem)
        End If
    End Sub

    Public Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of VB6Item) Implements System.Collections.Generic.IEnumerable(Of VB6Item).GetEnumerator
        Return ItemList.GetEnumerator
    End Function
End Class
