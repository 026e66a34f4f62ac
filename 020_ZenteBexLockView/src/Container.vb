' Entity for a named container that owns a set of Drug entities; the constructor starts that set
' empty so it is never Nothing.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Public Class Container
    Public Sub New()
        Drugs = New HashSet(Of Drug)
    End Sub

    Public Property ID As Integer

    <Required()>
    <StringLength(50)>
    Public Property ContainerName As String

    Public Property Deleted As Boolean

    Public Overridable Property Drugs As ICollection(Of Drug)
End Class
