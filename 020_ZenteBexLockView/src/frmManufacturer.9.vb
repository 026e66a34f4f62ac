Option Strict Off

Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate

Partial Friend Class frmManufacturer
    Inherits VB6Form

    Private Sub VerifyManufDbUpdated()
        Dim needsError As Boolean
        Try
            Dim rs As New ADORecordset
            ' Any failure here is taken to mean the two columns are missing. Other open errors
            ' also lead to the ALTER attempt.
            rs.Open("SELECT PresetID, PresetDbPath FROM Locks", _dbManuf, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
            rs.Close()
        Catch ex As Exception
            needsError = True
        End Try
        If needsError Then
            Try
                _dbManuf.ExecuteSqlNonQuery("ALTER TABLE Locks ADD COLUMN PresetID SHORT")
                _dbManuf.ExecuteSqlNonQuery("ALTER TABLE Locks ADD COLUMN PresetDbPath TEXT(255)")
            Catch ex As Exception
                ' Schema errors are shown to the user and not rethrown, so the tab switch carries
                ' on.
                ModalMsgError(ex)
            End Try
        End If
    End Sub

    Private Sub SSTab1_Click(ByRef prev As Short) Handles SSTab1.Click

        Dim presentSn As String

        Try

            'Make sure update info is in the manuf db
            '  (this can go away after a while)
            If SSTab1.Tab <> 0 Then
                ' This runs on every switch to tab 1 or 2, before anything there reads the Locks
                ' table.
                VerifyManufDbUpdated()
            End If

            presentSn = ""

            If SSTab1.Tab = 0 Then
                If cmdSaveOrEditPreset.Caption = "Save As..." Then
                    'In the process of saving new, enable the frame.
                    fmTab0.Enabled = True
                Else
                    fmTab0.Enabled = False
                End If

                ' A setup-database path enables the frame whatever the save button caption says.
                If txtPresetPath.Text = SetupDatabase Or txtManufPath.Text = SetupDatabase Then
                    fmTab0.Enabled = True
                End If
                ' Focus moves into the frame only when it is enabled.
                If fmTab0.Enabled Then txtManufPath.SetFocus()
                cmdGo.Visible = False

            ElseIf SSTab1.Tab = 1 Then
                If _isBadDb Then
                    ' _isBadDb is cleared only after a successful save, so a failed save is
                    ' retried on the next visit to tab 1.
                    If SavePreset(cmbPresets.Text) Then
                        _isBadDb = False
                    End If
                End If
                cmdGo.Visible = False
                ' The serial text is captured before RefreshPresetList and put back through SetSn
                ' only when no admin is logged in.
                presentSn = txtSN.Text
                RefreshPresetList(cmbPresets.Text)
                If Not IsManufAdminLogged Then
                    txtSN.SetFocus()
                    SetSn(presentSn)
                End If
            ElseIf SSTab1.Tab = 2 Then
                ChangeView(ViewState.Locks)
            End If

        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when none of the five user slots (0-4) has a Pin. DualPin is not checked.
    ''' </summary>
    Public Function NoMFUsers() As Boolean
        Dim indx As Short
        For indx = 0 To 4
            If MFUsers(indx).Pin <> "" Then
                Return False
            End If
        Next

        Return True
    End Function

    Private Sub ReloadCmbCustomer()

        Dim currText = ""
        Try

            Using rs = _dbPresets.ExecuteQuery("SELECT DISTINCT Customer FROM Presets")
                ' The current text is read only after the query succeeds and is restored after the
                ' list is refilled. Null customers are skipped.
                currText = cmbCustomer.Text
                cmbCustomer.Clear()
                While Not rs.EOF
                    If Not IsNull6(rs.Fields("Customer").Value) Then
                        cmbCustomer.AddItem(rs.Fields("Customer").Value)
                    End If
                    rs.MoveNext()
                End While

                cmbCustomer.Text = currText
            End Using

        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub

    Private Sub RefreshPresetList(Optional name As String = "")

        Dim presetName As String = ""
        Dim indx As Short
        Try

            cmbPresets.Clear()
            ' First entry will always be "(None selected)"
            cmbPresets.AddItem(NoneSelected, 0)
            indx = 1
            Using rs = _dbPresets.ExecuteQuery("SELECT PresetName from Presets WHERE Archived = 0 ORDER BY PresetName")
                If Not rs.EOF Then
                    Do Until rs.EOF
                        presetName = CStr(rs.Fields(0).Value)
                        ' Index 0 is always NoneSelected, so a stored row with that name is
                        ' skipped to avoid listing it twice.
                        If presetName <> NoneSelected Then
                            cmbPresets.AddItem(presetName, indx)
                            indx = indx + 1
                        End If
                        rs.MoveNext()
                    Loop
                Else
                    ' An empty Presets table gets a NoneSelected row inserted. SavePreset does not
                    ' refresh the list for that name, so this does not recurse.
                    SavePreset(NoneSelected)
                End If
            End Using
            If name <> "" Then
                cmbPresets.Text = name
            Else
                cmbPresets.ListIndex = 0
            End If

        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Save the settings in the locks controls to the Presets table in Manuf.mdb.
    ''' Link to the object arrays (MFUsers, etc).
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns>true if saved correctly</returns>
    ''' <remarks></remarks>
    Private Function SavePreset(Optional name As String = "") As Boolean

        Try
            Dim i As Short
            Dim Length As Integer, scratch As String
            Dim obj As New jCollection, objUpdate As New clsUpdate, presetID As Integer
            Dim cols As String, vals As String
            Dim sqlName As String

            cols = ""
            vals = ""

            ' No blank name allowed
            If name = "" Then
                Throw New Exception("Blank name not allowed.")
            End If

            ' Single quotes are doubled so the name can sit inside the '...' SQL literals below.
            sqlName = name.Replace("'", "''")

            'If this preset exists already, find its ID
            If name <> NoneSelected Then
                scratch = String.Format("SELECT COUNT(*) FROM Presets WHERE Archived= 0 AND PresetName = '{0}'", sqlName)
                Length = GetSqlScalar(scratch, _dbPresets)
                If Length > 0 Then
                    ' With a bad DB the user is only informed and cannot cancel. Otherwise
                    ' answering No returns False before anything is written.
                    If _isBadDb Then
                        ModalMsgInfo(String.Format("Configuration:{0}{1}Will be stored to use Manuf Db:{1}{2}", name, vbCrLf, txtManufPath.Text))
                    ElseIf ModalYesNo("OK to replace configuration " & name & " ?") = Windows.Forms.DialogResult.No Then
                        Return False
                    End If
                    scratch = String.Format("SELECT ID FROM Presets WHERE Archived= 0 AND PresetName = '{0}'", sqlName)
                    ' The ID must be read before the archive below runs, because afterwards no row
                    ' with this name still has Archived = 0 and this query would find nothing.
                    presetID = GetSqlScalar(scratch, _dbPresets)
                Else
                    presetID = -1
                End If
            Else
                presetID = -1
            End If

            lblStatus.Caption = "Saving Configuration..."
            lblStatus.Refresh()

            ' Pickup Lock Dialog info
            obj.AddInt("LockIndex", cmbLocks.SelectedIndex)
            obj.AddInt("RadioType", cmbRadioType.ListIndex)
            obj.AddString("FWFlag", txtFWFlag.Text)
            If chkDisableLAN.Checked Then
                ' Minutes typed in the boxes are stored as seconds, e.g. 5 becomes 300. CInt
                ' throws on an empty or non-numeric box; the catch below reports it and returns
                ' False.
                Call SetObjectLanTimes(obj, False, CInt(txtSuccessRepeat.Text) * 60, CInt(txtRetryRepeat.Text) * 60, CInt(txtRetryCount.Text), CInt(txtFailureRepeat.Text) * 60)
            Else
                Call SetObjectLanTimes(obj, True, CInt(txtSuccessRepeat.Text) * 60, CInt(txtRetryRepeat.Text) * 60, CInt(txtRetryCount.Text), CInt(txtFailureRepeat.Text) * 60)
            End If

            If LockToBeProgrammed.IsSSNID("61") Then
                obj.AddInt("TiltAlarmTime", CInt(Val(txtTiltAlarmTime.Text)))
                obj.AddInt("LockOnShake", chkLockOnShake.Value)
                obj.AddInt("PassageMode", chkLockPassage.Value)
                obj.AddInt("LockOpenTime", CInt(Val(txtOpenTime.Text)))
                obj.AddInt("NoPinReq", chkNoPIN.Value)
            Else
                If chke150Prox.Checked Then
                    obj.AddInt("e150Prox", 1)
                Else
                    obj.AddInt("e150Prox", 0)
                End If
                obj.AddInt("LanIdx", cmbNetOnOff.ListIndex)
                obj.AddInt("TempIdx", cmbTempOnOff.ListIndex)
                If chkNoLowBatUnlk.Checked Then
                    obj.AddInt("LowBattProt", 1)
                Else
                    obj.AddInt("LowBattProt", 0)
                End If
                obj.AddInt("PwrSave", cmbPwrSave.ListIndex)
                LatchIs = LatchToBe.clone()
                obj = objUpdate.jcUnion(LatchToBe, obj)
                DoorAlarmIs = DoorAlarmToBe.clone()
                obj = objUpdate.jcUnion(DoorAlarmIs, obj)
                If Product.IsNarcId Then
                    obj.AddString("ScanParams", RfidScanner.ToHexString())
                Else
                    obj.AddString("ScanParams", GetScanParamStringFromDict())
                End If
            End If

            'Pickup Access Pin(s) Dialog info
            Dim vol As Long, Tilt As Long
            Dim sVolts As String
            Dim lockOutChk As Boolean

            If LockToBeProgrammed.IsSSNID("61") Then
                lockOutChk = chkDrawerAlarm.Checked
                vol = cmbVolume.ListIndex
                Tilt = cmbTilt.ListIndex
                sVolts = "12"
            Else
                Tilt = 0
                lockOutChk = False
                vol = cmbBeepVolume.ListIndex
                If opt6V.Checked Then
                    sVolts = "6"
                ElseIf opt12V.Checked Then
                    sVolts = "12"
                Else
                    sVolts = "9"
                End If
            End If

            ' When users are not added, the blank values are still written. The new row would
            ' otherwise leave these columns unset instead of clearing the previous preset's users.
            If chkAddUsers.Value Then
                For i = 0 To 4
                    ' Pin and DualPin share one column, joined by a comma, e.g. "1234,5678".
                    AddColValForInsertUpdate("User" & i, MFUsers(i).Pin & "," & MFUsers(i).DualPin, True, cols, vals)
                    AddColValForInsertUpdate("cmbUser" & i, MFUsers(i).Type, True, cols, vals)
                    AddColValForInsertUpdate("chkUser" & i, MFUsers(i).Supervisor, True, cols, vals, True)
                Next i
            Else
                '  Make sure the db arrays are clear too.
                For i = 0 To 4
                    AddColValForInsertUpdate("User" & i, "", True, cols, vals)
                    AddColValForInsertUpdate("cmbUser" & i, "", True, cols, vals)
                    AddColValForInsertUpdate("chkUser" & i, False, True, cols, vals, True)
                Next
            End If

            ' Setpoint boolean properties
            AddColValForInsertUpdate("cmbMK", obj.dumpString(), True, cols, vals)
            AddColValForInsertUpdate("Volts", sVolts, True, cols, vals)
            AddColValForInsertUpdate("PresetName", name, True, cols, vals)
            AddColValForInsertUpdate("Description", txtDescription.Text, True, cols, vals)
            AddColValForInsertUpdate("FRC", txtFRC.Text, True, cols, vals)
            AddColValForInsertUpdate("cmbFRC", cmbFRC.Text, True, cols, vals)
            AddColValForInsertUpdate("MK", "", True, cols, vals)
            AddColValForInsertUpdate("LockOut", txtLockout.Text, True, cols, vals)
            AddColValForInsertUpdate("SD", Na, True, cols, vals)
            AddColValForInsertUpdate("Customer", cmbCustomer.Text, True, cols, vals)
            AddColValForInsertUpdate("PrintWhat", mpm_printWhat.Text, True, cols, vals)
            If name = NoneSelected Then
                AddColValForInsertUpdate("ManufDbPath", Na, True, cols, vals)
            Else
                AddColValForInsertUpdate("ManufDbPath", txtManufPath.Text, True, cols, vals)
            End If
            AddColValForInsertUpdate("Volume", vol, True, cols, vals)
            AddColValForInsertUpdate("Tilt", Tilt, True, cols, vals)
            AddColValForInsertUpdate("CardDeviceSnap", 0, True, cols, vals)
            AddColValForInsertUpdate("CardDeviceEl2", 0, True, cols, vals)
            AddColValForInsertUpdate("LockType", 0, True, cols, vals)
            AddColValForInsertUpdate("Labels", cmbLabels.ListIndex, True, cols, vals)
            AddColValForInsertUpdate("TimeIndex", cmbTime.ListIndex, True, cols, vals)
            AddColValForInsertUpdate("PrintMode", _printMode, True, cols, vals)
            AddColValForInsertUpdate("LockFamily", 0, True, cols, vals)
            AddColValForInsertUpdate("el2Family", 0, True, cols, vals)

            AddColValForInsertUpdate("chkLockOut", lockOutChk, True, cols, vals, True)    '05-13-2020
            ' The inserted row is always the active one. Older rows with this name are archived
            ' just before the insert.
            AddColValForInsertUpdate("Archived", False, True, cols, vals, True)           '03-31-2010
            AddColValForInsertUpdate("Random", False, True, cols, vals, True)
            AddColValForInsertUpdate("MKS", False, True, cols, vals, True)
            AddColValForInsertUpdate("PoundNewUser", False, True, cols, vals, True)
            AddColValForInsertUpdate("ReprintLabel", chkPrintLabel.Checked, True, cols, vals, True)
            AddColValForInsertUpdate("AddUsers", chkAddUsers.Checked, True, cols, vals, True)
            AddColValForInsertUpdate("AdjustTime", chkAdjustTime.Checked, True, cols, vals, True)
            AddColValForInsertUpdate("DateModified", Now, True, cols, vals, True)

            ' archive any preset with the same name
            _dbPresets.ExecuteSqlNonQuery(String.Format("UPDATE Presets SET Archived = 1 WHERE PresetName= '{0}'", sqlName))

            scratch = String.Format("INSERT INTO Presets ({0}) VALUES({1})", cols, vals)
            _dbPresets.ExecuteSqlNonQuery(scratch)

            ' Fix the LanMru records for this preset
            If presetID >= 0 Then
                db.ExecuteSqlNonQuery(String.Format("UPDATE LANMRU SET RecordType='{0}' WHERE RecordType='{1}'", GetPresetID(name), presetID))
            End If

            lblStatus.Caption = name & " configuration saved"
            lblStatus.Refresh()

            txtFRC.Enabled = False
            cmbFRC.Enabled = False

            ' Refresh preset list
            If name <> NoneSelected Then RefreshPresetList(name)

            Return True

        Catch ex As Exception
            ModalMsgError(ex)
        End Try

        ' This is reached only when an exception was caught.
        Return False

    End Function

    Public Sub Update_Combos()

        If Combo1.Text = "Filter By" Then
            Combo2.Visible = True 'diplays Filter By 
            Combo2.Text = "SerialNumber"
            Label2.Visible = False 'removes Sort By label/lable so that combo boxes can be adjusted
            cmdGo.Left = 8760
            Combo3.Visible = False 'removes Sort By field
            Combo4.Visible = True 'displays filter condition
            Label8.Visible = True 'displays Condition: label

        Else
            'Sort By Selection

            Combo4.Visible = False 'removes Filter condition
            Label2.Visible = True 'builds back Sort By Label
            ' 40 * 180 = 7200. Sort mode places cmdGo left of the 8760 used in filter mode.
            cmdGo.Left = 40 * 180 '7200
            Combo3.Visible = True 'builds back Sort By Combo
            Combo3.Text = "ASC"
            Combo2.Text = "SerialNumber"
            Label8.Visible = False

        End If

    End Sub

    Private Sub cmbCustomer_KeyPress(ByRef KeyAscii As Short) Handles cmbCustomer.KeyPress
        '12-21-2014 added so single/double qoute markup is not entered
        If KeyAscii = 34 Or KeyAscii = 39 Then KeyAscii = 0

    End Sub

    Private Sub txtFailureRepeat_KeyPress(ByRef KeyAscii As Short) Handles txtFailureRepeat.KeyPress
        If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtFRC_Change() Handles txtFRC.Change
        If txtFRC.Text = "" Then cmbFRC.ListIndex = 0
    End Sub

    Private Sub txtFRC_GotFocus() Handles txtFRC.GotFocus
        sGotFocus = "F"
    End Sub

    Private Sub txtFRC_KeyPress(ByRef KeyAscii As Short) Handles txtFRC.KeyPress

        If cmbFRC.Text = "Pushbutton" Then
            If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
        ElseIf cmbFRC.Text = "Barcode" Then
            If Not (AscIsNumeric(KeyAscii) Or AscIsAlpha(KeyAscii)) Then KeyAscii = 0
        Else
            ' Pushbutton codes take digits, Barcode codes take letters and digits, and any other
            ' type takes hex digits only.
            If Not AscIsHex(KeyAscii) Then KeyAscii = 0
        End If

    End Sub

    Private Sub txtFRC_LostFocus() Handles txtFRC.LostFocus
        sGotFocus = ""
    End Sub

    Private Sub txtFWFlag_KeyPress(ByRef KeyAscii As Short) Handles txtFWFlag.KeyPress
        If Not AscIsHex(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtOpenTime_KeyPress(ByRef KeyAscii As Short) Handles txtOpenTime.KeyPress
        If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtRetryCount_KeyPress(ByRef KeyAscii As Short) Handles txtRetryCount.KeyPress
        If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtRetryRepeat_KeyPress(ByRef KeyAscii As Short) Handles txtRetryRepeat.KeyPress
        If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtSN_GotFocus() Handles txtSN.GotFocus
        txtSN.SelStart = 0
        txtSN.SelLength = Len6(txtSN.Text)
    End Sub

    Private Sub txtSN_KeyPress(ByRef key As Short) Handles txtSN.KeyPress
        ' Added _presetKey stuff to make sure F and L
        '  are consumed with l_preset command, and not treated as scan.
        Select Case _presetKey
            ' This is a small state machine. State 1 swallows an "F" and moves to 2, and any other
            ' key resets to 0. State 2 swallows an "L" and always resets to 0.
            Case 1
                'the "L" was not followed by FLPROG, so turn off state flag
                If key = Asc("F") Then
                    key = 0
                    _presetKey = 2
                Else
                    _presetKey = 0
                End If
            Case 2
                'Make sure the last "L" of "LPROG" command is not
                '   entered as a scan
                If key = Asc("L") Then
                    key = 0
                End If
                _presetKey = 0
            Case 0
        End Select

        ' A swallowed key is 0 by now, so it can never start a scan.
        If key = 13 Then
            Call SortScan()
        End If

    End Sub

    Public Sub SortScan()

        Dim sTmp As String, sTmp2 As String, sBcPass As String
        Dim i As Integer
        Dim scrapBarSn As String = "", FindPinLength As Integer
        Dim badChecksum As Boolean = False

        Try

            sTmp = UCase(txtSN.Text)
            '***********************************************************************
            '  Hack to allow SN entry and onus scanner on the console
            '***********************************************************************
            SetSn("")

            'Find checksum.  Return if checksum is incorrect.
            '  Check with ChkSum 1.  (There have been no SW changes for returns
            '  with the E4 change (from E3)).
            If DoChecksum(Mid(sTmp, 3)) <> Strings.Left(sTmp, 2) Then
                ModalMsgError("Invalid bar code checksum.  Please try scanning it again.")
                badChecksum = True
                txtSN.SetFocus()
                Exit Sub
            End If

            sBcPass = GetPassword()

            ' The checksum characters are dropped here. Every Mid offset below counts from the
            ' first payload character.
            sTmp = Mid(sTmp, 3)

            '  Extract serial number
            scrapBarSn = Mid(sTmp, 1, 16)

            CryptBarCode(scrapBarSn, sBcPass, 1)

            SetSn(scrapBarSn)

            '  Update Fas user code
            scrapBarSn = Mid(sTmp, 18, 16)
            CryptBarCode(scrapBarSn, sBcPass, 1)

            txtUC.Text = scrapBarSn

            If txtFRC.Enabled Then 'if all FRCs are bypassed don't perform FRC actions
                '   Extract FRC
                If LockToBeProgrammed.IsSSNID("61") Then
                    scrapBarSn = Mid(sTmp, 52, 16) 'PICK UP FRC
                Else
                    scrapBarSn = Mid(sTmp, 54, 16) 'PICK UP FRC
                End If

                '  Decrypt FRC
                CryptBarCode(scrapBarSn, sBcPass, 1)

                txtFRC.Text = scrapBarSn

                '  Extract FRC type
                scrapBarSn = Mid(sTmp, 70, 2)

                ' This is a string comparison, so any character sorting at or below "9" passes,
                ' punctuation and space included. Mid returns "" past the end of the string, so a
                ' short barcode also ends up as "MS". For example, "12" becomes "MS".
                If Mid(scrapBarSn, 1, 1) <= "9" And Mid(scrapBarSn, 2, 1) <= "9" Then
                    scrapBarSn = "MS"
                End If

                If scrapBarSn = "PB" Then
                    cmbFRC.Text = "PushButton"
                    cmbFRC.Tag = "PushButton"
                ElseIf scrapBarSn = "IB" Then
                    cmbFRC.Text = "Barcode"
                    cmbFRC.Tag = "Barcode"
                ElseIf scrapBarSn = "MS" Then
                    cmbFRC.Text = "Magstripe"
                    cmbFRC.Tag = "Magstripe"
                ElseIf scrapBarSn = "PX" Then
                    cmbFRC.Text = "Proxcard"
                    cmbFRC.Tag = "Proxcard"
                Else
                    txtFRC.Text = ""
                    cmbFRC.ListIndex = 0
                    cmbFRC.Tag = ""
                End If

                FindPinLength = Len6(txtFRC.Text)

                ' This strips leading "F" padding, e.g. "FF1234" becomes "1234". The loop is
                ' bounded by the original length, so an all-"F" code becomes empty.
                For i = 1 To FindPinLength

                    If Strings.Left(txtFRC.Text, 1) = "F" Then txtFRC.Text = Mid(txtFRC.Text, 2) Else Exit For

                Next i

            End If

            '  Extract MDFD
            If LockToBeProgrammed.IsSSNID("61") Then
                sTmp2 = Mid(sTmp, 89, 16) '  Extract Manuf and Fact Dates;n value increases by n values before etc.
            Else
                sTmp2 = Mid(sTmp, 93, 16) '  Extract Manuf and Fact Dates;n value increases by n values before etc.
                ' When a comma appears in the date field, the field is read again 2 characters
                ' further into the barcode.
                If InStr(sTmp2, ",") <> 0 Then ' '07-25-2014 All dates begin with digits NOT commas, therefore if a ',' is present in first 4 characters, then grab next 4 charactoers (the date)
                    sTmp2 = Mid(sTmp, 95, 16) '         Extract Manuf and Fact Dates starting 2 characters further into the barcode;n+2 values
                End If
            End If
            CryptBarCode(sTmp2, sBcPass, 1)

            ' The decrypted date string is laid out as FD mm/dd/yyyy in characters 1-8 and MD in
            ' characters 9-16. For example, "0101202003152021" gives FD 01/01/2020 and MD
            ' 03/15/2021.
            lblFD.Caption = Strings.Left(sTmp2, 2) & "/" & Mid(sTmp2, 3, 2) & "/" & Mid(sTmp2, 5, 4)
            lblMD.Caption = Mid(sTmp2, 9, 2) & "/" & Mid(sTmp2, 11, 2) & "/" & Strings.Right(sTmp2, 4)

            '  Handle proper filling of MD and fd boxes
            If lblMD.Caption = "02/27/2002" Then
                sTmp2 = lblFD.Caption
                lblFD.Caption = lblMD.Caption
                lblMD.Caption = sTmp2
            End If

            ' If using NewMem chips, skip this part because the
            ' V3OnlyMain routine should handle the fw0 changes.
            If Not LockToBeProgrammed.IsNewMemChip() Then
                ' This runs only for chips that are not NewMem. A False return is turned into an
                ' exception, which the catch below reports.
                If Not UploadFW2(_snTransient, Me, False, False) Then
                    Throw New Exception("Please Note: UploadFW2 in SortScan failed.")
                End If
            End If

        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            ' Finally also runs after the Exit Sub on a bad checksum; focus then stays on
            ' txtSN, otherwise it ends on cmdSaveRecord.
            If Not badChecksum Then cmdSaveRecord.SetFocus()
        End Try

    End Sub

    Private Sub txtSuccessRepeat_KeyPress(ByRef key As Short) Handles txtSuccessRepeat.KeyPress
        If Not AscIsNumeric(key) Then key = 0
    End Sub

    Private Sub txtTiltAlarmTime_KeyPress(ByRef key As Short) Handles txtTiltAlarmTime.KeyPress
        If Not AscIsNumeric(key) Then key = 0
    End Sub

    Private Sub txtUC_KeyPress(ByRef key As Short) Handles txtUC.KeyPress
        'This fixed the issue, and handles all three cases:
        'numbers, backspace, and everything else.
        If (key < Asc("0") Or key > Asc("9")) And key <> 8 Then
            key = 0
        End If
    End Sub


    Public Function XinchToPix(val As Single) As Integer
        ' CInt rounds to the nearest whole pixel, with halves going to the even value.
        Return CInt(Printer6.ScaleX(val, VB6ScaleMode.vbInches, VB6ScaleMode.vbPixels))
    End Function

    Public Function YinchToPix(val As Single) As Integer
        Return CInt(Printer6.ScaleY(val, VB6ScaleMode.vbInches, VB6ScaleMode.vbPixels))
    End Function


    ''' <summary>
    ''' The font starts at 8 and grows by 1 while the text is narrower than the area. The last size
    ''' that fit is returned, and 8 is returned even if 8 is already too wide. Printer6.FontSize is
    ''' left one step above the returned value. For example, if 11 fits and 12 does not, 11 is
    ''' returned and the printer stays at 12.
    ''' </summary>
    Private Function GetMaxFontToFit(szPrintArea As Drawing.Size, sToPrint As String) As Single
        Dim nWidth As Integer
        Dim nMaxFontSize As Single

        nMaxFontSize = 8
        nWidth = szPrintArea.Width
        Printer6.FontSize = nMaxFontSize

        Do While Printer6.TextWidth(sToPrint) < nWidth
            nMaxFontSize = Printer6.FontSize
            Printer6.FontSize += 1
        Loop

        Return nMaxFontSize
    End Function

    Private Function GetTypeNameFromOther() As String
        ' Only used when FW0Type was selected on Manufacturer form, otherwise
        '  the PresetName (FW0Type) is the same as the FixedTypeNames.
        If SSTab1.Tab = 2 Then
            ' Only the first four characters of the upper-cased version string are compared. An
            ' unmatched prefix falls through to "Unknown?".
            Select Case Strings.Left(_fwVersion.ToUpper(), 4)
                Case "ELOC"
                    Return "ELOCK"
                Case "E4_C"
                    Return "CABINET"
                Case "E4_O"
                    Return "OEM"
                Case "ARMS"
                    Return "GALLETEC"
                Case "SNAP"
                    Return "DORTATRO"
            End Select
        Else
            ' NOTE that the labels are printed when trying to save
            '   the fields from the Update Lock screen. That is, the SN is found
            '   in LockToBeProgrammed with different Products. That information determines
            '   which FW0 file to get from the fwImages dir.
            '   LockToBeProgrammed is not set properly until after labels are printed.
            '   It is loaded with second scan SN though! So therefore GetTypeName()
            '   sees the lock prior to it actually being written to. If the IDs are different,
            '   different FW0 images are sent.
            ' The lines below fix this by calling GetTypeName() while LockToBeProgrammed is
            '  still loaded with the *original* SN.
            If LockToBeProgrammed.IsLockType(4) Then Return "DORTATRO"
            ' The checks run in a fixed order and the first match wins, so reordering them changes
            ' the result for a lock that matches more than one type.
            If LockToBeProgrammed.IsLockType(2) Then Return "GALLETEC"
            If LockToBeProgrammed.IsLockType(16) Then Return "CABINET"
            If LockToBeProgrammed.IsLockType(32) Then Return "E150"    '08-26-2013: Add e150 to here too
            If LockToBeProgrammed.IsLockType(1) Then Return "ELOCK"
            If LockToBeProgrammed.IsLockType(8) Then Return "OEM"

        End If

        Return "Unknown?"
    End Function

End Class
