' Shows archived lock entry-log records in a read-only, multi-select grid and lets the user open
' one record's session or delete the selected records. IsAccessDb decides the store: Load opens
' either an OleDb connection or a ContextSql context, Shown fills the grid from that store, and
' FormClosed releases it. Both load paths run the query on a worker task, then bind the result,
' clear the selection and refresh the button captions. Deletion is handed to
' AuditArchiveController with the same store and is followed by a full reload.
Imports System.Data.Entity
Imports System.Data.OleDb
Imports System.Threading.Tasks
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Controllers
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms
    <Global.System.ComponentModel.DesignerCategoryAttribute("")>
    Partial Public Class AuditArchiveForm
        Inherits BaseFormTemplate

        Private _btn1 As BaseButton
        Private _btn2 As BaseButton
        Private _btn3 As BaseButton
        ''' <summary>
        ''' Only one of _conn and _db is set, chosen in MeLoad by IsAccessDb; the other stays
        ''' Nothing for the form's lifetime.
        ''' </summary>
        Private _conn As OleDbConnection
        Private _db As ContextSql
        Private _gc1 As GridControl
        Private _gc1v1 As GridView
        Private ReadOnly _group1 As Dictionary(Of String, Control)
        ''' <summary>
        ''' Group name mapped to its controls for TopDownFillGroupLayout.Init; here there is a
        ''' single "Grid" group holding only the grid.
        ''' </summary>
        Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control))

        Public Sub New()
            _gc1 = FormHelper.PriralixDataControl(Nothing, False)
            _gc1v1 = DirectCast(_gc1.MainView, GridView)

            _group1 = New Dictionary(Of String, Control) _
            From {
                {"Grid", _gc1}
            }
            _groups = New Dictionary(Of String, Dictionary(Of String, Control)) _
            From {
                {"Grid", _group1}
            }
        End Sub

        Public Overrides ReadOnly Property Title() As String
            Get
                Return "Lock Audit Trail Archive"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize() As Size
            Get
                Return New Size(600, 600)
            End Get
        End Property

        ''' <summary>
        ''' Lc is added to Controls before Controls.Find runs because Find searches this form's
        ''' control tree, and First throws when no button with that name is found.
        ''' </summary>
        Public Overrides Sub SetupLayout()
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

            ' The lookups below expect buttons named Yes, No and Cancel for these results: Yes
            ' becomes View, No becomes Delete and Cancel closes the form.
            TopDownFillGroupLayout.AssignButtons(Lc,
                New DialogResult() {DialogResult.Cancel, DialogResult.No, DialogResult.Yes})

            Controls.Add(Lc)

            _gc1v1.OptionsBehavior.Editable = False
            _gc1v1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False
            _gc1v1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.True

            ' Multi-select lets Delete act on several rows at once, while View uses only the first
            ' selected row.
            _gc1v1.OptionsSelection.MultiSelect = True
            _gc1v1.OptionsView.NewItemRowPosition = NewItemRowPosition.None

            _btn1 = TryCast(Controls.Find("Yes", True).First, BaseButton)
            _btn2 = TryCast(Controls.Find("No", True).First, BaseButton)
            _btn3 = TryCast(Controls.Find("Cancel", True).First, BaseButton)
            PaintButtons()

            AddHandler _gc1v1.RowClick, AddressOf RowClick

            AddHandler _btn1.Click, Sub() LogView()

            AddHandler _btn2.Click, Sub() LogDelete()

            AddHandler _btn3.Click, Sub() Close()

            ' FieldName values must match both the EntryLogHistory properties bound in the SQL
            ' path and the columns selected in the Access query.
            Dim cLockName = New GridColumn With {
                .Caption = "Lock Name",
                .FieldName = "LockName",
                .Visible = True
            }
            Dim cDtLastRead = New GridColumn With {
                .Caption = "Date & Time of Read",
                .FieldName = "DateTimeRead",
                .Visible = True
            }
            Dim cols As New List(Of GridColumn) From {cLockName, cDtLastRead}

            With cDtLastRead.DisplayFormat
                .FormatType = DevExpress.Utils.FormatType.DateTime
            End With

            _gc1v1.Columns.AddRange(cols.ToArray)
        End Sub

        ''' <summary>
        ''' Load fires before Shown, so the connection or context exists by the time DataLoad runs.
        ''' </summary>
        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
            If IsAccessDb Then
                _conn = New OleDbConnection(OleDbConnString)
                _conn.Open()
            Else
                _db = New ContextSql
            End If
        End Sub

        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            DataLoad()
        End Sub

        ''' <summary>
        ''' The null checks skip the store that MeLoad did not create.
        ''' </summary>
        Private Sub MeUnload(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            If _db IsNot Nothing Then _db.Dispose()
            If _conn IsNot Nothing Then _conn.Close()
        End Sub

        Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) _
            Handles Me.FormClosing
        End Sub

        ''' <summary>
        ''' The caption follows the selection count. For example, three selected rows give "Delete
        ''' (3)", and after a reload clears the selection it reads "Delete (0)".
        ''' </summary>
        Private Sub PaintButtons()
            Dim iCount = _gc1v1.SelectedRowsCount
            _btn1.Text = "View"
            _btn2.Text = $"Delete ({iCount})"
            Lc.Refresh()
        End Sub

        Private Sub RowClick(sender As Object, e As RowClickEventArgs)
            PaintButtons()
        End Sub

        Private Sub DataLoad()
            If IsAccessDb Then
                DataLoadAccess()
            Else
                DataLoadSql()
            End If
        End Sub

        Private Sub LogDelete()
            ' With nothing selected there is nothing to delete, so no prompt is shown.
            If _gc1v1.SelectedRowsCount = 0 Then Return

            If FormHelper.ModalYesNo(
                "Are you sure you want to permanently delete the " & _
                "selected history log(s)?") = DialogResult.No Then _
                Return

            If IsAccessDb Then
                ' The Access path passes the GridControl and the SQL path passes the GridView,
                ' each with the store opened in MeLoad.
                AuditArchiveController.LogDeleteAccess(_conn, _gc1)
            Else
                AuditArchiveController.LogDelete(_db, _gc1v1)
            End If

            ' Reloading removes the deleted rows from the grid and resets the Delete count.
            DataLoad()
        End Sub

        ''' <summary>
        ''' Only the first selected row is opened, because Exit For ends the loop after one pass;
        ''' with no selection nothing happens.
        ''' </summary>
        Private Sub LogView()
            For Each row As Integer In _gc1v1.GetSelectedRows.Clone
                ' Maps the view's row handle to the index in the bound list or table, so sorting
                ' or filtering in the grid still picks the right record.
                Dim i = _gc1v1.GetDataSourceRowIndex(row)
                Dim sSessionId As String
                If IsAccessDb Then
                    ' DataSource is a DataTable here and a List of EntryLogHistory in the SQL
                    ' path, as set by the two load methods.
                    sSessionId = _gc1.DataSource.Rows(i)("SessionID")
                Else
                    sSessionId = TryCast(_gc1.DataSource(i), EntryLogHistory).SessionID
                End If
                ' The user setting picks the viewer: LockAuditTrailForm in session mode, or
                ' frmEntryLog with the session ID in its Tag after an "L".
                If My.Settings.aLockAuditTrailForm Then
                    LockAuditTrailForm.SessionId = sSessionId
                    LockAuditTrailForm.ShowMe = LockAuditTrailForm.KeyShowMe.Session
                    LockAuditTrailForm.Show(Me)
                Else
                    frmEntryLog.Tag = "L" & sSessionId
                    frmEntryLog.Show(1, Nothing)
                End If
                Exit For
            Next row
        End Sub

        Private Async Sub DataLoadSql() 'NOTE: Breaks .NET standards
            ' This only builds the query; it executes when ToListAsync is called on the worker
            ' task below.
            Dim dbs = _db.
                EntryLogHistories.Where(Function(h) h.Archived = True)
            FormHelper.InvokeIfNeeded(Me, Sub() _gc1v1.ShowLoadingPanel())
            Dim infos = Await Task.Run(Function() dbs.ToListAsync)
            FormHelper.InvokeIfNeeded(Me, Sub()
                                              _gc1v1.HideLoadingPanel()
                                              _gc1.DataSource = infos
                                              _gc1v1.ClearSelection()
                                              PaintButtons()
                                          End Sub)
        End Sub

        Private Async Sub DataLoadAccess() 'NOTE: Breaks .NET standards
            FormHelper.InvokeIfNeeded(Me, Sub() _gc1v1.ShowLoadingPanel())
            ' The query runs on a worker task through the connection opened in MeLoad and fills a
            ' DataSet whose first table is bound to the grid.
            Dim infos = Await Task.Run(Function()
                                           ' Only archived rows are read. SessionID feeds LogView,
                                           ' while LockName and DateTimeRead fill the two grid
                                           ' columns.
                                           Dim sQuery _
                                               = "SELECT SessionID, RecordID, DateTimeRead, LockName FROM EntryLogHistory " & _
                                               "WHERE Archived = True"
                                           Dim da = New OleDbDataAdapter(sQuery, _conn)
                                           Dim ds = New DataSet
                                           da.Fill(ds)
                                           Return ds.Tables(0)
                                       End Function)
            FormHelper.InvokeIfNeeded(Me, Sub()
                                              _gc1v1.HideLoadingPanel()
                                              _gc1.DataSource = infos
                                              _gc1v1.ClearSelection()

                                              PaintButtons()
                                          End Sub)
        End Sub
    End Class
End Namespace
