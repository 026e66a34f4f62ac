' Maps one saved diagram row with a name, owner id, optional version and binary definition.
Imports System.ComponentModel.DataAnnotations

Public Class sysdiagram

    <Required>
    <StringLength(128)>
    Public Property name As String
    Public Property principal_id As Integer
    ''' <summary>
    ''' diagram_id is the key.
    ''' </summary>
    <Key>
    Public Property diagram_id As Integer
    Public Property version As Integer?
    Public Property definition As Byte()

End Class
