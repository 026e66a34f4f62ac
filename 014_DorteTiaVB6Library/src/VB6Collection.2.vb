Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' A class that behaves like the VB6 class with the same name.
''' </summary>
Public Class VB6Collection(Of T)
	Implements IEnumerable

#Region "Private fields"
	''' <summary>
	''' Values and Keys are parallel lists. Position i-1 holds the item at one-based index i and its
	''' key, or Nothing when the item was added without a key.
	''' </summary>
	Private Values As New List(Of T)
	Private Keys As New List(Of String)
	''' <summary>
	''' Maps each key to its one-based index. Entries at or above FirstInvalidIndex may be out of
	''' date after an insert or removal shifted items, and IndexFromKey corrects them only when they
	''' are looked up.
	''' </summary>
	Private Indices As New StringDictionary(Of Integer)
	''' <summary>
	''' Integer.MaxValue means every stored index is current.
	''' </summary>
	Private FirstInvalidIndex As Integer = Integer.MaxValue
#End Region

#Region "Private procedures"
	''' <summary>
	''' Given a key, it tries to get the index of the element, and updates the index if necessary.
	''' </summary>
	Private Function IndexFromKey(key As String) As Integer
		key = VB6Support.FixNullString0(key)
		Dim index As Integer = Nothing
		If Not Indices.TryGetValue(key, index) Then VB6Errors.InvalidProcedureCall(Nothing)

		' A stored index below the first invalid position is still correct and is returned as is.
		If index >= FirstInvalidIndex Then
			' update index
			For i As Integer = FirstInvalidIndex To Keys.Count
				Dim k As String = Keys(i - 1)
				If k IsNot Nothing Then
					Indices(k) = i
					If String.Equals(key, k, StringComparison.InvariantCultureIgnoreCase) Then
						index = i
						FirstInvalidIndex = index + 1
						If FirstInvalidIndex <= Keys.Count Then
							Exit For
						Else
							FirstInvalidIndex = Integer.MaxValue
							Exit For
						End If
					End If
				End If
			Next
		End If
		Return index
	End Function

	Private Function IndexFromArgument(arg As Object) As Integer
		Dim key As String = TryCast(arg, String)
		If key IsNot Nothing Then Return IndexFromKey(key)
		' Other numeric types are floored, so 2.7 picks item 2. A value that cannot convert to
		' Double is reported as an invalid procedure call.
		If TypeOf arg Is Short Or TypeOf arg Is Integer Then Return CInt(arg)
		Try
			Return CInt(Math.Floor(CDbl(arg)))
		Catch ex As Exception
			VB6Errors.InvalidProcedureCall(Nothing)
			Return 0
		End Try
	End Function

	Private Sub ValidateIndex(index As Integer)
		' Indexes are one-based, so valid values run from 1 to Count.
		If index < 1 OrElse index > Values.Count Then VB6Errors.SubscriptOutOfRange(Nothing)
	End Sub
#End Region

	''' <summary>
	''' Get the number of elements in the collection.
	''' </summary>
	Public ReadOnly Property Count As Integer
		Get
			Return Values.Count
		End Get
	End Property

	''' <summary>
	''' Appends an element to the collection.
	''' </summary>
	Public Sub Add(value As T, Optional key As String = Nothing, Optional before As Object = Nothing, Optional after As Object = Nothing)

		' clone arrays
		If GetType(T) Is GetType(Object) Then
			value = CType(VB6VariantMethods.GetVB6VariantValue(value), T)
		ElseIf GetType(T) Is GetType(VB6Variant) Then
			Dim temp As New VB6Variant(CObj(value))
			value = CType(CType(temp, Object), T)
		ElseIf TypeOf value Is Array Then
			' Array.Clone is shallow, so reference-type elements stay shared with the caller's
			' array.
			value = CType(CType(value, ICloneable).Clone(), T)
		End If

		Dim beforeIndex, afterIndex, index As Integer
		before = VB6SpecialMethods.GetDefaultMember6(before)
		after = VB6SpecialMethods.GetDefaultMember6(after)

		' With before, the item is inserted at that item's position. With after n, it goes to n+1.
		' With neither, it is appended.
		If before IsNot Nothing Then
			If after IsNot Nothing Then VB6Errors.InvalidProcedureCall(Nothing) 'cannot specify after and before
			beforeIndex = IndexFromArgument(before)
			ValidateIndex(beforeIndex)
			index = beforeIndex
		Else
			If after IsNot Nothing Then
				afterIndex = IndexFromArgument(after)
				ValidateIndex(afterIndex)
				index = afterIndex + 1
			Else
				index = Values.Count + 1
			End If
		End If

		' The key is registered before the lists change, so a duplicate key raises error 457 and
		' leaves the collection untouched.
		If key IsNot Nothing Then
			Try
				key = VB6Support.FixNullString0(key)
				Indices.Add(key, index)
			Catch ex As Exception
				Err.Raise(457, , "The key is already associated with an element of this collection")
			End Try
		End If
		' Appending shifts no item, so no stored index becomes stale.
		If index > Values.Count Then
			Values.Add(value)
			Keys.Add(key)
		Else
			Values.Insert(index - 1, value)
			Keys.Insert(index - 1, key)

			' Inserting shifts every item from index onward by one. Keep the lowest stale
			' position.
			If FirstInvalidIndex > index Then FirstInvalidIndex = index
		End If
	End Sub

	''' <summary>
	''' Get or set an element by an index of variable type.
	''' </summary>
	Default Public Property Item(key As Object) As T
		Get
			key = VB6SpecialMethods.GetDefaultMember6(key)
			' CInt rounds half to even, so 2.5 selects item 2 and 3.5 selects item 4. Before and
			' after are floored instead.
			If key Is Nothing OrElse TypeOf key Is String Then Return Item(Functions.FixNullString(key)) Else Return Item(CInt(key))
		End Get
		Set(value As T)
			key = VB6SpecialMethods.GetDefaultMember6(key)
			If key Is Nothing OrElse TypeOf key Is String Then
				Item(Functions.FixNullString(key)) = value
			Else
				Item(CInt(key)) = value
			End If
		End Set
	End Property

	''' <summary>
	''' Get or set an element by an index of 16 bits.
	''' </summary>
	Default Public Property Item(index As Short) As T
		Get
			Return Item(CInt(index))
		End Get
		Set(value As T)
			Item(CInt(index)) = value
		End Set
	End Property

	''' <summary>
	''' Get or set an element by an integer index.
	''' </summary>
	Default Public Property Item(index As Integer) As T
		Get
			ValidateIndex(index)
			Return Values(index - 1)
		End Get
		Set(value As T)
			ValidateIndex(index)
			Values(index - 1) = value
		End Set
	End Property

	''' <summary>
	''' Get or set an element by a key.
	''' </summary>
	Default Public Property Item(key As String) As T
		Get
			Return Values(IndexFromKey(key) - 1)
		End Get
		Set(value As T)
			Values(IndexFromKey(key) - 1) = value
		End Set
	End Property

	''' <summary>
	''' Get or set an element by a variant index.
	''' </summary>
	Default Public Property Item(key As VB6Variant) As T
		Get
			Return Item(VB6VariantMethods.GetVB6VariantValue(key))
		End Get
		Set(value As T)
			Item(VB6VariantMethods.GetVB6VariantValue(key)) = value
		End Set
	End Property

	''' <summary>
	''' Removes an element from the collection.
	''' </summary>
	Public Sub Remove(index As Short)
		Remove(CInt(index))
	End Sub

	''' <summary>
	''' Removes an element from the collection.
	''' </summary>
	Public Sub Remove(index As Integer)
		ValidateIndex(index)

		' The key is read and unregistered before the lists drop the item.
		Dim key As String = Keys(index - 1)
		If key IsNot Nothing Then Indices.Remove(key)
		Values.RemoveAt(index - 1)
		Keys.RemoveAt(index - 1)

		' Removing the last item shifts nothing, so the marker only needs resetting when it points
		' past the new end. Otherwise, items after index moved down by one.
		If index > Values.Count Then
			If FirstInvalidIndex > Values.Count Then FirstInvalidIndex = Integer.MaxValue
		ElseIf FirstInvalidIndex > index Then
			FirstInvalidIndex = index
		End If
	End Sub

	''' <summary>
	''' Removes an element from the collection.
	''' </summary>
	Public Sub Remove(key As String)
		Remove(IndexFromKey(key))
	End Sub

	''' <summary>
	''' Removes an element from the collection.
	''' </summary>
	Public Sub Remove(key As Object)
		key = VB6SpecialMethods.GetDefaultMember6(key)
		If key Is Nothing OrElse TypeOf key Is String Then Remove(Functions.FixNullString(key)) Else Remove(CInt(key))
	End Sub

	''' <summary>
	''' Removes an element from the collection.
	''' </summary>
	Public Sub Remove(key As VB6Variant)
		Remove(VB6VariantMethods.GetVB6VariantValue(key))
	End Sub

	''' <summary>
	''' Clears all the elements in this collection.
	''' </summary>
	Public Sub Clear()
		Values.Clear()
		Keys.Clear()
		Indices.Clear()
		FirstInvalidIndex = Integer.MaxValue
	End Sub

	''' <summary>
	''' Checks whether this collection contains an element with the specified key.
	''' </summary>
	Public Function Contains(key As String) As Boolean
		Return Indices.ContainsKey(key)
	End Function

	''' <summary>
	''' Appends a range of values, without specifying a corresponding key.
	''' </summary>
	Public Sub AddRange(ParamArray values As T())
		For Each value As T In values
			Add(value, Nothing, Nothing, Nothing)
		Next
	End Sub

	''' <summary>
	''' Appends a range of values and optionally keys.
	''' </summary>
	Public Sub AddRange(values As IEnumerable(Of T), Optional keys As IEnumerable(Of String) = Nothing)
		If keys Is Nothing Then
			For Each value As T In values
				Add(value, Nothing, Nothing, Nothing)
			Next
			Return
		End If

		Dim keyEnumerator As IEnumerator(Of String) = keys.GetEnumerator()
		For Each value As T In values
			' Values are paired with keys in order, and adding stops at the shorter sequence.
			If Not keyEnumerator.MoveNext() Then Exit For
			Add(value, keyEnumerator.Current, Nothing, Nothing)
		Next
	End Sub

	''' <summary>
	''' Removes a range of elements by their key.
	''' </summary>
	Public Sub RemoveRange(ParamArray keys As String())
		' Each key is resolved when it is removed, so order does not matter. A missing key raises
		' an error after the earlier keys are already gone.
		For Each key As String In keys
			Remove(key)
		Next
	End Sub

	''' <summary>
	''' Removes a range of elements by their key.
	''' </summary>
	Public Sub RemoveRange(keys As IEnumerable(Of String))
		For Each key As String In keys
			Remove(key)
		Next
	End Sub

	''' <summary>
	''' Removes a range of elements by their index.
	''' </summary>
	Public Sub RemoveRange(ParamArray indices As Integer())
		' The passed array is sorted in place, and items are removed from the highest index down
		' so lower indices still point at their items. Example: {1, 3} removes 3, then 1. A
		' repeated index removes two items.
		Array.Sort(indices)
		Array.Reverse(indices)
		For Each index As Integer In indices
			Remove(index)
		Next
	End Sub

	''' <summary>
	''' Removes a range of elements by their index.
	''' </summary>
	Public Sub RemoveRange(indices As IEnumerable(Of Short))
		Dim sortedIndices As New List(Of Short)
		For Each index As Short In indices
			sortedIndices.Add(index)
		Next

		sortedIndices.Sort()
		sortedIndices.Reverse()
		For Each index As Short In sortedIndices
			Remove(index)
		Next
	End Sub

	''' <summary>
	''' Removes a range of elements by their index.
	''' </summary>
	Public Sub RemoveRange(indices As IEnumerable(Of Integer))
		Dim sortedIndices As New List(Of Short)
		For Each index As Short In indices
			sortedIndices.Add(index)
		Next
		RemoveRange(sortedIndices)
	End Sub

#Region "Class procedures"
	''' <summary>
	''' Returns an enumerator that executes the For Each statement.
	''' </summary>
	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		' Enumerates a snapshot of the values, not the keys, so the collection can change during a
		' For Each.
		Return Values.ToArray().GetEnumerator()
	End Function

	''' <summary>
	''' Returns an enumerator that can iterate through the collection.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Never)>
	Public Function [_NewEnum]() As IEnumerator
		Return Me.GetEnumerator()
	End Function
#End Region

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Collection(Of T)
		Return VB6Variant.ConvertToType(Of VB6Collection(Of T))(var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6Collection(Of T)) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Collection(Of T))(obj)
	End Operator

End Class
