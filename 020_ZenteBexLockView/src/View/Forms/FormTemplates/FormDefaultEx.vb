' Declares the contract for forms backed by an OleDb connection, a ContextSql connection, or both.
' FormFacts records which backends a form supports. Each lifecycle step (init, shown, closed,
' save) has one variant per backend.
Imports System.Data.OleDb
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms.FormTemplates

Public Structure FormFacts
    Public HasAccessSupport As Boolean
    Public HasMsSqlSupport As Boolean
End Structure


''' <summary>
''' Represents a generic form that will eventually depends on database connection.
''' </summary>
Public Interface INavigationPageFormTemplate

    Property OleDb As OleDbConnection

    Property SqlDb As ContextSql

    Property Facts() As FormFacts

    Sub OnLoad()

    Sub OnFormClosed()

    Sub SaveChanges()

    Sub OnShown()

    Function GetLayoutControl() As DevExpress.XtraLayout.LayoutControl

    Sub InitOleDb()
    Sub InitSqlDb()
    Sub ShownOleDb()
    Sub ShownSqlDb()

    Sub ClosedOleDb()
    Sub ClosedSqlDb()

    Sub SaveOleDb()
    Sub SaveSqlDb()

End Interface

End Namespace
