' Entity for the Destination table: a required name, a one-character type code and an address,
' each limited in length.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("Destination")>
Public Class Destination

    <Key()>
    Public Property DestID As Integer

    <Required()>
    <StringLength(30)>
    Public Property DestName As String

    <Required()>
    <StringLength(1)>
    Public Property DestType As String

    <Required()>
    <StringLength(200)>
    Public Property DestAddress As String
End Class
