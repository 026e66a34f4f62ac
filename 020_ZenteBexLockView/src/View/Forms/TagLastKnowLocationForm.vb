' Lists drug log records for one tag number, newest event first, in a single grid bound to an
' instant feedback source. The tag is fixed at construction and used as a filter inside the query
' handler. SetupLayout lays out the grid, defines its columns and attaches the query handler. The
' Shown handler then creates the database context and binds the source, so queries start only
' after the context exists. When the form closes it disposes the source and then the context.
Imports System.Data.OleDb
Imports DevExpress.Data.Linq
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Public Class TagLastKnowLocationForm
        Inherits BaseFormTemplate

        '#####################################################
        ' Class Specific
        Private ReadOnly _tagNumber As String

        ' Declarations
        ' Part 1 - Data Grid
        Private ReadOnly _gc1 As GridControl
        Private ReadOnly _gc1V1 As GridView

        '############
        ' Db
        Private WithEvents _db As ContextSql

        '#############
        ' Form
        Public Overrides ReadOnly Property Title As String
            Get
                Return "Last Know Location"
            End Get
        End Property
        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(800, 400)
            End Get
        End Property

        ''' <summary>
        ''' The tagNumber argument fixes the filter for the life of the form, and no member changes
        ''' it afterwards.
        ''' </summary>
        Public Sub New(tagNumber As String)
            _gc1 = FormHelper.PriralixDataControl(Nothing, True)
            _gc1V1 = _gc1.MainView
            _feedStandard = New EntityInstantFeedbackSource With {.KeyExpression = "ID"}
            _group1 = New Dictionary(Of String, Control) From {
                {"Grid", _gc1}
            }
            _groups = New Dictionary(Of String, Dictionary(Of String, Control)) From {
                {"Audit Trail", _group1}
            }

            _tagNumber = tagNumber
        End Sub

        Public Overrides Sub SetupLayout()
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

            Controls.Add(Lc)


            ' Grid 1
            _gc1V1.With(AddressOf EditorCols)
            ' Attaching here puts the handler in place before MeShown binds the source.
            AddHandler _feedStandard.GetQueryable, AddressOf SqlGetQueryable
        End Sub


        '#####################################################
        ' Controls
        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
        End Sub

        Private Sub SqlGetQueryable(sender As Object, e As GetQueryableEventArgs)
            ' Rows are filtered by exact tag match before ordering, so only this tag's rows come
            ' back, newest first. The handler reads _db, which MeShown sets before binding the
            ' grid.
            e.QueryableSource = NarcIdController.DrugLogsUnion(_db).Where(Function(f) f.TagNumber = _tagNumber).OrderByDescending(Function(f) f.EventDate)
        End Sub

        Private Sub MeUnload(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            ' The source is disposed before the context it queries.
            _feedStandard.Dispose()
            _db.Dispose()
        End Sub

        '###############################################
        '   Sources
        '###############################################
        Private ReadOnly _feedStandard As EntityInstantFeedbackSource

        '#############################################
        ' Cols
        '############################################# 

        Private ReadOnly _group1 As Dictionary(Of String, Control)

        Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control))

        ''' <summary>
        ''' Unlike the audit trail form, these columns include no ID, incident or insert date field.
        ''' </summary>
        Public Shared Sub EditorCols(e As DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of DrugLogCommon))
            With e.Columns
                .Add(Of String)(Function(a) a.TagNumber)
                .Add(Of String)(Function(a) a.Username)
                .Add(Of String)(Function(a) a.Status)
                .Add(Of Date)(Function(a) a.EventDate, AddressOf ColsHelper.PriralixDate)
                .Add(Of String)(Function(a) a.LockSN)
                .Add(Of String)(Function(a) a.LockName)
                .Add(Of String)(Function(a) a.LockLocation)
            End With
        End Sub

        '#####################################################
        ' Methods
        Private Async Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            ' The context must exist before binding, because binding makes the source call
            ' SqlGetQueryable, which reads _db.
            _db = New ContextSql()
            _gc1.DataSource = _feedStandard
        End Sub

    End Class

End Namespace
