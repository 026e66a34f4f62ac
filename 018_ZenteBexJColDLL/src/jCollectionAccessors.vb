''' <summary>
''' get_qi is the name the converted callers give the qi getter; Visual Basic can't call a
''' property's accessor by that name, so it is joined here to qi.
''' </summary>
Public Module jCollectionAccessors
    <System.Runtime.CompilerServices.Extension>
    Public Function get_qi(ByVal col As jCollection, ByVal str As String) As jCollection
        Return col.qi(str)
    End Function
End Module
