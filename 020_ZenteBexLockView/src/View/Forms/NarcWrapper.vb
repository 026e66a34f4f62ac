' Three navigation-page forms share one template, each supplying Title, InitSize, SetupLayout and
' the database hooks, and forwarding Load, Shown and FormClosed to the template's OnLoad, OnShown
' and OnFormClosed. The dashboard form gets locks from LocksController through SqlDb and wraps
' each one in a DeviceTile flagged by whether its last poll is under a day old. It binds that list
' to a tile grid and writes a colored summary line to a label. GetQuery reads SqlDb, so InitSqlDb
' must create the context before ShownSqlDb runs. The settings form shows one property grid over a
' new settings object, and the read-write form arranges four property grids with
' TabbedSimpleLayout.
Imports System.Data.Entity
Imports DevExpress.XtraLayout.Utils
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.lvupdate.Controllers

' ReSharper disable once CheckNamespace
Namespace View.Forms

    <System.ComponentModel.DesignerCategory("")>
    Public Class NarcIdSystemForm
        Inherits FormTemplates.NavigationPageFormTemplate

        ''' <summary>
        ''' Grid that fills its layout cell; its tile view is not created here but in SetupLayout.
        ''' </summary>
        Private ReadOnly _gc1 As New DevExpress.XtraGrid.GridControl With {
            .Dock = DockStyle.Fill
        }
        ''' <summary>
        ''' Typed handle on the grid's tile view, assigned in SetupLayout; it stays Nothing until
        ''' then, and the ItemCustomize handler reads through it.
        ''' </summary>
        Private _gc1V1 As DevExpress.XtraGrid.Views.Tile.TileView

        ''' <summary>
        ''' Summary label; GetQuery sets its text, with size and color markup, from a worker thread
        ''' via Invoke.
        ''' </summary>
        Private ReadOnly _lbl As DevExpress.XtraEditors.LabelControl = Helpers.FormHelper.PriralixLabelAboutControl("", DevExpress.Utils.HorzAlignment.Center)

#Region "Tile"

        ''' <summary>
        ''' The dotted FieldName binds through DeviceTile.Lock to the lock's LockName.
        ''' </summary>
        Private ReadOnly _col1 As DevExpress.XtraGrid.Columns.TileViewColumn =
                New DevExpress.XtraGrid.Columns.TileViewColumn With {
                    .AllowSummaryMenu = True,
                    .Caption = "Lock Name",
                    .FieldName = "Lock.LockName",
                    .Visible = True
                }

        Private ReadOnly _col2 As DevExpress.XtraGrid.Columns.TileViewColumn =
                New DevExpress.XtraGrid.Columns.TileViewColumn With {
                    .Caption = "Lock SN",
                    .FieldName = "Lock.LockSN",
                    .Visible = True
                }

        ''' <summary>
        ''' Bound to the Boolean DeviceTile.IsInSync; SetupLayout makes this the checked column, so
        ''' a tile's check state shows whether the lock polled within the last day.
        ''' </summary>
        Private ReadOnly _col3 As DevExpress.XtraGrid.Columns.TileViewColumn =
                New DevExpress.XtraGrid.Columns.TileViewColumn With {
                    .Caption = "Is In Sync",
                    .FieldName = "IsInSync",
                    .Visible = True
                }

        ''' <summary>
        ''' Has no FieldName, so it carries no data; it only gives the tile template a column to
        ''' hang the static image element on.
        ''' </summary>
        Private ReadOnly _col4 As DevExpress.XtraGrid.Columns.TileViewColumn =
                New DevExpress.XtraGrid.Columns.TileViewColumn With {
                    .Caption = "Image",
                    .Visible = True
                }

#End Region

#Region "Nav"

        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection

        Public Overrides Property SqlDb As ContextSql

        Public Overrides Property Facts As New FormTemplates.FormFacts With {
            .HasAccessSupport = False,
            .HasMsSqlSupport = False
        }

        ''' <summary>
        ''' Inner keys name the controls and outer keys name the groups that
        ''' TopDownFillGroupLayout.Init builds.
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"_Summary", _lbl}}

        Private ReadOnly _group2 As New Dictionary(Of String, Control) From {
            {"_Overview", _gc1}}

        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Summary", _group1},
            {"Dashboard", _group2}}

#End Region

        Public Sub New()

        End Sub

#Region "Subclassing Properties"

        Public Overrides ReadOnly Property Title As String
            Get
                Return "NarcID Dashboard"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(400, 600)
            End Get
        End Property

#End Region

#Region "Subclassing Methods"

        Public Overrides Sub SetupLayout()


            ' The view is built around this grid and set as MainView before any column or template
            ' element is added to it.
            _gc1.MainView = New DevExpress.XtraGrid.Views.Tile.TileView(_gc1)
            _gc1V1 = TryCast(_gc1.MainView, DevExpress.XtraGrid.Views.Tile.TileView)

            ' Columns are added before ColumnSet and TileTemplate reference them.
            _gc1V1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {_col1, _col2, _col3, _col4})


            _gc1V1.ColumnSet.CheckedColumn = _col3

            _gc1V1.OptionsTiles.AllowItemHover = False
            _gc1V1.OptionsTiles.AllowPressAnimation = False
            _gc1V1.OptionsTiles.ItemSize = New Size(200, 100)
            _gc1V1.OptionsTiles.LayoutMode = DevExpress.XtraGrid.Views.Tile.TileViewLayoutMode.Default
            _gc1V1.OptionsTiles.Orientation = Orientation.Vertical

            ' The template places the name top-left, the serial bottom-left and the image
            ' middle-left; IsInSync has no element of its own and appears only through the checked
            ' column.
            _gc1V1.TileTemplate.Add(New DevExpress.XtraGrid.Views.Tile.TileViewItemElement With {
                .Column = _col1,
                .TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopLeft
            })
            _gc1V1.TileTemplate.Add(New DevExpress.XtraGrid.Views.Tile.TileViewItemElement With {
                .Column = _col2,
                .TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.BottomLeft
            })
            _gc1V1.TileTemplate.Add(New DevExpress.XtraGrid.Views.Tile.TileViewItemElement With {
                .Column = _col4,
                .Image = My.Resources.Resources.Info_32x32,
                .ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
            })

            AddHandler _gc1V1.ItemCustomize, AddressOf gc1v1_ItemCustomize

            ' Layout is built only after the grid is configured, and Lc is added to Controls once
            ' Init has filled it.
            Layouts.TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)
            Controls.Add(Lc)
        End Sub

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
        End Sub

        Public Overrides Sub InitSqlDb()
            SqlDb = New ContextSql
        End Sub

        Public Overrides Sub ShownOleDb()
        End Sub

        Public Overrides Sub ClosedOleDb()
        End Sub

        Public Overrides Sub ClosedSqlDb()
        End Sub

        Public Overrides Sub SaveOleDb()
        End Sub

        Public Overrides Sub SaveSqlDb()
        End Sub

        ''' <summary>
        ''' Runs on a worker thread via Task.Run from ShownSqlDb. For example, 5 locks with 4 polled
        ''' in the last 24 hours give "total of 5 devices of which 4" in red; if all 5 are in sync,
        ''' or there are none (0 equals 0), the text is green.
        ''' </summary>
        Private Function GetQuery() As List(Of DeviceTile)
            Dim obsQuery As IQueryable(Of Lock) = LocksController.GetNarcLocks(SqlDb)

            ' Load pulls the matching locks into the context before the loop enumerates the query
            ' with ToList.
            obsQuery.Load()

            Dim deviceTiles As New List(Of DeviceTile)

            For Each l As Lock In obsQuery.ToList
                ' A lock with no PollTime counts as out of sync. One polled 23 hours ago gives
                ' 0.96 days, under 1, so it is in sync; one polled 25 hours ago gives 1.04 days
                ' and is not.
                Dim i As Boolean = False
                If l.LsLock.PollTime.HasValue Then
                    i = Now.Subtract(l.LsLock.PollTime.Value).TotalDays < 1
                End If


                deviceTiles.Add(New DeviceTile With {
                    .Lock = l,
                    .IsInSync = i
                })
            Next

            ' The Where is lazy, so each Count below re-runs it over the list; the result does not
            ' change because the list is not modified after this point.
            Dim allInSync As IEnumerable(Of DeviceTile) = deviceTiles.Where(Function(e) e.IsInSync = True)

            Dim allInSyncColor As String = If(deviceTiles.Count = allInSync.Count, "green", "red")

            Dim s1 As String =
                    $"<size=14><color={allInSyncColor}>You have total of {deviceTiles.Count} devices of which {allInSync.Count} synced within last day.</color></size>"


            ' The form can be closed while the query is still running, so the label is only
            ' touched if the form still exists; Invoke moves the update onto the UI thread.
            If IsDisposed = False Then
                Invoke(Sub()
                           _lbl.Text = s1
                       End Sub)
            End If

            Return deviceTiles
        End Function

        ''' <summary>
        ''' Enlarges the first template element, the lock name, with size markup, but only when the
        ''' row's name value is a String, so a row with no name keeps its plain text.
        ''' </summary>
        Private Sub gc1v1_ItemCustomize(sender As Object, e As DevExpress.XtraGrid.Views.Tile.TileViewItemCustomizeEventArgs)
            If TypeOf _gc1V1.GetRowCellValue(e.RowHandle, _col1) Is String Then
                e.Item.Elements(0).Text = $"<size=14>{e.Item.Elements(0).Text}</size>"
            End If
        End Sub

        ''' <summary>
        ''' The query runs on the thread pool, and the code after Await resumes on the UI thread,
        ''' where DataSource is assigned.
        ''' </summary>
        Public Overrides Async Sub ShownSqlDb()
            _gc1.DataSource = Await Task.Run(Function() GetQuery())
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Row type for the tile grid; the columns' FieldName values resolve against these two
    ''' properties.
    ''' </summary>
    Public Class DeviceTile
        Public Property Lock As Lock

        Public Property IsInSync As Boolean

    End Class

    <System.ComponentModel.DesignerCategory("")>
    Public Class NarcIdSettingsForm
        Inherits FormTemplates.NavigationPageFormTemplate

        ''' <summary>
        ''' The settings object is created with new indicator and reason objects, so the grid opens
        ''' with nested objects already filled in.
        ''' </summary>
        Private ReadOnly _pg As New PropertyGrid() With {
            .SelectedObjects = New Object() {New NarcIdSettings With {
                .IncidentSystemFwIndicators = New NarcIdSettingsFwIndicators,
                .IncidentSystemFwReasons = New NarcIdSettingsFwReasons
            }}
        }

#Region "Nav"

        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection

        Public Overrides Property SqlDb As ContextSql

        Public Overrides Property Facts As New FormTemplates.FormFacts With {
            .HasAccessSupport = False,
            .HasMsSqlSupport = False
        }

        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"_Properties", _pg}}

        ''' <summary>
        ''' A single Settings group holding the property grid.
        ''' </summary>
        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Settings", _group1}}

#End Region

        Public Sub New()

        End Sub

#Region "Subclassing Properties"

        Public Overrides ReadOnly Property Title As String
            Get
                Return "NarcID Settings"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(400, 600)
            End Get
        End Property

#End Region

#Region "Subclassing Methods"

        Public Overrides Sub SetupLayout()
            ' Unlike the dashboard, there is nothing to configure before the layout is built.
            Layouts.TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)
            Controls.Add(Lc)
        End Sub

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
        End Sub

        Public Overrides Sub InitSqlDb()
            SqlDb = New ContextSql
        End Sub

        Public Overrides Sub ShownOleDb()
        End Sub

        Public Overrides Sub ShownSqlDb()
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

    End Class

    <System.ComponentModel.DesignerCategory("")>
    Public Class ReadWriteForm
        Inherits FormTemplates.NavigationPageFormTemplate

#Region "Nav"
        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection

        Public Overrides Property SqlDb As ContextSql

        ''' <summary>
        ''' Both support flags are True here, while the other two forms set both to False.
        ''' </summary>
        Public Overrides Property Facts As New FormTemplates.FormFacts With {
            .HasAccessSupport = True,
            .HasMsSqlSupport = True
        }

        ''' <summary>
        ''' Title and InitSize return these fields rather than literals.
        ''' </summary>
        Private _Title As String = "Read Write"

        Private _InitSize As New Size(600, 400)

        ''' <summary>
        ''' None of the four grids is given a selected object in this class.
        ''' </summary>
        Private ReadOnly _pg1 As New PropertyGrid

        Private ReadOnly _pg2 As New PropertyGrid

        Private ReadOnly _pg3 As New PropertyGrid

        Private ReadOnly _pg4 As New PropertyGrid


        ''' <summary>
        ''' Two groups of two grids each, keyed by the names passed to the layout.
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"Grid1", _pg1},
            {"Grid2", _pg2}}
        Private ReadOnly _group2 As New Dictionary(Of String, Control) From {
            {"Grid3", _pg3},
            {"Grid4", _pg4}}

        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Products1", _group1},
            {"Products2", _group2}}

#End Region

        Public Sub New()

        End Sub

#Region "Subclassing"
        Public Overrides ReadOnly Property Title As String
            Get
                Return _Title
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return _InitSize
            End Get
        End Property

        Public Overrides Sub SetupLayout()

            ' The groups are handed to TabbedSimpleLayout instead of the top-down fill layout the
            ' other forms use.
            Layouts.TabbedSimpleLayout.Init(Lc, _groups)

            Controls.Add(Lc)
        End Sub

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

        Public Overrides Sub InitOleDb()
        End Sub

        Public Overrides Sub InitSqlDb()
        End Sub

        Public Overrides Sub ClosedOleDb()
        End Sub

        Public Overrides Sub ClosedSqlDb()
        End Sub

        Public Overrides Sub SaveOleDb()
        End Sub

        Public Overrides Sub SaveSqlDb()
        End Sub

        Public Overrides Async Sub ShownOleDb()
        End Sub

        Public Overrides Async Sub ShownSqlDb()
        End Sub

#End Region


    End Class
End Namespace
