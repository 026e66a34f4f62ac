Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

''' <summary>
''' Represents a row of data, or a file or directory, from a data source.
''' <note>
'''  The class is not supported in the context of LightODBC. Its properties return default values and its methods report an unsupported member.
'''  For more details see https://msdn.microsoft.com/library/windows/desktop/ms681610
''' </note>
''' </summary>
<ProgId("ADOLibrary.Record"),
VB6Object("ADODB.Record"),
DefaultProperty("Fields"),
Obsolete("The ADORecord class isn't supported")>
Public Class ADORecord : Inherits ADOElementBase

    ''' <summary>
    ''' Contains the definition for a Connection object.
    ''' </summary>
    <Obsolete("The ADORecord class isn't supported")>
    Public Property ActiveConnection As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
            ' Assigning Nothing is accepted silently, so legacy code that clears the connection
            ' before releasing the record keeps running. Any other value reports an unsupported
            ' member. The getter always returns Nothing, which matches the cleared state.
            If value IsNot Nothing Then
                ADOException.UnsupportedMember("The ADORecord class isn't supported")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indicates the available permissions for modifying data in a record.
    ''' </summary>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public Property Mode As ADOConnectModeEnum
        Get
            Return ADOConnectModeEnum.adModeUnknown
        End Get
        Set(value As ADOConnectModeEnum)
            ' Unlike ActiveConnection and Source, this setter accepts no value at all. Even
            ' adModeUnknown, which the getter returns, reports an unsupported member, so reading
            ' Mode and writing it back fails.
            ADOException.UnsupportedMember("The ADORecord class isn't supported")
        End Set
    End Property

    ''' <summary>
    ''' Returns the absolute URL of the parent Record of a Record returned by a hierarchical recordset, or a null string ("") for the top Record or for Records from normal recordsets.
    ''' </summary>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public ReadOnly Property ParentURL As String
        Get
            ' This returns Nothing, not "". The VB = operator treats both as equal, but calling a
            ' String member such as Length on the result throws a NullReferenceException.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the type of a Record object.
    ''' </summary>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public ReadOnly Property RecordType As ADORecordTypeEnum
        Get
            Return ADORecordTypeEnum.adSimpleRecord
        End Get
    End Property

    ''' <summary>
    ''' Contains the definition for the Record. Can be the name of the Record, a Stream object containing the Record, or a null string ("") or Nothing for the default Record.
    ''' </summary>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public Property Source As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
            ' As with ActiveConnection, only Nothing is accepted. An empty string is not Nothing
            ' and still reports an unsupported member.
            If value IsNot Nothing Then
                ADOException.UnsupportedMember("The ADORecord class isn't supported")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Describes whether the Record is open or closed.
    ''' </summary>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public ReadOnly Property State As ADOObjectStateEnum
        Get
            ' The record always reports closed. Legacy code that checks for adStateOpen before
            ' calling Close therefore never reaches the unsupported Close.
            Return ADOObjectStateEnum.adStateClosed
        End Get
    End Property

    ''' <summary>
    ''' Cancels execution of a pending, asynchronous, Open, CopyRecord, MoveRecord, or DeleteRecord method call.
    ''' </summary>
    <Obsolete("The ADORecord class isn't supported")>
    Public Sub Cancel()
        ADOException.UnsupportedMember("The ADORecord class isn't supported")
    End Sub

    ''' <summary>
    ''' Closes an open Record object or a downloaded stream.
    ''' </summary>
    <Obsolete("The ADORecord class isn't supported")>
    Public Sub Close()
        ADOException.UnsupportedMember("The ADORecord class isn't supported")
    End Sub

    ''' <summary>
    ''' Copies a file, folder, or entire directory from one location to another within a structured record source.
    ''' </summary>
    ''' <param name="[source]"></param>
    ''' <param name="destination"></param>
    ''' <param name="userName"></param>
    ''' <param name="password"></param>
    ''' <param name="options"></param>
    ''' <param name="async"></param>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public Function CopyRecord(Optional [source] As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional destination As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional userName As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional password As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional options As ADOCopyRecordOptionsEnum = ADOCopyRecordOptionsEnum.adCopyUnspecified, Optional [async] As Boolean = False) As String
        ' The optional defaults are never read, because no argument is examined before the
        ' unsupported member is reported.
        ADOException.UnsupportedMember("The ADORecord class isn't supported")
        ' This Return lets the function compile. Callers get Nothing whenever UnsupportedMember
        ' returns instead of throwing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes a file or folder, or deletes all subfolders.
    ''' </summary>
    ''' <param name="[source]"></param>
    ''' <param name="[async]"></param>
    <Obsolete("The ADORecord class isn't supported")>
    Public Sub DeleteRecord(Optional [source] As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional [async] As Boolean = False)
        ADOException.UnsupportedMember("The ADORecord class isn't supported")
    End Sub

    ''' <summary>
    ''' Returns the collection of children of a Record, if the Record represents a directory in a Record source.
    ''' </summary>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public Function GetChildren() As ADORecordset
        ' Callers that continue past the report receive Nothing rather than an empty recordset.
        ' They must check for Nothing before enumerating.
        ADOException.UnsupportedMember("The ADORecord class isn't supported")
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves a file, folder, or directory and all subfolders, from one location to another within a structured record source.
    ''' </summary>
    ''' <param name="[source]"></param>
    ''' <param name="destination"></param>
    ''' <param name="userName"></param>
    ''' <param name="[Password]"></param>
    ''' <param name="[Options]"></param>
    ''' <param name="[Async]"></param>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    Public Function MoveRecord(Optional [source] As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional destination As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional userName As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional [Password] As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional [Options] As ADOMoveRecordOptionsEnum = ADOMoveRecordOptionsEnum.adMoveUnspecified, Optional [Async] As Boolean = False) As String
        ADOException.UnsupportedMember("The ADORecord class isn't supported")
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens an existing Record (a row from a Recordset or a file or directory) or creates a new file or directory.
    ''' </summary>
    ''' <param name="Source"></param>
    ''' <param name="ActiveConnection"></param>
    ''' <param name="[Mode]"></param>
    ''' <param name="CreateOptions"></param>
    ''' <param name="[Options]"></param>
    ''' <param name="[UserName]"></param>
    ''' <param name="[Password]"></param>
    <Obsolete("The ADORecord class isn't supported")>
    Public Sub Open(Optional ByVal Source As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed,
                Optional ByVal ActiveConnection As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed,
                Optional [Mode] As ADOConnectModeEnum = ADOConnectModeEnum.adModeUnknown, Optional CreateOptions As ADORecordCreateOptionsEnum = ADORecordCreateOptionsEnum.adFailIfNotExists, Optional [Options] As ADORecordOpenOptionsEnum = ADORecordOpenOptionsEnum.adOpenRecordUnspecified, Optional [UserName] As String = "(Missing Value)" & vbVerticalTab & vbFormFeed, Optional [Password] As String = "(Missing Value)" & vbVerticalTab & vbFormFeed)
        ' No argument is examined, so passing Nothing, an empty string or a connection object all
        ' lead to the same report. State stays adStateClosed afterwards.
        ADOException.UnsupportedMember("The ADORecord class isn't supported")
    End Sub

    ''' <summary>
    ''' The default property; returns the collection of fields of the record.
    ''' </summary>
    ''' <returns></returns>
    <Obsolete("The ADORecord class isn't supported")>
    <DispId(0)>
    Public ReadOnly Property Fields As ADOFields
        Get
            ' DispId(0) makes Fields the COM default member. Default-property access such as
            ' rec("name") therefore operates on Nothing and fails with a null reference rather
            ' than an unsupported-member report.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Convert VB6Variant to ADORecord type
    ''' </summary>
    ''' <param name="var"></param>
    ''' <returns></returns>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As ADORecord
        ' These conversion operators are not marked Obsolete. Wrapping or unwrapping a record
        ' through VB6Variant compiles without the warning that every other member raises.
        Return VB6Variant.ConvertToType(Of ADORecord)(var)
    End Operator

    ''' <summary>
    ''' Convert ADORecord object to VB6Variant type instance. Resulting variant contain reference to this object (it is ByRef value).
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Overloads Shared Widening Operator CType(ByVal obj As ADORecord) As VB6Variant
        Return VB6Variant.ConvertFromType(Of ADORecord)(obj)
    End Operator
End Class
