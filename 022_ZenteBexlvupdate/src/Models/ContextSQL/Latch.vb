' Maps the Latch table, where each row is a numbered latch on a lock with a name, type and active
' flag. It links to its Lock and to the access rights and groups that reference it.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("Latch")>
Public Class Latch
    Public Const ColLatchId = "LatchID"
    Public Const ColLName = "LName"
    Public Const ColLockSn = "LockSN"
    Public Const ColLatchNum = "LatchNum"

    <Key>
    <DatabaseGenerated(DatabaseGeneratedOption.Identity)>
    Public Property LatchID As Integer

    <StringLength(50)>
    Public Property LockSN As String

    ''' <summary>
    ''' LatchID is assigned by the database, but the caller must supply LatchNum.
    ''' </summary>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property LatchNum As Integer
    Public Property LType As Integer

    ''' <summary>
    ''' LName must be present and hold at most 50 characters.
    ''' </summary>
    <Required>
    <StringLength(50)>
    Public Property LName As String
    Public Property Active As Boolean

    Public Overridable Property Lock As Lock
    Public Overridable Property AccessRights As ICollection(Of AccessRight)
    Public Overridable Property AccessRightsGroups As ICollection(Of AccessRightsGroup)
End Class
End Namespace
