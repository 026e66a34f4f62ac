' Describes the EntryLog table for AccessModel: ten columns, mostly 50-character VarChar fields
' plus the DBTimeStamp columns DateOfEntry and TimeOfEntry, with RecordID as the integer key.
Imports ZenteBex

Public Class EntryLogAccess
    Inherits AccessModel

    Public Sub New(conn As OleDb.OleDbConnection)
        MyBase.New(conn)
    End Sub

    Public Overrides ReadOnly Property TableStruct As TableStruct
        Get
            ' Each read builds new parameter objects and a new list. Each parameter is named "@"
            ' plus its source column. TableStruct appends RecordID after LockSN, so the base
            ' SELECT ends with RecordID. Adding a column here also adds it to the SELECT.
            Return New TableStruct(New List(Of OleDb.OleDbParameter) From {
                                   New OleDb.OleDbParameter("@SessionID", OleDb.OleDbType.VarChar, 50, "SessionID"),
                                   New OleDb.OleDbParameter("@Username", OleDb.OleDbType.VarChar, 50, "Username"),
                                   New OleDb.OleDbParameter("@TypeofAccess", OleDb.OleDbType.VarChar, 50, "TypeofAccess"),
                                   New OleDb.OleDbParameter("@AccessCodeUsed", OleDb.OleDbType.VarChar, 50, "AccessCodeUsed"),
                                   New OleDb.OleDbParameter("@Status", OleDb.OleDbType.VarChar, 50, "Status"),
                                   New OleDb.OleDbParameter("@StatusCode", OleDb.OleDbType.VarChar, 50, "StatusCode"),
                                   New OleDb.OleDbParameter("@ExtraData", OleDb.OleDbType.VarChar, 50, "ExtraData"),
                                   New OleDb.OleDbParameter("@DateOfEntry", OleDb.OleDbType.DBTimeStamp, 50, "DateOfEntry"),
                                   New OleDb.OleDbParameter("@TimeOfEntry", OleDb.OleDbType.DBTimeStamp, 50, "TimeOfEntry"),
                                   New OleDb.OleDbParameter("@LockSN", OleDb.OleDbType.VarChar, 50, "LockSN")
                                   }, New OleDb.OleDbParameter("@RecordID", OleDb.OleDbType.Integer, 4, "RecordID"), "EntryLog")
        End Get
    End Property
End Class
