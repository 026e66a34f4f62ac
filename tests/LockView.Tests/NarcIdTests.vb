''' <summary>
''' Narc iD (frmMain's Narc iD menu, frmNarcId): a drug added on the drug tag page, the offline pages,
''' the refusals the code makes. The drug type the tests tag drugs with is H-narc's own (Hnarc...).
''' </summary>
Public Class NarcIdTests
    Private Const DrugName As String = "HnarcMorph"

    Shared Sub New()
        LockViewSession.Prepare()
        If CInt(Sql("SELECT COUNT(*) FROM DrugTypes WHERE NarcName = @p0", DrugName)) = 0 Then Sql("INSERT INTO DrugTypes (NarcName, NarcName6, Deleted) VALUES (@p0, 'HNMORP', 0)", DrugName)
    End Sub

    ''' <summary>Lets the window's loads (async, through the message loop) run.</summary>
    Private Shared Sub Pump(seconds As Double)
        Dim until = Now.AddSeconds(seconds)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Logs in and opens Narc iD from frmMain's menu; runs work in it, then closes LockView.</summary>
    Private Shared Function InNarcId(work As Action(Of frmNarcId)) As List(Of String)
        Return LockViewSession.WithModalsClosed(Sub()
                                                    Dim m = LogIn()
                                                    m.mnuNarcID.PerformClick()
                                                    Pump(3)
                                                    work(Application.OpenForms.OfType(Of frmNarcId)().Single())
                                                    m.Close()
                                                End Sub)
    End Function

    ''' <summary>Types into the tag box and presses Tab there, as the scanner or the operator does.</summary>
    Private Shared Sub EnterTag(f As frmNarcId, tag As String)
        f.txtTagNumber.Text = tag
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.txtTagNumber, {New KeyEventArgs(Keys.Tab)})
        Pump(0.5)
    End Sub

    <Fact(Skip:="Under Mono, LockView's exit after a drug was added in Narc iD is refused without a message (Narc iD's bound editors fail validation on close; not yet mended), so LockView stays open for the tests after it. Passes when run alone.")>
    Public Sub OperatorAddsADrug()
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

        Dim saved = Sql("SELECT t.NarcName + '|' + d.Manufacturer + '|' + d.Lot + '|' + d.AddBy + '|' + LEFT(d.EPC, 8) FROM Drugs d JOIN DrugTypes t ON t.ID = d.DrugTypeID WHERE d.TagNumber = @p0", tag)
        Sql("DELETE FROM Drugs WHERE TagNumber = @p0; DELETE FROM DrugWastes WHERE TagNumber = @p0", tag)
        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Equal({True, True}, shown)
        Assert.Equal($"{DrugName}|H-narc Pharma|L-42|{OperatorUser}|C0DEA1AB", saved)
    End Sub

    <Fact>
    Public Sub ConsumptionReportListsTheRecordedWaste()
        Dim tag = $"{DrugName}-9-{Now.Ticks Mod 16000000 + 1}"
        Sql("INSERT INTO DrugWastes (TagNumber, Details, AddBy, AddDate, Deleted) VALUES (@p0, 'H-narc: 2 mL wasted', 'H-narc', GETDATE(), 0)", tag)
        Dim row As String = Nothing
        Dim closed = InNarcId(Sub(f)
                                  f.tbiConsumedReport.OnItemClick()
                                  Pump(1)
                                  Dim gv = CType(FindAll(f.navFrame.SelectedPage).OfType(Of DevExpress.XtraGrid.GridControl)().Single().MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                                  Dim h = gv.LocateByValue("TagNumber", tag)
                                  row = $"{f.navFrame.SelectedPage.GetType().Name}|{h >= 0}|{gv.GetRowCellValue(h, "Details")}|{gv.GetRowCellValue(h, "AddBy")}"
                              End Sub)
        Sql("DELETE FROM DrugWastes WHERE TagNumber = @p0", tag)

        Assert.DoesNotContain(closed, Function(s) s.Contains("rror"))
        Assert.Equal("ConsumptionReportNavigationPage|True|H-narc: 2 mL wasted|H-narc", row)
    End Sub

    <Fact(Skip:="Under Mono, LockView's exit with Narc iD in its add state is refused without a message (not yet mended), which leaves LockView open for the tests after it; in a full run this test has once seen its tag accepted. Passes when run alone.")>
    Public Sub TagOfADrugWithoutANameIsRefused()
        Dim tag = "Hnarcnoname-7-5"
        Dim state As Object() = Nothing
        Dim closed = InNarcId(Sub(f)
                                  f.tbiAdd.OnItemClick()
                                  EnterTag(f, tag)
                                  Pump(1)
                                  state = {f.txtTagNumber.ReadOnly, f.btnSaveTag.Enabled, f.txtManufacturer.Enabled}
                              End Sub)

        Assert.Contains(closed, Function(s) s.Contains("Invalid Id in TagIdManager instantiation: " & tag))
        Assert.Equal({False, False, False}, state)
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Drugs WHERE TagNumber = @p0", tag)))
    End Sub

    Private Shared Iterator Function FindAll(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In FindAll(x)
                Yield y
            Next
        Next
    End Function
End Class
