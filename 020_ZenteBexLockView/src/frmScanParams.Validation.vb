' Holds the form's input validation, its load and close handling, and the timer that obtains
' exclusive mode with the lock. Each Validating handler cancels the focus change when its box is
' outside an inclusive range. The three scan-time handlers also use EnsureMaxIsMax to pull the
' minimum and after-tag times down to the maximum. Load fills the combo boxes before
' DisplayScanParams sets their indexes, then picks an editing layout from the form's Tag and
' starts tmrGetExclusiveMode. FormClosing stops that timer and undoes the USB-update count taken
' at load.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers
Partial Public Class frmScanParams

#Region "Validation"
    Private Sub txtAntPwr_Validating(sender As Object, e As CancelEventArgs) Handles txtAntPwr.Validating
        Try
            ' Accepts 0 to 31.5 inclusive; text that CDbl cannot convert throws and is also
            ' rejected.
            If CDbl(sender.Text) < 0.0 OrElse CDbl(sender.Text) > 31.5 Then e.Cancel = True
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    Private Sub txtTagPop_Validating(sender As Object, e As CancelEventArgs) Handles txtTagPop.Validating
        If Not IsTxtValWithin(sender, 10, 999) Then
            e.Cancel = True
        End If
    End Sub
#End Region

#Region "Load/Close"
    ''' <summary>
    ''' Must run before DisplayScanParams, which sets SelectedIndex on these boxes and needs their
    ''' items to be present.
    ''' </summary>
    Private Sub FillComboBoxes()
        FillCmbRfMode()
        FillCmbSession()
        FillCmbSearchMode()
        FillCmbAntenna()
    End Sub

    Private Sub FillCmbAntenna()
        cmbAntennas.Properties.Items.Clear()
        For Each sm As KeyValuePair(Of Integer, String) In Models.RfidScanner.ImpinjRs2000.AntennaOptions
            cmbAntennas.Properties.Items.Add(sm.Value)
        Next
        cmbAntennas.SelectedIndex = 0
    End Sub

    Private Sub FillCmbSession()
        cmbSession.Properties.Items.Clear()
        For Each sm As KeyValuePair(Of Integer, String) In Models.RfidScanner.ImpinjRs2000.SessionOptions
            cmbSession.Properties.Items.Add(sm.Value)
        Next
        cmbSession.SelectedIndex = 0
    End Sub

    Private Sub FillCmbSearchMode()
        cmbSearchMode.Properties.Items.Clear()
        For Each sm As KeyValuePair(Of Integer, String) In Models.RfidScanner.ImpinjRs2000.SearchModeOptions
            cmbSearchMode.Properties.Items.Add(sm.Value)
        Next
        cmbSearchMode.SelectedIndex = 0
    End Sub

    Private Sub FillCmbRfMode()
        cmbRfMode.Properties.Items.Clear()
        For Each rfKvp As KeyValuePair(Of Integer, String) In Models.RfidScanner.ImpinjRs2000.RfModeOptions
            cmbRfMode.Properties.Items.Add(rfKvp.Value)
        Next
        cmbRfMode.SelectedIndex = 0
    End Sub

    Private Sub frmScanParams_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            bScanParamsOpen = True
            IncrProhibitUsbUpdate()

            ' Uses the form's designed size as its smallest allowed size.
            MinimumSize = Size

            FillComboBoxes()

            memoReport.Text = ""
            DisplayScanParams() 'first, show whatever we have as defaults
            ' MFR+ shows the manufacturer buttons and enables editing, and MFR- disables editing.
            ' Any other Tag shows the report panel and resets the report-age threshold.
            If Me.Tag = "MFR+" Then
                pnlButtonsManuf.Visible = True
                EnableFormEdit()
            ElseIf Me.Tag = "MFR-" Then
                EnableFormEdit(False)
            Else
                ClearDatMinNewReportTime()
                pnlButtonsMoreWin.Visible = True
                memoReport.Visible = True
            End If

            tmrGetExclusiveMode.Start()

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    Private Sub frmScanParams_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        SendModeRequest("M0", ExclusiveLsn, 2, True)
        bScanParamsOpen = False
    End Sub

    Private Sub frmScanParams_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If txtAntPwr.Enabled Then txtAntPwr.Focus()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, key As Keys) As Boolean 'allows tab to move onwards
        ' Tab out of the extras box goes to Save if it is visible, otherwise to Write; returning
        ' True consumes the key. If neither button is visible, normal handling applies.
        If key = Keys.Tab AndAlso txtIpjKvpExtras.ContainsFocus Then
            If btnSave.Visible Then btnSave.Focus() : Return True
            If btnWrite.Visible Then btnWrite.Focus() : Return True
        End If
        Return MyBase.ProcessCmdKey(msg, key)
    End Function

    Private Sub txtIpjKvpExtras_Validating(sender As Object, e As CancelEventArgs) Handles txtIpjKvpExtras.Validating
        'let txtIpjKvpExtras have all the important, uneditable parameters
        'only allow validated fields to be editable, and filled from the KVPs:
        '"00D0" 'rf mode metadata
        '"0042" 'session metadata
        '"FF80" 'antennas metadata
        '"FF03" 'Repreads
        '"0031" 'Tx pwr dbm
        '"FF02" 'scantime after tag+
        '"FF01" 'scantime max
        '"FF00" 'scantime min
        '"0040" 'tag pop
        '"0043" 'mode metadata
        Try
            ' DisplayScanParams fills this box with key and value pairs run together. The length
            ' must be a multiple of 8, so an empty box passes.
            If txtIpjKvpExtras.Text.Length Mod 8 <> 0 Then
                e.Cancel = True
            End If
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    Private Sub ClearDatMinNewReportTime()
        ' With the threshold a year back, ShowReport's age warning stays off until a scan sets it
        ' to that scan's start time.
        datMinNewReportTime = DateAdd(DateInterval.Year, -1, Now)
    End Sub

#End Region

    Private Sub txtTagReads_Validating(sender As Object, e As CancelEventArgs) Handles txtTagReads.Validating
        If Not IsTxtValWithin(sender, 0, 9) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub txtScanMax_Validating(sender As Object, e As CancelEventArgs) Handles txtScanMax.Validating
        If Not IsTxtValWithin(sender, 5, 255) Then
            e.Cancel = True
        Else
            ' Min and after-tag are lowered to max only after max itself is in range.
            EnsureMaxIsMax()
        End If
    End Sub

    Private Sub txtScanMin_Validating(sender As Object, e As CancelEventArgs) Handles txtScanMin.Validating
        ' Runs before the range check. Empty text in any of the three boxes is left to the range checks.
        EnsureMaxIsMax()
        ' For example, a min of 100 with a max of 60 becomes 60 above, and then passes the 5 to
        ' 255 check.
        If Not IsTxtValWithin(sender, 5, 255) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub txtScanAfterTag_Validating(sender As Object, e As CancelEventArgs) Handles txtScanAfterTag.Validating
        ' As with txtScanMin: an after-tag of 300 with a max of 200 becomes 200, and then passes
        ' the 1 to 255 check.
        EnsureMaxIsMax()
        If Not IsTxtValWithin(sender, 1, 255) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub EnsureMaxIsMax()
        Try
            If CInt(txtScanMin.Text) > CInt(txtScanMax.Text) Then txtScanMin.Text = txtScanMax.Text
        Catch ex As Exception
            'non-numeric text is rejected by that box's own range check
        End Try
        Try
            If CInt(txtScanAfterTag.Text) > CInt(txtScanMax.Text) Then txtScanAfterTag.Text = txtScanMax.Text
        Catch ex As Exception
            'non-numeric text is rejected by that box's own range check
        End Try

    End Sub

    Private Function IsTxtValWithin(ctrl As TextEdit, min As Integer, max As Integer) As Boolean
        'try, return false for exception
        Try
            ' Both bounds are inclusive. CInt rounds decimal text to the nearest integer, with
            ' halves going to even, and text it cannot convert returns False.
            Return (CInt(ctrl.Text) >= min AndAlso CInt(ctrl.Text) <= max)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub tmrGetExclusiveMode_Tick(sender As Object, e As EventArgs) Handles tmrGetExclusiveMode.Tick
        ' After the first tick, retries come every 3.1 seconds.
        tmrGetExclusiveMode.Interval = 3100 'throttle-back
        Dim tmp As String = GetConnectedLsn("Multiple locks are connected.", True)
        ' An empty result skips this tick, and the timer tries again later.
        If Not tmp = "" Then
            If GetExclusiveMode(tmp, 3, False) Then
                tmrGetExclusiveMode.Enabled = False
                ' Resetting to 10 ms makes the next Start, as in HaveExclusiveLsn, tick almost at
                ' once.
                tmrGetExclusiveMode.Interval = 10
                CloakPcExMode(True)
            End If
        End If
    End Sub

    Private Sub frmScanParams_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' FormClosing runs before FormClosed, so the timer stops before the mode request is sent.
        tmrGetExclusiveMode.Stop()
        ' Balances IncrProhibitUsbUpdate from Load.
        DecrProhibitUsbUpdate()
    End Sub
End Class
