''' <summary>
''' Exposes the members of the RichTextLib OLEObject type as a plain class that keeps no state:
''' every getter returns a fixed empty or zero value, and setters and DoVerb discard their input.
''' The two CType operators let an instance pass to and from a VB6Variant through its generic
''' ConvertToType and ConvertFromType helpers.
''' </summary>
<VB6Object("RichTextLib.OLEObject")> _
Public Class VB6OLEObject

  ' Individual OLE object properties and methods:

  Public Sub DoVerb(Optional ByVal verb As Object = "")
  End Sub
                                      
  Public Function FetchVerbs() As Integer
    Return 0
  End Function

  Public ReadOnly Property [Class]() As String
    Get
      Return ""
    End Get
  End Property

  Public Property DisplayType() As RichTextLib.DisplayTypeConstants
    Get                  
      ' Returning Nothing from an enum-typed getter yields the enum's zero value, not a null
      ' reference.
      Return Nothing
    End Get
    Set(ByVal value As RichTextLib.DisplayTypeConstants)
      
    End Set
  End Property

  Public ReadOnly Property Index() As Integer
    Get
      ' Nothing converted to Integer is 0, so Index always reads 0.
      Return Nothing
    End Get
  End Property

  Public Property Key() As String
    Get
      Return ""
    End Get
    Set(ByVal value As String)
      
    End Set
  End Property

  Public ReadOnly Property ObjectVerbFlags() As Object
    Get
      Return New Object() {}
    End Get
  End Property

  Public ReadOnly Property ObjectVerbs() As Object
    Get
      Return New String() {}
    End Get
  End Property

  Public ReadOnly Property ObjectVerbsCount() As Integer
    Get
      Return Nothing
    End Get
  End Property

  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6OLEObject
    Return VB6Variant.ConvertToType(Of VB6OLEObject)(var)
  End Operator

  Public Shared Widening Operator CType(ByVal obj As VB6OLEObject) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6OLEObject)(obj)
  End Operator

End Class
