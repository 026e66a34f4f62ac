' VB6 Array
Public Class VB6Array(Of T)
    Implements IEnumerable, ICloneable, IVB6Array, IDisposable

    ''' <summary>
    ''' Items is flat, with the first index varying fastest. Length2 and Length3 stay 1 for
    ''' lower ranks, so Length1 * Length2 * Length3 is always the item count. Rank 0 means not
    ''' yet dimensioned.
    ''' </summary>
    Protected Friend Rank, LBound1, UBound1, LBound2, UBound2, LBound3, UBound3, Length1, Length2, Length3 As Integer
    ' the items this array contains 
    Protected Friend Items() As T

    ''' <summary>
    ''' Bounds come as lower/upper pairs per dimension, e.g. (1, 3, 0, 4) is a 2-D array. No
    ''' arguments creates a dynamic array with no Items.
    ''' </summary>
    Public Sub New(ParamArray bounds() As Integer)
        Length2 = 1
        Length3 = 1
        Select Case bounds.Length
            Case 0
                ' allow definition of dynamic arrays with no specification of dimensions
                Rank = 0
            Case 2, 4, 6
                Rank = bounds.Length \ 2
                Me.ReDim(bounds)
            Case Else
                Throw New ArgumentException("Invalid number of arguments")
        End Select
    End Sub

    ''' <summary>
    ''' Getters pass reading = True so that VB6ArrayNew can create missing elements on read;
    ''' setters pass False.
    ''' </summary>
    Default Public Property Item(index As Integer) As T
        Get
            Return Items(GetItemIndex(index, True))
        End Get
        Set(value As T)
            Items(GetItemIndex(index, False)) = value
        End Set
    End Property

    Default Public Property Item(index As Integer, index2 As Integer) As T
        Get
            Return Items(GetItemIndex(index, index2, True))
        End Get
        Set(value As T)
            Items(GetItemIndex(index, index2, False)) = value
        End Set
    End Property

    Default Public Property Item(index As Integer, index2 As Integer, index3 As Integer) As T
        Get
            Return Items(GetItemIndex(index, index2, index3, True))
        End Get
        Set(value As T)
            Items(GetItemIndex(index, index2, index3, False)) = value
        End Set
    End Property

    ''' <summary>
    ''' Copies only the range shared by both arrays in each dimension; dest elements outside it
    ''' keep their values. Example: source 1 to 5 into dest 3 to 8 copies indices 3 to 5.
    ''' </summary>
    Public Sub Copy(dest As VB6Array(Of T))
        ' check the ranks and throw the appropriate error
        If Rank <> dest.Rank Then
            Throw New ArgumentException("Copy between arrays with different rank isn't supported")
        End If

        Dim i, j, k, minLBound1, maxUBound1, minLBound2, maxUBound2, minLBound3, maxUBound3 As Integer
        ' check the rank and execute loops only for existing indices
        If Rank = 1 Then
            minLBound1 = Math.Max(LBound1, dest.LBound1)
            maxUBound1 = Math.Min(UBound1, dest.UBound1)
            For i = minLBound1 To maxUBound1
                dest.Item(i) = Item(i)
            Next
        ElseIf Rank = 2 Then
            ' for 2D arrays
            minLBound2 = Math.Max(LBound2, dest.LBound2)
            maxUBound2 = Math.Min(UBound2, dest.UBound2)
            For j = minLBound2 To maxUBound2
                minLBound1 = Math.Max(LBound1, dest.LBound1)
                maxUBound1 = Math.Min(UBound1, dest.UBound1)
                For i = minLBound1 To maxUBound1
                    dest.Item(i, j) = Item(i, j)
                Next
            Next
        Else
            ' for 3D arrays
            minLBound3 = Math.Max(LBound3, dest.LBound3)
            maxUBound3 = Math.Min(UBound3, dest.UBound3)
            For k = minLBound3 To maxUBound3
                minLBound2 = Math.Max(LBound2, dest.LBound2)
                maxUBound2 = Math.Min(UBound2, dest.UBound2)
                For j = minLBound2 To maxUBound2
                    minLBound1 = Math.Max(LBound1, dest.LBound1)
                    maxUBound1 = Math.Min(UBound1, dest.UBound1)
                    For i = minLBound1 To maxUBound1
                        dest.Item(i, j, k) = Item(i, j, k)
                    Next
                Next
            Next
        End If
    End Sub

    ' support iteration
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function

    ' support copying 
    Private Function PrivateClone() As Object Implements ICloneable.Clone
        ' Cloning an undimensioned array gives a new undimensioned one.
        If Me.Items Is Nothing Then
            Return New VB6Array(Of T)()
        Else
            ' perform a bitwise copy of this object (including Rank, LBounds, UBounds, Length
            Dim obj As VB6Array(Of T) = DirectCast(Me.MemberwiseClone(), VB6Array(Of T))
            ' then copy the Items array 
            obj.Items = DirectCast(Me.Items.Clone(), T())
            ' Items.Clone is shallow, so reference-type elements are shared with the clone.
            Return obj
        End If
    End Function

    Public Shadows Function Clone() As VB6Array(Of T)
        Return DirectCast(PrivateClone(), VB6Array(Of T))
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' if the type implements the IDisposable interface, so call its Dispose method
        If Items IsNot Nothing AndAlso GetType(IDisposable).IsAssignableFrom(GetType(T)) Then
            For Each element As T In Items
                SetNothing6(element)
            Next
        End If
    End Sub

    ' support the LBound and UBound functions
    Public Function LBound(Optional rank As Integer = 1) As Integer Implements IVB6Array.LBound
        If rank < 0 OrElse rank > Me.Rank Then
            SubscriptOutOfRange()
        ElseIf rank = 1 Then
            Return LBound1
        ElseIf rank = 2 Then
            Return LBound2
        Else
            Return LBound3
        End If
    End Function

    Public Function UBound(Optional rank As Integer = 1) As Integer Implements IVB6Array.UBound
        If rank < 0 OrElse rank > Me.Rank Then
            SubscriptOutOfRange()
        ElseIf rank = 1 Then
            Return UBound1
        ElseIf rank = 2 Then
            Return UBound2
        Else
            Return UBound3
        End If
    End Function

    ' support the Erase statement
    Public Sub Clear() Implements IVB6Array.Clear
        ' Erase resets every element to its default but keeps the bounds and the allocation.
        If Items IsNot Nothing Then Array.Clear(Items, 0, Items.Length)
    End Sub

    ' support the ReDim statementa with **new** bounds
    Public Overloads Sub [ReDim](ParamArray bounds() As Integer) Implements IVB6Array.ReDim
        ' The first ReDim fixes the rank; later ones must match it. Contents are always
        ' discarded. Example: (1, 3, 0, 4) gives Length1 3, Length2 5 and 15 items.
        If Rank = 0 Then
            ' this is a dynamic array that wasn't Dimmed before
            Rank = bounds.Length \ 2
        ElseIf bounds.Length \ 2 <> Rank Then
            ' all the other cases need to have the same rank
            SubscriptOutOfRange()
        End If

        LBound1 = bounds(0)
        UBound1 = bounds(1)
        Length1 = UBound1 - LBound1 + 1
        ' for 2-D and 3-D arrays
        If Rank >= 2 Then
            LBound2 = bounds(2)
            UBound2 = bounds(3)
            Length2 = UBound2 - LBound2 + 1
        Else
            Length2 = 1
        End If
        If Rank >= 3 Then
            LBound3 = bounds(4)
            UBound3 = bounds(5)
            Length3 = UBound3 - LBound3 + 1
        Else
            Length3 = 1
        End If
        ' allocate the items array
        ReDim Items(Length1 * Length2 * Length3 - 1)
    End Sub

    ' support the ReDim Preserve statement
    Public Sub ReDimPreserve(ParamArray bounds() As Integer) Implements IVB6Array.ReDimPreserve
        ' Any dimension's bounds may change; only elements inside both the old and new bounds
        ' survive.
        If bounds.Length \ 2 <> Rank Then SubscriptOutOfRange()
        ' create a copy of this object 
        Dim oldArray As VB6Array(Of T) = Clone()
        ' use the ReDim method to re-allocate the upper bound
        Me.ReDim(bounds)
        ' then copy only items that are same in both arrays
        oldArray.Copy(Me)
    End Sub

    ' return a multi-dimensional array that contains the elements
    ' of this VB6Array object
    Public Function ToArray() As Array
        Dim i, j As Integer
        Dim arr1(,) As T
        Dim k, m, n As Integer
        Dim arr2(,,) As T

        ' For rank 1 the result is Items itself, zero-based, so writes to it change this
        ' array.
        If Rank = 1 Then
            Return Items
        ElseIf Rank = 2 Then
            ' The result is zero-based: element (LBound1 + i, LBound2 + j) lands at (i, j).
            ReDim arr1(Length1 - 1, Length2 - 1)
            For i = 0 To Length1 - 1
                For j = 0 To Length2 - 1
                    arr1(i, j) = Item(i + LBound1, j + LBound2)
                Next
            Next
            Return arr1
        Else
            ReDim arr2(Length1 - 1, Length2 - 1, Length3 - 1)
            For k = 0 To Length1 - 1
                For m = 0 To Length2 - 1
                    For n = 0 To Length3 - 1
                        arr2(k, m, n) = Item(k + LBound1, m + LBound2, n + LBound3)
                    Next
                Next
            Next
            Return arr2
        End If
    End Function


    ' IVB6Array implementation
    Private ReadOnly Property IVB6Array_Rank() As Integer Implements IVB6Array.Rank
        Get
            Return Rank
        End Get
    End Property

    Private Function IVB6Array_GetValue(ParamArray args() As Integer) As Object Implements IVB6Array.GetValue
        If Rank = 1 Then
            Return Item(args(0))
        ElseIf Rank = 2 Then
            Return Item(args(0), args(1))
        Else
            Return Item(args(0), args(1), args(2))
        End If
    End Function

    Private Sub IVB6Array_SetValue(value As Object, ParamArray args() As Integer) Implements IVB6Array.SetValue
        ' our clients always pass a value of type Object; we must cast it to T to avoid runtime errors
        Dim tvalue As T = CType(value, T)
        ' call the default property set accessor 
        If Rank = 1 Then
            Item(args(0)) = tvalue
        ElseIf Rank = 2 Then
            Item(args(0), args(1)) = tvalue
        Else
            Item(args(0), args(1), args(2)) = tvalue
        End If
    End Sub

    Private Function IVB6Array_GetType() As Type Implements IVB6Array.GetType
        ' the "type" of a VB6Array is always a 1-dimensional array of elements of the item type
        Return Items.GetType()
    End Function

    ' implement IVB6Array.Clone method
    Private Function IVB6Array_Clone(deepCloning As Boolean) As Object Implements IVB6Array.Clone
        ' The plain Clone shares element references; deepCloning additionally replaces Items
        ' through CloneArray6.
        Dim result As VB6Array(Of T) = Clone()
        If deepCloning Then result.Items = CloneArray6(Items, True)
        Return result
    End Function


    ' support converting a builtin array to a VB6Array object
    Public Shared Function FromArray(arr() As T) As VB6Array(Of T)
        ' create the target VB6Array object
        Dim result As New VB6Array(Of T)(0, arr.Length - 1)
        ' copy the reference to the items array
        result.Items = arr
        ' The result wraps arr itself with bounds 0 to arr.Length - 1, so changes through
        ' either are visible in both.
        Return result
    End Function

    ' this is for 2D arrays
    Public Shared Function FromArray(arr(,) As T) As VB6Array(Of T)
        ' Lower bounds become 0 and elements are copied, so arr(i, j) lands at Item(i, j) and
        ' later changes to arr are not seen.
        Dim i, j As Integer
        ' create the target VB6Array object
        Dim result As New VB6Array(Of T)({0, arr.GetUpperBound(0), 0, arr.GetUpperBound(1)})
        ' copy each single element
        For i = 0 To result.Length1 - 1
            For j = 0 To result.Length2 - 1
                result.Item(i, j) = arr(i, j)
            Next
        Next
        Return result
    End Function

    ' this is for 3D arrays
    Public Shared Function FromArray(arr(,,) As T) As VB6Array(Of T)
        Dim i, j, k As Integer
        ' create the target VB6Array object
        Dim result As New VB6Array(Of T)({0, arr.GetUpperBound(0), 0, arr.GetUpperBound(1), 0, arr.GetUpperBound(2)})
        ' copy each single element
        For i = 0 To result.Length1 - 1
            For j = 0 To result.Length2 - 1
                For k = 0 To result.Length3 - 1
                    result.Item(i, j, k) = arr(i, j, k)
                Next
            Next
        Next
        Return result
    End Function

    ' support the index computation round two-dimensional and three-dimensional arrays
    Protected Overridable Function GetItemIndex(index As Integer, Optional reading As Boolean = False) As Integer
        ' the base class throws when invoked with a wrong rank
        If Rank <> 1 Then SubscriptOutOfRange()
        ' Only the rank is checked. An index outside the bounds falls outside Items and fails
        ' there.
        Return index - LBound1
    End Function

    Protected Overridable Function GetItemIndex(index As Integer, index2 As Integer, Optional reading As Boolean = False) As Integer
        ' the base class throws when invoked with a wrong rank or wrong index
        If Rank <> 2 Or index < LBound1 Or index > UBound1 Or index2 < LBound2 Or index2 > UBound2 Then SubscriptOutOfRange()
        ' Example: bounds 1 to 3 and 0 to 4 (Length1 3): index (2, 3) maps to 1 + 3 * 3 = 10.
        Return index - LBound1 + (index2 - LBound2) * Length1
    End Function

    Protected Overridable Function GetItemIndex(index As Integer, index2 As Integer, index3 As Integer, Optional reading As Boolean = False) As Integer
        ' the base class throws when invoked with a wrong rank or wrong index
        If Rank <> 3 Or index < LBound1 Or index > UBound1 Or index2 < LBound2 Or index2 > UBound2 Or index3 < LBound3 Or index3 > UBound3 Then SubscriptOutOfRange()
        ' Example: bounds 1 to 3, 0 to 4, 1 to 2 (Length1 3, Length2 5): index (2, 3, 2) maps
        ' to 1 + (3 + 1 * 5) * 3 = 25 of 30.
        Return index - LBound1 + (index2 - LBound2 + (index3 - LBound3) * Length2) * Length1
    End Function

    Public Shared Widening Operator CType(var As VB6Variant) As VB6Array(Of T)
        Return VB6Variant.ConvertToType(Of VB6Array(Of T))(var)
    End Operator

    Public Shared Widening Operator CType(Obj As VB6Array(Of T)) As VB6Variant
        Return VB6Variant.ConvertFromType(Obj)
    End Operator

End Class

''' <summary>
''' An array whose elements are created with New T on first read. Writes never create an
''' element.
''' </summary>
Public Class VB6ArrayNew(Of T As New)
    Inherits VB6Array(Of T)

    Public Sub New(ParamArray bounds() As Integer)
        MyBase.New(bounds)
    End Sub

    ' the index computation rounds are overridden to create the item if it
    ' is being read and doesn't exist in the Items array 
    Protected Overrides Function GetItemIndex(index As Integer, Optional reading As Boolean = False) As Integer
        Dim result As Integer = MyBase.GetItemIndex(index, reading)
        ' Only reads create the element, so a write does not build an object it is about to
        ' replace.
        If reading Then
            ' create the item only if it's being read
            If Items(result) Is Nothing Then Items(result) = New T()
        End If
        Return result
    End Function

    Protected Overrides Function GetItemIndex(index As Integer, index2 As Integer, Optional reading As Boolean = False) As Integer
        Dim result As Integer = MyBase.GetItemIndex(index, index2, reading)
        If reading Then
            ' create the item only if it's being read
            If Items(result) Is Nothing Then Items(result) = New T()
        End If
        Return result
    End Function

    Protected Overrides Function GetItemIndex(index As Integer, index2 As Integer, index3 As Integer, Optional reading As Boolean = False) As Integer
        Dim result As Integer = MyBase.GetItemIndex(index, index2, index3, reading)
        If reading Then
            ' create the item only if it's being read
            If Items(result) Is Nothing Then Items(result) = New T()
        End If
        Return result
    End Function

    Public Shared Widening Operator CType(var As VB6Variant) As VB6ArrayNew(Of T)
        Return VB6Variant.ConvertToType(Of VB6ArrayNew(Of T))(var)
    End Operator

    Public Shared Widening Operator CType(Obj As VB6ArrayNew(Of T)) As VB6Variant
        Return VB6Variant.ConvertFromType(Obj)
    End Operator

End Class
