' Entity for a user of the interface, with an integer key, a username and password of up to 50
' characters each, an Acl value and create and modify stamps.
Imports System.ComponentModel.DataAnnotations

Namespace Models.ContextSQL
Public Class InterfaceUser 

#Region "string constants for reference in code"
    ''' <summary>
    ''' Column names for building SQL as text; the UID key has no constant.
    ''' </summary>
    Public Const ColAcl As String = "Acl"
    Public Const ColCreateDateTime As String = "CreateDateTime"
    Public Const ColModifyDateTime As String = "ModifyDateTime"
    Public Const ColModifyUser As String = "ModifyUser"
    Public Const ColPassword As String = "Password"
    Public Const ColUsername As String = "Username"
#End Region

#Region "running code"
    <Key>
    public Property UID as Integer
    <StringLength(50)>
    Public Property Username As String
    <StringLength(50)>
    Public Property Password As String
    ''' <summary>
    ''' Acl starts at 0 on a new object unless the caller sets it.
    ''' </summary>
    Public Property Acl As Integer = 0
    Public Property CreateDateTime As Nullable(Of DateTime)
    Public Property ModifyDateTime As Nullable(Of DateTime)
    <StringLength(50)>
    Public Property ModifyUser As String

    Public Sub EncodePassword()
    End Sub

#End Region

End Class
End Namespace
