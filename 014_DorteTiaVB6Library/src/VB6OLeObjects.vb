' Collection of OLE objects:
<VB6Object("RichTextLib.OLEObjects", DefaultMember:="Item")> _
Public Class VB6OLEObjects
  Inherits List(Of VB6OLEObject)

  ''' <summary>
  ''' Every argument is ignored and Nothing is returned, so calling Add never grows the inherited
  ''' List(Of VB6OLEObject).
  ''' </summary>
  Public Function Add(Optional ByVal Index As Integer = -1, Optional ByVal Key As String = "", Optional ByVal source As Object = Nothing, Optional ByVal objclass As String = "") As VB6OLEObject
    Return Nothing
  End Function    

  ''' <summary>
  ''' Overloads keeps the inherited integer indexer usable beside this string-keyed one, which
  ''' always returns Nothing.
  ''' </summary>
  Default Public Overloads ReadOnly Property Item(ByVal key As String) As VB6OLEObject
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Accepts a key string but removes nothing from the list.
  ''' </summary>
  Public Sub Remove(ByVal item As String)
  End Sub

  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6OLEObjects
    Return VB6Variant.ConvertToType(Of VB6OLEObjects)(var)
  End Operator

  Public Shared Widening Operator CType(ByVal obj As VB6OLEObjects) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6OLEObjects)(obj)
  End Operator

End Class
