' Describes the lsFirmware table for AccessModel, keyed by the VarChar codeID. Its parameters are
' shared read-only fields, so all instances and every TableStruct read reuse the same
' OleDbParameter objects.
Imports ZenteBex

Public Class LsFirmwareAccess
    Inherits AccessModel

    ''' <summary>
    ''' Shared fields are initialised before any instance constructor runs, so they exist when the
    ''' base constructor reads TableStruct.
    ''' </summary>
    Public Shared ReadOnly ApplyTo As New OleDb.OleDbParameter("@ApplyTo", OleDb.OleDbType.VarChar, 16, "ApplyTo")
    Public Shared ReadOnly Code As New OleDb.OleDbParameter("@Code", OleDb.OleDbType.VarChar, -1, "Code")
    Public Shared ReadOnly CodeId As New OleDb.OleDbParameter("@codeID", OleDb.OleDbType.VarChar, 16, "codeID")
    Public Shared ReadOnly Hardware As New OleDb.OleDbParameter("@Hardware", OleDb.OleDbType.VarChar, 15, "Hardware")
    Public Shared ReadOnly Ok As New OleDb.OleDbParameter("@OK", OleDb.OleDbType.Boolean, 1, "OK")
    Public Shared ReadOnly RevDate As New OleDb.OleDbParameter("@RevDate", OleDb.OleDbType.DBTimeStamp, 50, "RevDate")
    Public Shared ReadOnly RevString As New OleDb.OleDbParameter("@RevString", OleDb.OleDbType.VarChar, 50, "RevString")

    Public Sub New(conn As OleDb.OleDbConnection)
        MyBase.New(conn)
    End Sub

    Public Overrides ReadOnly Property TableStruct As TableStruct
        Get
            ' The list is built new on each read, so appending CodeId never repeats it. The SELECT
            ' order is Hardware, RevString, RevDate, OK, Code, ApplyTo, codeID.
            Return New TableStruct(New List(Of OleDb.OleDbParameter) From
                                   {Hardware, RevString, RevDate, Ok, Code, ApplyTo},
                                   CodeId, "lsFirmware")
        End Get
    End Property
End Class
