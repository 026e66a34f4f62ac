'===========================================================================
' VB6 Collection
' This Collection class is in PLAIN vb.net code and has a default element 
' of type object
'===========================================================================
Public Class VB6Collection
    Inherits VB6Collection(Of Object)

End Class

'===========================================================================
' VB6 CollectionVariant
' This Collection class emulates the behaviour of the original VBA Collection
' class when holding non-object elements. In these cases, the VB6 runtime
' actually put each non-object element into a VBVariant, and a pointer to
' such variant is stored internally 
'===========================================================================
<VB6Object("VBA.CollectionVariant", DefaultMember:="Item")> _
Public Class VB6CollectionVariant
    Inherits VB6Collection(Of VB6Variant)

    ''' <summary>
    ''' Overloads the base Add so that any value, including a plain number or string, can be
    ''' passed. Each call wraps the value in a new VB6Variant; Key, Before and After go to the
    ''' base Add unchanged.
    ''' </summary>
    Public Overloads Sub Add(value As Object, Optional Key As String = Nothing, Optional Before As Object = Nothing, Optional After As Object = Nothing)
        ' create a new VB6Variant wrapper for this item
        Dim v6 As New VB6Variant(value)
        ' then forward to the main method
        MyBase.Add(v6, Key, Before, After)
    End Sub

End Class
