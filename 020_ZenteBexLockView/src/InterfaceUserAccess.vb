' Describes the InterfaceUsers table for AccessModel: username, password, an integer Acl, creation
' and modification timestamps and the modifying user, keyed by the integer UID.
Imports ZenteBex

Public Class InterfaceUserAccess
    Inherits AccessModel

    Public Sub New(conn As OleDb.OleDbConnection)
        MyBase.New(conn)
    End Sub

    Public Overrides ReadOnly Property TableStruct As TableStruct
        Get
            ' A new TableStruct and new parameters are built on every read. UID is appended after
            ' ModifyUser, so the base SELECT lists it last.
            Return New TableStruct(New List(Of OleDb.OleDbParameter) From {
                               New OleDb.OleDbParameter("@Username", OleDb.OleDbType.VarChar, 50, "Username"),
                               New OleDb.OleDbParameter("@Password", OleDb.OleDbType.VarChar, 50, "Password"),
                               New OleDb.OleDbParameter("@Acl", OleDb.OleDbType.Integer, 4, "Acl"),
                               New OleDb.OleDbParameter("@CreateDateTime", OleDb.OleDbType.DBTimeStamp, 50, "CreateDateTime"),
                               New OleDb.OleDbParameter("@ModifyDateTime", OleDb.OleDbType.DBTimeStamp, 50, "ModifyDateTime"),
                               New OleDb.OleDbParameter("@ModifyUser", OleDb.OleDbType.VarChar, 50, "ModifyUser")
                               }, New OleDb.OleDbParameter("@UID", OleDb.OleDbType.Integer, 4, "UID"), "InterfaceUsers")
        End Get
    End Property
End Class
