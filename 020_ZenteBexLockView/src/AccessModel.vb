' Base for single-table access: each subclass describes its table through TableStruct, and the
' constructor turns that into a SELECT of every source column, an OleDb adapter on the given
' connection, and a command builder that brackets identifiers.
Imports System.Data
Imports ZenteBex

Public MustInherit Class AccessModel
    Implements iAccess

    Public Adapter As OleDb.OleDbDataAdapter
    Public Builder As OleDb.OleDbCommandBuilder
    Public Conn As OleDb.OleDbConnection
    Private wheres As New List(Of WhereClause)

    Public MustOverride ReadOnly Property TableStruct As TableStruct Implements iAccess.TableStruct

    Public Sub New(connection As OleDb.OleDbConnection)
        Conn = connection

        ' TableStruct is read during base construction, before the subclass constructor body runs,
        ' so overrides may rely only on shared state; for EntryLog this gives SELECT SessionID,
        ' ..., LockSN, RecordID FROM EntryLog.
        Dim cols As String = String.Join(", ", TableStruct.Params.Select(Function(a) a.SourceColumn))
        Dim sql As String = $"SELECT {cols} FROM {TableStruct.TableName}"
        Adapter = New OleDb.OleDbDataAdapter(sql, connection)
        Builder = New OleDb.OleDbCommandBuilder(Adapter) With {
            .QuotePrefix = "[",
            .QuoteSuffix = "]"
        }
    End Sub

End Class

Public Class TableStruct
    Property Params As New List(Of OleDb.OleDbParameter)
    Property PrimaryKey As OleDb.OleDbParameter
    Property TableName As String

    Public Sub New(parameters As List(Of OleDb.OleDbParameter), key As OleDb.OleDbParameter, table As String)
        Me.Params = parameters
        Me.PrimaryKey = key
        Me.TableName = table

        ' The caller's list itself gets the key appended, so the key is always the last selected
        ' column.
        Me.Params.Add(Me.PrimaryKey)
    End Sub
End Class

Friend Class WhereClause
    Public Type As String = "AND"
    Public Cols As New List(Of KeyValuePair(Of String, String))

End Class
