' Entity Framework entity for an admin account row, keyed by integer UID, with text columns capped
' at 50 characters, a supervisor flag and optional timestamps.
Imports System.Data.Entity
Imports System.ComponentModel.DataAnnotations

Public Class MfrAdminUser

    Public Sub New()


    End Sub
    <Key()>
    Public Property UID As Integer
    <StringLength(50)>
    Public Property Username As String
    <StringLength(50)>
    Public Property Password As String
    Public Property Supervisor As Boolean
    ''' <summary>
    ''' Nullable, so a row may carry no create or modify time.
    ''' </summary>
    Public Property CreateDateTime As Date?
    Public Property ModifyDateTime As Date?
    <StringLength(50)>
    Public Property ModifyUser As String

End Class
