' Fetches a scan report from the lock, checks its length and status byte, and writes a readable
' summary into memoReport. ShowReport gets the raw text through GetScanReport, which waits on
' GotMyResponse, and wraps it in a ScanReport. Fields are listed only when the status is idle; any
' other status shows a message instead. The report time is also compared with datMinNewReportTime,
' so a report that predates the latest scan start is flagged.
Imports DevExpress.XtraEditors
Imports DorteTia.VB6Library.VB6Methods
Imports ZenteBex.LockView.Helpers
Partial Public Class frmScanParams
#Region "ScanReportBtnStuff"
    Private Sub AddLineToReport(newLine As String)
        ' The newline goes before every line except the first, so the memo never starts or ends
        ' with a blank line.
        If Not memoReport.Text = "" Then
            memoReport.Text &= vbCrLf
        End If
        memoReport.Text &= newLine
    End Sub

    Private Sub ShowReport()
        Try
            memoReport.Text = "Requesting Report..."
            Dim sr As New ScanReport(GetScanReport) 'sr now has the raw response string
            If sr.IsComplete Then
                ' Clears the "Requesting Report..." placeholder so that the first added line
                ' replaces it.
                memoReport.Text = ""
                ' Index 10 is ScanStatus; its one-byte hex text is matched against the status
                ' constants.
                Select Case sr.GetRawElement(10)
                    Case ScanStatusIdle
                        If sr.GetDateOfReport < datMinNewReportTime Then FormHelper.ModalMsgError("This report might be OLDER than the most recent scan.")
                        AddLineToReport("SCAN REPORT --------> Time of Report: " & sr.GetDateOfReport) 'confirm report time is recent
                        AddLineToReport(sr.ItemDetailsToString(ReportElement.ScanDur))
                        AddLineToReport(sr.ItemDetailsToString(ReportElement.TimeToLastObs))
                        AddLineToReport(sr.ItemDetailsToString(ReportElement.TimeToLastConf))
                        AddLineToReport(sr.ItemDetailsToString(ReportElement.TagsOK))
                        AddLineToReport(sr.ItemDetailsToString(ReportElement.TagsTamp))
                    Case ScanStatusPending
                        FormHelper.ModalMsgError("A Scan is pending, please wait.")
                    Case ScanStatusBusy
                        FormHelper.ModalMsgError("The last scan is still in progress.")
                    Case ScanStatusError
                        FormHelper.ModalMsgError("The last scan reported an error, a report cannot be shown.")
                    Case Else
                        FormHelper.ModalMsgError("Unrecognized scan status in report.")
                End Select
            Else
                FormHelper.ModalMsgError("The response to the report request is too short.")
                memoReport.Text = "Invalid Report Data"
            End If
        Catch ex As Exception
            memoReport.Text = "An error occurred in ShowReport()!"
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub btnScanReport_Click(sender As Object, e As EventArgs) Handles btnScanReport.Click
        ShowReport()
    End Sub

    Private Function GotMyResponse(frm As Form, wait As Short) As Boolean
        Dim compare As String = ""
        Dim gotMine As Boolean
        Dim sC As String = "%Z:"

        Dim sw As New Stopwatch
        sw.Start()
        ' wait is in tenths of a second: 50 gives a 5000 ms limit.
        Do While Not gotMine AndAlso (sw.ElapsedMilliseconds < wait * 100)
            ' compare holds the last Tag seen, so each new Tag value is logged and tested only
            ' once. The loop returns True as soon as a Tag contains "%Z:".
            If frm.Tag.ToString <> "" AndAlso Not compare = frm.Tag.ToString Then
                compare = frm.Tag
                XLog("New frm.Tag in GotMyResponse: " & compare, "", "DEBUG")
                If InStr(1, compare, sC) > 0 Then
                    gotMine = True
                    sw.Stop()
                End If
            End If
            DoEvents6()
        Loop

        Return gotMine

    End Function
#End Region
End Class
