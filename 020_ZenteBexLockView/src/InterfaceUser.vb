' Holds a login account with a supervisor flag and audit fields; EncodePassword transforms the
' stored password through modCrypt.
Imports System.ComponentModel.DataAnnotations
Public Class InterfaceUser
    <Key>
    Public Property UID As Integer
    <StringLength(50)>
    Public Property Username As String
    <StringLength(50)>
    Public Property Password As String
    Public Property Supervisor As Boolean
    Public Property CreateDateTime As Date?
    Public Property ModifyDateTime As Date?
    <StringLength(50)>
    Public Property ModifyUser As String

    ''' <summary>
    ''' Overwrites Password with its encoded form, so a second call encodes the already-encoded
    ''' value again.
    ''' </summary>
    Public Sub EncodePassword()
        Password = modCrypt.NewCrypt(Password)
    End Sub

End Class
