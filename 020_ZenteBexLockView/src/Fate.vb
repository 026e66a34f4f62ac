' Lookup keyed by a code of at most four characters, with a description, active and deleted flags,
' and linked inventories.
Imports System.ComponentModel.DataAnnotations

Public Class Fate

    <Key, StringLength(4)>
    Public Property Code As String

    <Required, StringLength(50)>
    Public Property Description As String

    Public Property Active As Boolean

    Public Property Deleted As Boolean

    ''' <summary>
    ''' Unlike DrugType's collection, this starts as Nothing on a new instance.
    ''' </summary>
    Public Overridable Property Inventories As ICollection(Of Inventory)

End Class
