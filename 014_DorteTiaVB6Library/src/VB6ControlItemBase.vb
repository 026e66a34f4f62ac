''' <summary>
''' Pairs a .NET object with the collection that owns it. Both are stored untyped in the base class,
''' and the generic subclass exposes them through typed read-only properties, casting with
''' DirectCast on each read. Derived items supply Key and Index.
''' </summary>
Public MustInherit Class VB6ControlItemBase
  Friend [Object] As Object
  Friend Collection As Object
  Public MustOverride Property Key As String
  Public MustOverride ReadOnly Property Index As Short
End Class

Public MustInherit Class VB6ControlItemBase(Of VB6Collection, NETObject)
  Inherits VB6ControlItemBase

  Protected Sub New(netObjectValue As NETObject, collectionObject As VB6Collection)
    MyBase.Object = netObjectValue
    MyBase.Collection = collectionObject
  End Sub

  Public Shadows ReadOnly Property [Object] As NETObject
    Get
      Return DirectCast(MyBase.Object, NETObject)
    End Get
  End Property

  Public Shadows ReadOnly Property Collection As VB6Collection
    Get
      Return DirectCast(MyBase.Collection, VB6Collection)
    End Get
  End Property
End Class
