' Maps a named container of drugs; Drugs starts as an empty set, so a new container never has a
' null collection.
Imports System.ComponentModel.DataAnnotations

Namespace Models.ContextSQL

  Public Class Container
    Public Const ColId As String = "ID"
    Public Property ID As Int32
    <Required, StringLength(50)>
    Public Property ContainerName As String
    Public Property Deleted As Boolean
    Public Const ColContainerName As String = "ContainerName"
    Overridable Property Drugs As ICollection(Of Drug) = New HashSet(Of Drug)
  End Class
End Namespace
