' Maps one inventory entry whose key spans seven columns, in the order fixed by Column(order) from
' TagNumber through LastSeenDate, so the flags and date are part of each row's identity. FateCode
' sits outside the key, and GetFate resolves it to a Fate.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity
Public Class Inventory
    <Key, Column(order:=0), StringLength(50)>
    Public Property TagNumber As String

    <Key, Column(order:=1), StringLength(50)>
    Public Property LockSN As String    'Lock Serial Number

    <Key, Column(order:=2), StringLength(4)>
    Public Property LocalID As String

    <Key, Column(order:=3)>
    Public Property Tamper As Boolean

    <Key, Column(order:=4)>
    Public Property Limbo As Boolean

    'fate as a nullable field, stores latest code without needing to comb thru DrugLog
    <StringLength(4)>
    Public Property FateCode() As String
    <Key, Column(order:=5)>
    Public Property NotifyIfAbsent As Boolean

    <Key, Column(order:=6)>
    Public Property LastSeenDate As Date 'as appearing in inventory log

    Public Overridable Property Drug As Drug
    Public Overridable Property Lock As Lock
    Public Overridable Property Fate As Fate

    ''' <summary>
    ''' NotMapped keeps this computed lookup out of the table.
    ''' </summary>
    <NotMapped()>
    Public Property GetFate() As Fate
        Get
            If FateCode Is Nothing Then
                Return Nothing
            Else
                Using context As New ORM
                    ' Each read opens its own ORM context and lowercases FateCode before
                    ' comparing, so a code of "ABC" matches a Fate whose Code is "abc", and no
                    ' match yields Nothing.
                    Return context.Fates.FirstOrDefault(Function(e) e.Code = LCase(FateCode))
                End Using
            End If
        End Get
        Set(value As Fate)

        End Set
    End Property

End Class
