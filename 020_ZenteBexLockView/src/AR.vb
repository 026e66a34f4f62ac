' Entity Framework code-first entity classes that map the UserDef, UserGroup, UserHistory and
' zTmpAR tables, with attributes setting table names, keys, key column order, required fields and
' 50-character limits. Defining LVUPDATE removes UserDef and UserHistory from the build, leaving
' UserGroup and zTmpAR.
Option Strict On
Option Explicit On

Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

#If Not LVUPDATE Then ' 022 (which builds this file) holds the fuller UserDef in Models\ContextSQL
<Table("UserDef")>
Public Class UserDef
    ''' <summary>
    ''' UserID is the sole integer key and lacks DatabaseGenerated(None), so by EF convention the
    ''' database generates it, unlike the keys in the other classes here.
    ''' </summary>
    <Key()>
    Property UserID As Integer
    Property DTRID As Integer
    ''' <summary>
    ''' Required rejects null or empty strings, and StringLength rejects values over 50 characters.
    ''' </summary>
    <Required(), StringLength(50)>
    Public Property UserName As String
    <Required(), StringLength(50)>
    Public Property PIN As String
    <Required(), StringLength(50)>
    Public Property PINType As String
    <Required(), StringLength(50)>
    Public Property FullName As String
    <Required(), StringLength(50)>
    Public Property Company As String
    Property PassageMode As Boolean
    Property SuperLevel As Short
    Property PINbased As Boolean
    <Required(), StringLength(50)>
    Public Property DualPIN As String
    Property CreateDateTime As DateTime
    <Required(), StringLength(50)>
    Public Property CreateUser As String
    ''' <summary>
    ''' Nullable, so a row can lack modify and history stamps, while CreateDateTime must always hold
    ''' a value.
    ''' </summary>
    Public Property ModifyDateTime As Nullable(Of DateTime)
    <StringLength(50)>
    Public Property ModifyUser As String
    Public Property HistoryDateTime As Nullable(Of DateTime)
    <StringLength(50)>
    Public Property HistoryUser As String
    Public Property Deleted As Boolean
    ''' <summary>
    ''' No length or Required attribute, so this string is optional and its length is not capped
    ''' here.
    ''' </summary>
    Public Property MiscObj As String
End Class
#End If

<Table("UserGroup")>
Public Class UserGroup
    <Column(Order:=0), DatabaseGenerated(DatabaseGeneratedOption.None)>
    Property UserID As Integer
    <Column(Order:=1), DatabaseGenerated(DatabaseGeneratedOption.None)>
    Property GroupID As Integer
End Class

#If Not LVUPDATE Then ' and the fuller UserHistory
<Table("UserHistory")>
Public Class UserHistory
    ''' <summary>
    ''' Because the key is UserID plus ValidDateTime, one user can have several history rows, one
    ''' per ValidDateTime.
    ''' </summary>
    <Key(), Column(Order:=0), DatabaseGenerated(DatabaseGeneratedOption.None)>
    Property UserID As Integer
    <Required(), StringLength(50)>
    Property UserName As String
    <Required(), StringLength(50)>
    Property PIN As String
    <Key(), Column(Order:=1)>
    Property ValidDateTime As DateTime
    Property InvalidDateTime As DateTime
End Class
#End If

<Table("zTmpAR")>
Public Class zTmpAR
    ''' <summary>
    ''' Code supplies both key parts rather than the database, and each UserID and LatchID pair
    ''' identifies one row.
    ''' </summary>
    <Key(), Column(Order:=0), DatabaseGenerated(DatabaseGeneratedOption.None)>
    Property UserID As Integer
    <Key(), Column(Order:=1), DatabaseGenerated(DatabaseGeneratedOption.None)>
    Property LatchID As Integer
    <Required(), StringLength(50)>
    Property LockSN As String
    Property SlotNum As Integer
    Property Deleted As Boolean
    Property Completed As Boolean
    Property Changed As Boolean
End Class
