' Entity Framework entity for one notification row keyed by NotifyID. Required and StringLength
' make validation reject null or overlong subject, status and AlertMore text before saving.
Imports System.Data.Entity
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class Notification
    Public Sub New()

    End Sub
    <Key()>
    Public Property NotifyID As Integer
    Public Property StatusID As Integer
    ''' <summary>
    ''' Non-nullable, so an unset value holds DateTime's minimum rather than Nothing.
    ''' </summary>
    Public Property FirstSent As DateTime
    <StringLength(100), Required()>
    Public Property Subject As String
    <Required()>
    Public Property Body As String
    Public Property RepeatTime As DateTime
    <StringLength(50), Required()>
    Public Property Status As String
    <StringLength(100), Required()>
    Public Property AlertMore As String

End Class
