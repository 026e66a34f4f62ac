' Entity Framework code-first mappings for lock data, lock logs, admin users and notifications.
' Most classes declare composite primary keys with Key plus Column(Order), and the order gives the
' key's column sequence. DatabaseGeneratedOption.None on numeric key parts makes the database
' store the application's values as given. The Col* constants give column names as strings for
' code that refers to columns by name.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Common
Imports System.Data.Entity
Imports DorteTia.VB.ODBCProvider
Imports DorteTia.VB.ODBCProvider.Data
Imports JetEntityFrameworkProvider
Imports lvSysParamUtil
'Note: the column order doesn't matter, but being slightly out of order is simpler to write.
'Always use the entity annotations for the type also, even for strings which will translate to nvarchar.
' If two parameters are assigned the same order, the "down migration" adds the sub parameter to the table 
' even though the up created a multipart key
Namespace Models.ContextSQL

<Table("lsLockBin")>
Public Class lsLockBin
    ''' <summary>
    ''' The key is LockSN, subID, Page, ChangeCount in that order; rows that differ only in
    ''' ChangeCount are separate records.
    ''' </summary>
    <Key, Column(Order:=0), StringLength(50)> Public Property LockSN As String
    ''' <summary>
    ''' The value set by the application is stored as-is, not generated by the database.
    ''' </summary>
    <Key, Column(Order:=1), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> Public Property subID As Short
    <Key, Column(Order:=2), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> Public Property Page As Integer
    <Key, Column(Order:=3)> Public Property ChangeCount As Double
    <StringLength(6000)> Public Property Data As String
End Class

<Table("lsLockLogInfo")>
Public Class lsLockLogInfo
    ''' <summary>
    ''' Matches the changeSeed property, which is also its column name.
    ''' </summary>
    Public Const ColChangeSeed As String = "changeSeed"
    <Key, Column(Order:=0), StringLength(50)> Public Property lockSN As String
    <Key, Column(Order:=1), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> Public Property changeSeed As Integer
    <Key, Column(Order:=2), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> Public Property changeSeedCount As Integer
    ''' <summary>
    ''' Both log ids are key parts, and Entity Framework cannot change key values on a tracked
    ''' entity, so a new range means a new row.
    ''' </summary>
    <Key, Column(Order:=3)> Public Property baseLogId As Double
    <Key, Column(Order:=4)> Public Property lastLogId As Double
End Class

Public Class EventWhat
    Public Const NarcLog As String = "SV1B"    '  narcotics Log change (LockLogger mesage) 
End Class

<Table("lsLog")>
Public Class lsLog
    ''' <summary>
    ''' These strings match the property names, which are also the column names.
    ''' </summary>
    Public Const ColLockSn As String = "lockSN"
    Public Const ColChangeSeed As String = "changeSeed"
    Public Const ColEventId As String = "eventID"
    Public Const ColEventWhen As String = "eventWhen"
    Public Const ColEventWhat As String = "eventWhat"
    Public Const ColEventActor As String = "eventActor"
    Public Const ColEventTarget As String = "eventTarget"
    Public Const ColEventMore As String = "eventMore"
    <Key, Column(Order:=0), StringLength(50)> Public Property lockSN As String
    <Key, Column(Order:=1), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> Public Property changeSeed As Integer
    ''' <summary>
    ''' Every column except eventMore is in the key, including Ready, so changing Ready on a saved
    ''' row means deleting it and adding it again.
    ''' </summary>
    <Key, Column(Order:=2)> Public Property eventID As Double
    <Key, Column(Order:=3)> Public Property eventWhen As DateTime
    <Key, Column(Order:=4), StringLength(50)> Public Property eventWhat As String
    <Key, Column(Order:=5), StringLength(20)> Public Property eventActor As String
    <Key, Column(Order:=6), StringLength(20)> Public Property eventTarget As String
    ''' <summary>
    ''' With no StringLength, this maps to unbounded text (nvarchar(max) on SQL Server) and stays
    ''' out of the key.
    ''' </summary>
    <Column(Order:=7)> Public Property eventMore As String
    <Key, Column(Order:=8)> Public Property Ready As Boolean
End Class

''' <summary>
''' With no Table attribute, the table name follows Entity Framework naming conventions.
''' </summary>
Public Class MfrAdminUser
    ''' <summary>
    ''' A single Int32 key becomes a database identity column by convention.
    ''' </summary>
    <Key> Public Property UID As Int32
    <StringLength(50)> Public Property Username As String
    <StringLength(50)> Public Property Password As String
    Public Property Supervisor As Boolean
    Public Property CreateDateTime As Nullable(Of Date)
    Public Property ModifyDateTime As Nullable(Of Date)
    <StringLength(50)> Public Property ModifyUser As String
End Class

Public Class Notification
    ''' <summary>
    ''' By convention this single integer key is also an identity column.
    ''' </summary>
    <Key> Public Property NotifyID As Int32
    Public Property StatusID As Integer
    Public Property FirstSent As Date
    ''' <summary>
    ''' Required properties must be non-null before SaveChanges, or validation fails.
    ''' </summary>
    <Required, StringLength(100)> Public Property Subject As String
    <Required> Public Property Body As String
    Public Property RepeatTime As Date
    <Required, StringLength(50)> Public Property Status As String
    <Required, StringLength(100)> Public Property AlertMore As String
End Class

<Table("NotificationsArchive")>
Public Class NotificationsArchive  ' Same Structure as the Live Table
    ''' <summary>
    ''' Unlike in Notification, NotifyID here is not generated, so an archived row keeps the id it
    ''' was copied with; Body is the only non-key column.
    ''' </summary>
    <Key, Column(Order:=0), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> Public Property NotifyID As Integer
    <Key, Column(Order:=1), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> Public Property StatusID As Integer
    <Key, Column(Order:=2)> Public Property FirstSent As Date
    <Key, Column(Order:=3), StringLength(100)> Public Property Subject As String
    <Column(Order:=4)> Public Property Body As String
    <Key, Column(Order:=5)> Public Property RepeatTime As Date
    <Key, Column(Order:=6), StringLength(50)> Public Property Status As String
    <Key, Column(Order:=7), StringLength(100)> Public Property AlertMore As String
End Class

<Table("NotifiedRecipDevice")>
Public Class NotifiedRecipDevice
    ''' <summary>
    ''' NameOf keeps these constants in step with the property names. RecipID is written out because
    ''' it is the column name set by the Column attribute.
    ''' </summary>
    Public Const ColDeviceType As String = NameOf(DeviceType)
    Public Const ColRecipId As String = "RecipID"
    Public Const ColDeviceNumber As String = NameOf(DeviceNumber)
    ''' <summary>
    ''' Column attributes map the property names to underscore-style column names; NrdId is a single
    ''' integer key, so it becomes an identity column.
    ''' </summary>
    <Key, Column("NRD_ID")> Public Property NrdId As Integer
    <Column("NotifyID")> Public Property NotifyId As Integer
    <Column("RecipID")> Public Property RecipId As Integer
    <StringLength(20)> Public Property DeviceType As String 'Either Email, SMS or Voice
    <StringLength(50)> Public Property DeviceNumber As String 'Phone number or email address depending on type
    Public Property DateSent As Date
    <StringLength(16), Column("Message_ID")> Public Property MessageId As String
    <StringLength(50), Column("Message_KEY")> Public Property MessageKey As String
    <StringLength(3), Column("Msg_Response_STATUS")> Public Property MsgResponseStatus As String
    <Column("Msg_Response_DESC")> Public Property MsgResponseDesc As String
    ''' <summary>
    ''' Four characters fit the longer code, "NACK".
    ''' </summary>
    <StringLength(4), Column("Query_Response_STATUS")> Public Property QueryResponseStatus As String 'ACK/NACK
    <Column("Query_Response_DESC")> Public Property QueryResponseDesc As String 'Voice hang-up, SMS response, Voice callback
    Public Property RecipResponse As String
End Class
End Namespace
