' Maps inventory rows to Entity Framework, each keyed by tag number, lock serial and local ID
' together and carrying tamper, limbo, notify and last-seen state. Drug, Lock and Fate are
' overridable navigation properties. GetFate separately looks up the matching Fate through a fresh
' context on every read.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
Public Class Inventory

    Public Const ColFateCode = "FateCode"
    Public Const ColLastSeenDate = "LastSeenDate"
    Public Const ColLimbo = "Limbo"
    Public Const ColLockSn = "LockSN"
    Public Const ColNotifyIfAbsent = "NotifyIfAbsent"
    Public Const ColTagNumber = "TagNumber"
    Public Const ColTamper = "Tamper"

    ''' <summary>
    ''' The key order is TagNumber, LockSN, then LocalID.
    ''' </summary>
    <Key, Column(Order:=0), StringLength(50)>
    Public Property TagNumber As String

    <Key, Column(Order:=1), StringLength(50)>
    Public Property LockSN As String

    <Key, Column(Order:=2), StringLength(4)>
    Public Property LocalID As String
    Public Property Tamper As Boolean
    Public Property Limbo As Boolean

    <StringLength(4)>
    Public Property FateCode As String

    Public Property NotifyIfAbsent As Boolean

    Public Property LastSeenDate As Date


    Public Overridable Property Drug As Drug
    Public Overridable Property Lock As Lock
    Public Overridable Property Fate As Fate

    <NotMapped>
    Public Property GetFate As Fate
        Get
            ' With no code set, the lookup returns Nothing without opening a context.
            If Me.FateCode Is Nothing Then Return Nothing
            Using db As New ContextSql
                ' The comparison ignores case, so a FateCode of "ab" matches a Code of "AB". When
                ' no code matches, the result is Nothing.
                Return db.Fates.FirstOrDefault(Function(e) LCase(e.Code) = LCase(FateCode))
            End Using
        End Get
        Set(value As Fate)

        End Set
    End Property
End Class
End Namespace
