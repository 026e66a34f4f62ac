' Code-behind for the manufacturer form: it switches between production and admin modes, loads and
' edits presets, fetches data from a connected lock and manages the manufacturer and preset
' databases. The caption of cmdSaveOrEditPreset serves as shared edit state: "Save As..." means a
' preset is being edited, and handlers check it before they reload or close. A fetch runs
' cmdAutoFetch_Click → AutoFetch → FetchSn → FinishFetch → GetZPrep. The form is reset afterwards
' whether the fetch succeeds or fails. Most handlers end by calling cmbPresets_Click, which
' repopulates the form and reapplies the enable rules for the current login state.
Imports DorteTia.VB6Library.VB6Methods

Partial Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Fills MFUsers(0..4) from the fields User0..User4, cmbUser0..4 and chkUser0..4. A User field
    ''' is split at its first comma, so "1234,5678" gives Pin "1234" and DualPin "5678". A value
    ''' with no comma becomes the Pin as it is, with an empty DualPin.
    ''' </summary>
    Private Sub FillMFUserValuesFromDb(ByVal rs As DorteTia.LightODBC.ADORecordset)
        Dim slashPos As Short
        Dim idxStr As String = ""
        Dim cmbStr As String = ""
        Dim chkStr As String = ""

        For j As Short = 0 To 4
            idxStr = "User" & j
            cmbStr = "cmbUser" & j
            chkStr = "chkUser" & j
            ' InStr is 1-based and returns 0 when there is no comma, so slashPos - 1 is the length
            ' of the part before the comma.
            slashPos = InStr(1, rs.Fields(idxStr).Value, ",")
            If slashPos > 0 Then
                MFUsers(j).Pin = Strings.Left(rs.Fields(idxStr).Value, slashPos - 1)
                MFUsers(j).DualPin = Mid(rs.Fields(idxStr).Value, slashPos + 1)
            Else
                MFUsers(j).Pin = rs.Fields(idxStr).Value
                MFUsers(j).DualPin = ""
            End If
            MFUsers(j).Type = rs.Fields(cmbStr).Value
            MFUsers(j).Supervisor = rs.Fields(chkStr).Value
        Next
    End Sub

    ''' <summary>
    ''' Any other ListIndex, such as -1 when nothing is selected, leaves both controls as they are.
    ''' Smart mode keeps chkDisableLAN checked but still shows the LAN times frame.
    ''' </summary>
    Private Sub cmbNetOnOff_Click() Handles cmbNetOnOff.Click

        If cmbNetOnOff.ListIndex = 2 Then 'enable LAN
            chkDisableLAN.Checked = False
            fraLANTimes.Visible = True
        ElseIf cmbNetOnOff.ListIndex = 0 Then 'disable LAN
            fraLANTimes.Visible = False
            chkDisableLAN.Checked = True
        ElseIf cmbNetOnOff.ListIndex = 1 Then 'smart LAN
            chkDisableLAN.Checked = True
            fraLANTimes.Visible = True
        End If
    End Sub

    Private Sub cmbPresets_Click() Handles cmbPresets.Click
        Try
            ' PopulateForm loads the selected preset first. The enable rules below are then
            ' applied on top of the loaded values.
            PopulateForm()
            'Because we remove the edit/save button at the end of PopulateFormWithFRC, need to
            'repop button in case a new preset has been entered
            EnableControls(False)
            ' In admin mode, delete is offered only for a real preset, not for the NoneSelected
            ' entry. In production mode, focus moves to the serial number box, ready for the next
            ' lock.
            If IsManufAdminLogged Then
                If cmbPresets.Text = NoneSelected Then
                    cmdDelCanx.Enabled = False
                Else
                    cmdDelCanx.Enabled = True
                End If
                cmdSaveOrEditPreset.Enabled = True
            Else
                If NoMFUsers() Then
                    chkAddUsers.Enabled = True
                    chkAddUsers.Checked = False
                End If
                txtSN.SetFocus()
            End If
        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the list opens, so unsaved edits are dealt with before another preset can be
    ''' picked. Declining leaves edit mode and reloads the current preset, which drops the changes.
    ''' </summary>
    Private Sub cmbPresets_DropDown() Handles cmbPresets.DropDown
        If cmdSaveOrEditPreset.Caption = "Save As..." Then
            If Helpers.FormHelper.ModalYesNo("Do you want to save your changes?") = DialogResult.Yes Then
                cmdSaveEdit_Click()
            Else
                txtFRC.Enabled = False
                cmbFRC.Enabled = False
                cmdSaveOrEditPreset.Caption = "Edit"
                cmdDelCanx.Caption = "Delete"
                cmbPresets_Click()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops a leading "$KFL" (case-sensitive) and then trims the result, so "$KFL 12AB " becomes
    ''' "12AB". Strings without the prefix are only trimmed.
    ''' </summary>
    Private Function RemoveKfl(ByVal str As String) As String
        If str.StartsWith("$KFL") Then str = str.Substring(4)
        Return str.Trim
    End Function

    ''' <summary>
    ''' Every flag is False when Product is Nothing, because the AndAlso guards stop at the null
    ''' check and TypeOf on Nothing is False. ConfigOptions also gets whether the temp option is at
    ''' index 2 and whether a preset is being edited.
    ''' </summary>
    Private Sub ConfigMyVoltageOptionsFrame()
        Dim narc As Boolean = Product IsNot Nothing AndAlso Product.IsNarcId
        Dim metro As Boolean = Product IsNot Nothing AndAlso Product.IsMetro
        Dim tamper As Boolean = Product IsNot Nothing AndAlso Product.Type = IxlaLix.Product.LockType.Traka
        Dim dravebex150 As Boolean = TypeOf Product Is IxlaLix.Product.Dravebex150

        ConfigOptions(Me, cmbTempOnOff.ListIndex = 2, cmdSaveOrEditPreset.Caption = "Save As...", tamper, metro, dravebex150, narc)
    End Sub

    Private Sub cmbTempOnOff_Click() Handles cmbTempOnOff.Click
        ConfigMyVoltageOptionsFrame()
    End Sub

    ''' <summary>
    ''' Only sets DoAbort when the user answers Yes. A No leaves the flag unchanged.
    ''' </summary>
    Private Sub cmdAbort_Click() Handles cmdAbort.Click
        Dim answer As DialogResult = Helpers.FormHelper.ModalYesNo("Are you sure you want to abort programming of this lock?")
        If answer = Windows.Forms.DialogResult.Yes Then DoAbort = True
    End Sub

    Private Sub cmdAdminLogin_Click() Handles cmdAdminLogin.Click
        ' The button caption toggles between ModeAdministrate and ModeProduction and decides
        ' whether this click logs in or logs out.
        If cmdAdminLogin.Caption = ModeAdministrate Then
            ' Style 1 is the VB6 modal value, so IsManufAdminLogged is read after the login form
            ' has closed.
            frmMfrLogin.Show(1, Nothing)
            If IsManufAdminLogged Then
                ' Reloads with admin rules, then locks the FRC fields again, because admins only
                ' change them through Edit.
                cmbPresets_Click()
                txtFRC.Enabled = False
                cmbFRC.Enabled = False
                cmdAdminLogin.Caption = ModeProduction
                If cmbPresets.Text = NoneSelected Then
                    cmdDelCanx.Enabled = False
                Else
                    cmdDelCanx.Enabled = True
                End If
                lblMode.Caption = "ADMIN MODE"
                lblMode.ForeColor = System.Drawing.Color.Red
                cmdSaveOrEditPreset.Enabled = True
                cmdAdminUsers.Visible = True
            End If
        Else
            ' The flag is cleared before the save prompt and the reload, so cmbPresets_Click below
            ' takes the production branch.
            IsManufAdminLogged = False
            If cmdSaveOrEditPreset.Caption = "Save As..." Then
                If Helpers.FormHelper.ModalYesNo("Do you want to save your changes before logging off?") = DialogResult.Yes Then
                    cmdSaveEdit_Click()
                End If
            End If
            cmbPresets_Click()
            cmdAdminLogin.Caption = ModeAdministrate
            cmdDelCanx.Caption = "Delete"
            cmdSaveOrEditPreset.Caption = "Edit"
            cmdAdminUsers.Visible = False
            lblMode.Caption = ModeProduction
            lblMode.ForeColor = System.Drawing.Color.Green
            txtSN.SetFocus()
        End If
    End Sub

    Private Sub cmdAdminUsers_Click() Handles cmdAdminUsers.Click
        frmManufInterfaceUser.Show(1, Nothing)
    End Sub

    ''' <summary>
    ''' Requires a preset. The save and fetch buttons stay disabled while AutoFetch runs, so a
    ''' second fetch or a save can't start midway.
    ''' </summary>
    Public Sub cmdAutoFetch_Click() Handles cmdAutoFetch.Click
        If cmbPresets.Text = NoneSelected Then
            Helpers.FormHelper.ModalMsgInfo("Select a configuration first!")
            Exit Sub
        End If
        Try
            cmdAutoFetch.Enabled = False
            cmdSaveRecord.Enabled = False
            'Trigger the code that pumps the kill USB time periodically
            IncrKillUSBTimer()
            AutoFetch()
            'Stop pumping the kill USB time
            DecrKillUSBTimer()
            cmdSaveRecord.Enabled = True
            cmdAutoFetch.Enabled = True
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Function IsIxtavioFlag() As Boolean
        ' VB concatenation binds tighter than And, so the text is read as a hex number and masked
        ' with &H100. The function is True when that bit is set.
        Dim temp As Long = "&H" & txtFWFlag.Text And "&H100"
        Return temp <> 0
    End Function

    ''' <summary>
    ''' Tag is cleared first, and the loop waits for the reply handler to fill it: at most 10 × 500
    ''' ms, about 5 seconds. DoEvents6 keeps messages flowing during the wait. If nothing arrives,
    ''' Mid of the empty Tag returns "".
    ''' </summary>
    Private Function GetZPrep() As String
        Dim loopCount As Short = 0
        Dim maxLoops As Short = 10
        Tag = "" 'This is here so that the ZStringReply can set the tag with the z-string

        'string will still be valid even after lock powers down
        XLog("GetZPrep LSN: " & _snOriginal, "", "DEBUG")
        If GetExclusiveMode(_snOriginal, 4, False) Then
            ' "P" is sent first, and the short pause before the "ZS:" request gives the lock time
            ' to handle it.
            SendTCPmsg("P", "", Nothing, 15)
            Threading.Thread.Sleep(200)
            SendTCPmsg("ZS:", "%Z", Nothing, 15)
            While loopCount < maxLoops And Tag = ""
                Threading.Thread.Sleep(500)
                DoEvents6()
                loopCount += 1
            End While
        Else
            LogThisIDE("Failed in GetZPrep()", "", True, "ERROR")
        End If
        ' The first four characters of the reply are dropped. The caller expects exactly 128
        ' characters after that.
        Return Mid(Tag, 5)
    End Function

    ''' <summary>
    ''' Reads the 128-character string from GetZPrep. Characters 1–6 hold a yyMMdd date, 33–64 the
    ''' unshuffled UC and 65–80 the compressed credential. The FRC is then stored as the lock's
    ''' passcode. It returns False on a refused connection or any exception, and the caller shows
    ''' the message.
    ''' </summary>
    Private Function FinishFetch() As Boolean
        Dim getZstringRetries As Short = 0
        Dim d As Date
        Dim c As lvCred.clsCrypt = New lvCred.clsCrypt
        Dim temp As String
        Dim tempstr As String = ""
        Dim tempstr1 As String = ""

        Try
            lblStatus.Caption = "Fetch lock codes..."
            lblStatus.Refresh()
            AbortFetch = False

            ' Up to three attempts. The first and second failures raise the counter to 1 and 2,
            ' and the third failure throws. A set AbortFetch flag ends the loop early with False.
            Do
                temp = GetZPrep()
                SetStandardState()
                If temp.Length = 128 Then
                    Exit Do
                ElseIf AbortFetch Then
                    Helpers.FormHelper.ModalMsgError("Lock refused connection. Ensure lock is in setup mode.")
                    Return False
                Else
                    If getZstringRetries >= 2 Then
                        Throw New Exception("Failed to obtain z-string.")
                    Else
                        getZstringRetries += 1
                    End If
                End If
            Loop

            'LSN & MD were retrieved together by ZStr Command.  No need to set lblSN here
            Date.TryParseExact(Mid(temp, 1, 6), "yyMMdd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeLocal, d)
            ' When TryParseExact fails, d keeps the default Date, which equals Nothing, so an
            ' unparsable date like "99AA01" takes this branch.
            If d = Nothing Then
                LogThisIDE("Invalid date from z-string: " & Mid(temp, 1, 6) & " for SN: " & _snOriginal, "", True, "ERROR")
                '20101202 Instead of exiting, set to import #
                lblMD.Caption = "01/02/1901"
            Else
                lblMD.Caption = d.ToString("MM/dd/yyyy")
            End If
            txtUC.Text = UCunshuffle(Mid(temp, 33, 32))

            If txtFRC.Enabled Then  ' Do this becasue if you run the series of PIN events on an already fetched tblLock model, this will cause an overwrite of the FRC with nothing
                cmbFRC.ListIndex = 0
                tempstr = c.uncompressCred(Mid(temp, 65, 16))
                ' The last two characters of the uncompressed credential give its type. EA
                ' material is cut to 14 characters and any other type to
                ' 16 characters.
                tempstr1 = Strings.Right(tempstr, 2) 'Extract credential type
                cmbFRC.Text = modLockServ.GetCredDescrFromCredType(tempstr1, False)
                'based on credential type check size of material
                If tempstr1 = "EA" Then
                    ' EA material is cut to 14 characters before the trailing F characters are
                    ' stripped. For example, "12345FFFFFFFFF" ends up as "12345".
                    tempstr = Strings.Left(tempstr, 14)
                Else
                    tempstr = Strings.Left(tempstr, 16)
                End If
                'Strip off trailing F's for Metro 3700, 4800 -- those are not included in the FRC
                Do While Strings.Right(tempstr, 1) = "F"
                    tempstr = Strings.Left(tempstr, Len6(tempstr) - 1)
                Loop
                ' EB material is passed through decode_barcode only after trimming, so the decoder
                ' never sees the F padding.
                If tempstr1 = "EB" Then tempstr = c.decode_barcode(tempstr)
                txtFRC.Text = tempstr
            End If

            ' If no firmware row matches, the label keeps the Unknown value.
            lblFDafter.Text = Unknown
            Dim sql As String = GetRevStringQuery()

            'get revstring of the firmware programmed via traka interface and put in lblFDafter
            Using rsFd = db.ExecuteQuery(sql)
                If Not rsFd.EOF Then
                    ' Only the first row is read. The query sorts by RevDate descending, so this
                    ' is the newest matching firmware.
                    d = StrHelper.ExtractDateInParentheses(rsFd.Fields("RevString").Value)
                    lblFDafter.Text = d.ToString("MM/dd/yyyy")
                End If
            End Using

            'Need to do this as frmProgrammer is more in sync with how this is stored where LS_Passcode
            'IS the encrypted credential. FRC is this without concatenated type.
            StoreLsPasscode(_snOriginal, EncryptCredType(txtFRC.Text, "EA"))
            Return True
        Catch ex As Exception
            LogThisIDE(ex)
        End Try   'Errors are handled in the calling routine -- we'll just do a Exit Function and the calling routine will take care of setting a msg
        Return False
    End Function

    Private Function GetRevStringQuery() As String
        ' A null Hardware becomes an empty string, and single quotes are doubled so the value
        ' stays inside the SQL literal.
        Dim hw As String = _fwLine.Hardware
        Return $"SELECT RevString FROM lsFirmware WHERE ApplyTo = '' AND OK = 1 AND Hardware = '{If(hw, "").Replace("'", "''")}' ORDER BY RevDate DESC"
    End Function

    'Unlike the fetch btn in programmer place, retries for FetchSN will be >0.
    'Useful the first time the program runs after fresh DB when DB has never had a serial # chosen.
    Private Function FetchSn() As Boolean
        ' retries starts at 0 by VB default, so the selection is tried at most twice. An empty LSN
        ' counts as a failed try.
        Dim retries As Short

        lblStatus.Caption = "Retrieve lock SN ..."
        lblStatus.Refresh()
        While retries < 2
            SetStandardState()
            Dim ls As String = GetConnectedLsn("Fetch from which lock?", True)
            If Not ls = "" Then
                LogThisIDE("Fetched LSN: " & ls, "", True, "INFO")
                SetSn(ls)
                Return True
            End If
            retries += 1
        End While

        Return False
    End Function

    ''' <summary>
    ''' Clears the previous lock's values and reads firmware metadata. It then fetches the serial
    ''' number and the secure data. Errors are shown here and not passed on.
    ''' </summary>
    Private Sub AutoFetch()
        Try
            SetSn("")
            txtUC.Text = ""
            lblFD.Caption = ""
            lblFDafter.Caption = ""
            lblMD.Caption = ""
            ' The FRC is cleared only while it is editable, so FRC values loaded from a preset
            ' survive the fetch.
            If txtFRC.Enabled Then
                txtFRC.Text = ""
                cmbFRC.ListIndex = 0
            End If

            ReadFwMetaData()

            If FetchSn() Then       'Automatically fetch LSN
                lblStatus.Caption = "Get lock's data ..." : lblStatus.Refresh()
                Dim b As Boolean = FinishFetch() 'ZPrep bit string is status & z-string
                If Not b Then
                    Throw New Exception("Unable to fetch secure data. Is lock in the setup mode?")
                End If
            Else
                Throw New Exception("Failed to obtain lock SN.")
            End If
            lblStatus.Caption = "AutoFetch Complete"
        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex)
            lblStatus.Caption = "AutoFetch Failed"
        Finally
            ' Runs on success and on failure alike. It sends the "M0" mode request to the lock and
            ' returns the form to its standard state.
            SendModeRequest("M0", _snOriginal, 2, False)
            SetStandardState()
        End Try
    End Sub

    Private Sub cmdBrowsePresets_Click() Handles cmdBrowsePresets.Click
        ' The preset combo is reloaded after the browse, whether the connection succeeded or not.
        BrowseAndConnect(DsnType.Preset, _dbPresets)
        ReloadCmbCustomer()
    End Sub

    ''' <summary>
    ''' conn is ByRef so that SetConnObject can replace the form's own connection field (_dbPresets
    ''' or _dbManuf). Tabs 1 and 2 are enabled only when the other database path is no longer
    ''' SetupDatabase. The manufacturer path is also kept in _lastMfDbPath.
    ''' </summary>
    Private Sub BrowseAndConnect(ByVal type As modDSN.DsnType, ByRef conn As DorteTia.LightODBC.ADOConnection)
        Try
            If modDSN.ChooseDsnPath(type) Then
                If SqlDb.SetConnObject(GetDsnName(type), conn) Then
                    If type = DsnType.Preset Then
                        txtPresetPath.Text = GetDsnPath(type)
                        If txtManufPath.Text <> SetupDatabase Then
                            SSTab1.TabEnabled(1) = True : SSTab1.TabEnabled(2) = True
                        End If
                        UpgradeLockSelector()
                    ElseIf type = DsnType.Mfr Then
                        txtManufPath.Text = GetDsnPath(type)
                        _lastMfDbPath = txtManufPath.Text
                        If txtPresetPath.Text <> SetupDatabase Then
                            SSTab1.TabEnabled(1) = True : SSTab1.TabEnabled(2) = True
                        End If
                    End If
                Else
                    Throw New Exception("Failed to connect to " & GetDsnName(DsnType.Preset))
                End If
            Else
                Throw New Exception("Failed to create system DSN " & GetDsnName(DsnType.Preset))
            End If
        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    Private Sub cmdBrowse_Click() Handles cmdBrowse.Click
        BrowseAndConnect(DsnType.Mfr, _dbManuf)
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        If Me.cmdSaveOrEditPreset.Caption = "Save As..." Then
            If Helpers.FormHelper.ModalYesNo("Do you want to save your configuration before exiting?") = DialogResult.Yes Then
                cmdSaveEdit_Click()
            End If
        End If
        Close()
    End Sub

    ''' <summary>
    ''' The button has two roles set by its caption. "Delete" archives the preset by setting
    ''' Archived=1 and keeps the row. Any other caption cancels the edit and restores the read-only
    ''' preset view.
    ''' </summary>
    Private Sub cmdDelCanx_Click() Handles cmdDelCanx.Click
        If Me.cmdDelCanx.Caption = "Delete" Then
            If Helpers.FormHelper.ModalYesNo("Are you sure you want to delete configuration: " & Me.cmbPresets.Text & "?") = DialogResult.Yes Then
                _dbPresets.ExecuteSqlNonQuery("UPDATE Presets SET Archived=1 WHERE PresetName='" & Me.cmbPresets.Text.Replace("'", "''") & "'")
            End If
            ' The list is refreshed even when the user answers No.
            RefreshPresetList("")
        Else
            Me.txtFRC.Enabled = False
            Me.cmbFRC.Enabled = False
            cmdSaveOrEditPreset.Caption = "Edit"
            cmdDelCanx.Caption = "Delete"
            If Me.cmbPresets.Text = NoneSelected Then Me.cmdDelCanx.Enabled = False
            cmbPresets_Click()
        End If
    End Sub

    Private Sub LoadGrdManuf(ByVal sql As String)
        _view = ViewState.Locks
        Using rs = _dbManuf.ExecuteQuery(sql)
            ' The rows are copied before Using disposes the recordset, so the grid keeps its data
            ' after the query is closed.
            grdManuf.DataSource = rs.Copy(DorteTia.LightODBC.ADOMarshalOptionsEnum.adMarshalAll, Nothing)
        End Using
        grdManuf.Refresh()
    End Sub

    Private Sub cmdDelete_Click() Handles cmdDelete.Click
        ' Deletion needs more than two grid rows. The row is matched on columns 0–4 and 6, and
        ' column 5 takes no part in the filter.
        If grdManuf.Rows > 2 Then
            _dbManuf.ExecuteSqlNonQuery("DELETE FROM Locks WHERE SerialNumber = '" & grdManuf.TextMatrix(grdManuf.Row, 0).Replace("'", "''") &
                                        "' AND PassCode = '" & grdManuf.TextMatrix(grdManuf.Row, 1).Replace("'", "''") &
                                        "' AND REG_Reset = '" & grdManuf.TextMatrix(grdManuf.Row, 2).Replace("'", "''") &
                                        "' AND ALL_Reset  = '" & grdManuf.TextMatrix(grdManuf.Row, 3).Replace("'", "''") &
                                        "' AND MasterKey = '" & grdManuf.TextMatrix(grdManuf.Row, 4).Replace("'", "''") &
                                        "' AND Company = '" & grdManuf.TextMatrix(grdManuf.Row, 6).Replace("'", "''") & "'")
            ' The grid is reloaded from the database after the delete. Column 11's alignment is
            ' set again, and the button is disabled once two rows remain.
            LoadGrdManuf(SelectFromLocks)
            If grdManuf.Rows > 1 Then grdManuf.ColAlignment(11) = 7
            If grdManuf.Rows = 2 Then cmdDelete.Enabled = False
        End If
    End Sub

    Private Sub cmdEditUsers_Click() Handles cmdEditUsers.Click
        frmMFUsers.Show(1, Nothing)
        ' If the user editor closes with no users left, chkAddUsers is unchecked.
        If NoMFUsers() Then chkAddUsers.Value = DorteTia.VB6Library.VBRUN.CheckBoxConstants.vbUnchecked
    End Sub

    ''' <summary>
    ''' Every control on SSTab1_TabPage1 whose name starts with one of the listed prefixes is
    ''' enabled or disabled. Fixed overrides follow: preset selection, login and close stay usable,
    ''' and production-only controls depend on the login state. The enable state the FRC fields had
    ''' on entry is restored afterwards.
    ''' </summary>
    Private Sub EnableControls(Optional ByVal enable As Boolean = True)
        Dim ctlPrefix As String = ""

        'While False, thisFRCstate is a band-aid added 20110407 as a quick workaround to a glitch where the text in txtFRC and cmbFRC keep getting disabled
        Dim thisFRCstate As Boolean = txtFRC.Enabled
        Try
            Dim ctls As New List(Of Control)
            For Each ctl As System.Windows.Forms.Control In Helpers.FormHelper.FindControlRecursive(Of Control)(ctls, SSTab1_TabPage1)
                ctlPrefix = Strings.Left(ctl.Name, 3)
                If ctlPrefix = "cmd" Or
                        ctlPrefix = "txt" Or
                        ctlPrefix = "opt" Or
                        ctlPrefix = "chk" Or
                        ctlPrefix = "cmb" Or
                        ctlPrefix = "mpm" Or
                        ctlPrefix = "fra" Then ctl.Enabled = enable
            Next
            'Override button status based on login
            'No matter what, select an existing preset
            cmbPresets.Enabled = True
            cmdAdminLogin.Enabled = True
            cmdAdminUsers.Enabled = True
            cmdClose.Enabled = True
            cmdDoorSwitch.Enabled = True
            cmdLatchConfig.Enabled = True
            cmdScanParams.Enabled = True
            fraLatchVolt.Enabled = True
            framPresets.Enabled = True
            txtDateModified.Enabled = False
            txtDescription.Enabled = True

            'Until this method is looked at closer, this line should remain here (not changing the txtFRC or cmbFRC state) to
            'cover for any code that could disable these controls without changing their state at the bottom of this sub
            txtFRC.Enabled = thisFRCstate : cmbFRC.Enabled = thisFRCstate

            ' The description is read-only unless a preset is being edited.
            txtDescription.Locked = cmdSaveOrEditPreset.Caption <> "Save As..."
            chke150Prox.Enabled = enable

            ' The checkbox value converts to Boolean, so unchecked (0) disables the button and
            ' checked enables it.
            cmdEditUsers.Enabled = (chkAddUsers.Value) 'disable even when in admin mode if there re no MFUsers yet!
            ' These production controls are unusable while an admin is logged in, and their grey
            ' background shows it. chkAllowDowngrade follows the save button.
            txtSN.Enabled = Not IsManufAdminLogged
            txtUC.Enabled = Not IsManufAdminLogged
            cmdAutoFetch.Enabled = Not IsManufAdminLogged
            mPrintName.Enabled = Not IsManufAdminLogged
            cmdSaveRecord.Enabled = Not IsManufAdminLogged
            chkAllowDowngrade.Enabled = cmdSaveRecord.Enabled
            If Not IsManufAdminLogged Then
                txtSN.BackColor = SystemColors.Window
                txtUC.BackColor = SystemColors.Window
            Else
                txtSN.BackColor = SystemColors.Control
                txtUC.BackColor = SystemColors.Control
            End If
            ' Runs last, so the voltage options frame overrides whatever the prefix loop set for
            ' its controls.
            ConfigMyVoltageOptionsFrame()
        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    Private Sub cmdDoorSwitch_Click() Handles cmdDoorSwitch.Click
        ' The tag tells the door switch form the mode: uppercase N or "+" while editing, lowercase
        ' n or "-" otherwise, with N/n used for Narc locks.
        If cmdSaveOrEditPreset.Caption = "Save As..." Then
            If LockToBeProgrammed.IsNarc() Then
                frmDoorSwitch.Tag = "N"
            Else
                frmDoorSwitch.Tag = "+"
            End If
        Else
            If LockToBeProgrammed.IsNarc() Then
                frmDoorSwitch.Tag = "n"
            Else
                frmDoorSwitch.Tag = "-"
            End If
        End If
        ' The dialog is placed 500 units up and left of the button, in form coordinates offset by
        ' the form's own position.
        frmDoorSwitch.frmTop = Top + cmdDoorSwitch.Top - 500
        frmDoorSwitch.frmLeft = Left + cmdDoorSwitch.Left - 500
        frmDoorSwitch.Show(1, Nothing)
    End Sub

End Class
