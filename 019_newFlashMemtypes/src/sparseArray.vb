Imports System.Collections.Generic

''' <summary>
''' a simple, inneficient, but easy to write hash list.
''' </summary>
''' <remarks></remarks>
Friend Class sparseArray(Of T As Class) : Implements System.Collections.Generic.IEnumerable(Of KeyValuePair(Of Integer, T))

    ''' <summary>
    ''' There are four levels, one per byte of the key, high byte first, e.g. key &amp;H01020304
    ''' lives at theArray(1)(2)(3)(4). Empty slots are Nothing, which is why T must be a class.
    ''' </summary>
    Private theArray(0 To 15)()()() As T

#Region "private preformance enhancers"
    ''' <summary>
    ''' A missing branch or an index past the end reads as Nothing, so a get never allocates or
    ''' throws. Callers only pass indexes 0 to 255.
    ''' </summary>
    Private Shared Function GAI(Of TT)(ByVal theArray() As TT, ByVal index As Integer) As TT
        If theArray Is Nothing OrElse index >= theArray.Length Then Return Nothing Else Return theArray(index)
    End Function

    ''' <summary>
    ''' Grows to the largest of 16, index + 1 and double the current length. For example, length 16
    ''' with index 20 gives 32, and with index 40 gives 41. A Nothing array gets a new one, and one
    ''' that is long enough is left as it is.
    ''' </summary>
    Private Shared Sub MkArr(Of TT)(ByRef theArray() As TT, ByVal index As Integer)
        Dim newSize As Integer = 16
        If index >= newSize Then newSize = index + 1
        If theArray Is Nothing Then
            ReDim Preserve theArray(0 To newSize - 1)
        ElseIf index >= theArray.Length Then
            If (theArray.Length * 2) > newSize Then newSize = theArray.Length * 2
            ReDim Preserve theArray(0 To newSize - 1)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' empty sparse arrays of Ts indexed by Integer
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub New()
        MyBase.New()
        ' The path for key 0 is created up front, because the enumerator's first MoveNext reads
        ' theArray(0) without a Nothing check.
        theArray(0) = New T(0 To 15)()() {}
        theArray(0)(0) = New T(0 To 15)() {}
        theArray(0)(0)(0) = New T(0 To 15) {}
    End Sub

    ''' <summary>
    ''' returns true if key is has a non null value
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function containsKey(ByVal key As Integer) As Boolean
        ' A key that was set to Nothing counts as absent.
        Return Me(key) IsNot Nothing
    End Function

    ''' <summary>
    ''' inserts a mapping from key to value
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="value"></param>
    ''' <remarks>
    ''' will overwrite the old value for key
    ''' any value can be inserted, even if it is Nothing, 
    ''' that will make that key test false for containsKey
    ''' However for GetEnumrator only non-nothing values will be returned
    ''' </remarks>
    Public Sub Add(ByVal key As Integer, ByVal value As T)
        Me(key) = value
    End Sub

    ''' <summary>
    ''' array access to elements, unused get's return Nothing
    ''' </summary>
    ''' <param name="index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Property item(ByVal index As Integer) As T
        Get
            ' The shift is arithmetic, but And 255 keeps each byte in 0 to 255. A negative key
            ' therefore lands at index0 128 to 255 and enumerates after all non-negative keys.
            Dim index0 As Integer = (index >> 24) And 255
            Dim index1 As Integer = (index >> 16) And 255
            Dim index2 As Integer = (index >> 8) And 255
            Dim index3 As Integer = index And 255

            Return GAI(GAI(GAI(GAI(theArray, index0), index1), index2), index3)
        End Get
        Set(ByVal value As T)
            Dim index0 As Integer = (index >> 24) And 255
            Dim index1 As Integer = (index >> 16) And 255
            Dim index2 As Integer = (index >> 8) And 255
            Dim index3 As Integer = index And 255

            ' Top-down order is required: each call passes, ByRef, the slot that the call before
            ' it may have just created. Setting Nothing still allocates the whole path.
            MkArr(theArray, index0)
            MkArr(theArray(index0), index1)
            MkArr(theArray(index0)(index1), index2)
            MkArr(theArray(index0)(index1)(index2), index3)

            theArray(index0)(index1)(index2)(index3) = value
        End Set
    End Property

    ''' <summary>
    ''' tries to get an element, return true if element is present
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function tryGetValue(ByVal key As Integer, ByRef value As T) As Boolean
        ' On a miss, value keeps whatever the caller passed in.
        Dim result As T = Me(key)
        If result IsNot Nothing Then
            value = result
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' an enumerator for spare arrays
    ''' </summary>
    ''' <remarks></remarks>
    Private Class thingEnumerator : Implements IEnumerator(Of KeyValuePair(Of Integer, T))

        Private theArray As T()()()() 'the parent list
        Private index0 As Integer
        Private index1 As Integer
        Private index2 As Integer
        Private index3 As Integer

        ''' <summary>
        ''' creates a sparse array enumerator from a sparse array
        ''' </summary>
        ''' <param name="parent"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal parent As sparseArray(Of T))
            ' Only the top-level array is captured. If a later Set regrows it, this enumerator
            ' keeps walking the old one.
            theArray = parent.theArray
            Reset()
        End Sub

        ''' <summary>
        ''' return an element from the list
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' returns a Key Value pair of index and value. No references to the list are cached so the 
        ''' actual value returned is read from the list directly at time of ussage.
        ''' </remarks>
        Public ReadOnly Property Current() As KeyValuePair(Of Integer, T) Implements System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of Integer, T)).Current
            Get
                ' Shifting discards high bits, so the byte indexes rebuild negative keys too. For
                ' example, 255,255,255,255 gives -16777216 + 16711680 + 65280 + 255 = -1.
                Return New KeyValuePair(Of Integer, T)((index0 << 24) + (index1 << 16) + (index2 << 8) + index3, theArray(index0)(index1)(index2)(index3))
            End Get
        End Property

        ''' <summary>
        ''' return an element from the list
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' returns a Key Value pair of index and value. No references to the list are cached so the 
        ''' actual value returned is read from the list directly at time of ussage.
        ''' </remarks>
        Private ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return New KeyValuePair(Of Integer, T)((index0 << 24) + (index1 << 16) + (index2 << 8) + index3, theArray(index0)(index1)(index2)(index3))
            End Get
        End Property

        ''' <summary>
        ''' increments an index perameter if it is not already at the end of the list
        ''' </summary>
        ''' <typeparam name="TT"></typeparam>
        ''' <param name="theArray"></param>
        ''' <param name="index"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' will find a non-Nothing value if it exists in the list from the current index
        ''' will return False with index set to 0 if there is no occurance of a non-nothing value
        ''' in the list from index to the end.
        ''' </remarks>
        Private Shared Function searchNext(Of TT)(ByVal theArray() As TT, ByRef index As Integer) As Boolean
            ' Starts at index + 1, so an index of -1 searches from slot 0. Slots holding Nothing
            ' are skipped.
            Do
                index += 1
                If theArray Is Nothing OrElse index >= theArray.Length Then
                    index = 0
                    Return False
                ElseIf theArray(index) IsNot Nothing Then
                    Return True
                End If
            Loop
        End Function

        ''' <summary>
        ''' moves the enumerator to the next element in the enumeration
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            Do
                If searchNext(GAI(theArray(index0)(index1), index2), index3) Then 'try the probable branch first
                    Return True
                End If
                ' The leaf is exhausted, so the next leaf is searched from slot 0. Each failed
                ' level resets its own index to 0 before the next level up is tried.
                index3 = -1
            Loop While searchNext(theArray(index0)(index1), index2) = True _
            OrElse searchNext(theArray(index0), index1) = True _
            OrElse searchNext(theArray, index0) = True

            ' All indexes are back at their Reset values here, so another call starts the
            ' enumeration over.
            Return False
        End Function

        ''' <summary>
        ''' resets the enumerator to the begining of the enumeration
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            index0 = 0
            index1 = 0
            index2 = 0
            ' Set to -1 so the first MoveNext includes slot 0.
            index3 = -1
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put other cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' returns a sparse array enumerator for this spares array
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of Integer, T)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of Integer, T)).GetEnumerator
        Return New thingEnumerator(Me)
    End Function

    ''' <summary>
    ''' returns a sparse array enumerator for this spares array
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.GetEnumerator()
    End Function

End Class
