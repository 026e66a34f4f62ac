' Shows the firmware records from the SQL context in an editable grid on a navigation page form.
' SetupLayout puts the grid in one layout group, attaches an in-place edit form, defines the
' columns and wires the row event handlers. ShownSqlDb loads the firmware set, ordered by
' hardware, on a worker task and then binds it on the UI thread. A new row starts with its update
' target set to all, and each committed row edit calls SaveChanges. The OleDb hooks only open and
' close a connection, and no data passes through it in this form.
Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Data.OleDb
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Forms.UserControls
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms
    ''' <summary>
    ''' Exception that keeps a reference to the control its message concerns, so a handler can find
    ''' the control from the exception.
    ''' </summary>
    Public Class ControlCriticalException
        Inherits Exception

        Public Sub New(ctrl As System.Windows.Forms.Control, msg As String)
            MyBase.New(msg)
            Control = ctrl
        End Sub

        Public Property Control As System.Windows.Forms.Control
    End Class

    ''' <summary>
    ''' Same shape as ControlCriticalException: a message plus the control it refers to.
    ''' </summary>
    Public Class ControlInfoException
        Inherits Exception

        Public Sub New(ctrl As System.Windows.Forms.Control, msg As String)
            MyBase.New(msg)
            Control = ctrl
        End Sub

        Public Property Control As System.Windows.Forms.Control
    End Class

    <DesignerCategory("")>
    Public Class FirmwareManagerForm
        Inherits NavigationPageFormTemplate

        ''' <summary>
        ''' ApplyTo values stored on each firmware row. OpAll and OpNone are the keys of the Update
        ''' column's lookup list, and OpAll is the value a new row starts with.
        ''' </summary>
        Const OpAll = ""
        Const OpNone = "Halted"
        Const OpOne = "SN"

        ''' <summary>
        ''' Each entry pairs a hardware key with a display name. ExLsFirmware.ToString joins them,
        ''' for example as "AMEF - Galletec".
        ''' </summary>
        Private ReadOnly _firmwares As New List(Of ExLsFirmware) From {
        New ExLsFirmware With {.Key = "AMEF", .Val = "Galletec"},
        New ExLsFirmware With {.Key = "AMEFm", .Val = "Galletec Hub32"},
        New ExLsFirmware With {.Key = "UEL3", .Val = "eLock4"},
        New ExLsFirmware With {.Key = "SNX5", .Val = "DortaTro"},
        New ExLsFirmware With {.Key = "OEM1", .Val = "OEM"},
        New ExLsFirmware With {.Key = "CAB1", .Val = "Cabinet"},
        New ExLsFirmware With {.Key = "CAB1x", .Val = "Cab15K"},
        New ExLsFirmware With {.Key = "E150", .Val = "e150"},
        New ExLsFirmware With {.Key = "O150", .Val = "o150"},
        New ExLsFirmware With {.Key = "CAB1m", .Val = "Cabinet Hub32"}
    }

        Private _OleDb As OleDbConnection

        ''' <summary>
        ''' Backs the template's connection property with a field. InitOleDb sets it and ClosedOleDb
        ''' uses it, so it must be set before the form closes.
        ''' </summary>
        Public Overrides Property OleDb As OleDbConnection
            Get
                Return _OleDb
            End Get
            Set
                _OleDb = Value
            End Set
        End Property

        Private _SqlDb As ContextSql

        Public Overrides Property SqlDb As ContextSql
            Get
                Return _SqlDb
            End Get
            Set
                _SqlDb = Value
            End Set
        End Property

        Public Overrides Property Facts As FormFacts = New FormFacts With {.HasAccessSupport = False, .HasMsSqlSupport = True}

        'My components declaration
        Private ReadOnly _gc1 As GridControl = FormHelper.PriralixDataControl(Nothing, False)

        ''' <summary>
        ''' The grid's main view is cast once at construction. If it is not a GridView, the cast
        ''' throws while the form is being created.
        ''' </summary>
        Private ReadOnly _gc1v1 As GridView = CType(_gc1.MainView, GridView)

        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"", _gc1}
        }

        ''' <summary>
        ''' Maps a group caption to its controls by label. The one group, "Available Firmwares",
        ''' holds the grid under an empty label, and TopDownFillGroupLayout.Init builds the layout
        ''' from this map.
        ''' </summary>
        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {
                "Available Firmwares", _group1
            }
        }
        'Me title and startup size
        Public Overrides ReadOnly Property Title As String
            Get
                Return "Firmware Manager"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(600, 600)
            End Get
        End Property

        'Data grid tab
        Public Overrides Sub SetupLayout()
            'Me main layout
            TopDownFillGroupLayout.Init(Lc, _groups, New List(Of Integer), False)

            Controls.Add(Lc)

            'Setup data grid 1st tabs
            GridViewUnite(_gc1v1, New FirmwareManagerControl(_gc1v1), GridEditingMode.EditFormInplace)

            ' Columns bind by FieldName to the lsFirmware properties. RevDate stays bound but
            ' hidden. The lookup source is a list of KeyValuePair, so "Key" stores the constant
            ' and "Value" is shown: a row whose ApplyTo is OpNone displays "None".
            _gc1v1.Columns.AddRange({
                New GridColumn With {
                    .Caption = "Type",
                    .FieldName = "Hardware",
                    .Visible = True
                },
                New GridColumn With {
                    .Caption = "Info",
                    .FieldName = "RevString",
                    .Visible = True
                },
                New GridColumn With {
                    .Caption = "RevDate",
                    .FieldName = "RevDate",
                    .Visible = False
                },
                New GridColumn With {
                    .Caption = "Update",
                    .FieldName = "ApplyTo",
                    .ColumnEdit = New RepositoryItemLookUpEdit With {
                        .DataSource = (New Dictionary(Of String, String) From {
                            {OpAll, "All"},
                            {OpNone, "None"}
                        }).ToList(),
                        .ValueMember = "Key",
                        .DisplayMember = "Value"
                        },
                    .Visible = True
                }
            })
            ' These handlers are attached after the columns exist, because gc1v1_InitNewRow looks
            ' up the ApplyTo column by its field name.
            AddHandler _gc1v1.InvalidRowException, AddressOf GridView_InvalidRowException
            AddHandler _gc1v1.KeyDown, AddressOf GridView_KeyDown
            AddHandler _gc1v1.RowDeleted, AddressOf GridView_RowDeleted
            AddHandler _gc1v1.RowDeleting, AddressOf GridView_RowDeleting
            AddHandler _gc1v1.InitNewRow, AddressOf gc1v1_InitNewRow
            AddHandler _gc1v1.RowUpdated, AddressOf gc1v1_RowUpdated
        End Sub

        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
            OnLoad()
        End Sub

        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            OnShown()
            ' Clears the selection after the template's shown logic, so the form opens with no row
            ' selected.
            _gc1v1.ClearSelection()
        End Sub

        Public Overrides Sub InitOleDb()
            ' ClosedOleDb closes this same connection object, so a connection opened here stays
            ' open until the form closes.
            OleDb = New OleDbConnection(OleDbConnString)
            OleDb.Open()
        End Sub

        Public Overrides Sub InitSqlDb()
            ' Each form gets its own context. ShownSqlDb queries it, SaveSqlDb saves it and
            ' ClosedSqlDb disposes it, so edits to the entities it returned can reach the
            ' database.
            SqlDb = New ContextSql()
        End Sub

        Public Overrides Sub ClosedOleDb()
            OleDb.Close()
        End Sub

        Public Overrides Sub ClosedSqlDb()
            SqlDb.Dispose()
        End Sub

        Public Overrides Sub SaveOleDb()
        End Sub

        Public Overrides Sub SaveSqlDb()
            SqlDb.SaveChanges()
        End Sub

        Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        End Sub

        Private Sub gc1v1_InitNewRow(sender As Object, e As InitNewRowEventArgs)
            Dim v = CType(sender, GridView)
            ' A new row gets OpAll here, so its Update cell shows "All" before the user picks a
            ' value.
            v.SetRowCellValue(e.RowHandle, v.Columns("ApplyTo"), OpAll)
        End Sub

        Private Sub gc1v1_RowUpdated(sender As Object, e As RowObjectEventArgs)
            Dim v = CType(sender, GridView)
            ' Each committed row edit is saved straight away rather than held until the form
            ' closes.
            SaveChanges()
        End Sub

        Public Overrides Async Sub ShownOleDb()
        End Sub

        Public Overrides Async Sub ShownSqlDb()
            ' The query comes from the form's own context, so the listed entities are tracked and
            ' grid edits to them are written on save.
            Dim dbFirmware = SqlDb.lsFirmwares

            Dim iFirmware As List(Of lsFirmware)

            FormHelper.InvokeIfNeeded(Me, Sub() _gc1v1.ShowLoadingPanel())

            ' Task.Run unwraps the task returned by ToListAsync, so the Await yields the finished
            ' list.
            iFirmware = Await Task.Run(Function() dbFirmware.OrderBy(Function(e) e.Hardware).ToListAsync)

            ' Binding is marshalled to the UI thread because the code after the Await may run
            ' elsewhere. BestFitColumns runs after binding so the column widths fit the loaded
            ' values.
            FormHelper.InvokeIfNeeded(Me, Sub()
                                              _gc1v1.HideLoadingPanel()
                                              _gc1.DataSource = iFirmware
                                              _gc1v1.BestFitColumns()
                                          End Sub)
        End Sub

    End Class

    ''' <summary>
    ''' Holds a hardware key, its display name and an optional firmware entity. ToString gives the
    ''' combined text for display.
    ''' </summary>
    Friend Class ExLsFirmware
        Public Property Key As String
        Public Property Val As String
        Public Property Lsf As lsFirmware

        Public Overrides Function ToString() As String
            Dim nl = " - "
            ' Empty or missing parts are dropped before joining. Key "AMEF" with Val "Galletec"
            ' gives "AMEF - Galletec", and a blank Val gives just "AMEF".
            Return String.Join(nl, {Key, Val}.Where(Function(e) Not StrHelper.IsNothingOrEmpty(e)).ToList)
        End Function

    End Class

End Namespace
