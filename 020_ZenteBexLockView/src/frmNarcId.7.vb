' A form that hosts a navigation frame of pages. On load it fills the frame in a fixed order,
' reads the incident setting and prepares the drug and incident views, while RefreshCurrentPage
' reloads the drug data and refreshes the other pages.
Imports DevExpress.XtraBars.Navigation
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.lvupdate.Helpers


Partial Public Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

    Public Enum EditState
        Disabled
        Add
        Edit
    End Enum

    Public Async Sub RefreshCurrentPage()
        ' The focused row key is saved before rebinding and restored only after all refreshes, so
        ' the selection survives the reload.
        StoreFocusedRowKey()
        Dim bs = _bsDrugs
        bs.DataSource = Await LoadDrugs
        gcDrugTagEditor.DataSource = _bsDrugs
        ' The cast throws unless _pg3 hosts a NarcIdAuditTrailForm.
        CType(_pg3.Form, NarcIdAuditTrailForm).OnRefresh()
        IncidentsRefresh()
        _pg2.OnRefresh()
        RestoreFocusedRowKey()
    End Sub

    Private Async Sub frmNarcId_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            navFrame.Pages.Clear()
            navFrame.Pages.AddRange(New NavigationPageBase() {pgDrugTagEditor, _pg3, pgIncidentEditor, _pg2, _pg1, pgNarcIdSetup})
            IsNarcIdOpen = True
            _isIncidentOn = SettingsHelper.DbGet("IncidentOn", False)
            UpdateIncidentLayout()
            btnToggleNAT.LookAndFeel.UseDefaultLookAndFeel = False
            SetupDrugs()
            SetupIncidents()

            ShowSetup()
            _pg2.LoadData()
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

End Class
