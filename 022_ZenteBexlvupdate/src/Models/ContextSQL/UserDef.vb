' Entity Framework entity mapped by data annotations to the UserDef table, holding one user's
' login name, PIN settings, display details, access flags and create/modify/history audit fields.
' The Col* constants hold column names as strings for code that refers to columns by name. DTRID,
' HistoryDateTime and HistoryUser have no constant.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema


Namespace Models.ContextSQL
<Table("UserDef")> _
Public Class UserDef

    Public Const ColCompany As String = "Company"
    Public Const ColCreateDatetime As String = "CreateDateTime"
        Public Const ColCreateUser As String = "CreateUser"
        Public Const ColDeleted As String = "Deleted"
        Public Const ColDualPin As String = "DualPIN"
        Public Const ColFullname As String = "Fullname"
        Public Const ColMiscObj As String = "MiscObj"
        Public Const ColModifyDateTime As String = "ModifyDateTime"
        Public Const ColModifyUser As String = "ModifyUser"
        Public Const ColPassageMode As String = "PassageMode"
        Public Const ColPin As String = "PIN"
        Public Const ColPinBased As String = "PINbased"
        Public Const ColPinType As String = "PINType"
        Public Const ColSuperLevel As String = "SuperLevel"
        Public Const ColUserId As String = "UserID"
        Public Const ColUsername As String = "UserName"

    ''' <summary>
    ''' UserID is the sole key and has no DatabaseGenerated option, so the Entity Framework
    ''' convention for a single integer key applies, unlike UserHistory, which turns generation off.
    ''' </summary>
    <Key>
    Public Property UserID As Integer
        Public Property DTRID As Integer
        <Required(),StringLength(50)>
        Public Property UserName As String
        <Required(),StringLength(50)>
        Public Property PIN As String
        <Required(), StringLength(50) >
        Public Property PINType As String
        <Required(), StringLength(50) >
        Public Property FullName As String
        <Required(), StringLength(50) >
        Public Property Company As String
        ''' <summary>
        ''' Value-type columns such as this Boolean and the Short below cannot hold null, so Entity
        ''' Framework treats them as required without a Required attribute.
        ''' </summary>
        Public Property PassageMode As Boolean
        Public Property SuperLevel As Short
        Public Property PINbased As Boolean
        <Required(), StringLength(50) >
        Public Property DualPIN As String

    ''' <summary>
    ''' CreateDateTime is a non-nullable Date and always carries a value, while the modify and
    ''' history timestamps are nullable and stay Nothing until set.
    ''' </summary>
    Public Property CreateDateTime As Date
        <Required(),StringLength(50)>
        Public Property CreateUser As String
        Public Property ModifyDateTime As Nullable(Of DateTime)
        <StringLength(50)>
        Public Property ModifyUser As String
        Public Property HistoryDateTime As Nullable(Of DateTime)
        <StringLength(50)>
        Public Property HistoryUser As String
        Public Property Deleted As Boolean
        ''' <summary>
        ''' MiscObj has no StringLength, so validation puts no length limit on it.
        ''' </summary>
        Public Property MiscObj As String

End Class

End Namespace
