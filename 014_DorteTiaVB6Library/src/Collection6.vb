' This class emulates a plain Microosoft.VisualBasic.Collection object that holds variants.
' All numeric and string variables are cloned before being added as an item to the collection.
Public Class Collection6
    Implements IEnumerable

    ' the internal collection object
    Private col As Collection

    ' Instantiate the class either with a brand new Collection object
    ' or with an existing one 
    ' Public callers always create a brand-new Collection6 object
    Public Sub New()
        col = New Collection
    End Sub

    ''' <summary>
    ''' Wraps the given Collection without copying, so changes through either object are visible
    ''' in both. The CType from Collection relies on this.
    ''' </summary>
    Friend Sub New(col As Collection)
        Me.col = col
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return col.Count
        End Get
    End Property

    ''' <summary>
    ''' VB6Variant values are wrapped in a new VB6Variant. Arrays are cloned shallowly, so later
    ''' changes to the caller's array are not seen, though reference elements are shared. Other
    ''' values pass through GetVB6VariantValue.
    ''' </summary>
    Public Sub Add(value As Object, Optional Key As String = Nothing, Optional Before As Object = Nothing, Optional After As Object = Nothing)
        ' variants are encapsulated inside a brand-new VB6Variant object
        If TypeOf value Is VB6Variant Then
            value = New VB6Variant(value)
            ' .NET arrays are cloned
        ElseIf TypeOf value Is System.Array Then
            value = DirectCast(value, ICloneable).Clone()
        Else
            value = GetVB6VariantValue(value)
        End If
        ' default members of Before and After are resolved here
        Before = GetDefaultMember6(Before)
        After = GetDefaultMember6(After)
        col.Add(value, Key, Before, After)
    End Sub

    Default Public ReadOnly Property Item(index As Object) As Object
        Get
            ' A String index is a key; anything else goes through CInt as a one-based
            ' position, so 2.5 rounds to 2 under banker's rounding.
            index = GetDefaultMember6(index)
            If TypeOf index Is String Then
                Return col(FixNullString(index))
            Else
                Return col(CInt(index))
            End If
        End Get
    End Property

    Public Sub Remove(index As Object)
        index = GetDefaultMember6(index)
        If TypeOf index Is String Then
            col.Remove(FixNullString(index))
        Else
            col.Remove(CInt(index))
        End If
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return col.GetEnumerator()
    End Function

    ' conversion from Variant
    Public Shared Widening Operator CType(var As VB6Variant) As Collection6
        Return VB6Variant.ConvertToType(Of Collection6)(var)
    End Operator

    ' conversion to Variant
    Public Shared Widening Operator CType(obj As Collection6) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ' conversion from Collection
    Public Shared Widening Operator CType(var As Collection) As Collection6
        Return New Collection6(var)
    End Operator

    ' conversion to Collection
    Public Shared Widening Operator CType(obj As Collection6) As Collection
        ' Returns the wrapped Collection itself, not a copy.
        Return obj.col
    End Operator

End Class
