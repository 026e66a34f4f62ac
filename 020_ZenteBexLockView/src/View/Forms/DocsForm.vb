' Presents five read-only reference tables in tabs: lock products, exportable command codes,
' access types, latch connectors and prox card formats, with a ribbon to export a table or switch
' its column set. SetupLayout builds the ribbon, passes the grids to TabbedSimpleLayout through
' the nested dictionaries, configures each grid's typed columns through the shared column methods
' and wires the buttons. ShowTable fills every grid from in-memory helper lists and is called by
' both InitOleDb and InitSqlDb, so the content does not depend on the active backend. The ribbon
' handlers act on whichever grid the selected tab holds, located through GetSelectedTab.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Codez
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Public Class DocsForm
        Inherits NavigationPageFormTemplate

#Region "Ribbon Controls"
        ''' <summary>
        ''' The ribbon's Manager hands out the ids for the buttons below, and field initializers run
        ''' in declaration order, so this field must stay above the buttons and the status bar.
        ''' </summary>
        Private ReadOnly _rb As New RibbonControl With {
            .ToolbarLocation = RibbonQuickAccessToolbarLocation.Hidden}
        ''' <summary>
        ''' Bound to the ribbon and parented to the form during construction; SetupLayout gives it
        ''' one empty static item.
        ''' </summary>
        Private _rbs As New RibbonStatusBar With {
            .Ribbon = _rb,
            .Parent = Me}
        Private ReadOnly _pg1 As New RibbonPage("Home")
        Private ReadOnly _gr1 As New RibbonPageGroup("Action")
        Private ReadOnly _gr2 As New RibbonPageGroup("View")
        ''' <summary>
        ''' GetNewItemId gives each button its own id within the shared manager.
        ''' </summary>
        Private ReadOnly _ac1 As New BarLargeButtonItem(_rb.Manager, "Export") With {
            .Id = _rb.Manager.GetNewItemId,
            .Glyph = My.Resources.Export_32x32}
        Private ReadOnly _ac2 As New BarLargeButtonItem(_rb.Manager, "First Column") With {
            .Id = _rb.Manager.GetNewItemId,
            .Glyph = My.Resources.ColumnsOne_32x32,
            .Hint = "Show first column only."}
        Private ReadOnly _ac3 As New BarLargeButtonItem(_rb.Manager, "All Columns") With {
            .Id = _rb.Manager.GetNewItemId,
            .Glyph = My.Resources.ColumnsThree_32x32,
            .Hint = "Show all columns."}
#End Region

#Region "Properties"
        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection
        Public Overrides Property SqlDb As ContextSql
        ''' <summary>
        ''' Both backends are flagged as supported, matching the two Init overrides that each call
        ''' ShowTable.
        ''' </summary>
        Public Overrides Property Facts As New FormFacts With {
            .HasAccessSupport = True,
            .HasMsSqlSupport = True}
        Public Overrides ReadOnly Property Title As String = "Concepts and Documentation"
        Public Overrides ReadOnly Property InitSize As New Size(800, 600)
#End Region

#Region "Grid Controls"
        ''' <summary>
        ''' Each grid starts with no data source; the view field next to it reads MainView at once,
        ''' so it must stay below its grid field.
        ''' </summary>
        Private ReadOnly _gc1 As GridControl = FormHelper.PriralixDataControl(Nothing, True)
        Private ReadOnly _gc1v1 As GridView = _gc1.MainView
        Private ReadOnly _gc2 As GridControl = FormHelper.PriralixDataControl(Nothing, True)
        Private ReadOnly _gc2v1 As GridView = _gc2.MainView
        Private ReadOnly _gc3 As GridControl = FormHelper.PriralixDataControl(Nothing, True)
        Private ReadOnly _gc3v1 As GridView = _gc3.MainView
        Private ReadOnly _gc4 As GridControl = FormHelper.PriralixDataControl(Nothing, True)
        Private ReadOnly _gc4v1 As GridView = _gc4.MainView
        Private ReadOnly _gc5 As GridControl = FormHelper.PriralixDataControl(Nothing, True)
        Private ReadOnly _gc5v1 As GridView = _gc5.MainView
#End Region

#Region "Tabbed Table Layout"
        ''' <summary>
        ''' Each tab holds exactly one grid under a single key, which is the shape GetSelectedTab
        ''' expects when it takes the first item of the selected page.
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"", _gc1}
        }

        Private ReadOnly _group2 As New Dictionary(Of String, Control) From {
            {"", _gc2}
        }

        Private ReadOnly _group3 As New Dictionary(Of String, Control) From {
            {"", _gc3}
        }

        Private ReadOnly _group4 As New Dictionary(Of String, Control) From {
            {"", _gc4}
        }

        Private ReadOnly _group5 As New Dictionary(Of String, Control) From {
            {"", _gc5}
        }

        ''' <summary>
        ''' Tab captions are paired with grids out of numeric order, for example "Access Types"
        ''' shows _gc3 and "Products" shows _gc1; ShowTable and the column setup follow the grid
        ''' numbers, not the tab names.
        ''' </summary>
        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Access Types", _group3},
            {"Latch Connectors", _group4},
            {"Products", _group1},
            {"Prox Card Formats", _group5},
            {"More Window Codes", _group2}
        }
#End Region

#Region "Setup Layout"
        ''' <summary>
        ''' Add the control to the UI that is defined here
        ''' </summary>
        Public Overrides Sub SetupLayout()
            _rbs.ItemLinks.Add(New BarStaticItem)
            _gr1.ItemLinks.AddRange(New BarItem() {_ac1})
            _gr2.ItemLinks.AddRange(New BarItem() {_ac2, _ac3})

            _pg1.Groups.AddRange(New RibbonPageGroup() {_gr1, _gr2})
            _rb.Pages.Add(_pg1)
            ' Builds the tabs inside Lc; GetSelectedTab later assumes Lc.Root's first item is the
            ' TabbedGroup created here.
            TabbedSimpleLayout.Init(Lc, _groups)
            Controls.AddRange({Lc, _rb})

            ' ProductsCols defines the typed columns; master view mode is then turned off so
            ' product rows do not expand into detail views.
            _gc1v1.With(Of IxlaLix.Product.ILock)(AddressOf ProductsCols)
            _gc1v1.VertScrollVisibility = ScrollVisibility.Always
            _gc1v1.BestFitColumns()
            _gc1v1.OptionsDetail.EnableMasterViewMode = False

            ' FwCode is a collection, so its cell text is replaced by the entries joined with
            ' commas, e.g. two entries x and y show as "x,y". The list source index is converted
            ' to a row handle to fetch the underlying row object.
            AddHandler _gc1v1.CustomColumnDisplayText, Sub(sender, e)
                                                           Dim row As IxlaLix.Product.ILock = _gc1v1.GetRow(_gc1v1.GetRowHandle(e.ListSourceRowIndex))
                                                           If e.Column.FieldName = "FwCode" Then _
                                                           e.DisplayText = String.Join(",", row.FwCode)
                                                       End Sub

            ' Command codes get only a code and a description column.
            _gc2v1.With(Of ICode)(AddressOf CodeCols)
            _gc2v1.VertScrollVisibility = ScrollVisibility.Always
            _gc2v1.BestFitColumns()

            _gc3v1.With(Of IxlaLix.Helper.AccessType)(AddressOf AccessTypesCols)
            _gc3v1.VertScrollVisibility = ScrollVisibility.Always
            _gc3v1.BestFitColumns()

            _gc4v1.With(Of IxlaLix.Helper.LatchConnector)(AddressOf LatchConnectorCols)
            _gc4v1.VertScrollVisibility = ScrollVisibility.Always
            _gc4v1.BestFitColumns()

            _gc5v1.With(Of IxlaLix.Prox.ProxItem)(AddressOf ProxCardFormatsCols)
            _gc5v1.VertScrollVisibility = ScrollVisibility.Always
            _gc5v1.BestFitColumns()
            _gc5v1.OptionsDetail.EnableMasterViewMode = False

            ' ReaderTypes is joined with the generic overload, so each ProxReaderType value is
            ' rendered by its own ToString and separated by commas.
            AddHandler _gc5v1.CustomColumnDisplayText, Sub(sender, e)
                                                           Dim row As IxlaLix.Prox.ProxItem = _gc5v1.GetRow(_gc5v1.GetRowHandle(e.ListSourceRowIndex))
                                                           If e.Column.FieldName = "ReaderTypes" Then _
                                                           e.DisplayText = String.Join(Of IxlaLix.Prox.ProxReaderType)(",", row.ReaderTypes)
                                                       End Sub

            ' Buttons are wired last, after every grid already has its columns.
            AddHandler _ac1.ItemClick, AddressOf OnExport
            AddHandler _ac2.ItemClick, AddressOf OnMinView
            AddHandler _ac3.ItemClick, AddressOf OnMaxView
        End Sub
        ''' <summary>
        ''' Load, Shown and FormClosed are forwarded to the template's handlers, which dispatch to
        ''' the backend-specific overrides.
        ''' </summary>
        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
            OnLoad()
        End Sub
        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            OnShown()
        End Sub
        Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            OnFormClosed()
        End Sub
        Private Sub MeFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        End Sub
#End Region

#Region "Override Form Events"
        ''' <summary>
        ''' Both backends load the same static lists, so neither connection is used to read data.
        ''' </summary>
        Public Overrides Sub InitOleDb()
            ShowTable()
        End Sub
        Public Overrides Sub InitSqlDb()
            ShowTable()
        End Sub
        ''' <summary>
        ''' Each query is materialized with ToList, so the grid receives a fixed list sorted by its
        ''' key field. Only commands marked IsExportable reach the codes tab, ordered by Code.
        ''' </summary>
        Public Sub ShowTable()
            _gc1.DataSource = (From e In IxlaLix.Helper.ProductHelper.LockProducts
                               Order By e.Ssn).ToList
            _gc2.DataSource = (From e In MoreWindowsController.Cmds Where e.IsExportable Order By e.Code).ToList
            _gc3.DataSource = (From e In IxlaLix.Helper.ProductHelper.AccessTypes Order By e.Code).ToList
            _gc4.DataSource = (From e In IxlaLix.Helper.ProductHelper.LatchConnectors Order By e.Name).ToList
            ' Prox formats are sorted by Key, which is also the first column defined for that
            ' grid.
            _gc5.DataSource = (From e In IxlaLix.Helper.ProxHelper.ProxList Order By e.Key).ToList
        End Sub
        Public Overrides Async Sub ShownOleDb()
        End Sub
        Public Overrides Async Sub ShownSqlDb()
        End Sub
        Public Overrides Sub ClosedOleDb()
        End Sub
        Public Overrides Sub ClosedSqlDb()
        End Sub
        Public Overrides Sub SaveOleDb()
        End Sub
        Public Overrides Sub SaveSqlDb()
        End Sub
#End Region

#Region "Setup Grid Columns (All Grids)"
        ''' <summary>
        ''' Each Add takes a lambda selecting a property and creates its column in the listed order;
        ''' the first column is the only one OnMinView leaves visible.
        ''' </summary>
        Private Shared Sub AccessTypesCols(e As DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of IxlaLix.Helper.AccessType))
            With e.Columns
                .Add(Function(a) a.Code)
                .Add(Function(a) a.CodeCsv)
                .Add(Function(a) a.Label)
                .Add(Function(a) a.Description)
            End With
        End Sub
        ''' <summary>
        ''' Code comes first, so the First Column view keeps the code and hides the description.
        ''' </summary>
        Private Shared Sub CodeCols(e As DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of ICode))
            With e.Columns
                .Add(Function(a) a.Code)
                .Add(Function(a) a.Description)
            End With
        End Sub
        ''' <summary>
        ''' Name is first, matching the sort in ShowTable.
        ''' </summary>
        Private Shared Sub LatchConnectorCols(e As DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of IxlaLix.Helper.LatchConnector))
            With e.Columns
                .Add(Function(a) a.Name)
                .Add(Function(a) a.Value)
                .Add(Function(a) a.Resistance)
                .Add(Function(a) a.ShortName)
            End With
        End Sub
        ''' <summary>
        ''' Ssn is first, matching ShowTable's ordering, so the First Column view of products shows
        ''' only the Ssn.
        ''' </summary>
        Private Shared Sub ProductsCols(e As DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of IxlaLix.Product.ILock))
            With e.Columns
                .Add(Function(a) a.Ssn)
                .Add(Function(a) a.Type)
                .Add(Function(a) a.LockTypeChar)
                .Add(Function(a) a.Name)
                .Add(Function(a) a.NameLabel)
                .Add(Function(a) a.NameLockEdit)
                .Add(Function(a) a.NameLatchType)
                .Add(Function(a) a.FwCode)
                .Add(Function(a) a.FwFilenamePrefix)
                .Add(Function(a) a.MaxUsers)
                .Add(Function(a) a.MaxUsersEfi)
                .Add(Function(a) a.MaxLatches)
                .Add(Function(a) a.HasLowBattProtection)
                .Add(Function(a) a.HasResistor)
                .Add(Function(a) a.HasSplitter)
                .Add(Function(a) a.HasNetwork)
                .Add(Function(a) a.HasDisplay)
                .Add(Function(a) a.IsDylan)
                .Add(Function(a) a.IsFlexLion)
                .Add(Function(a) a.IsServo)
                .Add(Function(a) a.IsMultiServo)
                .Add(Function(a) a.IsHub)
                .Add(Function(a) a.IsMetro)
                .Add(Function(a) a.IsNarcId)
                .Add(Function(a) a.GetMemoryChip)
                .Add(Function(a) a.HasAlarmWarning)
                .Add(Function(a) a.MA)
                .Add(Function(a) a.LockIndex)
            End With
        End Sub
        ''' <summary>
        ''' ReaderTypes is a collection whose display text is set by the CustomColumnDisplayText
        ''' handler in SetupLayout.
        ''' </summary>
        Private Shared Sub ProxCardFormatsCols(e As DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of IxlaLix.Prox.ProxItem))
            With e.Columns
                .Add(Function(a) a.Key)
                .Add(Function(a) a.ID)
                .Add(Function(a) a.Description)
                .Add(Function(a) a.HasFacilityUserSupport)
                .Add(Function(a) a.HasFacilityCodeSupport)
                .Add(Function(a) a.HasPinDecodeSupport)
                .Add(Function(a) a.IsFacilityCodeRequired)
                .Add(Function(a) a.ReaderTypes)
            End With
        End Sub
#End Region

#Region "Ribbon Controls Events"

#Region "Exporter"
        ''' <summary>
        ''' Exports the grid on the selected tab, using the form title as the document title; any
        ''' exception is shown in a modal error message instead of propagating.
        ''' </summary>
        Private Sub OnExport(sender As Object, e As System.EventArgs)
            Try
                Dim gc = GetSelectedTab()
                PrintHelper.SendToPrintExport(gc, Title)
            Catch ex As Exception
                FormHelper.ModalMsgError(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Hides every column after the first in collection order, e.g. on the products tab only
        ''' Ssn stays visible. A layout or view of unexpected shape raises an exception that is
        ''' caught and shown.
        ''' </summary>
        Private Sub OnMinView(sender As Object, e As EventArgs)
            Dim columns As GridColumnCollection
            Try
                columns = TryCast(GetSelectedTab.MainView, GridView).Columns
                For Each col In columns.Skip(1)
                    col.Visible = False
                Next
            Catch ex As Exception
                FormHelper.ModalMsgError(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Makes every column visible again, undoing OnMinView for the selected grid only; the
        ''' other tabs keep their current column state.
        ''' </summary>
        Private Sub OnMaxView(sender As Object, e As EventArgs)
            Dim columns As GridColumnCollection
            Try
                columns = TryCast(GetSelectedTab.MainView, GridView).Columns
                For Each col As GridColumn In columns
                    col.Visible = True
                Next
            Catch ex As Exception
                FormHelper.ModalMsgError(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Walks the layout tree: the root's first item as the TabbedGroup, the selected page's
        ''' first item as a LayoutControlItem, and its control as the grid. If the layout has a
        ''' different shape, the call fails here or in the column handlers, whose catch blocks show
        ''' the error.
        ''' </summary>
        Private Function GetSelectedTab() As GridControl
            Return TryCast(TryCast(TryCast(Lc.Root.Items.First, TabbedGroup).SelectedTabPage.Items.First, LayoutControlItem).Control, GridControl)
        End Function

#End Region

#End Region
    End Class
End Namespace
