' Shows a grid of entry log records, loaded either from an Access database through OleDb or from a
' SQL database through an Entity Framework context, depending on IsAccessDb. The constructor
' builds the grid and the group dictionary that SetupLayout hands to the layout. Load opens the
' connection or context, Shown starts the load, and FormClosed releases them. On the SQL path a
' DevExpress instant feedback source asks SqlGetQueryable for a query filtered by the shared
' ShowMe, SessionId and Username fields. On the Access path a data adapter fills a DataSet on a
' worker task, and both paths end in AfterDataLoad, which binds the grid.
Imports System.Data.Entity
Imports System.Data.OleDb
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports DevExpress.Data.Linq

Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Public Class LockAuditTrailForm
        Inherits BaseFormTemplate

#Region "Members"
        ''' <summary>
        ''' Selects the filter SqlGetQueryable applies: Session matches rows on SessionId, User
        ''' matches rows on Username.
        ''' </summary>
        Public Enum KeyShowMe
            Session
            User
        End Enum

        ''' <summary>
        ''' Rows whose StatusCode equals this value are left out by both SQL filters.
        ''' </summary>
        Const StatusCodeC1 As String = "C1"

        Private _conn As OleDbConnection
        Private _db As ContextSql
        Private _da As EntryLogAccess
        Private ReadOnly _ds As New DataSet

        Private ReadOnly _gc1 As GridControl
        Private ReadOnly _gc1v1 As GridView

        Private ReadOnly _group1 As Dictionary(Of String, Control)

        Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control))

        ''' <summary>
        ''' These are Shared, so every instance reads the values set on the class at the moment its
        ''' query is built.
        ''' </summary>
        Public Shared SessionId As String = ""
        Public Shared Username As String = ""

        Public Shared ShowMe As KeyShowMe = KeyShowMe.Session
#End Region

#Region "Base Form"

        Public Overrides ReadOnly Property Title As String
            Get
                Return "Lock Audit Trail Archive"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(800, 600)
            End Get
        End Property

        Public Overrides Sub SetupLayout()

            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

            'assign the tool bars --- null to hide
            TopDownFillGroupLayout.AssignButtons(Lc, New DialogResult() {DialogResult.Yes})

            Controls.Add(Lc)

            _gc1.UseEmbeddedNavigator = True
            Dim colDateOfEntry = New GridColumn With {
                    .Caption = "Date of Entry",
                    .FieldName = "DateOfEntry"
                }
            colDateOfEntry.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            colDateOfEntry.DisplayFormat.FormatString = "M/d/yy"

            Dim colTimeOfEntry = New GridColumn With {
                    .Caption = "Time of Entry",
                    .FieldName = "TimeOfEntry"
                }
            colTimeOfEntry.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            colTimeOfEntry.DisplayFormat.FormatString = "hh:mm:ss tt"
            colTimeOfEntry.OptionsFilter.AllowFilter = False

            Dim columns = New List(Of GridColumn) From {
                    New GridColumn With {.Caption = "Lock Name", .FieldName = "LockSN"},
                    New GridColumn With {.Caption = "User Name", .FieldName = "Username"},
                    New GridColumn With {.Caption = "Type of Access", .FieldName = "TypeofAccess"},
                    New GridColumn With {.Caption = "Status", .FieldName = "Status"},
                    New GridColumn With {.Caption = "Event Notes", .FieldName = "ExtraData"},
                    colDateOfEntry,
                    colTimeOfEntry
                }
            columns.ForEach(Sub(c) c.Visible = True)

            ' Relies on AssignButtons having created a control named Yes; First throws if no
            ' control has that name.
            With TryCast(Controls.Find("Yes", True).First, BaseButton)
                .Text = "Print/Export"
                AddHandler .Click, AddressOf btnPrint_Click
            End With

            AddHandler _gc1v1.RowClick, AddressOf RowClick
            AddHandler _gc1v1.CustomColumnDisplayText, AddressOf CustomColumnDisplayText

            _gc1v1.Columns.AddRange(columns.ToArray())
        End Sub

        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load

            ' The connection stays open for the life of the form and is closed in MeUnload.
            If IsAccessDb Then
                _conn = New OleDbConnection(OleDbConnString)
                _conn.Open()
            Else
                _db = New ContextSql
            End If

        End Sub

        ''' <summary>
        ''' Loading waits for Shown, so the grid is already on screen when its loading panel
        ''' appears.
        ''' </summary>
        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            DataLoad()
        End Sub

        Private Sub MeUnload(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            If _db IsNot Nothing Then _db.Dispose()
            If _conn IsNot Nothing Then _conn.Close()
        End Sub

        Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        End Sub
        Private Sub RowClick(sender As Object, e As RowClickEventArgs)
        End Sub

        Private Sub CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs)
            If e.Column.FieldName = "Status" Then
                ' Mid is 1-based, so this takes characters 6 to 9. A text shorter than 6
                ' characters yields an empty string and is shown unchanged. Only when those four
                ' characters are revd is the text replaced by DecryptLogReviewed's result.
                Dim resStr = Mid(e.DisplayText, 6, 4)
                If resStr = "revd" Then
                    e.DisplayText = DecryptLogReviewed(e.DisplayText)
                End If
            End If
        End Sub
#End Region

#Region "Data"

        Private Sub DataLoad()
            If IsAccessDb Then
                DataLoadAccess()
            Else
                DataLoadSql()
            End If

            ' DataLoadAccess returns to this point at its first Await, so on the Access path this
            ' runs before the table is bound.
            _gc1v1.ClearSelection()
        End Sub

        Private Sub SqlGetQueryable(sender As Object, args As GetQueryableEventArgs)
            ' The instant feedback source raises this whenever it needs a query, and the filter
            ' values are read at that moment.
            Dim query As IQueryable(Of EntryLog) = _db.EntryLogs
            If ShowMe = KeyShowMe.Session Then
                query = query.Where(Function(el) el.StatusCode <> StatusCodeC1 And el.SessionID = SessionId)
            ElseIf ShowMe = KeyShowMe.User Then
                query = query.Where(Function(el) el.StatusCode <> StatusCodeC1 And el.Username = Username)
            End If

            ' Descending RecordID puts the highest record IDs first.
            query = query.OrderByDescending(Function(e) e.RecordID)

            args.QueryableSource = query
            ' The context travels in Tag so that SqlDismissQueryable can dispose it when the
            ' source releases the query.
            args.Tag = _db
        End Sub

        Private Sub SqlDismissQueryable(sender As Object, args As GetQueryableEventArgs)
            TryCast(args.Tag, ContextSql).Dispose()
        End Sub

#End Region

#Region "Events"

        Private Sub btnPrint_Click(sender As Object, e As EventArgs)
            PrintHelper.SendToPrintExport(Lc, Controls, Title)
        End Sub

#End Region

#Region "Methods"

        Private Sub AfterDataLoad(dataSource As Object)
            ' Both loaders finish here. The loading panel is hidden even on the SQL path, which
            ' does not show it in this form. Columns are best-fitted after binding so that their
            ' widths reflect the bound values.
            FormHelper.InvokeIfNeeded(Me,
                                      Sub()
                                          _gc1v1.HideLoadingPanel()
                                          _gc1.DataSource = dataSource
                                          _gc1v1.BestFitColumns()
                                      End Sub)
        End Sub


        Private Async Sub DataLoadSql()

            ' KeyExpression names the field the source uses to identify rows, so RecordID values
            ' must be unique.
            Dim dataSource As New EntityInstantFeedbackSource With {.KeyExpression = "RecordID"}

            AddHandler dataSource.GetQueryable, AddressOf SqlGetQueryable
            AddHandler dataSource.DismissQueryable, AddressOf SqlDismissQueryable

            ' The source is bound at once, and rows are fetched later through SqlGetQueryable.
            AfterDataLoad(dataSource)

        End Sub

        Private Async Sub DataLoadAccess()
            FormHelper.InvokeIfNeeded(Me,
                                      Sub()
                                          _gc1v1.ShowLoadingPanel()
                                      End Sub)

            Dim dt As DataTable
            ' Filling runs on a pool thread so the form stays responsive; after the Await, the
            ' returned table is bound.
            dt = Await Task.Run(Function()
                                    _da = New EntryLogAccess(_conn)
                                    _da.Adapter.Fill(_ds, _da.TableStruct.TableName)
                                    ' Fill puts rows into the table named by TableStruct in _ds.
                                    ' Tables(0) is that table because nothing else is added to _ds
                                    ' here.
                                    Return _ds.Tables(0)
                                End Function)

            AfterDataLoad(dt)
        End Sub

        Public Sub New()
            ' The grid and the groups are built here because their ReadOnly fields can only be
            ' assigned in the constructor, and SetupLayout reads them.
            _gc1 = FormHelper.PriralixDataControl(Nothing, True)
            _gc1v1 = _gc1.MainView
            _group1 = New Dictionary(Of String, Control) From {
                    {"Grid", _gc1}
                }

            _groups = New Dictionary(Of String, Dictionary(Of String, Control)) From
                      {
                          {
                              "Grid",
                              _group1
                          }
                      }
        End Sub

#End Region

    End Class
End Namespace
