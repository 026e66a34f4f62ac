' Shows a grid of drug log records from the SQL context, newest event first, inside one fill
' layout group with a single Print/Export button. The constructor builds the grid, an instant
' feedback source keyed on ID and the group map. SetupLayout lays these out and configures the
' columns. The Shown path hooks the source's query handler and binds the source to the grid; the
' closed path disposes the context and unbinds the grid. Only the SQL hooks do work, and every
' Access hook is empty.
Imports System.Data.OleDb
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.Data.Linq
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Public Class NarcIdAuditTrailForm
        Inherits NavigationPageFormTemplate

        ' Toolbar buttons
        Private _buttonPrint As BaseButton

        ' Declarations
        ' Part 1 - Data Grid
        Private ReadOnly _gc1 As GridControl
        Private ReadOnly _gc1v1 As GridView

        '############
        ' General
        Public Overrides Property OleDb As OleDbConnection
        ''' <summary>
        ''' Created in InitSqlDb, read by the query handler each time the source asks for data, and
        ''' disposed in ClosedSqlDb.
        ''' </summary>
        Public Overrides Property SqlDb As ContextSql
        Public Overrides Property Facts As FormTemplates.FormFacts

        '#############
        ' Form
        Public Overrides ReadOnly Property Title As String
            Get
                Return "NarcID Audit Trail"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(400, 600)
            End Get
        End Property

        Public Sub New()
            ' The grid is built here so the layout map below can hold it, and its MainView is kept
            ' as the GridView that column setup works on.
            _gc1 = FormHelper.PriralixDataControl(Nothing, True)
            _gc1v1 = _gc1.MainView
            ' Declares SQL as the only supported backend for this form.
            Facts = New FormTemplates.FormFacts() With {
                .HasAccessSupport = False,
                .HasMsSqlSupport = True
            }
            ' Rows are identified by their ID property, and the source stays unbound until
            ' ShownSqlDb attaches the query handler.
            _feedStandard = New EntityInstantFeedbackSource With {.KeyExpression = "ID"}
            _group1 = New Dictionary(Of String, Control) From {
                {"Grid", _gc1}
            }
            ' One group titled Audit Trail holds one control named Grid, and
            ' TopDownFillGroupLayout builds the layout from this map.
            _groups = New Dictionary(Of String, Dictionary(Of String, Control)) From {
                {"Audit Trail", _group1}
            }
        End Sub

        Public Overrides Sub SetupLayout()
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

            ' Adds a Yes dialog button, which the toolbar step below finds by the name Yes and
            ' relabels as Print/Export, so the two steps must stay in step.
            TopDownFillGroupLayout.AssignButtons(Lc, {DialogResult.Yes})
            Controls.Add(Lc)

            ' Grid 1
            _gc1v1.With(AddressOf EditorCols)
            _gc1v1.OptionsView.ShowFooter = True
            ' Columns are looked up by field name, so EditorCols must already have run, and an
            ' unknown name fails here. The grid sort repeats the query's newest-first order.
            _gc1v1.Columns("EventDate").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
            ' The footer count hangs on TagNumber, so with 12 loaded rows the footer reads 12
            ' records.
            _gc1v1.Columns("TagNumber").SummaryItem.Collection.Add(New GridColumnSummaryItem With {
                .SummaryType = DevExpress.Data.SummaryItemType.Count,
                .DisplayFormat = "{0} records"
            })

            'Toolbar
            _buttonPrint = TryCast(Controls.Find("Yes", True).First, BaseButton)
            ' First throws when no control named Yes exists, so this depends on the AssignButtons
            ' call in this method.
            _buttonPrint.Text = "Print/Export"
            AddHandler _buttonPrint.Click, AddressOf btnPrint_Click

            ' Formatting
            AddHandler _gc1v1.ShowFilterPopupDate, AddressOf ColsHelper.PriralixHideFutureDateFilters
        End Sub


        '#####################
        ' Controls
        '#####################
        ' Events
        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
            OnLoad()
        End Sub

        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            OnShown()
        End Sub

        ''' <summary>
        ''' The grid is unbound after the template's close step, so it no longer references the
        ''' feedback source or its rows.
        ''' </summary>
        Private Sub MeFormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            OnFormClosed()
            ' Clear the grid in order to avoid a weird memory predicament
            _gc1.DataSource = Nothing
        End Sub
        Private Sub MeClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        End Sub

        '#####################
        ' Db
        '#####################
        Public Overrides Sub InitOleDb()
            ' No Access
        End Sub
        Public Overrides Sub InitSqlDb()
            SqlDb = New ContextSql()
        End Sub

        Public Overrides Sub ShownOleDb()
            ' No Access
        End Sub
        Public Overrides Sub ShownSqlDb()
            ' The handler is attached before the source is bound, so the first load already runs
            ' SqlGetQueryableStandard. Running this method twice would attach the handler a second
            ' time.
            AddHandler _feedStandard.GetQueryable, AddressOf SqlGetQueryableStandard
            _gc1.DataSource = _feedStandard
        End Sub

        Public Overrides Sub ClosedOleDb()
            ' No Access
        End Sub
        Public Overrides Sub ClosedSqlDb()
            ' After this the feedback source can no longer query the context.
            SqlDb.Dispose()
        End Sub

        Public Overrides Sub SaveOleDb()
            ' No Access
        End Sub
        Public Overrides Sub SaveSqlDb()
        End Sub

        ' General
        Public Sub OnRefresh()
            ' Refresh makes the source ask for its queryable again through GetQueryable. Any
            ' exception is discarded and never reaches the caller.
            Try
                _feedStandard.Refresh()
            Catch ex As Exception
                ' Nothing
            End Try
        End Sub

        '#############################
        ' Sources
        '#############################
        Private ReadOnly _feedStandard As EntityInstantFeedbackSource

        '   _feedStandard
        Private Sub SqlGetQueryableStandard(sender As Object, e As GetQueryableEventArgs)
            ' The query comes from NarcIdController over this form's context and is ordered newest
            ' event first.
            e.QueryableSource = NarcIdController.DrugLogsUnion(SqlDb).OrderByDescending(Function(f) f.EventDate)

            ' The context travels with the queryable in Tag, so a later handler that receives the
            ' same event args can reach it.
            e.Tag = SqlDb
        End Sub

        '##############
        ' Buttons
        Private Sub btnPrint_Click(sender As Object, e As EventArgs)
            ' The whole layout and its controls go to the print/export helper under the form
            ' title.
            PrintHelper.SendToPrintExport(Lc, Controls, Title)
        End Sub
        ''' <summary>
        ''' Returns the live view, so column or filter changes a caller makes apply to this grid.
        ''' </summary>
        Public Function GetView() As GridView
            Return _gc1v1
        End Function

        '#############################################
        ' Cols
        '############################################# 
        Private ReadOnly _group1 As Dictionary(Of String, Control)

        Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control))

        ''' <summary>
        ''' Shared and driven only by the settings passed in, so it reads no form state.
        ''' </summary>
        Public Shared Sub EditorCols(e As DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of DrugLogCommon))
            With e.Columns
                .Add(Of Integer)(Function(a) a.ID,
                                 Sub(a)
                                     ' ID is registered as a column, but VisibleIndex -1 keeps it
                                     ' out of the visible layout.
                                     a.VisibleIndex = -1
                                 End Sub)
                .Add(Of String)(Function(a) a.TagNumber)
                ' Both date columns use the same PriralixDate setup from ColsHelper.
                .Add(Of Date)(Function(a) a.EventDate, AddressOf ColsHelper.PriralixDate)
                .Add(Of String)(Function(a) a.Username)
                .Add(Of String)(Function(a) a.Status)
                .Add(Of String)(Function(a) a.IncidentNumber)
                .Add(Of String)(Function(a) a.LockName)
                .Add(Of String)(Function(a) a.TypeOfAccess)
                .Add(Of String)(Function(a) a.LockSN)
                .Add(Of String)(Function(a) a.LockLocation)
                .Add(Of Date)(Function(a) a.InsertDate, AddressOf ColsHelper.PriralixDate)
            End With
        End Sub

    End Class
End Namespace
