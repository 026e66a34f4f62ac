' Main part of the scan-parameters form. It moves the lock's scan settings between the shared
' ScanParams dictionary and the form's controls, writes them back, and starts scans and report
' requests. DisplayScanParams decodes each hex entry into a control, and FillScanParamDictionary
' does the reverse and then rebuilds ScanParamsStr; the two search-mode helpers convert between
' combo index and value in the same way. Lock operations first call HaveExclusiveLsn, and
' responses arrive through the form's Tag. Buttons are disabled for the length of each operation
' and re-enabled in Finally.
Imports System.Management
Imports System.Threading
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports DorteTia.VB6Library.VB6Methods
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Models

Public Class frmScanParams
    ''' <summary>
    ''' Status byte values as hex text, matched against ScanReport's ScanStatus field.
    ''' </summary>
    Private Const ScanStatusIdle As String = "80"
    Private Const ScanStatusPending As String = "81"
    Private Const ScanStatusBusy As String = "82"
    Private Const ScanStatusError As String = "83"

    ''' <summary>
    ''' Start time of the most recent scan; ShowReport warns about any report dated earlier.
    ''' </summary>
    Dim datMinNewReportTime As DateTime

    ''' <summary>
    ''' ZStringScanInit starts a scan in DoScan and DoWriteAndScan, and ZStringScanResult asks for
    ''' the report in GetScanReport.
    ''' </summary>
    Public Const ZStringScanInit As String = "Z:087E00003001"
    Public Const ZStringScanKill As String = "Z:087E00003000"
    Public Const ZStringScanResult As String = "Z:087E000031"

#Region "Display/Parse/Write Scan Params"
    ''' <summary>
    ''' Values 0 to 3 map to themselves, and values from 240 upward map to index 4 onward (240 gives
    ''' 4, 241 gives 5). Values in between are logged and shown as index 0.
    ''' </summary>
    Private Function SearchModeValToIdx(val As UInt16) As Integer
        Dim idx As Integer
        If val >= 240 Then
            idx = val - 236
        ElseIf val < 4 Then
            idx = val
        Else
            LogThisIDE("In SearchModeValToIdx: " & val, "", True, "ERROR")
            idx = 0
        End If

        Return idx
    End Function

    ''' <summary>
    ''' Expects FillComboBoxes to have run first, because combo indexes are set directly from the
    ''' values.
    ''' </summary>
    Private Sub DisplayScanParams()
        Dim strExtra As New System.Text.StringBuilder
        Dim valU16 As UInt16

        ' Every value is parsed as unsigned 16-bit hex; text that is not valid hex or is greater
        ' than FFFF throws out of this method.
        For Each kvp As KeyValuePair(Of String, String) In ScanParams
            valU16 = UInt16.Parse(kvp.Value, System.Globalization.NumberStyles.HexNumber)
            Select Case kvp.Key
                Case "0031" 'Tx pwr dbm
                    ' Stored as hundredths: 0BB8 is 3000, which is shown as 30.
                    txtAntPwr.EditValue = valU16 / 100
                Case "0040" 'tag pop
                    txtTagPop.Text = valU16
                Case "FF03" 'Repreads
                    txtTagReads.Text = valU16
                Case "00D0" 'rf mode
                    ' The raw value is used directly as the combo index, so it relies on the
                    ' option list order matching the raw values.
                    cmbRfMode.SelectedIndex = valU16
                Case "0042" 'session
                    cmbSession.SelectedIndex = valU16
                Case "FF80" 'antennas
                    cmbAntennas.SelectedIndex = valU16
                Case "0043" 'mode
                    cmbSearchMode.SelectedIndex = SearchModeValToIdx(valU16)
                Case "FF02" 'scantime after tag+
                    ' Scan times sit in the upper byte: 1E00 is 7680, and 7680 \ 256 gives 30.
                    txtScanAfterTag.Text = valU16 \ 256
                Case "FF01" 'scantime max
                    txtScanMax.Text = valU16 \ 256
                Case "FF00" 'scantime min
                    txtScanMin.Text = valU16 \ 256
                Case "FEED" 'dummy switch
                    'ignore
                Case Else 'leave in extras
                    ' Unhandled keys are kept as the key followed by its value, all concatenated,
                    ' so FillScanParamDictionary can pass them back through
                    ' GetScanParamDictFromString.
                    strExtra.Append(kvp.Key).Append(kvp.Value)
            End Select
        Next

        txtIpjKvpExtras.Text = strExtra.ToString

    End Sub

    Private Sub EnableFormEdit(Optional enable As Boolean = True)

        txtAntPwr.Enabled = enable
        txtTagPop.Enabled = enable
        txtTagReads.Enabled = enable
        txtScanMax.Enabled = enable
        txtScanMin.Enabled = enable
        txtScanAfterTag.Enabled = enable
        txtIpjKvpExtras.Enabled = enable
        cmbRfMode.Enabled = enable
        cmbSearchMode.Enabled = enable
        cmbSession.Enabled = enable
        cmbAntennas.Enabled = enable

    End Sub

    ''' <summary>
    ''' Inverse of SearchModeValToIdx: index 4 gives 240, and index 5 gives 241.
    ''' </summary>
    Private Function SearchModeIdxToVal(idx As Integer) As UInt16
        Dim val As UInt16
        If idx >= 4 Then
            val = CUShort(idx + 236)
        Else
            val = CUShort(idx)
        End If
        Return val
    End Function

    Private Sub FillScanParamDictionary()

        'start with extras (typically empty)
        ScanParams = GetScanParamDictFromString(txtIpjKvpExtras.Text)

        'fill in known params:
        ScanParams("0031") = Hex4(CUShort(CDbl(txtAntPwr.Text) * 100)) 'Tx pwr dbm  a.k.a. Power Level bb.b dBm [2 bytes] R/W 
        ' Known keys are assigned after the extras, so a known key typed into the extras box is
        ' overwritten here.
        ScanParams("0040") = Hex4(CShort(txtTagPop.Text)) 'no lock fw support, but is sent by PC code 
        ScanParams("FF03") = Hex4(CShort(txtTagReads.Text)) 'add'l reads before confirm 
        ' Seconds move into the upper byte: 30 becomes 7680, written as 1E00. Text that CShort
        ' cannot convert throws to the caller.
        ScanParams("FF01") = Hex4(CShort(txtScanMax.Text) * 256) 'Scan time maximum 
        ScanParams("FF00") = Hex4(CShort(txtScanMin.Text) * 256) 'Scan time minimum 
        ScanParams("FF02") = Hex4(CShort(txtScanAfterTag.Text) * 256) 'Add'l time after each new tag
        ' Combo indexes are written straight back as values, mirroring DisplayScanParams.
        ScanParams("00D0") = Hex4(CShort(cmbRfMode.SelectedIndex)) 'RF MODE
        ScanParams("0042") = Hex4(CShort(cmbSession.SelectedIndex)) 'SESSION
        ScanParams("FF80") = Hex4(CShort(cmbAntennas.SelectedIndex)) 'ANTENNA MULTIPLEXER 0x0001=A; 0x0002=B; 0x0004=C; 0x0008=D
        ScanParams("0043") = Hex4(SearchModeIdxToVal(cmbSearchMode.SelectedIndex)) '0x0000 Dense Reader M=2 
        '0x0001 Dense Reader M=4; 
        '0x0002 Hybrid Dense Reader M=4; 
        '0x0003 Hybrid Dense Reader M=8; 
        '0xFFEE  is a deprecated "Premier" mode 
        '0x00F0 Single Target mode
        '0x00F1 Single Target Intelligent mode; meant for threats (readers) where we don't want to see every Tag
        '0xF0FF Single Target, Inventory Once mode - don't re-inventory a tag more than once; useful with multiple readers sharing one Tag population
        '0x01F0 Single Target, Assume Labeled - Don't be drawn away from this Tag by stronger Tags

        ScanParamsStr = GetScanParamStringFromDict()

    End Sub

    ''' <summary>
    ''' Pads to exactly four hex digits: 5 gives 0005, and 3150 gives 0C4E.
    ''' </summary>
    Private Function Hex4(val As UInt16) As String
        Dim s As String = "000" & Hex(val)
        Return s.Substring(s.Length - 4, 4)
    End Function
#End Region

#Region "Read/Write/Scan"
    Private Sub btnRead_Click(sender As Object, e As EventArgs) Handles btnRead.Click
        DoRead()
    End Sub

    Private Sub DoRead()

        Try
            ' The matching DisableButtons(False) in Finally re-enables the buttons even after an
            ' exception.
            DisableButtons(True)
            ' Clears the text and combo boxes before the fresh values are shown.
            AllControlsReset(True)

            If GetScanParamsFromConnectedLock() Then
                memoReport.Text = "Showing LOCK settings" 'report lock vals
            Else
                memoReport.Text = "Showing DEFAULT values" 'default values
            End If

            ' Runs on both paths, showing whatever ScanParams holds after the fetch.
            DisplayScanParams()
        Catch ex As Exception
            memoReport.Text = "Error retrieving values!"
            LogThisIDE(ex)
        Finally
            DisableButtons(False)
        End Try
    End Sub

    Private Function GetScanParamsFromConnectedLock() As Boolean

        Try
            SetScanParams() 'first, GetDefaultScanParams() into ScanParams dictionary

            ' Any failure after this point leaves the defaults from SetScanParams in place for
            ' DoRead to display.
            If Not HaveExclusiveLsn() Then
                Throw New Exception("Not in exclusive mode.")
            End If

            Tag = ""  'clear Tag for a response

            Dim str As String = GetIpjBlock(Me) 'get ScanParams block from lock

            XLog("In GetScanParamsFromConnectedLock: " & str, "", "DEBUG")

            ' NONE is reported as an error, while an empty reply falls through and returns False
            ' without a message.
            If str = "NONE" Then
                Throw New Exception("No response from lock.")
            ElseIf Not str = "" Then
                ' The first 8 characters of the reply are skipped before parsing.
                ScanParams = GetScanParamDictFromString(str.Substring(8))
                Return True
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

        'not connected, not responding, something went wrong
        Return False
    End Function

    ''' <summary>
    ''' Write, Write+Scan and Save all go through the search mode and session check first; Scan and
    ''' Read do not.
    ''' </summary>
    Private Sub btnWrite_Click(sender As Object, e As EventArgs) Handles btnWrite.Click
        If SearchModeAndSessionAreAcceptable() Then
            DoWrite()
        End If
    End Sub

    Private Sub DoWrite()
        Try
            DisableButtons(True)
            FillScanParamDictionary()  'to capture any Form edits
            If WriteScanParams() Then
                memoReport.Text = "Write SUCCESS"
            Else
                memoReport.Text = "Write FAIL"
            End If
        Catch ex As Exception
            memoReport.Text = "Write FAIL"
            LogThisIDE(ex)
        Finally
            DisableButtons(False)
        End Try
    End Sub

    Private Sub btnWriteScan_Click(sender As Object, e As EventArgs) Handles btnWriteScan.Click
        If SearchModeAndSessionAreAcceptable() Then
            DoWriteAndScan()
        End If
    End Sub

    Private Sub btnScanOnly_Click(sender As Object, e As EventArgs) Handles btnScanOnly.Click
        DoScan()
    End Sub

    Private Function HaveExclusiveLsn() As Boolean
        If ExclusiveLsn = "" Then
            tmrGetExclusiveMode.Interval = 10 'begin checking hadn't finished at startup
            tmrGetExclusiveMode.Start()
            Dim cnt As Short
            ' Waits for ExclusiveLsn to be set, for at most five one-second sleeps, calling
            ' DoEvents6 each time.
            While ExclusiveLsn = "" AndAlso cnt < 5
                DoEvents6()
                Thread.Sleep(1000)
                cnt += 1
            End While
            If cnt > 0 Then XLog("HaveExclusiveLSN: ExclusiveLsn, cnt: " & ExclusiveLsn & ", " & cnt, "", "DEBUG")
        End If
        Return Not ExclusiveLsn = ""
    End Function


    Private Sub DoScan()
        Try
            DisableButtons(True)
            memoReport.Text = ""
            If HaveExclusiveLsn() Then
                ' Recorded before the scan command, so any report dated before this moment is
                ' flagged as stale.
                datMinNewReportTime = Now
                SendTCPmsg(ZStringScanInit, "%Z", Nothing, 15)
                memoReport.Text = "Watch Lock display and wait for scan completion ..."
            Else
                ' No scan start time is recorded when the lock is not reached.
                memoReport.Text = "* Lock is not responding *"
            End If
        Catch ex As Exception
            memoReport.Text = "* Error talking to Lock *"
            LogThisIDE(ex)
        Finally
            DisableButtons(False)
        End Try
    End Sub

    Private Sub DoWriteAndScan()
        Try
            DisableButtons(True)
            memoReport.Text = ""
            FillScanParamDictionary()  'to capture any Form edits

            If HaveExclusiveLsn() Then
                ' A scan is started only when the write succeeds.
                If WriteScanParams() Then
                    datMinNewReportTime = Now
                    memoReport.Text = "Successful WRITE"
                    SendTCPmsg(ZStringScanInit, "%Z", Nothing, 15)
                    memoReport.Text = "Observe display for scan completion ..."
                Else
                    memoReport.Text = "Write failed. Did not start a scan"
                End If
            Else
                memoReport.Text = "* Lock is not responding *"
                LogThisIDE("In DoWriteAndScan: no GetExclusiveMode", "", True, "ERROR")
            End If
        Catch ex As Exception
            memoReport.Text = "* Error talking to Lock *"
            LogThisIDE(ex)
        Finally
            DisableButtons(False)

            ' Runs after every attempt, whether it succeeded, failed or threw.
            CloakPcExMode(True)
        End Try
    End Sub

    Private Function GetScanReport() As String

        Try
            If HaveExclusiveLsn() Then
                SendTCPmsg(ZStringScanResult, "%Z", Nothing, 15)
            Else
                memoReport.Text = "* Lock is not responding *"
            End If

            ' Waits up to 5 seconds (50 tenths) for a Tag containing "%Z:"; "!NOTHING" counts as
            ' no response.
            If GotMyResponse(Me, 50) AndAlso Tag <> "!NOTHING" Then
                If String.IsNullOrWhiteSpace(Tag) Then Throw New Exception("Failed to GetScanReport(). Empty response from LS.")
                Return Tag.ToString.Substring(3) 'toss RR: header
            Else
                Throw New Exception("Failed to GetScanReport(). No/Bad response from LS.")
            End If
        Catch ex As Exception
            ' Rethrown to ShowReport, which shows an error line in memoReport.
            Throw
        End Try

    End Function
#End Region

#Region "Form Level Stuff"
    Private Sub DisableButtons(disabled As Boolean)
        ' Affects every SimpleButton on the form, including Exit.
        For Each ctl As Control In FormHelper.AllControlsByType(Of SimpleButton)(Me)
            ctl.Enabled = Not disabled
        Next
    End Sub

    Private Sub AllControlsReset(disabled As Boolean)
        For Each ctl As Control In FormHelper.AllControlsByType(Of Control)(Me)
            If TypeOf ctl Is TextEdit OrElse TypeOf ctl Is ComboBoxEdit Then
                ctl.ResetText()
            End If
        Next
    End Sub

    Private Sub DoSave()
        Try
            DisableButtons(True)
            ' Only rebuilds ScanParams and ScanParamsStr from the form; nothing is sent to the
            ' lock here.
            FillScanParamDictionary()
            FormHelper.ModalMsgInfo("Scan Params saved.")
        Catch ex As Exception
            memoReport.Text = "* Error talking to Lock *"
            FormHelper.ModalMsgError(ex)
        Finally
            DisableButtons(False)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If SearchModeAndSessionAreAcceptable() Then
            DoSave()
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Close()
    End Sub

    Private Function SearchModeAndSessionAreAcceptable() As Boolean
        Dim searchMode As Integer = cmbSearchMode.SelectedIndex
        Dim session As Integer = cmbSession.SelectedIndex
        ' Indexes 2 and 3 need confirmation with session 2 or 3, and indexes above 3 need it with
        ' session 0 or 1. All other pairs pass.
        If searchMode > 1 AndAlso searchMode < 4 AndAlso session > 1 Then 'single target has no notification for sessions 2,3 
            If FormHelper.ModalYesNo("'Single Target' Search Modes are not expected to function well with Sessions #2 or #3." & vbCrLf & vbCrLf &
                                     "Do you wish to continue anyway?") = DialogResult.Yes Then
                Return True
            End If
        ElseIf searchMode > 3 Then  'does not set ff09 to ff11:
            If session = 0 OrElse session = 1 Then
                If FormHelper.ModalYesNo("'Extra switches' Search Modes are not expected to function well with Sessions #0 or #1." & vbCrLf & vbCrLf &
                                         "Do you wish to continue anyway?") = DialogResult.Yes Then
                    Return True
                End If
            Else
                Return True
            End If
        Else
            Return True
        End If

        ' Reached only when the user answers No to a warning.
        Return False

    End Function
#End Region

End Class
