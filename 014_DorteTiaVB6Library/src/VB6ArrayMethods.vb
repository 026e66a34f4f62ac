Public Module VB6ArrayMethods

 ''' <summary>
  ''' Sets all the array variables passed to Nothing.
  ''' </summary>
  ''' <remarks>
  ''' Variables that are Nothing are ignored; any value that isn't an array, an IVB6Array or a VB6Variant 
  ''' raises a type mismatch error.
  ''' </remarks>
  ''' <param name="arr1">The variable. Each variable can be any regular array, an IVB6Array or a VB6Variant 
  ''' that contains any of those types.</param>
  ''' <param name="arr2">Additional optional variables</param>
 Public Sub Erase6(ByRef arr1 As Object, _
                     Optional ByRef arr2 As Object = Nothing, _
                     Optional ByRef arr3 As Object = Nothing, _
                     Optional ByRef arr4 As Object = Nothing, _
                     Optional ByRef arr5 As Object = Nothing, _
                     Optional ByRef arr6 As Object = Nothing, _
                     Optional ByRef arr7 As Object = Nothing, _
                     Optional ByRef arr8 As Object = Nothing, _
                     Optional ByRef arr9 As Object = Nothing, _
                     Optional ByRef arr10 As Object = Nothing)

  EraseArray(arr1)
  EraseArray(arr2)
  EraseArray(arr3)
  EraseArray(arr4)
  EraseArray(arr5)
  EraseArray(arr6)
  EraseArray(arr7)
  EraseArray(arr8)
  EraseArray(arr9)
  EraseArray(arr10)
 End Sub

 Private Sub EraseArray(ByRef arr As Object)
  ' An unassigned variable counts as already erased, so unused optional arguments are skipped.
  If arr Is Nothing Then
   'do nothing, not to raise the UnassignedVBObject exception
  ElseIf TypeOf arr Is Array OrElse TypeOf arr Is IVB6Array Then
   ' Only the variable is set to Nothing. Other references to the same array still see it.
   arr = Nothing
  ElseIf TypeOf arr Is VB6Variant Then
   Dim var As VB6Variant = DirectCast(arr, VB6Variant)
   ' The inner value is erased on a copy. Then a new variant with the same VarType is stored back,
   ' because the variant instance is not modified in place.
   Dim obj As Object = var.Value
   ' A variant holding something other than an array reaches the type mismatch branch through this
   ' recursive call.
   EraseArray(obj)
   arr = New VB6Variant(obj, var.VarType)
  Else
   VB6Errors.TypeMismatch(Nothing)
  End If
 End Sub

 ''' <summary>
  ''' Redim wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub Redim6(Of T As New)(ByRef array As T(), ByVal lbound As Integer, ByVal ubound As Integer)
  CheckArrayBounds(lbound, ubound)
  ' The reference is replaced, so the old contents are dropped, and any other variable still
  ' pointing at the old array keeps it.
  array = New T(ubound) {}
  ' The whole range is initialized because every element is new.
  InitializeSubArray(array, lbound, ubound)
 End Sub

 ''' <summary>
  ''' Redim wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub Redim6(Of T As New)(ByRef array As T(,), _
                                ByVal lbound As Integer, ByVal ubound As Integer, _
                                ByVal lbound2 As Integer, ByVal ubound2 As Integer)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2)
  array = New T(ubound, ubound2) {}
  InitializeSubArray(array, lbound, ubound, lbound2, ubound2)
 End Sub

 ''' <summary>
  ''' Redim wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub Redim6(Of T As New)(ByRef array As T(,,), _
                                ByVal lbound As Integer, ByVal ubound As Integer, _
                                ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                ByVal lbound3 As Integer, ByVal ubound3 As Integer)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
  array = New T(ubound, ubound2, ubound3) {}
  InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
 End Sub

 ''' <summary>
  ''' Redim wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub Redim6(Of T As New)(ByRef array As T(,,,), _
                                ByVal lbound As Integer, ByVal ubound As Integer, _
                                ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                                ByVal lbound4 As Integer, ByVal ubound4 As Integer)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
  array = New T(ubound, ubound2, ubound3, ubound4) {}
  InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
 End Sub

 ''' <summary>
  ''' Redim wrapper for emulated arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="bounds">New array bounds</param>
 Public Sub Redim6(Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)
  ' The bounds are not checked here. They are passed unchanged to the constructor, and the
  ' previous instance is dropped.
  array = New VB6Array(Of T)(bounds)
 End Sub

 ''' <summary>
  ''' Redim wrapper for emulated arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="bounds">New array bounds</param>
 Public Sub Redim6(Of T As New)(ByRef array As VB6ArrayNew(Of T), ByVal ParamArray bounds() As Integer)
  array = New VB6ArrayNew(Of T)(bounds)
 End Sub

 ''' <summary>ReDim of a Variant: the Variant gets a new array of the given bounds.</summary>
 Public Sub Redim6(ByRef obj As VB6Variant, ByVal ParamArray bounds() As Integer)
  obj = New VB6Variant(CreateArray(obj.Value, bounds))
 End Sub

 ''' <summary>ReDim Preserve of a Variant: its array keeps the elements that fit the new bounds.</summary>
 Public Sub RedimPreserve6(ByRef obj As VB6Variant, ByVal ParamArray bounds() As Integer)
  Dim value As Object = obj.Value
  RedimPreserve6(value, bounds)
  obj = New VB6Variant(value)
 End Sub

 ''' <summary>Erase of a Variant holding an array: the array's elements are reset.</summary>
 Public Sub ClearArray6(ByRef obj As VB6Variant)
  Dim value As Object = obj.Value
  ClearArray6(value)
 End Sub

 ''' <summary>
  ''' Redim wrapper for arrays held in Object variables, to replicate VB6 semantics
  ''' </summary>
  ''' <param name="obj">Array to be redimmed</param>
  ''' <param name="bounds">New array bounds</param>
  ''' <remarks>
  ''' This method should only be used when the array variable type is not known at compile time,
  ''' i.e. the variable is declared As Variant.
  ''' </remarks>
 Public Sub Redim6(ByRef obj As Object, ByVal ParamArray bounds() As Integer)
  ' The contents are discarded, but the element type of an existing array is kept.
  obj = CreateArray(obj, bounds)
 End Sub

 ''' <summary>
  ''' Redim Preserve wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub RedimPreserve6(Of T As New)(ByRef array As T(), ByVal lbound As Integer, ByVal ubound As Integer)
  CheckArrayBounds(lbound, ubound)
  ' Only the slots added by the resize are initialized. Example: old array 0..4 resized to ubound
  ' 9 gives lbound 5, so elements 5..9 are set up and 0..4 keep their values. When shrinking,
  ' lbound exceeds ubound and no element is touched.
  If array IsNot Nothing Then lbound = array.GetUpperBound(0) + 1
  ReDim Preserve array(ubound)
  InitializeSubArray(array, lbound, ubound)
 End Sub

 ''' <summary>
  ''' Redim Preserve wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub RedimPreserve6(Of T As New)(ByRef array As T(,), _
                                        ByVal lbound As Integer, ByVal ubound As Integer, _
                                        ByVal lbound2 As Integer, ByVal ubound2 As Integer)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2)
  ' Only the last dimension may change, as in VB6. The check runs before ReDim Preserve, so a
  ' wrong size is reported as a subscript error and the array is left as it was.
  If array IsNot Nothing AndAlso array.GetUpperBound(0) <> ubound Then VB6Errors.SubscriptOutOfRange(Nothing)
  ' Initialization covers every row but only the new columns. Example: old (0..2, 0..3) resized to
  ' (0..2, 0..6) initializes columns 4..6 of rows 0..2.
  If array IsNot Nothing Then lbound2 = array.GetUpperBound(1) + 1
  ReDim Preserve array(ubound, ubound2)
  InitializeSubArray(array, lbound, ubound, lbound2, ubound2)
 End Sub

 ''' <summary>
  ''' Redim Preserve wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub RedimPreserve6(Of T As New)(ByRef array As T(,,), _
                                        ByVal lbound As Integer, ByVal ubound As Integer, _
                                        ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                        ByVal lbound3 As Integer, ByVal ubound3 As Integer)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
  If array IsNot Nothing Then
   'only the last dimension may change
   If array.GetUpperBound(0) <> ubound OrElse _
      array.GetUpperBound(1) <> ubound2 Then
    VB6Errors.SubscriptOutOfRange(Nothing)
   End If
  End If
  ' Only the newly added part of the third dimension is initialized.
  If array IsNot Nothing Then lbound3 = array.GetUpperBound(2) + 1
  ReDim Preserve array(ubound, ubound2, ubound3)
  InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
 End Sub

 ''' <summary>
  ''' Redim Preserve wrapper for regular arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="lbound">Lower bound</param>
  ''' <param name="ubound">Upper bound</param>
 Public Sub RedimPreserve6(Of T As New)(ByRef array As T(,,,), _
                                        ByVal lbound As Integer, ByVal ubound As Integer, _
                                        ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                        ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                                        ByVal lbound4 As Integer, ByVal ubound4 As Integer)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
  If array IsNot Nothing Then
   'only the last dimension may change
   If array.GetUpperBound(0) <> ubound OrElse _
      array.GetUpperBound(1) <> ubound2 OrElse _
      array.GetUpperBound(2) <> ubound3 Then
    VB6Errors.SubscriptOutOfRange(Nothing)
   End If
  End If
  ' Only the newly added part of the fourth dimension is initialized.
  If array IsNot Nothing Then lbound4 = array.GetUpperBound(3) + 1
  ReDim Preserve array(ubound, ubound2, ubound3, ubound4)
  InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
 End Sub

 ''' <summary>
  ''' Redim Preserve wrapper for emulated arrays, to replicate VB6 semantics
  ''' </summary>
  ''' <typeparam name="T">Type of array to be redimmed</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="bounds">New array bounds</param>
 Public Sub RedimPreserve6(Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)
  ' An unallocated array is created from the bounds instead of being preserved, so Redim Preserve
  ' on Nothing behaves like a plain Redim.
  If array Is Nothing Then
   array = New VB6Array(Of T)(bounds)
  Else
   ' A dimension other than the last must keep its size. This check runs before ReDimPreserve
   ' touches the array.
   If (array.Rank >= 2 AndAlso array.UBound(1) <> bounds(1)) OrElse _
      (array.Rank >= 3 AndAlso array.UBound(2) <> bounds(3)) Then
    VB6Errors.SubscriptOutOfRange(Nothing)
   End If
   array.ReDimPreserve(bounds)
  End If
 End Sub

 ''' <summary>
  ''' RedimPreserve wrapper 
  ''' </summary>
  ''' <typeparam name="T">Type of array to be emulated array</typeparam>
  ''' <param name="array">Array to be redimmed</param>
  ''' <param name="bounds">New array bounds</param>
 Public Sub RedimPreserve6(Of T As New)(ByRef array As VB6ArrayNew(Of T), ByVal ParamArray bounds() As Integer)
  ' An unallocated array is created from the bounds, the same as Redim6.
  If array Is Nothing Then
   array = New VB6ArrayNew(Of T)(bounds)
  Else
   If (array.Rank >= 2 AndAlso array.UBound(1) <> bounds(1)) OrElse _
      (array.Rank >= 3 AndAlso array.UBound(2) <> bounds(3)) Then
    VB6Errors.SubscriptOutOfRange(Nothing)
   End If
   array.ReDimPreserve(bounds)
  End If
 End Sub

 ''' <summary>
  ''' RedimPreserve wrapper 
  ''' </summary>
  ''' <param name="obj">Array to be redimmed</param>
  ''' <param name="bounds">New array bounds</param>
  ''' <remarks>
  ''' This method should only be used when the array variable type is not known at compile time,
  ''' i.e. the variable is declared As Variant.
  ''' </remarks>
 Public Sub RedimPreserve6(ByRef obj As Object, ByVal ParamArray bounds() As Integer)
  ' Unlike the typed overloads, Nothing is rejected here. The element type to keep can only come
  ' from an existing array.
  If obj Is Nothing OrElse Not obj.GetType().IsArray Then VB6Errors.TypeMismatch(Nothing)
  ' The new array takes its element type from the old one. obj is reassigned only at the end, so
  ' any error below leaves the caller's variable unchanged.
  Dim curArray As Array = CreateArray(obj, bounds)
  Dim oldArray As Array = TryCast(obj, Array)
  ' The number of bound pairs sets the new rank, so passing a different number of pairs than the
  ' old rank ends here.
  If oldArray.Rank <> curArray.Rank Then Throw New ArgumentException("Redim Preserve can't change the rank of an array")

  If oldArray.Rank = 1 Then
   ' The overlap is copied. Example: old length 10 and new length 5 copy 5 elements; the reverse
   ' copies 10 and leaves the rest at their defaults.
   Array.Copy(oldArray, curArray, Math.Min(oldArray.Length, curArray.Length))

  ElseIf oldArray.Rank = 2 Then
   If oldArray IsNot Nothing AndAlso oldArray.GetUpperBound(0) <> curArray.GetUpperBound(0) Then VB6Errors.SubscriptOutOfRange(Nothing)
   'only the last dimension may change
   For i As Integer = 0 To Math.Min(oldArray.GetUpperBound(0), curArray.GetUpperBound(0))
    ' Only the overlapping columns are copied, which handles the last dimension both growing and
    ' shrinking.
    For j As Integer = 0 To Math.Min(oldArray.GetUpperBound(1), curArray.GetUpperBound(1))
     curArray.SetValue(oldArray.GetValue(i, j), i, j)
    Next j
   Next i

  ElseIf oldArray.Rank = 3 Then
   If oldArray IsNot Nothing Then
    If oldArray.GetUpperBound(0) <> curArray.GetUpperBound(0) OrElse oldArray.GetUpperBound(1) <> curArray.GetUpperBound(1) Then VB6Errors.SubscriptOutOfRange(Nothing)
   End If
   'only the last dimension may change
   For i As Integer = 0 To oldArray.GetUpperBound(0)
    For j As Integer = 0 To oldArray.GetUpperBound(1)
     ' The first two dimensions are equal by now, so only the last one needs the Min.
     For k As Integer = 0 To Math.Min(oldArray.GetUpperBound(2), curArray.GetUpperBound(2))
      curArray.SetValue(oldArray.GetValue(i, j, k), i, j, k)
     Next k
    Next j
   Next i

  ElseIf oldArray.Rank = 4 Then
   If oldArray IsNot Nothing Then
    If oldArray.GetUpperBound(0) <> curArray.GetUpperBound(0) OrElse _
            oldArray.GetUpperBound(1) <> curArray.GetUpperBound(1) OrElse _
            oldArray.GetUpperBound(2) <> curArray.GetUpperBound(2) Then VB6Errors.SubscriptOutOfRange(Nothing)
   End If
   'only the last dimension may change
   For i As Integer = 0 To oldArray.GetUpperBound(0)
    For j As Integer = 0 To oldArray.GetUpperBound(1)
     ' The first three dimensions are equal by now, so only the fourth can differ between the old
     ' and new array.
     For k As Integer = 0 To Math.Min(oldArray.GetUpperBound(2), curArray.GetUpperBound(2))
      For l As Integer = 0 To Math.Min(oldArray.GetUpperBound(3), curArray.GetUpperBound(3))
       curArray.SetValue(oldArray.GetValue(i, j, k, l), i, j, k, l)
      Next l
     Next k
    Next j
   Next i

  Else
   Throw New ArgumentException("RedimPreserve6 isn't defined for arrays with this number of dimensions")
  End If
  obj = curArray
 End Sub

 ''' <summary>
  ''' Creates a regular array and initializes its elements
  ''' </summary>
  ''' <typeparam name="T">Array base type</typeparam>
  ''' <param name="lbound">Array lower bound</param>
  ''' <param name="ubound">Array upper bound</param>
  ''' <returns>Array</returns>
 Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer) As T()
  CheckArrayBounds(lbound, ubound)
  CreateArray6 = New T(ubound) {}
  InitializeSubArray(CreateArray6, lbound, ubound)
 End Function

 ''' <summary>
  ''' Creates a regular array and initializes its elements
  ''' </summary>
  ''' <typeparam name="T">Array base type</typeparam>
  ''' <param name="lbound">Array lower bound</param>
  ''' <param name="ubound">Array upper bound</param>
  ''' <returns>Array</returns>
 Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer, _
                                    ByVal lbound2 As Integer, ByVal ubound2 As Integer) As T(,)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2)
  CreateArray6 = New T(ubound, ubound2) {}
  InitializeSubArray(CreateArray6, lbound, ubound, lbound2, ubound2)
 End Function

 ''' <summary>
  ''' Creates a regular array and initializes its elements
  ''' </summary>
  ''' <typeparam name="T">Array base type</typeparam>
  ''' <param name="lbound">Array lower bound</param>
  ''' <param name="ubound">Array upper bound</param>
  ''' <returns>Array</returns>
 Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer, _
                                    ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                    ByVal lbound3 As Integer, ByVal ubound3 As Integer) As T(,,)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
  CreateArray6 = New T(ubound, ubound2, ubound3) {}
  InitializeSubArray(CreateArray6, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
 End Function

 ''' <summary>
  ''' Creates a regular array and initializes its elements
  ''' </summary>
  ''' <typeparam name="T">Array base type</typeparam>
  ''' <param name="lbound">Array lower bound</param>
  ''' <param name="ubound">Array upper bound</param>
  ''' <returns>Array</returns>
 Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer, _
                                    ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                    ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                                    ByVal lbound4 As Integer, ByVal ubound4 As Integer) As T(,,,)
  CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
  CreateArray6 = New T(ubound, ubound2, ubound3, ubound4) {}
  InitializeSubArray(CreateArray6, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
 End Function

 ''' <summary>
  ''' Clears values of a 1-dimensional array to zero or nothing, according to its base type.
  ''' </summary>
  ''' <typeparam name="T">Array type</typeparam>
  ''' <param name="array">Regular array</param>
 Public Sub ClearArray6(Of T As New)(ByRef array() As T)
  ' These element types need each element set up, so the array is rebuilt through CreateArray6.
  ' Other types just get a fresh array whose elements have their default values.
  If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
   ' The lower bound is taken as 0, and the upper bound of the old array is kept. A Nothing array
   ' fails at GetUpperBound with a NullReferenceException.
   array = CreateArray6(Of T)(0, array.GetUpperBound(0))
  Else
   ' A new array replaces the old one, so other references to it keep the old values.
   array = New T(array.GetUpperBound(0)) {}
  End If
 End Sub

 ''' <summary>
  ''' Clears values of a 2-dimensional array to zero or nothing, according to its base type.
  ''' </summary>
  ''' <typeparam name="T">Array type</typeparam>
  ''' <param name="array">Regular array</param>
  Public Sub ClearArray6(Of T As New)(ByRef array(,) As T)
   If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
    array = CreateArray6(Of T)(0, array.GetUpperBound(0), 0, array.GetUpperBound(1))
   Else
    array = New T(array.GetUpperBound(0), array.GetUpperBound(1)) {}
   End If
  End Sub

  ''' <summary>
  ''' Clears values of a 3-dimensional array to zero or nothing, according to its base type.
  ''' </summary>
  ''' <typeparam name="T">Array type</typeparam>
  ''' <param name="array">Regular array</param>
  Public Sub ClearArray6(Of T As New)(ByRef array(,,) As T)
   If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
    array = CreateArray6(Of T)(0, array.GetUpperBound(0), 0, array.GetUpperBound(1), 0, array.GetUpperBound(2))
   Else
    array = New T(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2)) {}
   End If
  End Sub

  ''' <summary>
  ''' Clears values of a 4-dimensional array to zero or nothing, according to its base type.
  ''' </summary>
  ''' <typeparam name="T">Array type</typeparam>
  ''' <param name="array">Regular array</param>
  Public Sub ClearArray6(Of T As New)(ByRef array(,,,) As T)
   If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
    array = CreateArray6(Of T)(0, array.GetUpperBound(0), 0, array.GetUpperBound(1), 0, array.GetUpperBound(2), 0, array.GetUpperBound(3))
   Else
    array = New T(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2), array.GetUpperBound(3)) {}
   End If
  End Sub

  ''' <summary>
  ''' Clears values of a 1-dimensional string array
  ''' </summary>
  ''' <param name="array">Regular array</param>
  Public Sub ClearArray6(ByRef array() As String)
   ' Elements become Nothing, and the size is kept.
   array = New String(array.GetUpperBound(0)) {}
  End Sub

  ''' <summary>
  ''' Clears values of a 2-dimensional string array
  ''' </summary>
  ''' <param name="array">Regular array</param>
  Public Sub ClearArray6(ByRef array(,) As String)
   array = New String(array.GetUpperBound(0), array.GetUpperBound(1)) {}
  End Sub

  ''' <summary>
  ''' Clears values of a 3-dimensional string array
  ''' </summary>
  ''' <param name="array">Regular array</param>
  Public Sub ClearArray6(ByRef array(,,) As String)
   array = New String(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2)) {}
  End Sub

  ''' <summary>
  ''' Clears values of a 4-dimensional string array
  ''' </summary>
  ''' <param name="array">Regular array</param>
  Public Sub ClearArray6(ByRef array(,,,) As String)
   array = New String(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2), array.GetUpperBound(3)) {}
  End Sub

  ''' <summary>
  ''' Clears values of a System.Array to zero or nothing, according to its base type.
  ''' </summary>
  ''' <param name="obj">Regular array</param>
  ''' <remarks>
  ''' This method won't destroy the array, but only has an LSET-like semantic.
  ''' </remarks>
 Public Sub ClearArray6(ByRef obj As Object)
  Dim objArray As Array = TryCast(obj, Array)
  If objArray IsNot Nothing Then
   ' The array is cleared in place, so every reference to it sees the reset values. Elements
   ' become zero or Nothing according to their type.
   Array.Clear(objArray, 0, objArray.Length)
  ElseIf TypeOf obj Is IVB6Array Then
   ' Emulated arrays do their own clearing.
   DirectCast(obj, IVB6Array).Clear()
  ElseIf TypeOf obj Is VB6Variant Then
   Dim vVar As VB6Variant = DirectCast(obj, VB6Variant)
   ClearArray6(vVar)
   ' The variant is stored back into the caller's variable after clearing.
   obj = vVar
  Else
   VB6Errors.TypeMismatch(Nothing)
  End If
 End Sub

 '-----------------------------------------------------
 ' VB function wrappers and other public array utilities
 '-----------------------------------------------------

 ''' <summary>
 ''' VB6 LBound function wrapper, for arrays and IVB6Arrays
 ''' </summary>
 ''' <param name="arr">An array, or IVB6Array, or a VB6Variant</param>
 ''' <param name="rank">Rank (defaults to first dimension)</param>
 ''' <returns>The array LBound</returns>
 Public Function LBound6(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer
  If arr Is Nothing Then
   ' As in VB6, asking for the bounds of an unallocated array is a subscript error, not a type
   ' mismatch.
   VB6Errors.SubscriptOutOfRange(Nothing)
  ElseIf TypeOf arr Is Array Then
   ' VB6 ranks start at 1, while GetLowerBound counts dimensions from 0.
   Return DirectCast(arr, Array).GetLowerBound(rank - 1)
  ElseIf TypeOf arr Is IVB6Array Then
   Return DirectCast(arr, IVB6Array).LBound(rank)
  ElseIf TypeOf arr Is VB6Variant Then
   Return DirectCast(arr, VB6Variant).LBound(rank)
  Else
   VB6Errors.TypeMismatch(Nothing)
  End If
 End Function

 ''' <summary>
  ''' VB6 UBound function wrapper, for arrays and IVB6Arrays
  ''' </summary>
  ''' <param name="arr">An array, or IVB6Array, or a VB6Variant</param>
  ''' <param name="rank">Rank (defaults to first dimension)</param>
  ''' <returns>The array UBound</returns>
 Public Function UBound6(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer
  If arr Is Nothing Then
   ' As in VB6, asking for the bounds of an unallocated array is a subscript error.
   VB6Errors.SubscriptOutOfRange(Nothing)
  ElseIf TypeOf arr Is Array Then
   ' VB6 ranks start at 1, while GetUpperBound counts dimensions from 0.
   Return DirectCast(arr, Array).GetUpperBound(rank - 1)
  ElseIf TypeOf arr Is IVB6Array Then
   Return DirectCast(arr, IVB6Array).UBound(rank)
  ElseIf TypeOf arr Is VB6Variant Then
   Return DirectCast(arr, VB6Variant).UBound(rank)
  Else
   VB6Errors.TypeMismatch(Nothing)
  End If
 End Function


 ''' <summary>
  ''' Transposes an array
  ''' </summary>
  ''' <param name="arr">Two-dimensional array</param>
  ''' <typeparam name="T">Array type</typeparam>
  ''' <returns>Transposed array</returns>
  ''' <remarks>This method implies performing a foreach on a multidimensional array</remarks>
  <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
 Public Function TransposeArray6(Of T)(ByVal arr As T(,)) As T(,)
  Dim maxX As Integer = arr.GetUpperBound(0)
  Dim maxY As Integer = arr.GetUpperBound(1)
  ' The dimension order is reversed. Example: a (0..1, 0..2) source gives a (0..2, 0..1) result.
  ' Lower bounds are taken as 0.
  Dim result = New T(maxY, maxX) {}
  For i As Integer = 0 To maxX
   For j As Integer = 0 To maxY
    result(j, i) = arr(i, j)
   Next j
  Next i
  Return result
 End Function

 ''' <summary>
 ''' Transposes an array
 ''' </summary>
 ''' <param name="arr">Three-dimensional array</param>
 ''' <typeparam name="T">Array type</typeparam>
 ''' <returns>Transposed array</returns>
 ''' <remarks>This method implies performing a foreach on a multidimensional array</remarks>
 <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
 Public Function TransposeArray6(Of T)(ByVal arr As T(,,)) As T(,,)
  Dim maxX As Integer = arr.GetUpperBound(0)
  Dim maxY As Integer = arr.GetUpperBound(1)
  Dim maxZ As Integer = arr.GetUpperBound(2)
  ' Element (i, j, k) moves to (k, j, i). The middle dimension keeps its position.
  Dim result = New T(maxZ, maxY, maxX) {}
  For i As Integer = 0 To maxX
   For j As Integer = 0 To maxY
    For k As Integer = 0 To maxZ
     result(k, j, i) = arr(i, j, k)
    Next k
   Next j
  Next i
  Return result
 End Function

 ''' <summary>
 ''' Transposes an array
 ''' </summary>
 ''' <param name="arr">Four-dimensional array</param>
 ''' <typeparam name="T">Array type</typeparam>
 ''' <returns>Transposed array</returns>
 ''' <remarks>This method implies performing a foreach on a multidimensional array</remarks>
 <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
 Public Function TransposeArray6(Of T)(ByVal arr As T(,,,)) As T(,,,)
  Dim maxX As Integer = arr.GetUpperBound(0)
  Dim maxY As Integer = arr.GetUpperBound(1)
  Dim maxZ As Integer = arr.GetUpperBound(2)
  Dim maxW As Integer = arr.GetUpperBound(3)
  ' Element (i, j, k, l) moves to (l, k, j, i), so all four dimensions are reversed.
  Dim result = New T(maxW, maxZ, maxY, maxX) {}
  For i As Integer = 0 To maxX
   For j As Integer = 0 To maxY
    For k As Integer = 0 To maxZ
     For l As Integer = 0 To maxW
      result(l, k, j, i) = arr(i, j, k, l)
     Next l
    Next k
   Next j
  Next i
  Return result
 End Function

 ''' <summary>
 ''' Transposes an array
 ''' </summary>
  ''' <param name="arr">VB6Array(of T)</param>
  ''' <typeparam name="T">Array type</typeparam>
  ''' <returns>Transposed array</returns>
  ''' <remarks>This method implies performing a foreach on a multidimensional array</remarks>
  <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
  Public Function TransposeArray6(Of T)(ByVal arr As VB6Array(Of T)) As IEnumerable
   Return TransposeArrayCore(arr)
  End Function

 ''' <summary>
 ''' Transposes an emulated array into a regular array
 ''' </summary>
 ''' <param name="arr">VB6Array(of T)</param>
 ''' <typeparam name="T">Array type</typeparam>
 ''' <returns>The same array if it has one dimension, otherwise a transposed regular array</returns>
 Friend Function TransposeArrayCore(Of T)(ByVal arr As VB6Array(Of T)) As IEnumerable
  ' A one-dimensional array has nothing to transpose, so the same instance is returned and no copy
  ' is made.
  If arr.Rank = 1 Then Return arr

  If arr.Rank = 2 Then
   ' UBound6 ranks start at 1. The result's first dimension is the source's last one.
   Dim result2 As T(,) = New T(UBound6(arr, 2), UBound6(arr, 1)) {}
   For i As Integer = 0 To UBound6(arr, 1)
    For j As Integer = 0 To UBound6(arr, 2)
     result2(j, i) = arr(i, j)
    Next j
   Next i
   Return result2
  End If

  ' This path builds a three-dimensional result with all three dimensions in reverse order.
  Dim result3 As T(,,) = New T(UBound6(arr, 3), UBound6(arr, 2), UBound6(arr, 1)) {}
  For i As Integer = 0 To UBound6(arr, 1)
   For j As Integer = 0 To UBound6(arr, 2)
    For k As Integer = 0 To UBound6(arr, 3)
     result3(k, j, i) = arr(i, j, k)
    Next k
   Next j
  Next i
  Return result3
 End Function

 '------------------------------------------------------------------------------------
 ' Internal helpers
 '------------------------------------------------------------------------------------

 Friend Sub CheckArrayBounds(ParamArray bounds() As Integer)
  ' Bounds come in (lower, upper) pairs, one pair per dimension.
  If bounds.Length Mod 2 <> 0 Then Throw New ArgumentException("Even number of array bounds is required")
  For i As Integer = 0 To bounds.Length - 1 Step 2
   ' Zero lower bounds are required because arrays are created as New T(ubound) {}, which always
   ' starts at 0. Example: bounds (0, 9) give 10 elements.
   If bounds(i) <> 0 Then Throw New ArgumentException("Lower array bounds can only be zero")
  Next i
 End Sub

 Private Function CreateArray(ByVal oldArr As Object, ByVal bounds() As Integer) As Array
  CheckArrayBounds(bounds)

  'create bounds array
  Dim realBounds(bounds.Length \ 2 - 1) As Integer
  For i As Integer = 1 To bounds.Length - 1 Step 2
   ' A .NET length is the upper bound plus one. Example: bounds (0, 3, 0, 5) give lengths {4, 6}.
   realBounds(i \ 2) = bounds(i) + 1
  Next i

  'get element type, and create new array
  Dim elemType As Type = GetType(Object)
  If oldArr IsNot Nothing AndAlso oldArr.GetType().IsArray Then
   elemType = oldArr.GetType().GetElementType()
  End If
  Return Array.CreateInstance(elemType, realBounds)
 End Function

  ''' <summary>
 ''' Sub-initialize an UDT array taking care of embedded fixed-string including UDTs
 ''' </summary>
 ''' <typeparam name="T">Array of UDTs</typeparam>
 ''' <param name="array">Array of UDTs</param>
 Friend Sub InitializeSubArray(Of T)(ByRef array() As T, ByVal lbound As Integer, ByVal ubound As Integer)
  Dim elemType As Type = GetType(T)
  ' This is evaluated once per element type rather than once per element. It applies to every
  ' element in the range.
  Dim needInit As Boolean = Functions.IsUdtTypeRequiringInitialization(elemType)
  For i As Integer = lbound To ubound
   ' The array is passed ByRef so an element can be replaced as well as changed.
   Functions.CreateInitializeUDT(array(i), needInit)
  Next i
 End Sub

 ''' <summary>
 ''' Sub-initialize an UDT array taking care of embedded fixed-string including UDTs
 ''' </summary>
 ''' <typeparam name="T">Array of UDTs</typeparam>
 ''' <param name="array">Array of UDTs</param>
 Friend Sub InitializeSubArray(Of T)(ByRef array(,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                                     ByVal lbound2 As Integer, ByVal ubound2 As Integer)
  Dim elemType As Type = GetType(T)
  Dim needInit As Boolean = Functions.IsUdtTypeRequiringInitialization(elemType)
  For i As Integer = lbound To ubound
   For j As Integer = lbound2 To ubound2
    Functions.CreateInitializeUDT(array(i, j), needInit)
   Next j
  Next i
 End Sub

 ''' <summary>
 ''' Sub-initialize an UDT array taking care of embedded fixed-string including UDTs
 ''' </summary>
 ''' <typeparam name="T">Array of UDTs</typeparam>
 ''' <param name="array">Array of UDTs</param>
 Friend Sub InitializeSubArray(Of T)(ByRef array(,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                                     ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                     ByVal lbound3 As Integer, ByVal ubound3 As Integer)
  Dim elemType As Type = GetType(T)
  Dim needInit As Boolean = Functions.IsUdtTypeRequiringInitialization(elemType)
  For i As Integer = lbound To ubound
   For j As Integer = lbound2 To ubound2
    For k As Integer = lbound3 To ubound3
     Functions.CreateInitializeUDT(array(i, j, k), needInit)
    Next k
   Next j
  Next i
 End Sub

 ''' <summary>
 ''' Sub-initialize an UDT array taking care of embedded fixed-string including UDTs
 ''' </summary>
 ''' <typeparam name="T">Array of UDTs</typeparam>
 ''' <param name="array">Array of UDTs</param>
 Friend Sub InitializeSubArray(Of T)(ByRef array(,,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                                     ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                                     ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                                     ByVal lbound4 As Integer, ByVal ubound4 As Integer)
  Dim elemType As Type = GetType(T)
  Dim needInit As Boolean = Functions.IsUdtTypeRequiringInitialization(elemType)
  For i As Integer = lbound To ubound
   For j As Integer = lbound2 To ubound2
    For k As Integer = lbound3 To ubound3
     For l As Integer = lbound4 To ubound4
      Functions.CreateInitializeUDT(array(i, j, k, l), needInit)
     Next l
    Next k
   Next j
  Next i
 End Sub

 End Module
