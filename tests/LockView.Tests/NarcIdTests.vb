''' <summary>
''' Narc iD (frmMain's Narc iD menu, frmNarcId): a drug added on the drug tag page, the refusals the
''' code makes, the batch edit, a tag's last known location and the pages of its tiles, on drugs,
''' logs, wastes and a cabinet the tests put in. The drug type the tests tag drugs with is H-narc's
''' own (Hnarc...); the rows they put in carry H-nid.
''' </summary>
Public Class NarcIdTests
    Private Const DrugName As String = "HnarcMorph"
    Private Const TagA As String = DrugName & "-7-9001"
    Private Const TagB As String = DrugName & "-7-9002"
    Private Const TagC As String = DrugName & "-7-9003"
    Private Const Cabinet As String = "00007100H2A1"
    Private Const Cabinet2 As String = "00007100H2A2"
    Private Const Cabinet3 As String = "00007100H2A3"
    ''' <summary>LockView was closed when the test asked it to exit.</summary>
    Private _exited As Boolean

    Shared Sub New()
        LockViewSession.Prepare()
        If CInt(Sql("SELECT COUNT(*) FROM DrugTypes WHERE NarcName = @p0", DrugName)) = 0 Then Sql("INSERT INTO DrugTypes (NarcName, NarcName6, Deleted) VALUES (@p0, 'HNMORP', 0)", DrugName)
    End Sub

    ''' <summary>Two drugs of the H-narc type, each with a log at a Narc-iD cabinet (also in its
    ''' inventory) and a recorded waste.</summary>
    Friend Shared Sub PutInDrugs()
        TakeOutDrugs()
        Dim typeId = CInt(Sql("SELECT ID FROM DrugTypes WHERE NarcName = @p0", DrugName))
        For Each t In {TagA, TagB}
            Sql("INSERT INTO Drugs (TagNumber, DrugTypeID, Manufacturer, Lot, AddDate, AddBy, Deleted, Active) VALUES (@p0, @p1, 'H-nid Pharma', 'L-1', GETDATE(), 'H-nid', 0, 1)", t, typeId)
            Sql("INSERT INTO DrugLogs (TagNumber, LockSN, Username, TypeOfAccess, Status, EventDate, InsertDate, LockName) VALUES (@p0, @p1, 'H-nid nurse', 'PIN', 'Removed', GETDATE(), GETDATE(), 'H-nid cabinet')", t, Cabinet)
            Sql("INSERT INTO Inventories (TagNumber, LockSN, LocalID, Tamper, Limbo, NotifyIfAbsent, LastSeenDate) VALUES (@p0, @p1, @p2, 0, 0, 0, GETDATE())", t, Cabinet, Right(t, 2))
            Sql("INSERT INTO DrugWastes (TagNumber, Details, AddBy, AddDate, Deleted) VALUES (@p0, @p1, 'H-nid', GETDATE(), 0)", t, "H-nid: 1 mL of " & t)
        Next
        Sql("INSERT INTO lsLocks (RecordType, LockSN, PollTime, LockIs, WasTime, UpdateTime) VALUES (1, @p0, GETDATE(), '', GETDATE(), GETDATE())", Cabinet)
        Sql("INSERT INTO Locks (LockSN, LockName, LockLocation, DrawerAlarm, Reader_KBD, Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA) VALUES (@p0, 'H-nid cabinet', 'Ward 7', 0, 0, 0, 0, 0, 0)", Cabinet)
    End Sub

    Friend Shared Sub TakeOutDrugs()
        Sql("DELETE FROM Drugs WHERE TagNumber IN (@p0, @p1, @p3); DELETE FROM DrugLogs WHERE TagNumber IN (@p0, @p1); DELETE FROM DrugWastes WHERE TagNumber IN (@p0, @p1); DELETE FROM Inventories WHERE LockSN IN (@p2, @p4); DELETE FROM Locks WHERE LockSN IN (@p2, @p4); DELETE FROM lsLocks WHERE LockSN IN (@p2, @p4)", TagA, TagB, Cabinet, TagC, Cabinet2)
    End Sub

    ''' <summary>Lets the window's loads (async, through the message loop) run.</summary>
    Friend Shared Sub Pump(seconds As Double)
        Dim until = Now.AddSeconds(seconds)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Logs in and opens Narc iD from frmMain's menu; runs work in it, then exits LockView.</summary>
    Private Function InNarcId(work As Action(Of frmNarcId), Optional onModal As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Return LockViewSession.WithModalsClosed(Sub()
                                                    Dim m = LogIn()
                                                    m.mnuNarcID.PerformClick()
                                                    Pump(3)
                                                    work(Application.OpenForms.OfType(Of frmNarcId)().Single())
                                                    m.Close()
                                                    _exited = Not Application.OpenForms.OfType(Of frmMain)().Any()
                                                End Sub, onModal)
    End Function

    ''' <summary>Types into the tag box and presses Tab there, as the scanner or the operator does.</summary>
    Private Shared Sub EnterTag(f As frmNarcId, tag As String)
        f.txtTagNumber.Focus()
        f.txtTagNumber.Text = tag
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.txtTagNumber, {New KeyEventArgs(Keys.Tab)})
        Pump(0.5)
    End Sub

    ''' <summary>The display texts of a grid's rows, one "a|b|c" a row.</summary>
    Friend Shared Function Rows(gc As DevExpress.XtraGrid.GridControl) As List(Of String)
        Return ViewRows(CType(gc.MainView, DevExpress.XtraGrid.Views.Base.ColumnView))
    End Function

    Private Shared Function ViewRows(gv As DevExpress.XtraGrid.Views.Base.ColumnView) As List(Of String)
        Return Enumerable.Range(0, gv.RowCount).Select(Function(h) String.Join("|", gv.Columns.Where(Function(c) c.Visible).Select(Function(c) gv.GetRowCellDisplayText(h, c)))).ToList()
    End Function

    ''' <summary>The operator clicks the button of a master row ("+", "-" while open), drawn at the
    ''' top of the row's header: the mouse's own messages posted into the grid.</summary>
    Private Shared Sub ClickExpandButton(gc As DevExpress.XtraGrid.GridControl, rowHandle As Integer)
        Dim grid = gc.Controls.OfType(Of DataGridView)().Single()
        Dim header = grid.GetCellDisplayRectangle(-1, rowHandle, False)
        ClickAt(grid, New Drawing.Point(header.X + 11, header.Y + grid.RowTemplate.Height \ 2))
    End Sub

    ''' <summary>The master rows above the open details shown in a grid, top to bottom, each with
    ''' " overlaps" unless its detail lies in its row under the row's own line and the next master
    ''' row begins at or below the detail's bottom.</summary>
    Private Shared Function DetailsUnder(gc As DevExpress.XtraGrid.GridControl, field As String) As String
        Dim grid = gc.Controls.OfType(Of DataGridView)().Single()
        Dim rows = Enumerable.Range(0, grid.RowCount).Select(Function(h) grid.GetRowDisplayRectangle(h, False)).ToList()
        Return String.Join("|", grid.Controls.Cast(Of Control)().Where(Function(p) p.Visible AndAlso Not TypeOf p Is ScrollBar).OrderBy(Function(p) p.Top).Select(
            Function(p)
                Dim h = rows.FindLastIndex(Function(r) r.Height > 0 AndAlso r.Top < p.Top)
                Dim fits = p.Top >= rows(h).Top + grid.RowTemplate.Height AndAlso p.Bottom <= rows(h).Bottom AndAlso (h + 1 = rows.Count OrElse rows(h + 1).Top >= p.Bottom)
                Return CType(gc.MainView, DevExpress.XtraGrid.Views.Base.ColumnView).GetRowCellDisplayText(h, field) & If(fits, "", " overlaps")
            End Function))
    End Function

    ''' <summary>The visible columns' field names and the rows' first texts of a master row's open
    ''' detail, "" when it has none.</summary>
    Private Shared Function Detail(gv As DevExpress.XtraGrid.Views.Grid.GridView, rowHandle As Integer) As String
        Dim d = TryCast(gv.GetDetailView(rowHandle, 0), DevExpress.XtraGrid.Views.Base.ColumnView)
        If d Is Nothing Then Return ""
        Return String.Join(",", d.Columns.Where(Function(c) c.Visible).Select(Function(c) c.FieldName)) & ":" & String.Join(",", ViewRows(d).Select(Function(r) r.Split("|"c)(0)).OrderBy(Function(t) t))
    End Function

    ''' <summary>The cabinets' grid of a Box Inventory page.</summary>
    Private Shared Function CabinetGrid(page As Control) As DevExpress.XtraGrid.GridControl
        Return FindAll(page).OfType(Of DevExpress.XtraGrid.GridControl)().Single(Function(g) g.Visible AndAlso CType(g.MainView, DevExpress.XtraGrid.Views.Base.ColumnView).Columns.ColumnByFieldName("LockName") IsNot Nothing)
    End Function

    <Fact>
    Public Sub OperatorAddsADrugAndLockViewExits()
        Dim tag = $"{DrugName}-7-{Now.Ticks Mod 16000000 + 1}"
        Dim shown As Object() = Nothing
        Dim closed = InNarcId(Sub(f)
                                  f.tbiAdd.OnItemClick()
                                  EnterTag(f, tag)
                                  f.txtManufacturer.Text = "H-narc Pharma"
                                  f.txtLot.Text = "L-42"
                                  f.btnSaveTag.PerformClick()
                                  Pump(2)
                                  shown = {f.gvDrugTagEditor.LocateByValue("TagNumber", tag) >= 0, f.gcDrugTagEditor.Enabled}
                              End Sub)

        Dim saved = Sql("SELECT t.NarcName + '|' + d.Manufacturer + '|' + d.Lot + '|' + d.AddBy + '|' + LEFT(d.EPC, 8) FROM Drugs d JOIN DrugTypes t ON t.ID = d.DrugTypeID WHERE d.TagNumber = @p0 AND d.ExpirationDate IS NULL", tag)
        Sql("DELETE FROM Drugs WHERE TagNumber = @p0; DELETE FROM DrugWastes WHERE TagNumber = @p0", tag)
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Equal({True, True}, shown)
        Assert.Equal($"{DrugName}|H-narc Pharma|L-42|{OperatorUser}|C0DEA1AB", saved)
        Assert.True(_exited)
    End Sub

    ''' <summary>The refusal shows once, also when LockView's main window is activated again after
    ''' the message (as the window manager does); the operator cancels and exits.</summary>
    <Fact>
    Public Sub TagOfADrugWithoutANameIsRefusedOnce()
        Dim tag = "Hnarcnoname-7-5"
        Dim state As Object() = Nothing
        Dim closed = InNarcId(Sub(f)
                                  f.tbiAdd.OnItemClick()
                                  EnterTag(f, tag)
                                  state = {f.txtTagNumber.ReadOnly, f.btnSaveTag.Enabled, f.txtManufacturer.Enabled}
                                  For i = 1 To 2
                                      Dim args As Object() = {Message.Create(f.MdiParent.Handle, &H6, New IntPtr(1), IntPtr.Zero)}   ' WM_ACTIVATE, WA_ACTIVE
                                      GetType(Form).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.MdiParent, args)
                                      Pump(0.5)
                                  Next
                                  f.btnCancelTag.PerformClick()
                              End Sub)

        Assert.Single(closed, Function(s) s.Contains("Invalid Id in TagIdManager instantiation: " & tag))
        Assert.Equal({False, False, False}, state)
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Drugs WHERE TagNumber = @p0", tag)))
        Assert.True(_exited)
    End Sub

    ''' <summary>The Audit Trail, Quick AT (the selected drug's logs), Inventory and Consumption tiles
    ''' each show their page with the rows put in; on the Inventory page the operator opens the
    ''' cabinet's row: its tags, without the LockSN column.</summary>
    <Fact>
    Public Sub TilesShowTheirPagesWithTheirRows()
        PutInDrugs()
        Dim pages As New List(Of List(Of String))
        Dim tags As String = Nothing
        Try
            Dim closed = InNarcId(Sub(f)
                                      f.gvDrugTagEditor.FocusedRowHandle = f.gvDrugTagEditor.LocateByValue("TagNumber", TagB)
                                      For Each tile In {f.tbiDrugTagAT, f.tbiQuickAT, f.tbiNarcBoxInventory, f.tbiConsumedReport}
                                          tile.OnItemClick()
                                          Pump(1.5)
                                          pages.Add(FindAll(f.navFrame.SelectedPage).OfType(Of DevExpress.XtraGrid.GridControl)().SelectMany(Function(g) Rows(g)).ToList())
                                          If tile IsNot f.tbiNarcBoxInventory Then Continue For
                                          Dim gc = CabinetGrid(f.navFrame.SelectedPage)
                                          Dim gv = CType(gc.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                                          ClickExpandButton(gc, gv.LocateByValue("LockSN", Cabinet))
                                          tags = String.Join(",", gv.Columns.Where(Function(c) c.Visible).Select(Function(c) c.FieldName)) & "|" & Detail(gv, gv.LocateByValue("LockSN", Cabinet))
                                      Next
                                  End Sub)
            Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Finally
            TakeOutDrugs()
        End Try
        Assert.Equal(2, pages(0).Where(Function(r) r.Contains("H-nid nurse|Removed")).Count())
        Assert.Equal({TagB}, pages(1).Select(Function(r) r.Split("|"c)(0)))
        Assert.Contains(pages(2), Function(r) r.StartsWith(DrugName & "|2"))
        Assert.Contains(pages(2), Function(r) r.StartsWith("H-nid cabinet|2|"))
        Assert.Equal(2, pages(3).Where(Function(r) r.Contains("H-nid: 1 mL of " & DrugName)).Count())
        Assert.Equal($"LockName,NarcCount,ReportDate,LastMemoryCheck|Column:{TagA},{TagB}", tags)
    End Sub

    ''' <summary>Incidents (switched on): the operator opens both incidents with their "+"; each
    ''' lists its drugs; the first one's "-" closes it. Quick Incident on a drug's tag then shows the
    ''' drug's incident opened, and only that one.</summary>
    <Fact>
    Public Sub IncidentsOpenToTheirDrugsAndADrugsTagOpensOnlyItsIncident()
        PutInDrugs()
        Sql("INSERT INTO Drugs (TagNumber, DrugTypeID, Manufacturer, Lot, AddDate, AddBy, Deleted, Active) SELECT @p0, ID, 'H-nid Pharma', 'L-2', GETDATE(), 'H-nid', 0, 1 FROM DrugTypes WHERE NarcName = @p1", TagC, DrugName)
        Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'H-nid%'; INSERT INTO Incidents (IncidentNumber, IncidentDate, Details, AddBy, AddDate, Deleted) VALUES ('H-nid-A', GETDATE(), 'H-nid A', 'H-nid', GETDATE(), 0), ('H-nid-B', GETDATE(), 'H-nid B', 'H-nid', GETDATE(), 0)")
        Sql("UPDATE Drugs SET IncidentNumber = 'H-nid-A' WHERE TagNumber IN (@p0, @p1); UPDATE Drugs SET IncidentNumber = 'H-nid-B' WHERE TagNumber = @p2", TagA, TagB, TagC)
        Dim incidentOn = Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'IncidentOn'")
        Sql("DELETE FROM DbKeys WHERE DbKeyName = 'IncidentOn'; INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('IncidentOn', 'True', GETDATE())")
        Dim opened As New List(Of String), closed As List(Of String)
        Try
            closed = InNarcId(Sub(f)
                                  f.tbiIncidentEditor.OnItemClick()
                                  Pump(1)
                                  Dim gv = f.gvIncident
                                  Dim shown = Function() String.Join(" ", Enumerable.Range(0, gv.RowCount).Select(Function(h) Detail(gv, h)).Where(Function(d) d <> ""))
                                  For Each n In {"H-nid-A", "H-nid-B"}
                                      ClickExpandButton(f.gcIncident, gv.LocateByValue("IncidentNumber", n))
                                  Next
                                  opened.Add(shown())
                                  ClickExpandButton(f.gcIncident, gv.LocateByValue("IncidentNumber", "H-nid-A"))
                                  opened.Add(shown())
                                  f.tbiDrugTagEditor.OnItemClick()
                                  f.gvDrugTagEditor.FocusedRowHandle = f.gvDrugTagEditor.LocateByValue("TagNumber", TagC)
                                  f.tbiQuickInc.OnItemClick()
                                  Pump(1)
                                  opened.Add(f.navFrame.SelectedPage.Name & " " & shown())
                              End Sub)
        Finally
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'IncidentOn'")
            If incidentOn IsNot Nothing Then Sql("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('IncidentOn', @p0, GETDATE())", incidentOn)
            Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'H-nid%'")
            TakeOutDrugs()
        End Try
        Dim cols = "TagNumber,NarcName,ContainerName,IncidentNumber:"
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Equal({$"{cols}{TagA},{TagB} {cols}{TagC}", $"{cols}{TagC}", $"pgIncidentEditor {cols}{TagC}"}, opened)
    End Sub

    ''' <summary>Batch Edit: the operator selects both drugs, types a manufacturer and answers the
    ''' change questions; both drugs are saved with it.</summary>
    <Fact>
    Public Sub BatchEditChangesTheSelectedDrugs()
        PutInDrugs()
        Dim listed As List(Of String) = Nothing, ticks = 0
        Try
            Dim closed = InNarcId(Sub(f)
                                      f.btnBatchEdit.PerformClick()
                                      Pump(1)
                                  End Sub,
                                  Function(x)
                                      Dim b = TryCast(x, frmNarcIdDrugBatchEdit)
                                      If b Is Nothing Then Return False
                                      ticks += 1
                                      If ticks > 20 Then b.Close()
                                      If listed IsNot Nothing OrElse b.gvDrugs.LocateByValue("TagNumber", TagB) < 0 Then Return True
                                      listed = Rows(b.gcDrugs)
                                      Dim grid = FindAll(b.gcDrugs).OfType(Of DataGridView)().Single()
                                      grid.ClearSelection()
                                      For Each t In {TagA, TagB}
                                          grid.Rows(b.gvDrugs.LocateByValue("TagNumber", t)).Selected = True
                                      Next
                                      b.ctrlManuf.EditValue = "H-nid Batch"
                                      b.BeginInvoke(Sub() b.btnOk.PerformClick())
                                      Return True
                                  End Function)
            Assert.Equal(2, closed.Where(Function(s) s.Contains("Do you want to change 'manufacturer'")).Count())
            Assert.Contains(closed, Function(s) s.Contains("2 record(s) have been changed."))
            Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM Drugs WHERE TagNumber IN (@p0, @p1) AND Manufacturer = 'H-nid Batch'", TagA, TagB)))
        Finally
            TakeOutDrugs()
        End Try
        Assert.Contains(listed, Function(r) r.Contains(TagA))
    End Sub

    ''' <summary>Batch Edit with a container chosen for drugs that have another one: each change is
    ''' asked before it is saved.</summary>
    <Fact>
    Public Sub BatchEditAsksBeforeItChangesADrugsContainer()
        PutInDrugs()
        Sql("DELETE FROM Containers WHERE ContainerName LIKE 'H-nid box%'; INSERT INTO Containers (ContainerName, Deleted) VALUES ('H-nid box 1', 0), ('H-nid box 2', 0)")
        Dim box1 = CInt(Sql("SELECT ID FROM Containers WHERE ContainerName = 'H-nid box 1'")), box2 = CInt(Sql("SELECT ID FROM Containers WHERE ContainerName = 'H-nid box 2'"))
        Sql("UPDATE Drugs SET ContainerID = @p0 WHERE TagNumber IN (@p1, @p2)", box1, TagA, TagB)
        Dim done = False, ticks = 0
        Try
            Dim closed = InNarcId(Sub(f)
                                      f.btnBatchEdit.PerformClick()
                                      Pump(1)
                                  End Sub,
                                  Function(x)
                                      Dim b = TryCast(x, frmNarcIdDrugBatchEdit)
                                      If b Is Nothing Then Return False
                                      ticks += 1
                                      If ticks > 20 Then b.Close()
                                      If done OrElse b.gvDrugs.LocateByValue("TagNumber", TagB) < 0 Then Return True
                                      done = True
                                      Dim grid = FindAll(b.gcDrugs).OfType(Of DataGridView)().Single()
                                      grid.ClearSelection()
                                      For Each t In {TagA, TagB}
                                          grid.Rows(b.gvDrugs.LocateByValue("TagNumber", t)).Selected = True
                                      Next
                                      b.ctrlContainer.EditValue = box2
                                      b.BeginInvoke(Sub() b.btnOk.PerformClick())
                                      Return True
                                  End Function)
            Assert.Equal(2, closed.Where(Function(s) s.Contains("Do you want to change 'container'") AndAlso s.Contains("from 'H-nid box 1' to 'H-nid box 2'")).Count())
            Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM Drugs WHERE TagNumber IN (@p0, @p1) AND ContainerID = @p2", TagA, TagB, box2)))
        Finally
            TakeOutDrugs()
            Sql("DELETE FROM Containers WHERE ContainerName LIKE 'H-nid box%'")
        End Try
    End Sub

    ''' <summary>The Last Known Location link lists the selected drug's logs with the cabinet's place.</summary>
    <Fact>
    Public Sub LastKnownLocationListsTheDrugsLogs()
        PutInDrugs()
        Dim listed As List(Of String) = Nothing, ticks = 0
        Try
            InNarcId(Sub(f)
                         f.gvDrugTagEditor.FocusedRowHandle = f.gvDrugTagEditor.LocateByValue("TagNumber", TagA)
                         Pump(0.5)
                         GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.lnkLastKnownLocation, {EventArgs.Empty})
                     End Sub,
                     Function(x)
                         If x.GetType().Name <> "TagLastKnowLocationForm" Then Return False
                         listed = FindAll(x).OfType(Of DevExpress.XtraGrid.GridControl)().SelectMany(Function(g) Rows(g)).ToList()
                         ticks += 1
                         If listed.Count > 0 OrElse ticks > 20 Then x.Close()
                         Return True
                     End Function)
        Finally
            TakeOutDrugs()
        End Try
        Assert.Equal({TagA}, listed.Select(Function(r) r.Split("|"c)(0)))
        Assert.Contains("|Removed|", listed(0))
        Assert.EndsWith("|" & Cabinet & "|H-nid cabinet|Ward 7", listed(0))
    End Sub

    ''' <summary>Clicks the ribbon button of Narc iD's ribbon window; returns the rows of the grids
    ''' the page it shows holds.</summary>
    Private Shared Function RibbonPage(f As Form, caption As String) As List(Of String)
        FindAll(f).OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Text = caption).PerformClick()
        Pump(1.5)
        Return FindAll(f).OfType(Of DevExpress.XtraGrid.GridControl)().Where(Function(g) g.Visible).SelectMany(Function(g) Rows(g)).ToList()
    End Function

    Private Shared Function NarcNav() As Form
        Return Application.OpenForms.OfType(Of Global.ZenteBex.LockView.View.Forms.NarcIdRibbonForm)().Single()
    End Function

    ''' <summary>Narc iD's ribbon window (More Windows code NARCNAV) opens without errors; its Audit
    ''' Trail, Consumption Report and Tags pages list the rows put in; Export Page shows the page's
    ''' print and export window.</summary>
    <Fact>
    Public Sub RibbonPagesListTheirRows()
        PutInDrugs()
        Dim pages As New List(Of List(Of String))
        Dim closed As List(Of String), exported As String = Nothing
        Try
            closed = ToolWindowsTests.MoreWindows("narcnav", Sub()
                                                                 For Each caption In {"Audit Trail", "Consumption Report", "Tags"}
                                                                     pages.Add(RibbonPage(NarcNav(), caption))
                                                                 Next
                                                                 RibbonPage(NarcNav(), "Export Page")
                                                                 Dim export = Application.OpenForms.OfType(Of PrintingExportingForm)().Single()
                                                                 exported = export.Text
                                                                 export.Close()
                                                             End Sub)
        Finally
            TakeOutDrugs()
        End Try
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror") OrElse s.Contains("not recognized"))
        Assert.Equal(2, pages(0).Where(Function(r) r.Contains("|H-nid nurse|Removed|")).Count())
        Assert.Equal(2, pages(1).Where(Function(r) r.Contains("H-nid: 1 mL of " & DrugName)).Count())
        Assert.Equal(2, pages(2).Where(Function(r) r.Contains("|H-nid Pharma|L-1|")).Count())
        Assert.Equal("", exported)
    End Sub

    ''' <summary>On the ribbon's Incidents page the operator adds an incident through the new item
    ''' row's edit form; a second one without a number is refused (the form stays open) and cancelled.</summary>
    <Fact>
    Public Sub RibbonIncidentIsAddedAndOneWithoutANumberRefused()
        Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'H-nid%'")
        Dim listed As List(Of String) = Nothing
        Dim forms As New List(Of Form), refusedStayedOpen As Boolean
        Dim closed = ToolWindowsTests.MoreWindows("narcnav",
            Sub()
                RibbonPage(NarcNav(), "Incidents")
                Dim addRow = FindAll(NarcNav()).OfType(Of Button)().Single(Function(b) b.Visible AndAlso b.Text = "Click here to add a new row")
                addRow.PerformClick()
                addRow.PerformClick()
                listed = FindAll(NarcNav()).OfType(Of DevExpress.XtraGrid.GridControl)().Where(Function(g) g.Visible).SelectMany(Function(g) Rows(g)).ToList()
            End Sub,
            Function(f)
                If Not f.Text.EndsWith(": Edit Row") Then Return False
                Dim ed = FindAll(f).OfType(Of DevExpress.XtraGrid.Views.Grid.EditFormUserControl)().Single()
                Dim field = Function(n As String) CType(ed.GetType().GetField(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(ed), DevExpress.XtraEditors.BaseEdit)
                Dim ok = FindAll(f).OfType(Of Button)().Single(Function(b) b.Text = "OK")
                If forms.Contains(f) Then
                    ' the refused form is still open: the operator cancels it
                    refusedStayedOpen = True
                    f.BeginInvoke(Sub() FindAll(f).OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick())
                    Return True
                End If
                forms.Add(f)
                field("_editInc").EditValue = If(forms.Count = 1, "H-nid-2", "")
                field("_editIncidentDate").EditValue = Now.AddHours(-1)
                field("_editDesc").EditValue = "H-nid " & forms.Count
                f.BeginInvoke(Sub() ok.PerformClick())
                Return True
            End Function)
        Dim saved = Sql("SELECT Details + '|' + AddBy FROM Incidents WHERE IncidentNumber = 'H-nid-2' AND Deleted = 0")
        Dim others = CInt(Sql("SELECT COUNT(*) FROM Incidents WHERE Details = 'H-nid 2'"))
        Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'H-nid%'")
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Equal("H-nid 1|" & OperatorUser, saved)
        Assert.True(refusedStayedOpen)
        Assert.Equal(0, others)
        Assert.Contains(listed, Function(r) r.StartsWith("H-nid-2|"))
    End Sub

    ''' <summary>On the ribbon's Incidents page an incident whose date the operator leaves empty is
    ''' refused (the form stays open) and cancelled; none is saved.</summary>
    <Fact>
    Public Sub RibbonIncidentWithoutADateIsRefused()
        Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'H-nid%'")
        Dim shown As Form = Nothing, refusedStayedOpen As Boolean
        Dim closed = ToolWindowsTests.MoreWindows("narcnav",
            Sub()
                RibbonPage(NarcNav(), "Incidents")
                FindAll(NarcNav()).OfType(Of Button)().Single(Function(b) b.Visible AndAlso b.Text = "Click here to add a new row").PerformClick()
            End Sub,
            Function(f)
                If Not f.Text.EndsWith(": Edit Row") Then Return False
                If f Is shown Then
                    refusedStayedOpen = True
                    f.BeginInvoke(Sub() FindAll(f).OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick())
                    Return True
                End If
                shown = f
                Dim ed = FindAll(f).OfType(Of DevExpress.XtraGrid.Views.Grid.EditFormUserControl)().Single()
                Dim field = Function(n As String) CType(ed.GetType().GetField(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(ed), DevExpress.XtraEditors.BaseEdit)
                field("_editInc").EditValue = "H-nid-3"
                field("_editIncidentDate").EditValue = Nothing
                field("_editDesc").EditValue = "H-nid no date"
                f.BeginInvoke(Sub() FindAll(f).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick())
                Return True
            End Function)
        Dim saved = CInt(Sql("SELECT COUNT(*) FROM Incidents WHERE IncidentNumber = 'H-nid-3'"))
        Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'H-nid%'")
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.True(refusedStayedOpen)
        Assert.Equal(0, saved)
    End Sub

    ''' <summary>The ribbon's Box Inventory page lists the cabinet and its tags' type; Print/Export
    ''' exports the page to the Excel file the operator names.</summary>
    <Fact>
    Public Sub RibbonBoxInventoryListsTheCabinetAndExportsIt()
        PutInDrugs()
        Dim file = Path.Combine(Path.GetTempPath(), "H-nid inventory.xls")
        IO.File.Delete(file)
        Dim listed As List(Of String) = Nothing
        Dim closed As List(Of String)
        Try
            closed = ToolWindowsTests.MoreWindows("narcnav",
                Sub()
                    listed = RibbonPage(NarcNav(), "Box Inventory")
                    FindAll(NarcNav()).OfType(Of Button)().Single(Function(b) b.Visible AndAlso b.Text = "Print/Export").PerformClick()
                    Dim export = Application.OpenForms.OfType(Of PrintingExportingForm)().Single()
                    FindAll(export).OfType(Of Button)().Single(Function(b) b.Text.StartsWith("Export")).PerformClick()
                    export.Close()
                End Sub,
                Function(f)
                    If f.Text <> "Save As" Then Return False
                    Dim name = FindAll(f).OfType(Of ComboBox)().Single(Function(c) c.Location.Y = FindAll(f).OfType(Of Label)().Single(Function(l) l.Text = "File name:").Location.Y)
                    name.Text = file
                    FindAll(f).OfType(Of Button)().Single(Function(b) b.Text = "Save").PerformClick()
                    Return True
                End Function)
        Finally
            TakeOutDrugs()
        End Try
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Contains(listed, Function(r) r.StartsWith(DrugName & "|2"))
        Assert.Contains(listed, Function(r) r.StartsWith("H-nid cabinet|2|"))
        Assert.Contains("H-nid cabinet", Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file)))
    End Sub

    ''' <summary>On the ribbon's Box Inventory page the operator opens the rows of two of three
    ''' cabinets with their "+": each lists its tags, the tamper tag of the second left out, under
    ''' its own row, the rows below moved down past it; the first one's "-" closes it and the second
    ''' comes up under it.</summary>
    <Fact>
    Public Sub RibbonBoxInventoryOpensTheTagsOfEachCabinet()
        PutInDrugs()
        For Each sn In {Cabinet2, Cabinet3}
            Sql("INSERT INTO lsLocks (RecordType, LockSN, PollTime, LockIs, WasTime, UpdateTime) VALUES (1, @p0, GETDATE(), '', GETDATE(), GETDATE())", sn)
            Sql("INSERT INTO Locks (LockSN, LockName, LockLocation, DrawerAlarm, Reader_KBD, Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA) VALUES (@p0, @p1, 'Ward 8', 0, 0, 0, 0, 0, 0)", sn, "H-nid cabinet " & Right(sn, 1))
        Next
        For Each t In {TagC, DrugName & "-7-9004"}
            Sql("INSERT INTO Inventories (TagNumber, LockSN, LocalID, Tamper, Limbo, NotifyIfAbsent, LastSeenDate) VALUES (@p0, @p1, @p2, @p3, 0, 0, GETDATE())", t, Cabinet2, Right(t, 2), If(t = TagC, 0, 1))
        Next
        Dim tags As New List(Of String), shown As New List(Of String)
        Dim closed As List(Of String)
        Try
            closed = ToolWindowsTests.MoreWindows("narcnav", Sub()
                                                                 RibbonPage(NarcNav(), "Box Inventory")
                                                                 Dim gc = CabinetGrid(NarcNav())
                                                                 Dim gv = CType(gc.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                                                                 For Each sn In {Cabinet, Cabinet2}
                                                                     ClickExpandButton(gc, gv.LocateByValue("LockSN", sn))
                                                                 Next
                                                                 For Each sn In {Cabinet, Cabinet2}
                                                                     tags.Add(Detail(gv, gv.LocateByValue("LockSN", sn)))
                                                                 Next
                                                                 shown.Add(DetailsUnder(gc, "LockName"))
                                                                 ClickExpandButton(gc, gv.LocateByValue("LockSN", Cabinet))
                                                                 shown.Add(Detail(gv, gv.LocateByValue("LockSN", Cabinet)) & DetailsUnder(gc, "LockName"))
                                                             End Sub)
        Finally
            TakeOutDrugs()
            Sql("DELETE FROM Locks WHERE LockSN = @p0; DELETE FROM lsLocks WHERE LockSN = @p0", Cabinet3)
        End Try
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Equal({$"Column:{TagA},{TagB}", $"Column:{TagC}"}, tags)
        Assert.Equal({"H-nid cabinet|H-nid cabinet 2", "H-nid cabinet 2"}, shown)
    End Sub

    ''' <summary>The button that stands for a tile of a tile bar.</summary>
    Private Shared Function TileButton(bar As DevExpress.XtraBars.Navigation.TileBar, item As DevExpress.XtraBars.Navigation.TileBarItem) As Control
        Return bar.Controls(bar.Groups.SelectMany(Function(g) g.Items).Where(Function(i) i.Visible).ToList().IndexOf(item))
    End Function

    ''' <summary>Incidents switched on: opens Narc iD (as InNarcId) and its Incidents tile, runs work
    ''' there and exits LockView; returns the message boxes other than those of every login and exit.</summary>
    Private Function OnIncidentPage(work As Action(Of frmNarcId)) As List(Of String)
        Dim incidentOn = Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'IncidentOn'")
        Sql("DELETE FROM DbKeys WHERE DbKeyName = 'IncidentOn'; INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('IncidentOn', 'True', GETDATE())")
        Try
            Return InNarcId(Sub(f)
                                Click(TileButton(f.tbarPanelNav, f.tbiIncidentEditor))
                                work(f)
                            End Sub).Where(Function(s) Not s.StartsWith("Locks Requiring Sync|") AndAlso Not s.StartsWith("LockView - Question|Are you sure you want to exit")).ToList()
        Finally
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'IncidentOn'")
            If incidentOn IsNot Nothing Then Sql("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('IncidentOn', @p0, GETDATE())", incidentOn)
        End Try
    End Function

    ''' <summary>An incident's row: number, details, AddBy, ModifyBy, IncidentDate, AddDate, ModifyDate.</summary>
    Private Shared Function IncidentRow(number As String) As Object()
        Using cn As New SqlClient.SqlConnection(ConnectionString), cmd As New SqlClient.SqlCommand("SELECT IncidentNumber, Details, AddBy, ModifyBy, IncidentDate, AddDate, ModifyDate FROM Incidents WHERE IncidentNumber = @p0 AND Deleted = 0", cn)
            cmd.Parameters.AddWithValue("@p0", number)
            cn.Open()
            Using r = cmd.ExecuteReader()
                If Not r.Read() Then Return Nothing
                Dim row(r.FieldCount - 1) As Object
                r.GetValues(row)
                Return row
            End Using
        End Using
    End Function

    ''' <summary>On the incident page the operator clicks Add, types a number, clicks into the
    ''' details, types them and clicks Save: the row holds them, the operator as AddBy and the time
    ''' of the add as AddDate and IncidentDate.</summary>
    <Fact>
    Public Sub OperatorAddsAnIncident()
        Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'h-nid%'")
        Dim started = Now.AddSeconds(-1), row As Object()
        Try
            Dim closed = OnIncidentPage(Sub(f)
                                            Click(TileButton(f.tbarAddEditDelete, f.tbiAdd))
                                            TypeKeys(f, "h-nid-7")
                                            Click(f.txtDetails)
                                            TypeKeys(f, "spilled in ward 7")
                                            Click(f.btnSaveInc)
                                        End Sub)
            Assert.Empty(closed)
            row = IncidentRow("h-nid-7")
        Finally
            Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'h-nid%'")
        End Try
        Assert.Equal({"h-nid-7", "spilled in ward 7", OperatorUser}, row.Take(3))
        Assert.InRange(CDate(row(4)), started, Now)
        Assert.InRange(CDate(row(5)), started, Now)
        Assert.True(_exited)
    End Sub

    ''' <summary>The operator clicks an incident's row, clicks Edit, clicks behind the details, types
    ''' more and clicks Save: the row holds them with the operator as ModifyBy and a new ModifyDate.</summary>
    <Fact>
    Public Sub OperatorEditsAnIncidentsDetails()
        ' Its times as the program writes them: a DateTime sent as a datetime (1/300 s).
        Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'h-nid%'; INSERT INTO Incidents (IncidentNumber, IncidentDate, Details, AddBy, AddDate, ModifyBy, ModifyDate, Deleted) VALUES ('h-nid-8', @p0, 'found open', 'H-nid', @p0, 'H-nid', @p0, 0)", New Date(2024, 5, 6, 10, 11, 12, 345))
        Dim started = Now.AddSeconds(-1), row As Object()
        Try
            Dim closed = OnIncidentPage(Sub(f)
                                            Dim grid = f.gcIncident.Controls.OfType(Of DataGridView)().Single()
                                            Dim first = grid.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.Visible).Index
                                            ClickAt(grid, grid.GetCellDisplayRectangle(first, f.gvIncident.LocateByValue("IncidentNumber", "h-nid-8"), True).Location + New Drawing.Size(4, 4))
                                            Click(TileButton(f.tbarAddEditDelete, f.tbiEdit))
                                            ClickAt(f.txtDetails, New Drawing.Point(f.txtDetails.Width - 4, f.txtDetails.Height \ 2))
                                            TypeKeys(f, " and emptied")
                                            Click(f.btnSaveInc)
                                        End Sub)
            Assert.Empty(closed)
            row = IncidentRow("h-nid-8")
        Finally
            Sql("DELETE FROM Incidents WHERE IncidentNumber LIKE 'h-nid%'")
        End Try
        Assert.Equal({"h-nid-8", "found open and emptied", "H-nid", OperatorUser}, row.Take(4))
        Assert.InRange(CDate(row(6)), started, Now)
        Assert.True(_exited)
    End Sub

    ''' <summary>Puts a message into a window's queue, as the X11 driver queues what the mouse and
    ''' the keyboard do (Mono's XplatUI.PostMessage); the message loop translates and dispatches it.</summary>
    Friend Shared Sub Post(c As Control, msg As Integer, wParam As Integer, lParam As Integer)
        Dim post = Type.GetType("System.Windows.Forms.XplatUI, System.Windows.Forms").GetMethods(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Single(Function(x) x.Name = "PostMessage" AndAlso x.GetParameters().Length = 4)
        post.Invoke(Nothing, {c.Handle, [Enum].ToObject(post.GetParameters()(1).ParameterType, msg), New IntPtr(wParam), New IntPtr(lParam)})
    End Sub

    ''' <summary>The operator moves the mouse to a point of a control and clicks there: the messages
    ''' go to the innermost window under the point.</summary>
    Friend Shared Sub ClickAt(c As Control, p As Drawing.Point)
        Dim inner = c.GetChildAtPoint(p)
        While inner IsNot Nothing AndAlso inner.Visible
            p = inner.PointToClient(c.PointToScreen(p))
            c = inner
            inner = c.GetChildAtPoint(p)
        End While
        Dim at = p.Y << 16 Or p.X
        Post(c, &H200, 0, at)   ' WM_MOUSEMOVE
        Post(c, &H201, 1, at)   ' WM_LBUTTONDOWN, MK_LBUTTON
        Post(c, &H202, 0, at)   ' WM_LBUTTONUP
        Pump(0.7)
    End Sub

    Friend Shared Sub Click(c As Control)
        ClickAt(c, New Drawing.Point(c.Width \ 2, c.Height \ 2))
    End Sub

    ''' <summary>The operator types on the keyboard (lower-case letters, digits, '-' and spaces): each
    ''' key goes down and up into the window that has the focus; the message loop makes its character.</summary>
    Friend Shared Sub TypeKeys(f As Form, text As String)
        Dim focused = FindAll(f).Last(Function(c) c.Focused)
        For Each ch In text
            Dim vk = If(ch = "-"c, &HBD, AscW(Char.ToUpperInvariant(ch)))  ' VK_OEM_MINUS; letters, digits, space
            Post(focused, &H100, vk, 1)                 ' WM_KEYDOWN
            Post(focused, &H101, vk, &HC0000001)        ' WM_KEYUP
        Next
        Pump(0.7)
    End Sub

    Friend Shared Iterator Function FindAll(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In FindAll(x)
                Yield y
            Next
        Next
    End Function
End Class
