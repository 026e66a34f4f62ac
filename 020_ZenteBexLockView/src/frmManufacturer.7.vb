' Part of the manufacturer form that programs a newly built lock and records it.
' cmdSaveRecord_Click checks the form and hands off to SaveLockRecord. That method validates the
' connected lock, then calls ProgramFRC, TriggerLockUpdate and, when required, ProgramLan. It ends
' with StoreMfrDbRecord, which writes the Locks row. Each ProgramFRC variant uploads firmware and
' sends the Z:PREP string built by SendZPrepMfr. Once the lock accepts it, _snTransient is
' switched to _snSmart, so later calls address the lock by its new serial. The View region
' switches grdManuf between the Locks list and preset configurations read over ODBC, tracking the
' current mode in _view.
#Region " Imports "

Imports System.Data.SqlClient
Imports System.ComponentModel.DataAnnotations
Imports ZenteBex.JColDLL.jCollection
Imports ZenteBex.lvParams
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.LockView.Helpers
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
#End Region

Partial Friend Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form

#Region " Private Methods "

    ''' <summary>
    ''' Reads the lock's ROM version to derive the firmware date and version. It deletes any Locks
    ''' row for the current serial, inserts a fresh one built column by column, and then counts rows
    ''' to confirm the insert. It returns True only if all of this finishes. Any exception,
    ''' including the one raised when the count is zero, is logged and yields False, and
    ''' SaveLockRecord turns that into an error message.
    ''' </summary>
    Private Function StoreMfrDbRecord() As Boolean
        Dim tCol As New ZenteBex.JColDLL.jCollection
        Dim RomVer As String = ""
        lblStatus.Caption = "Saving record to Manufacturing Db..."
        lblStatus.Refresh()
        Try
            Dim readCol As ZenteBex.JColDLL.jCollection = ZenteBex.lvupdate.modUpdate.GetLockObject(
                _snTransient, "WAS")
            ' The fallback text has the same "version(...)" shape as a real value, so the split on
            ' "(" below still yields "Unknown" when the value is absent.
            RomVer = readCol.qi("VerInfo").qi("RomVersion").sst("Unknown(Unknown)")
            readCol.ZAP()
            Dim FwDetails = FwHelper.GetDetailsFromLine(RomVer)
            Dim romDateRaw = FwDetails.FwDateRaw
            ' This date is shown in lblFDafter, checked as a date, and stored as FirmwareDate.
            _fwDate = romDateRaw.ToString("MM/dd/yyyy")
            ' The version is the text before the first "(". InStr is 1-based, so for "4.1.18(x)"
            ' ParenOffset is 7 and Left keeps 6 characters, "4.1.18". The fallback
            ' "Unknown(Unknown)" gives offset 8 and "Unknown".
            Dim ParenOffset As Int16 = InStr(1, RomVer, "(")
            If ParenOffset > 0 Then
                _fwVersion = Microsoft.VisualBasic.Left(RomVer, ParenOffset - 1)
            Else
                _fwVersion = Unknown
            End If
            lblFDafter.Caption = _fwDate

            'SAVE THE LOCK TO THE MANUFACTURING DB...
            ADOExtension.ExecuteSqlNonQuery(_dbManuf, "DELETE FROM Locks WHERE SerialNumber = '" & Replace(_snTransient, "'", "''") & "'")
            ' sql collects the column names and tSql the matching values, as each
            ' AddColValForInsertUpdate call appends to both. The INSERT below wraps them in its
            ' two parentheses.
            Dim sql As String = ""
            Dim tSql As String = ""
            Dim FRB As String = ""
            ' The setup code is cut to 14 characters (a Proxcard code to 16, as ValidCred allows)
            ' and tagged with its type. For example, a Pushbutton code "123456789012345" is stored
            ' as "12345678901234PB". Any other type keeps the full text plus "MS".
            If cmbFRC.Text = "Pushbutton" Then
                FRB = Microsoft.VisualBasic.Left(txtFRC.Text, 14) & "PB"
            ElseIf cmbFRC.Text = "Barcode" Then
                FRB = Microsoft.VisualBasic.Left(txtFRC.Text, 14) & "BC"
            ElseIf cmbFRC.Text = "Proxcard" Then
                FRB = Microsoft.VisualBasic.Left(txtFRC.Text, 16) & "PX"
            Else
                FRB = txtFRC.Text & "MS"
            End If
            'Validate dates so there is no date conversion error on records added
            ' before the code was added for upgrading to 4.1.18 (or later)
            If Not VB6Methods.IsDate6(lblMD.Caption) Then
                LogThisIDE("Invalid date in lblMD: " & lblMD.Caption & " for SN: " & _snTransient, "", True, "WARNING")
                ' The placeholder keeps ManufactureDate a valid date for the insert. The warning
                ' is logged first, with the serial, so the bad value is not lost.
                lblMD.Caption = "01/01/1901"
            End If
            If Not VB6Methods.IsDate6(lblFDafter.Caption) Then
                LogThisIDE("Invalid date in lblFDafter: " & lblFDafter.Caption & " for SN: " & _snTransient, "", True, "WARNING")
                lblFDafter.Caption = "01/01/1901"
            End If
            ' Ship date is today as MM/DD/YYYY with zero padding; month 3 and day 7 become "03"
            ' and "07".
            txtSD.Text = PadString(Month(Now), 2, "0", AL.Left) & _
                "/" & PadString(DateAndTime.Day(Now), 2, "0", AL.Left) & _
                "/" & PadString(Year(Now), 4, "0", AL.Left)
            SqlDb.AddColValForInsertUpdate("SerialNumber", _snTransient, True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("PassCode", txtUC.Text, True, sql, tSql)
            ' SaveLockRecord clears lblMAC through SetMacVisible before any LAN programming, so
            ' this column holds only what is shown there afterwards.
            SqlDb.AddColValForInsertUpdate("REG_Reset", lblMAC.Caption, True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("ALL_Reset", FRB, True, sql, tSql)
            ' Same radio test as IsNorviRelRadio. An empty RPFW is only logged, and "RPFW: " is
            ' still stored.
            If cmbNetOnOff.ListIndex > 0 AndAlso cmbRadioType.ListIndex = 1 Then
                If String.IsNullOrEmpty(RPFW) Then LogThisIDE("FYI - frmNetwModuleConfig did NOT provide RP FW Version to frmManufacturer...", "", True, "WARNING")
                SqlDb.AddColValForInsertUpdate("MasterKey", "RPFW: " & RPFW, True, sql, tSql)
            Else
                SqlDb.AddColValForInsertUpdate("MasterKey", "", True, sql, tSql)
            End If
            SqlDb.AddColValForInsertUpdate("LockType", "", True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("PasscodeDate", "", True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("ManufactureDate", lblMD.Text, True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("FirmwareDate", lblFDafter.Text, True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("FirmwareState", _fwVersion, True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("Company", cmbCustomer.Text, True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("CompanyShipDate", txtSD.Text, True, sql, tSql)
            SqlDb.AddColValForInsertUpdate("MasterKey_Supervisor", False, True, sql, tSql, True)
            ' A failure in the preset lookup or the registry read is only logged, and the insert
            ' still runs. If the lookup succeeds but the registry read fails, PresetID is stored
            ' without PresetDbPath.
            Try
                Dim presetName As String = String.Format("SELECT ID FROM Presets WHERE Archived= 0 AND PresetName= '{0}'", Replace(cmbPresets.Text, "'", "''"))
                SqlDb.AddColValForInsertUpdate("PresetID", GetSqlScalar(presetName, _dbPresets), True, sql, tSql)
                SqlDb.AddColValForInsertUpdate("PresetDbPath", clsSysParamUtil.GetRegistry("PresetPath", ""), True, sql, tSql)
            Catch ex As Exception
                LogThisIDE(ex)
            End Try
            ' All columns, optional ones included, must be appended before this point, because the
            ' two lists are closed here.
            sql = String.Format("INSERT INTO Locks ({0}) VALUES({1})", sql, tSql)
            ADOExtension.ExecuteSqlNonQuery(_dbManuf, sql)

            ' The DELETE above ran first, so a count of zero means this insert did not land.
            ' Err.Raise throws into the outer Catch, which logs it and returns False.
            sql = String.Format("SELECT COUNT(*) FROM Locks WHERE serialnumber='{0}'", Replace(_snTransient, "'", "''"))
            If GetSqlScalar(sql, _dbManuf) = 0 Then
                Err.Raise(4444, "StoreMfrDbRecord", "Failed to store data into Manufacturing Database!" & vbCrLf & "Please re-program this lock.")
            Else
                ' A label is printed only after the row is confirmed in the database.
                If chkPrintLabel.Checked Then
                    lblStatus.Caption = "Printing Label..."
                    lblStatus.Refresh()
                    PrintLabel()
                End If
            End If
            Return True
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs the full save in order: validate, program the codes and firmware, update parameters,
    ''' optionally program the LAN, then record the lock. Any step that fails throws, so the later
    ''' steps are skipped, and the error is shown in a modal box.
    ''' </summary>
    Private Sub SaveLockRecord()
        Dim SnTr As String = ""
        Dim SNsm As String = ""
        Try
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            SetStandardState()
            ' Paired with DecrKillUSBTimer in Finally, so every save leaves this balanced, even
            ' when a step throws.
            IncrKillUSBTimer()
            Autocorrect()
            If PreSaveValidates() Then
                _snSmart = GetSmartSn(_snOriginal) ' The smart serial number the lock will be ... becoming.
                XLog("SaveLockRecord: " & _snTransient & "\" & _snSmart, "", "DEBUG")
                ' Copies are taken before ProgramFRC, which replaces _snTransient with _snSmart.
                ' This lets Finally clear both the old and the new serial. Both copies are set
                ' only once validation passes.
                SnTr = _snTransient : SNsm = _snSmart
                lblStatus.Caption = "Updating lock codes ..."
                If Not ProgramFRC() Then
                    lblStatus.Caption = "Aborted Save"
                    Throw New Exception("Failed to update the lock codes and FW. Process aborted.")
                Else
                    XLog("ProgramFRC Success", "", "DEBUG")
                End If
                If Not TriggerLockUpdate() Then
                    Throw New Exception("Failed to complete lock parameter update.")
                End If
                ' The LAN step runs only when networking is enabled (ListIndex 1 or higher) and
                ' the lock is not SSNID "61". In every other case the MAC fields are hidden and
                ' cleared.
                If Not LockToBeProgrammed.IsSSNID("61") AndAlso cmbNetOnOff.ListIndex >= 1 Then
                    SetMacVisible()
                    ProgramLan()
                Else
                    SetMacVisible(False)
                End If
                ' The lock is already programmed by this point, so a database failure leaves a
                ' working lock with no record; the message tells the operator so.
                If StoreMfrDbRecord() = False Then
                    Throw New Exception("Lock programmed OK, but we failed to record it in the Manufacturing DB.")
                End If
                lblStatus.Caption = "Saved Successfully"
                cmbPresets_Click()
                txtSN.SetFocus()
            End If
        Catch ex As Exception
            lblStatus.Text = "--- ERROR while programming the lock ---"
            FormHelper.ModalMsgError(ex)
        Finally
            HardDeleteLock(SnTr) : HardDeleteLock(SNsm)
            SetStandardState()
            Me.Cursor = Windows.Forms.Cursors.Default
            DecrKillUSBTimer()
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the MAC caption and value together and always blanks the value, so an earlier
    ''' lock's MAC is never stored again.
    ''' </summary>
    Private Sub SetMacVisible(Optional ByVal show As Boolean = True)
        labelMAC.Visible = show
        lblMAC.Visible = show
        lblMAC.Caption = ""
    End Sub

    ''' <summary>
    ''' True only when the second radio type (ListIndex 1) is chosen. The same test sets flag bit 16
    ''' in Z:PREP and decides whether the RP firmware version is stored.
    ''' </summary>
    Function IsNorviRelRadio() As Boolean
        If cmbRadioType.ListIndex = 1 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Builds the Z:PREP command for the lock and sends it under the current serial (_snTransient).
    ''' The command carries the new smart serial, a flag byte and the compressed setup code. Only
    ''' Pushbutton setup codes are accepted. Other types throw, are shown to the user and give
    ''' False.
    ''' </summary>
    Private Function SendZPrepMfr() As Boolean
        Try
            Dim FRC As String = ""
            Dim FlagBits As Byte
            Dim clsC As New lvCred.clsCrypt()
            ' Lock type 32 and Metro locks are sent with the hard-reset option.
            Dim LockNeedsHardReset As Boolean = LockToBeProgrammed.IsLockType(32) OrElse LockToBeProgrammed.IsMetro

            txtSN.Text = _snSmart 'get the smart serial set in the text box first...
            ' The setup code is padded with BarcodeSeed and cut to 16 characters. The Mid
            ' statement then overwrites characters 15 and 16 with "EA", and "EA" is appended again
            ' before compression.
            FRC = Microsoft.VisualBasic.Left(txtFRC.Text & BarcodeSeed, 16)
            If cmbFRC.Text = "Pushbutton" Then
                Mid(FRC, 15) = "EA"
                FRC = clsC.compressCred(FRC & "EA")
            Else
                Throw New Exception("Only Pushbutton Setup Codes supported on this lock.")
            End If

            ' Bit &H80 is always set, so Hex always gives two digits. For example, with networking
            ' on and the NorviRel radio chosen but temperature and prox off, the byte is &H80 Or
            ' &H2 Or &H10 = &H92, sent as "92".
            FlagBits = &H80
            If cmbNetOnOff.ListIndex > 0 Then FlagBits = FlagBits Or &H2 ' BYTE:45 0= WiFi/LAN Disabled; 1 = WiFi/LAN Enabled
            If cmbTempOnOff.ListIndex > 0 Then FlagBits = FlagBits Or &H1 '                1 = F
            If IsNorviRelRadio() Then FlagBits = FlagBits Or 16 'BYTE:45  0 = CWX Radio   1 = Norvirel Radio
            If chke150Prox.Checked Then FlagBits = FlagBits Or &H20 '                     1 = REQUIRE PROX-TAG for 150mK Lock
            ' Fields in order: "Z:PREP", today's date as yyMMdd, "FFFF", the firmware flag text,
            ' the flag byte in hex, the smart serial, the shuffled smart serial and user code, the
            ' compressed setup code, and 48 "F" characters.
            Return SendZPrepString("Z:PREP" & Now.ToString("yyMMdd") & "FFFF" & txtFWFlag.Text & _
            "" & Hex(FlagBits) & _snSmart & Shuffle(_snSmart, txtUC.Text) & FRC & PadString("", 48, "F", 1), _snTransient, Me, Me.lblStatus, LockNeedsHardReset)
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Path for locks without the new memory chip: upload FW2, send Z:PREP, then reboot onto the
    ''' new serial. _snTransient switches to _snSmart only after the reboot succeeds. On any failure
    ''' an "M0" mode request is sent and the error is shown.
    ''' </summary>
    Private Function ProgramFRC_Old() As Boolean
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Try
            lblStatus.Caption = "Ensure FW is current... Please WAIT"
            If UploadFW2(_snTransient, Me, False, False) Then
                If SendZPrepMfr() Then
                    If SendReboot(Me, _snTransient, _snSmart) Then
                        _snTransient = _snSmart
                    Else
                        Throw New Exception("SendReboot failed")
                    End If
                Else
                    Throw New Exception("SendZPrepMfr routine failed to complete.")
                End If
            Else
                Throw New Exception("UploadFW2 routine failed to complete.")
            End If
            lblStatus.Caption = ""
            Return True
        Catch ex As Exception
            lblStatus.Caption = "Save Failed!"
            SendModeRequest("M0", "", 3, False)
            FormHelper.ModalMsgError(ex)
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Path for new-memory-chip locks other than Narc, passing the hub and Ixtavio flags to
    ''' UploadFW2. Lock type 32 is checked with ValidateLockSN rather than SendUploadBoot. Other
    ''' types boot onto the new serial, and multi-servo locks then get FW2 again under that new
    ''' serial.
    ''' </summary>
    Private Function ProgramFRC_New() As Boolean
        Try
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            lblStatus.Caption = "Ensure FW is current... Please WAIT"
            If Not UploadFW2(_snTransient, Me, LockToBeProgrammed.IsHubLock, IsIxtavioFlag) Then
                Throw New Exception("UploadFW2 routine failed.")
            End If

            If Not SendZPrepMfr() Then
                Throw New Exception("SendZPrepMfr routine failed.")
            End If
            If LockToBeProgrammed.IsLockType(32) Then
                If Not ValidateLockSN(_snSmart) Then
                    Throw New Exception("ValidateLockSN unable to verify lock has accepted new SN.")
                Else
                    _snTransient = _snSmart
                End If
            Else
                If Not SendUploadBoot(Me, _snTransient, _snSmart) Then
                    Throw New Exception("SendUploadBoot routine failed.")
                End If
                _snTransient = _snSmart
                ' The test runs after the serial switch, so it queries the lock by its new serial.
                If IsMultiServo(_snTransient) Then
                    If Not UploadFW2(_snTransient, Me, LockToBeProgrammed.IsHubLock, IsIxtavioFlag) Then
                        Throw New Exception("UploadFW2 for multi servo routine failed.")
                    End If
                End If
            End If
            lblStatus.Caption = ""
            Return True
        Catch ex As Exception
            lblStatus.Caption = "Save Failed!"
            FormHelper.ModalMsgError(ex.Message)
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Narc path: FW1 must succeed before FW2 is tried (AndAlso), then Z:PREP is sent. The serial
    ''' is switched before WaitForZS, so the wait listens for the new serial.
    ''' </summary>
    Private Function ProgramFRC_Narc() As Boolean
        Try
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            lblStatus.Caption = "Ensure FW is current ... Please WAIT"
            If UploadFW1(_snTransient, Me, False) AndAlso UploadFW2(_snTransient, Me, False, False) Then
                If SendZPrepMfr() Then
                    _snTransient = _snSmart
                    If Not WaitForZS(Me, _snTransient) Then
                        Throw New Exception("WaitForZS failed.")
                    End If
                Else
                    Throw New Exception("SendZPrepMfr routine failed.")
                End If
            Else
                Throw New Exception("UploadFW1 or UploadFW2 routine failed to complete.")
            End If
            lblStatus.Caption = ""
            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            lblStatus.Caption = "Save Failed!"
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Determines which ProgramFRC---() should run.
    ''' </summary>
    Private Function ProgramFRC() As Boolean
        ' No new memory chip gives ProgramFRC_Old. A new chip with Narc gives ProgramFRC_Narc, and
        ' any other new-chip lock gives ProgramFRC_New.
        If LockToBeProgrammed.IsNewMemChip Then
            If LockToBeProgrammed.IsNarc Then
                Return ProgramFRC_Narc()
            Else
                Return ProgramFRC_New()
            End If
        Else
            Return ProgramFRC_Old()
        End If
    End Function

    ''' <summary>
    ''' Shows Abort in place of Save, or the reverse. DoAbort is cleared only when Abort is offered,
    ''' so hiding it leaves any pending abort request as it was.
    ''' </summary>
    Public Sub OfferAbort(Optional ByVal offer As Boolean = True)
        If offer Then DoAbort = False
        cmdAbort.Visible = offer
        cmdAbort.Enabled = offer
        cmdSaveRecord.Visible = Not offer
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Query the Presets table and return the ID for the requested Preset.
    ''' </summary>
    ''' <param name="name">The PresetName to match.</param>
    Private Function GetPresetID(ByVal name As String) As String
        ' Returns the ID of the first unarchived preset with this name, or "" when none matches;
        ' single quotes in the name are doubled.
        Using oRs As ADORecordset = ADOExtension.ExecuteQuery(_dbPresets, String.Format("SELECT ID from Presets WHERE Archived = 0 AND PresetName='{0}'", Replace(name, "'", "''")))
            If Not oRs.EOF Then Return oRs.Fields("ID").Value
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure: a USB adapter is present, the form
    ''' entries are valid, the serial is 16 digits, exactly one lock answers with that serial,
    ''' overwriting is confirmed, and firmware is not downgraded. Exceptions are shown in a modal
    ''' box and give False.
    ''' </summary>
    Private Function PreSaveValidates() As Boolean
        Try
            If Not IsUsbAttached() Then
                Throw New ValidationException("There are no USB adapters detected on this computer. Check driver and connections.")
            End If

            If Not ValidateEntries() Then
                Return False
            End If

            ' The serial must be all digits and of length 16.
            If Not VB6Methods.IsNumeric6(_snOriginal) Or Not VB6Methods.Len6(_snOriginal) = 16 Then
                txtSN.SetFocus()
                Throw New ValidationException("Serial number must be 16 characters and must be numeric.")
            End If

            lblStatus.Caption = "Confirm Serial Number..."
            lblStatus.Refresh()
            ' The connected lock's serial is read here, so the later comparison catches a board
            ' that differs from the one typed.
            Dim ConnectedLsn As String = GetConnectedLsn("You may save to only ONE lock.", True) 'Ensures we are talking to ONLY one lock...
            lblStatus.Caption = ""

            If ConnectedLsn = "" Then 'Only ONE Can be connected...
                txtSN.SetFocus()
                Throw New ValidationException("Failed to retrieve the serial number from this board.")
            End If

            'Confirm the selected lock is the one connected
            If ConnectedLsn <> _snOriginal Then
                txtSN.SetFocus()
                Throw New ValidationException("Serial number in lock does not match the one on the screen.")
            End If


            'Check to see if this SN is already there... in which case we WILL be overwriting it
            Dim sql As String = String.Format("SELECT COUNT(*) FROM Locks WHERE SerialNumber LIKE '%{0}'", _snOriginal)
            ' LIKE with a leading % matches any stored serial that ends in these 16 digits.
            ' Answering No cancels the save without an error.
            If GetSqlScalar(sql, _dbManuf) > 0 Then
                Dim msg As String =
                          String.Format("Serial Number {0} already exists in this Manufacturer Database." &
                                        "{1}If you continue the old record will be overwritten." &
                                        "{1}{1}Do you want to continue?", _snOriginal, vbCrLf)
                If FormHelper.ModalYesNo(msg) = DialogResult.No Then Return False
            End If

            'NOTE:  
            '   The same validation for downgrade exists in frmProgramLock and here in 
            '   the manufacturer.  If you modify this code, please keep the changes 
            '   synchronized, or best case combine this code into a shared module to avoid 
            '   divergence.

            'Validate sequence
            If chkAllowDowngrade.Checked = False Then
                ' The downgrade check runs only when both firmware dates parse. An older "after"
                ' date marks chkAllowDowngrade through _ex and blocks the save.
                If IsDate(lblFD.Text) AndAlso IsDate(lblFDafter.Text) Then
                    Dim dateBefore As Date = Convert.ToDateTime(lblFD.Text)
                    Dim dateAfter As Date = Convert.ToDateTime(lblFDafter.Text)
                    If dateBefore > dateAfter Then
                        Dim errmsg As String = "FW downgrade detected."
                        _ex.SetError(chkAllowDowngrade, errmsg)
                        Throw New ValidationException(errmsg)
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
        Return False

    End Function
#End Region

#Region " ClickEvents "

    ''' <summary>
    ''' Reloads firmware metadata and clears earlier error marks before validating.
    ''' </summary>
    Private Sub cmdSaveRecord_Click() Handles cmdSaveRecord.Click
        'Just in case there are no FW files loaded....
        ReadFwMetaData()

        'Clear all errors
        _ex.ClearErrors()

        'Get form validation errors
        Dim errors As List(Of KeyValuePair(Of String, String)) = ValidateForm()

        'Show validation errors to the user
        For Each kvp As KeyValuePair(Of String, String) In errors
            ' Exit Sub inside the loop means only the first error is shown and no save is
            ' attempted.
            FormHelper.ModalMsgError(kvp.Value)
            Exit Sub
        Next kvp

        ' The serial box and the fetch and save buttons are locked while saving. SaveLockRecord
        ' catches its own errors, so the re-enable lines below still run.
        cmdSaveRecord.Enabled = False
        txtSN.Locked = True
        cmdAutoFetch.Enabled = False
        SaveLockRecord()
        txtSN.Locked = False
        cmdAutoFetch.Enabled = True
        cmdSaveRecord.Enabled = True
    End Sub


#End Region

#Region " View "

    ''' <summary>
    ''' Reads column index of the current grid row. A cell holding the literal text "Config ID" or
    ''' "Config DB" gives "". With no row selected, or after a logged error, s is left Nothing,
    ''' which VB treats as equal to "".
    ''' </summary>
    Private Function GetItemString(ByVal index As Int16) As String
        Dim s As String
        Try
            If grdManuf.Row < 0 Then Exit Function
            If Not VB6VariantMethods.IsNull6(grdManuf.TextMatrix(grdManuf.Row, index)) Then
                s = grdManuf.TextMatrix(grdManuf.Row, index)
                If s = "Config ID" Then Return ""
                If s = "Config DB" Then Return ""
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return s
    End Function

    Private Sub cmdViewAllConfig_Click() Handles cmdViewAllConfig.Click
        ChangeView(ViewState.AllConfigs)
    End Sub

    Private Sub cmdViewLockConfig_Click() Handles cmdViewLockConfig.Click
        ' Toggles between the lock list and the configuration of the selected lock.
        If _view = ViewState.Locks Then
            ChangeView(ViewState.OneConfig)
        Else
            ChangeView(ViewState.Locks)
        End If
    End Sub

    ''' <summary>
    ''' Connect to the Access Configuration DB
    ''' </summary>
    ''' <param name="view">What type of viewing we are doing</param>
    ''' <param name="conn">The ADO connection</param>
    ''' <returns>True if connected. False if not.</returns>
    Private Function ConnectToConfigDb(ByVal view As ViewState, ByRef conn As ADOConnection) As Boolean
        ' Columns 10 and 11 of the selected row give the preset ID and the database name. When
        ' either is blank, the one-config view fails, while the all-configs view connects to the
        ' default Preset DSN. When both are present, a Transient DSN is created for that database
        ' and used for either view. Errors are logged and give False.
        Try
            Dim creID As String = GetItemString(10)
            Dim dbName As String = GetItemString(11)

            If creID = "" OrElse dbName = "" Then
                If view = ViewState.OneConfig Then
                    Throw New Exception("This lock was not programmed using a stored configuration!")
                Else
                    If Not SqlDb.SetConnObject(GetDsnName(DsnType.Preset), conn) Then
                        Throw New Exception("Unable to connect to the Default Configuration DB!")
                    End If
                End If
            Else
                If Not CreateAccessODBC(GetDsnName(DsnType.Transient), dbName) OrElse _
                Not SqlDb.SetConnObject(GetDsnName(DsnType.Transient), conn) Then
                    Throw New Exception("Cannot connect to the configuration DB used to program this lock.")
                End If
            End If
            Return True
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Show configuration entries from either Presets table from either the
    ''' default or custom Configuration Access Databases.
    ''' </summary>
    ''' <param name="conn">Connection to either the default or custom Access DB.</param>
    ''' <param name="sql">SQL to either get only the Preset used to program a lock, or all Presets</param>
    ''' <remarks>No return value.  Config Grid gets filled.</remarks>
    Private Sub ShowConfigs(ByRef conn As ADOConnection, ByVal sql As String)
        ' Lock-only controls are hidden while configurations are shown; ShowLocks restores them.
        cmdDelete.Visible = False
        cmdViewPrintLabel.Visible = False
        cmdGo.Visible = False
        Combo1.Visible = False
        Combo2.Visible = False
        Combo3.Visible = False
        Combo4.Visible = False
        Label2.Visible = False
        Label8.Visible = False
        cmdViewAllConfig.Visible = False
        cmdViewLockConfig.Caption = "View Locks"
        Dim configs As DataTable
        Using oRs As ADORecordset = ADOExtension.ExecuteQuery(conn, sql)
            ' Clone copies only the schema. Boolean and Integer columns are retyped to String
            ' before the rows are imported, so ImportRow stores their values as text and the cells
            ' can hold text.
            configs = oRs.DataTable.Clone()

            'Convert bools to strings for the fields that exist in the DataTable
            For idx As Integer = 0 To configs.Columns.Count - 1
                If configs.Columns(idx).DataType Is GetType(Boolean) OrElse _
                    configs.Columns(idx).DataType Is GetType(Integer) Then
                    configs.Columns(idx).DataType = GetType(String)
                End If
            Next

            'Copy the rows from the recordset to the data table
            For Each row As DataRow In oRs.DataTable.Rows
                configs.ImportRow(row)
            Next

            grdManuf.DataSource = configs
        End Using
        grdManuf.Refresh()
        CType(grdManuf.MainView, DevExpress.XtraGrid.Views.Grid.GridView).OptionsSelection.EnableAppearanceFocusedRow = False
        ' The fix-up loop starts at row 1, so row 0 is never passed to the Fix routines.
        If grdManuf.Rows > 1 Then
            Dim i As Short
            For i = 1 To grdManuf.Rows - 1
                FixDateModified(i)
                FixCardDevSnap(i)
                FixCardDevEl2(i)
                FixLatchType(i)
                FixLabels(i)
                FixTime(i)
                FixPrintMode(i)
                FixLockFam(i)
                FixEl2Fam(i)
                FixPerLockType(i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Change the view from one lock to Locks
    ''' </summary>
    ''' <param name="view">What to show the user</param>
    Private Sub ChangeView(ByVal view As ViewState)
        ' The Locks view needs no configuration connection. Other views connect first, and _view
        ' changes only after a successful connection. The one-config query uses the preset ID from
        ' column 10 through CLng, so a non-numeric ID throws and is shown to the user. Finally
        ' closes the connection whether or not the query succeeds.
        Try
            If view = ViewState.Locks Then
                ShowLocks()
            Else
                Dim conn As New ADOConnection()
                If ConnectToConfigDb(view, conn) Then
                    Try
                    _view = view
                    Dim sql As String
                    If view = ViewState.OneConfig Then
                        Dim presetID As String = GetItemString(10)
                        sql = "SELECT ID, PresetName, Description, DateModified, Archived, " & _
                            "FRC AS [Setup Code], cmbFRC AS [SetupType]," & _
                            "MK AS [MasterKey], cmbMK AS [Misc Vals], " & _
                            "Random AS [Random MK], MKS AS [MK Super]," & _
                            "carddevicesnap AS [Device DortaTro], Volume, Tilt, " & _
                            "chklockout AS [Drawer Alarm], " & _
                            "carddeviceel2 AS [Device eLock2], Locktype," & _
                            "poundnewuser AS [#NewUser], LockOut, Volts, " & _
                            "sd AS [ShipDate], Customer, ReprintLabel, " & _
                            "Labels AS [LabelType], AddUsers, " & _
                            "User0 AS [User0 PIN], cmbuser0 AS [User0 Type], chkuser0 AS [User0 Super]," & _
                            "User1 AS [User1 PIN], cmbuser1 AS [User1 Type], chkuser1 AS [User1 Super], " & _
                            "User2 AS [User2 PIN], cmbuser2 AS [User2 Type], chkuser2 AS [User2 Super]," & _
                            "User3 AS [User3 PIN], cmbuser3 AS [User3 Type], chkuser3 AS [User3 Super], " & _
                            "User4 AS [User4 PIN], cmbuser4 AS [User4 Type], chkuser4 AS [User4 Super]," & _
                            "AdjustTime, timeindex AS [Time Offset], PrintMode, PrintWhat, LockFamily, " & _
                            "el2Family FROM Presets  WHERE ID=" & CLng(presetID)
                    Else
                        sql = SelectFromPresets
                    End If
                    ShowConfigs(conn, sql)
                    Finally
                        conn.Close()
                        conn = Nothing
                    End Try
                End If
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the lock list and restores the lock-view controls. Delete is enabled only when the
    ''' grid has more than two rows and IsManufAdminLogged is True.
    ''' </summary>
    Private Sub ShowLocks()
        LoadGrdManuf(SelectFromLocks)
        If grdManuf.Rows > 1 Then
            grdManuf.ColAlignment(11) = 7
        End If

        If grdManuf.Rows > 2 And IsManufAdminLogged Then 'Enable the DELETE BUTTON.  
            cmdDelete.Enabled = True
        Else 'deactivate
            cmdDelete.Enabled = False
        End If

        CType(grdManuf.MainView, DevExpress.XtraGrid.Views.Grid.GridView).OptionsSelection.EnableAppearanceFocusedRow = True
        cmdViewAllConfig.Visible = True
        cmdViewLockConfig.Caption = "View Lock Configuration"
        cmdDelete.Visible = True
        cmdViewPrintLabel.Visible = True
        cmdGo.Visible = True
        Combo1.Visible = True
        Combo2.Visible = True
        Update_Combos()
        cmdGo.Visible = True
    End Sub

#End Region

End Class
