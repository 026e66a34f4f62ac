' Shows operator accounts in a grid that is edited in place through an editor control, reading and
' writing either through an OLE DB adapter and DataSet or through an Entity Framework context.
' SetupLayout builds the layout, columns and grid handlers. The Load, Shown and FormClosed
' handlers hand off to the template's OnLoad, OnShown and OnFormClosed, while the overrides at the
' end supply the backend-specific open, fill, save and close steps. After each row edit,
' RowUpdated stamps audit fields, runs a changed password through NewCrypt and saves. A second
' form sets up two empty groups with three dialog buttons.
Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Data.OleDb
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports DevExpress.Data
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Forms.UserControls
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms
    <DesignerCategory("")>
    Public Class OperatorEditorForm
        Inherits NavigationPageFormTemplate

        ' <editor-fold defaultstate="collapsed" desc="NavigationPageFormTemplate">

        Public Overrides Property OleDb As OleDbConnection
        Public Overrides Property SqlDb As ContextSql
        ''' <summary>
        ''' Both Access and MS SQL support are declared, so either the OleDb routines or the SqlDb
        ''' routines below can serve this form.
        ''' </summary>
        Public Overrides Property Facts As New FormTemplates.FormFacts With {
        .HasAccessSupport = True,
        .HasMsSqlSupport = True}
        Public Overrides ReadOnly Property Title As String = "Operator Editor"
        Public Overrides ReadOnly Property InitSize As New Size(600, 400)

        ' </editor-fold>

        Private _da As InterfaceUserAccess 'MVP Data Adapter
        Private ReadOnly _ds As New DataSet 'MVP DataSet
        Private ReadOnly _gc1 As DevExpress.XtraGrid.GridControl = FormHelper.PriralixDataControl(Nothing, False)
        ''' <summary>
        ''' The grid's main view is captured when the form is constructed, and all columns and
        ''' handlers are attached to this view.
        ''' </summary>
        Private _gc1V1 As GridView = _gc1.MainView

        ''' <summary>
        ''' These are the integer values kept in the Acl field, and AclItems pairs each one with its
        ''' display text.
        ''' </summary>
        Public Structure Acl
            Public Const Standard As Integer = 0
            Public Const Notifier As Integer = 1
            Public Const NarcId As Integer = 2
        End Structure

        ''' <summary>
        ''' Serves as the data source for the Access lookup column, with Id as the stored value and
        ''' Name as the visible text.
        ''' </summary>
        Public Shared ReadOnly AclItems As New List(Of AclItem) From {
        New AclItem() With {.Name = "Standard", .Id = Acl.Standard},
        New AclItem() With {.Name = "Audit Trail/Compliance Dashboard Rights Only", .Id = Acl.Notifier},
        New AclItem() With {.Name = "NarcID/Audit Trail Only", .Id = Acl.NarcId}
    }

#Region "GroupSettings"

        ''' <summary>
        ''' The grid sits under an empty key, and _groups places this group under the "Operators"
        ''' caption for TopDownFillGroupLayout.Init.
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"", _gc1}
        }

        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
        {"Operators", _group1}
    }

#End Region

#Region "InitLayout"

        ''' <summary>
        ''' The layout must exist and be added to Controls before the grid view is joined to its
        ''' inline editor and given its columns.
        ''' </summary>
        Public Overrides Sub SetupLayout()
            'init grop control layouts
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

            'add layout control to the controls of the form
            Controls.Add(Lc)

            'GridView
            GridViewUnite(_gc1V1, New UserControls.OperatorEditorControl(_gc1V1), GridEditingMode.EditFormInplace)

            ' Each password column gets its own masked editor, so typed characters appear as
            ' asterisks.
            Dim crTxCol = New RepositoryItemTextEdit With {.PasswordChar = "*"c}
            Dim crtxRepCol As New RepositoryItemTextEdit With {.PasswordChar = "*"c}
            ' When the Acl value matches no item, the cell shows "Select One".
            Dim crAccCol As New RepositoryItemLookUpEdit With {
            .DataSource = AclItems,
            .ValueMember = "ID",
            .DisplayMember = "Name",
            .NullText = "Select One"
        }
            ' Username, Password and Acl bind to stored fields, while PasswordRepeat is an
            ' unbound, hidden string column that is available only to the editor.
            Dim columns As GridColumn() = {
            New GridColumn() With {
                .Caption = "Name",
                .FieldName = "Username",
                .Visible = True
            },
            New GridColumn() With {
                .Caption = "Password",
                .ColumnEdit = crTxCol,
                .FieldName = "Password",
                .Visible = True
            },
            New GridColumn() With {
                .Caption = "Repeat Password",
                .ColumnEdit = crtxRepCol,
                .FieldName = "PasswordRepeat",
                .UnboundType = UnboundColumnType.String,
                .Visible = False
            },
            New GridColumn() With {
                .Caption = "Access",
                .ColumnEdit = crAccCol,
                .FieldName = "Acl",
                .Visible = True
            }
        }

            _gc1V1.Columns.AddRange(columns)
            ' Column widths are fitted only after every column has been added.
            _gc1V1.BestFitColumns()

            'events handlers
            AddHandler _gc1V1.InvalidRowException, AddressOf Me.GridView_InvalidRowException
            ' The GridView_* handlers belong to the base template, and the InitNewRow and
            ' RowUpdated handlers are defined below.
            AddHandler _gc1V1.KeyDown, AddressOf Me.GridView_KeyDown
            AddHandler _gc1V1.RowDeleted, AddressOf Me.GridView_RowDeleted
            AddHandler _gc1V1.RowDeleting, AddressOf Me.GridView_RowDeleting
            AddHandler _gc1V1.InitNewRow, AddressOf gc1v1_InitNewRow
            AddHandler _gc1V1.RowUpdated, AddressOf gc1v1_RowUpdated
        End Sub

#End Region

#Region "OnLoad/Shown/Unload"

        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
            OnLoad()
        End Sub

        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            OnShown()
            ' Clearing the selection after OnShown means no row starts out selected.
            _gc1V1.ClearSelection()
        End Sub

        Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            OnFormClosed()
            ' The grid is unbound before the DataSet is emptied, so the grid never shows a table
            ' while it is being cleared.
            _gc1.DataSource = Nothing
            _ds.Clear()

        End Sub

        Private Sub MeFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        End Sub

#End Region

#Region "GridView1 Events"

        ''' <summary>
        ''' A new row defaults to Acl.Standard (0), so the lookup shows "Standard" instead of
        ''' "Select One".
        ''' </summary>
        Private Sub gc1v1_InitNewRow(sender As Object, e As InitNewRowEventArgs)
            Dim gv As GridView = CType(sender, GridView)
            gv.SetRowCellValue(e.RowHandle, gv.Columns("Acl"), Acl.Standard)
        End Sub

        ''' <summary>
        ''' Handles both data sources: InterfaceUser entities from the SQL path and DataRowView rows
        ''' from the OLE DB path, then saves either way.
        ''' </summary>
        Private Sub gc1v1_RowUpdated(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowObjectEventArgs)
            Dim gv As GridView = CType(sender, GridView)
            If TypeOf e.Row Is InterfaceUser Then
                Dim updateChanged As InterfaceUser = CType(e.Row, InterfaceUser)
                updateChanged.ModifyDateTime = DateTime.Now
                updateChanged.ModifyUser = OperatorName
                ' A newly typed password is replaced by the NewCrypt result before saving, so the
                ' stored column holds that output rather than the entered text.
                Dim entry = SqlDb.Entry(updateChanged)
                ' A detached or added entity is new, and IsModified means the password was
                ' retyped. For example, renaming an existing user leaves IsModified false, so the
                ' already-encrypted value is kept as it is.
                If entry.State = EntityState.Detached OrElse entry.State = EntityState.Added OrElse
                    entry.Property("Password").IsModified Then
                    updateChanged.Password = NewCrypt(updateChanged.Password)
                End If
            ElseIf TypeOf e.Row Is DataRowView Then
                Dim updateChanged As DataRowView = CType(e.Row, DataRowView)
                updateChanged("ModifyDateTime") = DateTime.Now
                updateChanged("ModifyUser") = OperatorName
                ' A row with no Original version is new. Otherwise the password is re-encrypted
                ' only when its current value differs from the last accepted one.
                If Not updateChanged.Row.HasVersion(DataRowVersion.Original) OrElse
                    Not Equals(updateChanged.Row("Password", DataRowVersion.Original), updateChanged.Row("Password")) Then
                    updateChanged("Password") = NewCrypt(CType(updateChanged("Password"), String))
                End If
            End If
            ' Every completed row edit is written straight away, so no batch of pending changes
            ' builds up.
            SaveChanges()
        End Sub

#End Region

#Region "DB Routines Imp"

        ''' <summary>
        ''' The connection stays open for the life of the form, and ClosedOleDb closes it.
        ''' </summary>
        Public Overrides Sub InitOleDb()
            'open connection
            OleDb = New OleDbConnection(OleDbConnString)
            OleDb.Open()
        End Sub

        Public Overrides Sub InitSqlDb()
            'open connection
            SqlDb = New ContextSql()
        End Sub

        Public Overrides Sub ClosedOleDb()
            'close connections
            OleDb.Close()

        End Sub

        Public Overrides Sub ClosedSqlDb()
            'close connections
            SqlDb.Dispose()
        End Sub

        ''' <summary>
        ''' AcceptChanges runs after Update so that the saved, encrypted password becomes the
        ''' Original version, which lets the next RowUpdated detect only fresh changes.
        ''' </summary>
        Public Overrides Sub SaveOleDb()
            'save changes
            _da.Adapter.Update(_ds, _da.TableStruct.TableName)
            _ds.AcceptChanges()
        End Sub

        Public Overrides Sub SaveSqlDb()
            SqlDb.SaveChanges()
        End Sub

        ''' <summary>
        ''' Async Sub runs without being awaited. The adapter is created and filled on a worker
        ''' thread, and InvokeIfNeeded moves the panel and binding work back onto the UI thread.
        ''' </summary>
        Public Overrides Async Sub ShownOleDb()
            FormHelper.InvokeIfNeeded(Me, Sub() _gc1V1.ShowLoadingPanel())
            Dim table As DataTable = Await Task.Run(Function()
                                                        _da = New InterfaceUserAccess(OleDb)
                                                        _da.Adapter.Fill(_ds, _da.TableStruct.TableName)
                                                        ' The DataSet holds only the table that was just
                                                        ' filled, so the first table is that one.
                                                        Return _ds.Tables(0)
                                                    End Function)
            FormHelper.InvokeIfNeeded(Me, Sub()
                                              _gc1V1.HideLoadingPanel()
                                              _gc1.DataSource = table
                                          End Sub)
        End Sub

        ''' <summary>
        ''' The query is built on the calling thread, and ToListAsync runs inside Task.Run, whose
        ''' awaited task unwraps to the finished list.
        ''' </summary>
        Public Overrides Async Sub ShownSqlDb()
            Dim interfaceUsers = SqlDb.InterfaceUsers
            FormHelper.InvokeIfNeeded(Me, Sub() _gc1V1.ShowLoadingPanel())
            'seeting data source
            Dim res As List(Of InterfaceUser) = Await Task.Run(Function() interfaceUsers.ToListAsync())
            FormHelper.InvokeIfNeeded(Me, Sub()
                                              _gc1V1.HideLoadingPanel()
                                              _gc1.DataSource = res
                                          End Sub)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Pairs the display name with the Acl integer for the lookup editor.
    ''' </summary>
    Public Structure AclItem
        Public Property Name As String
        Public Property Id As Integer
    End Structure

    <DesignerCategory("")>
    Public Class ExampleForm
        Inherits FormTemplates.BaseFormTemplate

#Region " Layout Controls "

        Private ReadOnly _group1 As New Dictionary(Of String, Control)

        Private ReadOnly _group2 As New Dictionary(Of String, Control)

        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"GROUP1", _group1},
            {"GROUP2", _group2}
        }

#End Region

#Region " Welcome "

        Public Overrides ReadOnly Property Title As String
            Get
                Return "Title"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(400, 600) 'Default Form Size
            End Get
        End Property

        ''' <summary>
        ''' Builds two empty groups and then assigns Cancel, OK and Yes buttons before the layout is
        ''' added to the form.
        ''' </summary>
        Public Overrides Sub SetupLayout()
            'layouts/settings configuration goes here

            'init grop control layouts
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, True)

            'Assign Custom Buttons settings
            TopDownFillGroupLayout.AssignButtons(Lc, New DialogResult() {DialogResult.Cancel, DialogResult.OK, DialogResult.Yes})

            'add layout control to the controls of the form
            Controls.Add(Lc)
        End Sub

#End Region ' Welcome

#Region " Form Events "

        ''' <summary>
        ''' These form event handlers do no work of their own.
        ''' </summary>
        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load

        End Sub

        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
        End Sub

        Private Sub MeUnload(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        End Sub

        Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        End Sub

#End Region

    End Class
End Namespace
