' Shows a narcotics inventory page with two grids inside a layout control. The upper grid totals
' tag counts per drug type, and the lower grid lists each Narc-iD lock with its count, report date
' and last memory check. Each lock row expands into its tag numbers. The constructor builds the
' columns, grids and layout first, then wires the events, so `LoadData` can fill both grids when
' the handle is created, on `OnRefresh`, or when the overview group reports a change. Inventory
' rows flagged `Limbo` or `Tamper` are left out of every count and tag list.
Imports System.Data.Entity
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Container
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Utils
Imports IxlaLix
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Layouts

Namespace View.NavigationPages.Wireless
<ComponentModel.DesignerCategory("")>
Public Class InventoryNavigationPage : Inherits DevExpress.XtraBars.Navigation.NavigationPage
    Private ReadOnly btnPrint As BaseButton
    ''' <summary>
    ''' Columns for the overview grid, added to `_gc1v1` in the constructor.
    ''' </summary>
    Private ReadOnly _gc1v1Cols As GridColumn()
    Private ReadOnly _gc2v2Cols As GridColumn()
    ''' <summary>
    ''' `_date1` and `_date2` are kept as fields because they are both part of `_gc2v1Cols` and
    ''' passed to `ColsHelper.PriralixDate` once the grids are set up.
    ''' </summary>
    Private ReadOnly _date1 As GridColumn
    Private ReadOnly _date2 As GridColumn

    Private ReadOnly _gc2v1Cols As GridColumn()
    Private ReadOnly _gc1 As DevExpress.XtraGrid.GridControl
    Private ReadOnly _gc2 As DevExpress.XtraGrid.GridControl
    Private ReadOnly _gc1v1 As DevExpress.XtraGrid.Views.Grid.GridView
    Private ReadOnly _gc2v1 As DevExpress.XtraGrid.Views.Grid.GridView
    Private ReadOnly _gc2V2 As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Each group maps a caption to its control; `_groups` maps group captions to those maps, and
    ''' `TopDownFillGroupLayout.Init` builds the layout from it.
    ''' </summary>
    Private ReadOnly _group1 As Dictionary(Of String, Control)
    Private ReadOnly _group2 As Dictionary(Of String, Control)
    Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control))
    Private ReadOnly _lc As LayoutControl

    Public Sub New()
        _gc1v1Cols = {
            New GridColumn() With {
                .Caption = "Narc Type",
                .FieldName = "NarcType",
                .Visible = True
            },
            New GridColumn() With {
                .Caption = "Total Tag Count",
                .FieldName = "NarcCount",
                .Name = "NarcCount",
                .Visible = True
            }
        }
        _gc2v2Cols = {
            New GridColumn() With {
                .Caption = "Tag Number",
                .FieldName = "TagNumber",
                .Visible = True
            }
        }
        _date1 = New GridColumn() With {
                .Caption = "Report Date",
                .FieldName = "ReportDate",
                .Visible = True
            }
        _date2 = New GridColumn() With {
                .Caption = "Last Memory Check",
                .FieldName = "LastMemoryCheck",
                .UnboundType = DevExpress.Data.UnboundColumnType.DateTime,
                .Visible = True
            }
        _gc2v1Cols = {
            New GridColumn() With {
                .Caption = "Lock Name",
                .FieldName = "LockName",
                .Visible = True
            },
            New GridColumn() With {
                .Caption = "Lock SN",
                .FieldName = "LockSN",
                .Visible = False
            },
            New GridColumn() With {
                .Caption = "Narc Count",
                .FieldName = "NarcCount",
                .Name = "NarcCount",
                .Visible = True
            },
            _date1,
            _date2
        }

        ' Both grids come from the helper with no data source; `LoadData` assigns their lists
        ' later.
        _gc1 = FormHelper.PriralixDataControl(Nothing, False)
        _gc2 = FormHelper.PriralixDataControl(Nothing, False)

        _gc1v1 = _gc1.MainView
        _gc2v1 = _gc2.MainView
        ' Second view of the lock grid, created with a caption and given its own columns.
        _gc2V2 = New GridView() With {.ViewCaption = "Lock Tag"}

        _group1 = New Dictionary(Of String, Control) From
            {
               {
                   "Overview",
                   _gc1
               }
            }
        _group2 = New Dictionary(Of String, Control) From
            {
               {
                   "Grid",
                   _gc2
               }
            }

        _groups = New Dictionary(Of String, Dictionary(Of String, Control)) From
            {
                {
                    "Overview",
                    _group1
                },
                {
                    "Narc-iD Cabinet Details",
                    _group2
                }
            }

        _lc = New LayoutControl()
        ' The layout is built before the title label and buttons are added, since both need
        ' `_lc.Root` to already hold items.
        TopDownFillGroupLayout.Init(_lc, _groups, New List(Of Integer)(), False)

        ' Creates the button that is looked up by the name "Yes" further down, so this call must
        ' come before that lookup.
        TopDownFillGroupLayout.AssignButtons(_lc, {DialogResult.Yes})
        Dim tl As LayoutControlItem = _lc.AddItem()
        tl.Control = FormHelper.PriralixLabelAboutControl($"<size=+10>{"Narc Box Inventory at Last Check-in"}</size>", DevExpress.Utils.HorzAlignment.Center)
        ' Moves the new title item above the first existing item, so the heading sits at the top
        ' of the page.
        tl.Move(_lc.Root.Items.First(), InsertType.Top)

        Controls.Add(_lc)


        _gc1v1.Columns.AddRange(_gc1v1Cols)
        FormHelper.PriralixDataMakeReadOnly(_gc1v1, False)
        ' Aligns the count text to the near side instead of the grid's default for numbers; the
        ' same is done for the lock grid below.
        _gc1v1.Columns("NarcCount").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near

        _gc2v1.Columns.AddRange(_gc2v1Cols)
        FormHelper.PriralixDataMakeReadOnly(_gc2v1, False)
        _gc2v1.Columns("NarcCount").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near

        _gc2V2.Columns.AddRange(_gc2v2Cols)
        FormHelper.PriralixDataMakeReadOnly(_gc2V2, False)
        MakeDetail()

        ' `First()` throws if `AssignButtons` created no control named "Yes"; the dialog button is
        ' reused as the print/export trigger.
        btnPrint = TryCast(Controls.Find("Yes", True).First(), BaseButton)
        btnPrint.Text = "Print/Export"

        AddHandler btnPrint.Click, AddressOf OnPrintClick
        AddHandler _gc2v1.CustomUnboundColumnData, AddressOf GridView1_CustomUnboundColumnData
        AddHandler _gc2v1.CustomColumnDisplayText, AddressOf GridView1_CustomColumnDisplayText
        ' Reloads both grids whenever a control in the overview group reports a change.
        FormHelper.OnChangeRegister(_group1.Values.ToList(),
                                   Sub()
                                       LoadData()
                                   End Sub)

        ColsHelper.PriralixDate(_date1)
        ColsHelper.PriralixDate(_date2)

        ' Lets the user collapse the group that holds the overview grid.
        Dim lcg = TryCast(_lc.GetItemByControl(_gc1).Parent, LayoutControlGroup)
        If lcg IsNot Nothing Then
            lcg.ExpandButtonVisible = True
        End If


    End Sub

    ''' <summary>
    ''' Public entry point that reruns the full two-query load.
    ''' </summary>
    Public Sub OnRefresh()
        LoadData()
    End Sub

    ''' <summary>
    ''' Makes the lock grid a master view with one relation per row. `MasterRowEmpty` is always
    ''' false, so every lock shows an expand button even when it has no tags.
    ''' </summary>
    Private Sub MakeDetail()

        AddHandler _gc2v1.MasterRowEmpty, Sub(sender, e) e.IsEmpty = False
        AddHandler _gc2v1.MasterRowGetRelationCount, Sub(sender, e) e.RelationCount = 1
        AddHandler _gc2v1.MasterRowGetRelationName, Sub(sender, e) e.RelationName = "Lock Tags"

        AddHandler _gc2v1.MasterRowGetChildList,
            Sub(sender, e)

                ' Looks the lock up again by serial in a new context, because the grid row holds
                ' only projected values.
                Dim r1 = DirectCast(_gc2v1.GetRow(e.RowHandle), NarcGridPartial)
                Using c As New lvupdate.Models.ContextSQL.ContextSql()
                    Dim r As lvupdate.Models.ContextSQL.Lock
                    r = c.Locks.FirstOrDefault(Function(f) f.LockSN = r1.LockSN)
                    If r IsNot Nothing Then
                        ' `ToList` runs inside the `Using` so the lazy `Inventories` load finishes
                        ' before the context is disposed. If no lock matches, `ChildList` is left
                        ' unset.
                        e.ChildList = r.Inventories.Where(Function(f) Not f.Tamper AndAlso Not f.Limbo).Select(Function(f) f.TagNumber).ToList()
                    End If
                End Using
            End Sub
    End Sub

    Private Sub MeHandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
        LoadData()
    End Sub

    Private Sub MeHandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed

    End Sub

    ''' <summary>
    ''' Passes the whole layout to the print helper, so both grids and the title are exported under
    ''' one report name.
    ''' </summary>
    Private Sub OnPrintClick(sender As Object, e As EventArgs)
        PrintHelper.SendToPrintExport(_lc, Controls, "NARC Box Inventory")
    End Sub
    ''' <summary>
    ''' Fills the unbound `LastMemoryCheck` column for each lock row from a value keyed by the row's
    ''' `LockIs`. A result of 0 gives no value; any other result is converted by
    ''' `DateHelper.DateSinceUnixTimestamp` with 2000 and formatted with the app's date and time
    ''' formats.
    ''' </summary>
    Private Sub GridView1_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs)
        Dim view As ColumnView = TryCast(sender, ColumnView)
        If e.Column.FieldName = "LastMemoryCheck" Then
            Dim x = DirectCast(view.GetRow(view.GetRowHandle(e.ListSourceRowIndex)), NarcGridPartial)
            Dim lbl = JcController.GetLastMemoryCheck(x.LockIs)
            If lbl = 0 Then
                e.Value = Nothing
            Else
                e.Value = DateHelper.DateSinceUnixTimestamp(lbl, 2000).ToString($"{DISPLAY_DATEFORMAT} {DISPLAY_TIMEFORMAT}")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sets the shown text of the `LastMemoryCheck` column with the same rule as the unbound value,
    ''' giving an empty string for 0. It returns early when no row object is found for the index.
    ''' </summary>
    Private Sub GridView1_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs)
        Dim view As ColumnView = TryCast(sender, ColumnView)
        If e.Column.FieldName = "LastMemoryCheck" Then
            Dim x = DirectCast(view.GetRow(view.GetRowHandle(e.ListSourceRowIndex)), NarcGridPartial)
            If x Is Nothing Then Return
            Dim lbl = JcController.GetLastMemoryCheck(x.LockIs)
            If lbl = 0 Then
                e.DisplayText = ""

            Else
                e.DisplayText = DateHelper.DateSinceUnixTimestamp(lbl, 2000).ToString($"{DISPLAY_DATEFORMAT} {DISPLAY_TIMEFORMAT}")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two independent `Try` blocks run in order, so a failure loading the overview still lets the
    ''' lock grid load. Each block shows its grid's loading panel, runs the query on a worker task,
    ''' then hides the panel and binds the list on the UI thread.
    ''' </summary>
    Public Async Sub LoadData()
        Try
            Using c As New lvupdate.Models.ContextSQL.ContextSql()
                ' For each non-deleted drug type, counts inventory rows whose tag number belongs
                ' to one of that type's drugs.
                Dim query = From e In c.DrugTypes
                            Where e.Deleted = False
                            Select New NarcOverviewPartial With {
                                .NarcType = e.NarcName,
                                .NarcCount = c.Inventories.Count(Function(f) e.Drugs.Select(Function(g) g.TagNumber).ToList.Contains(f.TagNumber) AndAlso f.Limbo = False AndAlso f.Tamper = False)
                            }

                FormHelper.InvokeIfNeeded(Me, Sub() _gc1v1.ShowLoadingPanel())
                Dim list As List(Of NarcOverviewPartial)
                ' The `Await` sits inside the `Using`, so the context stays open until the query
                ' finishes.
                list = Await System.Threading.Tasks.Task.Run(Function() query.ToListAsync)
                FormHelper.InvokeIfNeeded(Me, Sub()
                                                  _gc1v1.HideLoadingPanel()
                                                  _gc1.DataSource = list
                                              End Sub)
            End Using
        Catch ex As Exception
            ' Hides the panel on failure too, so it does not stay over the grid while the error
            ' dialog is shown.
            FormHelper.InvokeIfNeeded(Me, Sub() _gc1v1.HideLoadingPanel())
            ex.ModalMsgError
        End Try

        Try
            ' Collects the `Ssn` codes of products marked as Narc-iD; the query below keeps only
            ' locks whose serial carries one of these codes.
            Dim y = From f In IxlaLix.Helper.ProductHelper.LockProducts Where f.IsNarcId Select f.Ssn

            Using c As New lvupdate.Models.ContextSQL.ContextSql()
                ' Joins each lock to its `lsLocks` rows of type `LockInven`. A lock with several
                ' such rows appears once per row, each with its own `PollTime`. `Substring(4, 2)`
                ' takes the fifth and sixth characters of the serial, so "0001ZZ9" yields "ZZ".
                Dim query = From lock In c.Locks
                        Join lsLock In c.lsLocks On lock.LockSN Equals lsLock.LockSN
                        Where lsLock.RecordType = IxlaLix.Common.RecordType.LockInven AndAlso y.Contains(lsLock.LockSN.Substring(4, 2))
                        Select New NarcGridPartial With {
                            .LockName = lock.LockName,
                            .LockSN = lsLock.LockSN,
                            .NarcCount = lock.Inventories.Where(Function(f) f.Limbo = False AndAlso f.Tamper = False).Count,
                            .ReportDate = lsLock.PollTime,
                            .LockIs = lsLock.LockIs
                        }

                    FormHelper.InvokeIfNeeded(Me, Sub() _gc2v1.ShowLoadingPanel())
                    Dim list As List(Of NarcGridPartial)
                    list = Await System.Threading.Tasks.Task.Run(Function() query.ToListAsync)
                    FormHelper.InvokeIfNeeded(Me, Sub()
                                                      _gc2v1.HideLoadingPanel()
                                                      _gc2.DataSource = list
                                                  End Sub)
            End Using

        Catch exp As Exception
            ' Hides this grid's loading panel before showing the error, as in the first block.
            FormHelper.InvokeIfNeeded(Me, Sub() _gc2v1.HideLoadingPanel())
            exp.ModalMsgError
        End Try
    End Sub


End Class
End Namespace
