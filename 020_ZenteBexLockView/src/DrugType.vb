' Drug category with a full name, a required six-character short name, a deleted flag and the
' drugs that belong to it.
Imports System.ComponentModel.DataAnnotations

Public Class DrugType

    ''' <summary>
    ''' Starting with an empty set lets callers add to Drugs on a new instance without a null check.
    ''' </summary>
    Sub New()
        Drugs = New HashSet(Of Drug)()
    End Sub

    Public Property ID As Integer

    <Required, StringLength(50)>
    Public Property NarcName As String

    <Required, StringLength(6)>
    Public Property NarcName6 As String

    Public Property Deleted As Boolean

    Public Overridable Property Drugs As ICollection(Of Drug)
End Class
