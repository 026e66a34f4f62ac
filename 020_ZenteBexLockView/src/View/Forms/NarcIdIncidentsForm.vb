' Shows NarcID incidents from the SQL context in an editable grid, hides rows flagged Deleted,
' records who added or changed each row and when, and saves after each edit. The constructor
' builds the grid and the group dictionaries, and SetupLayout places them and wires the grid's
' event handlers. InitSqlDb creates the context that ShownSqlDb and the save path use, and
' ClosedSqlDb disposes it. ShownSqlDb loads incidents on a background task and binds the context's
' local collection to the grid, so grid edits become tracked entity changes.
#Region " Imports "

Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Data.OleDb
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Extensions
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.UserControls

#End Region ' Imports

Namespace View.Forms
	<DesignerCategory("")>
	Public Class NarcIdIncidentsForm : Inherits NavigationPageFormTemplate

#Region " Constructor "


		Public Sub New()
			_gc1 = FormHelper.PriralixDataControl(Nothing, False)
			' The cast assumes FormHelper's grid uses a GridView as its main view; any other view
			' type throws here.
			_gc1v1 = DirectCast(_gc1.MainView, GridView)

			' Facts marks this form as supporting MS SQL but not Access.
			Facts = New FormFacts() With
			{
				.HasAccessSupport = False,
				.HasMsSqlSupport = True
			}

			'Assign dictionaries
			_group1 = New Dictionary(Of String, Control) From
			{
				{"Grid", _gc1}
			}

			' Maps the "Incident Editor" group name to its controls; SetupLayout passes this to
			' TopDownFillGroupLayout.
			_groups = New Dictionary(Of String, Dictionary(Of String, Control)) From
			{
				{"Incident Editor", _group1}
			}

		End Sub

#End Region ' 1 Constructor

#Region " Properties "

#Region " Declarations "

		' data
		ReadOnly _gc1 As GridControl
		ReadOnly _gc1v1 As GridView

#End Region ' Declarations

#Region " Database "

		Public Overrides Property OleDb As OleDbConnection

		Public Overrides Property SqlDb As ContextSql

#End Region ' Database

		Public Overrides Property Facts As FormFacts

		Public Overrides ReadOnly Property Title As String
			Get
				Title = "NarcID Incidents"
			End Get
		End Property

		Public Overrides ReadOnly Property InitSize As Size
			Get
				InitSize = New Size(400, 600)
			End Get
		End Property

		ReadOnly _group1 As Dictionary(Of String, Control)

		ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control))

#End Region ' 2 Properties

#Region " Methods "

#Region " Public "

		Public Overrides Sub SetupLayout()
			Layouts.TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

			GridViewUnite(_gc1v1, New IncidentEditorControl(_gc1v1), GridEditingMode.EditFormInplace)

			' EditorCols creates the grid columns, so this must run before
			' Columns("IncidentNumber") is looked up below.
			_gc1v1.[With](Of lvupdate.Models.ContextSQL.Incident)(AddressOf EditorCols)
			_gc1v1.OptionsView.ShowFooter = True
			' Soft-delete filter: Ctrl+Delete sets Deleted, so the row leaves the grid but stays
			' in the database. With the filter editor and panel hidden, the user cannot clear this
			' filter.
			_gc1v1.ActiveFilter.NonColumnFilter = "[Deleted] = False"
			_gc1v1.OptionsFilter.AllowFilterEditor = False
			_gc1v1.OptionsView.ShowFilterPanelMode = ShowFilterPanelMode.Never
			_gc1v1.Columns("IncidentNumber").SummaryItem.Collection.Add(New GridColumnSummaryItem With
			{
				.SummaryType = DevExpress.Data.SummaryItemType.Count,
				.DisplayFormat = "{0} incidents"
			})

			' InitNewRow stamps the creator, RowUpdated stamps the modifier and saves, and KeyDown
			' handles Ctrl+Delete.
			AddHandler _gc1v1.InitNewRow, AddressOf GC1V1_InitNewRow
			AddHandler _gc1v1.RowUpdated, AddressOf GC1V1_RowUpdated
			AddHandler _gc1v1.KeyDown, AddressOf GC1V1_KeyDown

			Controls.Add(Lc)

		End Sub

		''' <summary>
		''' Necessary since arguments cannot be passed to other forms through Handles keyword
		''' </summary>
		''' <param name="sender"></param>
		''' <param name="e"></param>
		Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
			OnLoad()
		End Sub

		Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
			OnShown()
		End Sub

		Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
			OnFormClosed()
		End Sub

		Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		End Sub

		Public Overrides Sub InitOleDb()

			Throw New NotImplementedException

		End Sub

		Public Overrides Sub InitSqlDb()

			' A new context is created for each form; ClosedSqlDb disposes it.
			SqlDb = New ContextSql

		End Sub

		Public Overrides Sub ShownOleDb()

			Throw New NotImplementedException

		End Sub

		Public Overrides Sub ClosedOleDb()

			Throw New NotImplementedException

		End Sub

		Public Overrides Sub ClosedSqlDb()

			SqlDb.Dispose()

		End Sub

		Public Overrides Sub SaveOleDb()

			Throw New NotImplementedException

		End Sub

		Public Overrides Sub SaveSqlDb()

			SqlDb.SaveChanges()
			' RefreshData re-applies the Deleted filter, so a row just flagged by Ctrl+Delete
			' disappears after saving.
			_gc1v1.RefreshData()

		End Sub

		Public Sub OnRefresh()

			Throw New NotImplementedException

		End Sub

#End Region ' Public

#Region " Private "

		Private Function GetQuery() As BindingList(Of Incident)

			' Load fills the context's Local cache. ToBindingList returns a list kept in sync with
			' Local, so rows added in the grid become Added entities.
			NarcIdController.GetIncidents(SqlDb).Load()
			GetQuery = SqlDb.Incidents.Local.ToBindingList

		End Function

		Private Sub GC1V1_InitNewRow(sender As Object, e As InitNewRowEventArgs)

			' New rows get the current operator and local time before the user edits them.
			_gc1v1.SetRowCellValue(e.RowHandle, "AddBy", OperatorName)
			_gc1v1.SetRowCellValue(e.RowHandle, "AddDate", Now)

		End Sub

		Private Sub GC1V1_RowUpdated(sender As Object, e As RowObjectEventArgs)

			Dim LView As GridView
			Dim iRecord As Incident

			LView = DirectCast(sender, GridView)
			' Only rows that are not still Added get Modify stamps. A row inserted and not yet
			' saved keeps only its Add fields. After the save, a later edit sets ModifyBy and
			' ModifyDate.
			If TypeOf e.Row Is Incident AndAlso SqlDb.Entry(DirectCast(e.Row, Incident)).State <> EntityState.Added Then

				iRecord = DirectCast(e.Row, Incident)
				iRecord.ModifyBy = OperatorName
				iRecord.ModifyDate = Now

			End If

			' Saves on every row commit, whether or not stamps were set.
			SaveChanges()

		End Sub

		Sub GC1V1_KeyDown(sender As Object, e As KeyEventArgs)

			Dim GView As GridView
			Dim Record As Incident

			GView = CType(sender, GridView)
			Record = CType(GView.GetFocusedRow, Incident)
			' e.Modifiers = Keys.Control requires Ctrl alone, so Ctrl+Shift+Delete is ignored.
			' AndAlso skips the dialog when no row is focused.
			If e.KeyCode = Keys.Delete And e.Modifiers = Keys.Control AndAlso Record IsNot Nothing AndAlso
			FormHelper.ModalYesNo("Delete record?") = DialogResult.Yes Then
				Record.Deleted = True
				SaveChanges()
			End If

		End Sub

		''' <summary>
		''' ModifyDate is nullable because it stays empty until the first edit. Details keeps its
		''' default caption.
		''' </summary>
		Shared Sub EditorCols(e As IColumnViewSettings(Of Incident))

			With e.Columns
				.Add(Of String)(Function(a) a.IncidentNumber, "Incident Number")
				.Add(Of Date)(Function(a) a.IncidentDate, Sub(b)
															b.Caption = "Incident Date"
															ColsHelper.PriralixDate(b)
														End Sub)
				.Add(Of String)(Function(a) a.Details)
				.Add(Of String)(Function(a) a.AddBy, "Add By")
				.Add(Of Date)(Function(a) a.AddDate, Sub(b)
														b.Caption = "Add Date"
														ColsHelper.PriralixDate(b)
													End Sub)
				.Add(Of String)(Function(a) a.ModifyBy, "Modify By")
				.Add(Of Date?)(Function(a) a.ModifyDate, Sub(b)
															b.Caption = "Modify Date"
															ColsHelper.PriralixDate(b)
														End Sub)
			End With

		End Sub

#End Region ' Private

#End Region ' Methods

#Region " Threading "

		Public Overrides Async Sub ShownSqlDb()

			Dim Res As BindingList(Of Incident)

			FormHelper.InvokeIfNeeded(Me, Sub() _gc1v1.ShowLoadingPanel())

			' GetQuery runs on the thread pool so the loading panel stays responsive while the
			' query runs.
			Res = Await Task.Run(AddressOf GetQuery)
			' Hiding the panel and binding the result are marshalled back to the form's thread.
			FormHelper.InvokeIfNeeded(Me, Sub()
											_gc1v1.HideLoadingPanel()
											_gc1.DataSource = Res
										End Sub)

		End Sub

#End Region ' Threading

	End Class ' NarcIdIncidentsForm

End Namespace
