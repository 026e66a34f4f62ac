' Programs a lock from the manufacturer screen and pushes the new settings to it. ScreenToTables
' deletes the lock's existing records and rebuilds them from the form. It writes a Locks row,
' including a serialized JC settings collection, taking one branch for Dravebex locks and another
' for all other locks, and can add up to five default users with access rights. TriggerLockUpdate
' runs ScreenToTables first and then triggers the update on the lock, through one or two
' UpdateLockSn calls or through FUSendModeRequestM2, asking the user to wait, continue or abort
' when the lock is busy. FUSendModeRequestM2 and ProgramLan coordinate with other code through
' shared variables such as ModeState, NetType and NetTwice.
#Region "Imports"

Imports System.Threading
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

#End Region

Partial Friend Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form

#Region "Members for Notify"
#End Region

    ''' <summary>
    ''' These four controls are read only in the Dravebex branch of ScreenToTables.
    ''' </summary>
    Public WithEvents chkLockOnShake As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkDrawerAlarm As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbTilt As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbVolume As DorteTia.VB6Library.VB6ComboBox

    ''' <summary>
    ''' Returns True once the Locks row and any requested users are written. Errors are shown in a
    ''' modal message and give False. Errors inside the per-user loop are shown but do not stop the
    ''' loop or change the result.
    ''' </summary>
    Private Function ScreenToTables() As Boolean
        Try
            Dim u As New lvupdate.clsUpdate
            Dim JC As New JColDLL.jCollection
            Dim qCols As String = "", qVals As String = ""
            Dim q As String
            Dim ncu As Integer
            Dim i As Integer
            Dim UName As String
            '~~~~~~~
            '
            'Master or Program the lock
            'write program tables
            '
            HardDeleteLock(Me.txtSN.Text)

            ' Locks whose Ssn is in this list are stored with SetupMode 0 instead of 1, so they do
            ' not enter setup mode before their model data is set.
            Dim crapToNotPutIntoFirstSetup = New List(Of String) From {New IxlaLix.Product.Galletec().Ssn, New IxlaLix.Product.GalletecHub().Ssn,
                New IxlaLix.Product.Flex150().Ssn, New IxlaLix.Product.Flex150Digital().Ssn, New IxlaLix.Product.Flex200_300().Ssn,
                New IxlaLix.Product.Flex200_300Digital().Ssn, New IxlaLix.Product.Lion150().Ssn, New IxlaLix.Product.Lion200_300().Ssn,
                New IxlaLix.Product.MatrixTwo().Ssn, New IxlaLix.Product.Dravebex150().Ssn, New IxlaLix.Product.Dravebex150Digital().Ssn,
                New IxlaLix.Product.Dravebex2_150().Ssn, New IxlaLix.Product.Dravebex2_Adv().Ssn, New IxlaLix.Product.Dravebex2_AdvDigital().Ssn,
                New IxlaLix.Product.Dravebex200_300().Ssn}

            If crapToNotPutIntoFirstSetup.Contains(LockToBeProgrammed.Ssn) Then
                'Dont put lock into SetupMode=1 until model set correctly
                JC.AddInt("SetupMode", 0) '0 = Lion needs Lock Manuf page data
            Else
                JC.AddInt("SetupMode", 1) '1 = New lock from Manufacturer. Probably DNS.
            End If

#Region "Extrude common Form fields"
            ' Each call appends a column name to qCols and its value to qVals. The pair is
            ' consumed by the Locks INSERT further down, so every column must be added before that
            ' statement is built.
            SqlDb.AddColValForInsertUpdate("LockName", "ManufLock", True, qCols, qVals)
            SqlDb.AddColValForInsertUpdate("LockLocation", String.Empty, True, qCols, qVals)
            SqlDb.AddColValForInsertUpdate("Reader_KBD", True, True, qCols, qVals, False)
            SqlDb.AddColValForInsertUpdate("Reader_PRX", False, True, qCols, qVals, False)
            SqlDb.AddColValForInsertUpdate("Reader_MAG", False, True, qCols, qVals, False)
            SqlDb.AddColValForInsertUpdate("Reader_BAR", False, True, qCols, qVals, False)
            SqlDb.AddColValForInsertUpdate("Reader_XBA", False, True, qCols, qVals, False)
            SqlDb.AddColValForInsertUpdate("LockSN", txtSN.Text, True, qCols, qVals)

            ' ParseLockoutString fills p1, p2 and p3 from the lockout text, and SetObjectLockout
            ' then stores them in JC.
            Dim p1, p2, p3 As Int16
            ParseLockoutString(txtLockout.Text, p1, p2, p3)
            SetObjectLockout(JC, p1, p2, p3)
            ' The LAN-enabled flag is the inverse of chkDisableLAN. The three repeat fields are
            ' multiplied by 60 and the retry count is not, so a repeat entry of 5 becomes 300. Val
            ' turns blank or non-numeric text into 0.
            SetObjectLanTimes(JC, Not chkDisableLAN.Checked, 60 * CInt(Val(txtSuccessRepeat.Text)), 60 * CInt(Val(txtRetryRepeat.Text)), CInt(Val(txtRetryCount.Text)), 60 * CInt(Val(txtFailureRepeat.Text)))
            ' The Time sub-collection must exist before the qi calls below set its members. The
            ' Timezone bias is derived from the same default name that is stored, so the two stay
            ' consistent.
            JC.AddList("Time", New JColDLL.jCollection)
            JC.qi("Time").qi("FirstSpring").i = 7
            JC.qi("Time").qi("LastFall").i = 124
            JC.qi("Time").qi("UseDST").i = 1
            Dim TZN As String = modTime.GetDefaultTzName()
            JC.qi("Time").qi("TimezoneName").st = TZN
            JC.qi("Time").qi("Timezone").i = CInt(modTime.GetTZbiasFromName(TZN))
#End Region

            ' The SSN ID "61" selects the Dravebex branch; every other lock takes the Else branch.
            If LockToBeProgrammed.IsSSNID("61") Then 'Is Dravebex
#Region "Dravebex Latch Specific Config Items"
                SqlDb.AddColValForInsertUpdate("LockType", "S", True, qCols, qVals)
                '
                'Defaults for Dravebex
                '
                LatchToBe = u.GetDefaultStdLF(4)
                ' A blank or zero open time is stored as -1, and any other value is stored as an
                ' integer. For example, "" gives -1 and "8" gives 8.
                If Val(txtOpenTime.Text) = 0 Then
                    JC.qi("LockOpenTime").i = -1
                Else
                    JC.qi("LockOpenTime").i = CInt(Val(txtOpenTime.Text))
                End If
                JC.qi("UseCanOpen").i = 0
                JC.qi("NoPinReq").i = CInt(chkNoPIN.Value)
                JC.qi("PassageMode").i = CInt(chkLockPassage.Value)
                ' Val turns an empty or non-numeric tilt time into 0, like the other Val-based fields.
                ' Any exception reaches the outer Catch after HardDeleteLock has already run, and
                ' False is returned without the Locks row being written again.
                JC.AddInt("TiltAlarmTime", CInt(Val(Me.txtTiltAlarmTime.Text)))
                JC.AddInt("LockOnShake", CInt(Me.chkLockOnShake.Value))
                ' In this branch AudioVolume and TiltSensitivity store the combo text as
                ' displayed.
                SqlDb.AddColValForInsertUpdate("AudioVolume", Me.cmbVolume.Text, True, qCols, qVals)
                SqlDb.AddColValForInsertUpdate("TiltSensitivity", Me.cmbTilt.Text, True, qCols, qVals)
                ' The checkbox state is converted to an explicit boolean column value.
                If Me.chkDrawerAlarm.Checked Then
                    SqlDb.AddColValForInsertUpdate("DrawerAlarm", True, True, qCols, qVals, False)
                Else
                    SqlDb.AddColValForInsertUpdate("DrawerAlarm", False, True, qCols, qVals, False)
                End If
#End Region
            Else
#Region "Arylock or Behind Latch Specific Config Items"
                ' GetAlphaLockType maps the lock's type flags to a single letter.
                SqlDb.AddColValForInsertUpdate("LockType", GetAlphaLockType(), True, qCols, qVals)
                ' For these locks AudioVolume stores the list index, while the Dravebex branch
                ' stores the combo text.
                SqlDb.AddColValForInsertUpdate("AudioVolume", cmbBeepVolume.ListIndex.ToString(), True, qCols, qVals)
                SqlDb.AddColValForInsertUpdate("DrawerAlarm", False, True, qCols, qVals, False)

                ' TempLock is 1 only when the combo is visible and index 2 is selected. A hidden
                ' combo always gives 0, whatever its selection.
                If cmbTempOnOff.Visible = True AndAlso cmbTempOnOff.ListIndex = 2 Then
                    JC.AddInt("TempLock", 1)
                Else
                    JC.AddInt("TempLock", 0)
                End If

                ' 6 V or 12 V come from the option buttons, and anything else is stored as 9.
                If opt6V.Checked Then
                    SqlDb.AddColValForInsertUpdate("Voltage", "6", True, qCols, qVals)
                ElseIf opt12V.Checked Then
                    SqlDb.AddColValForInsertUpdate("Voltage", "12", True, qCols, qVals)
                Else
                    SqlDb.AddColValForInsertUpdate("Voltage", "9", True, qCols, qVals)
                End If 'Arylock defaults to 9V
                '
                'Defaults for Behind Locks
                '
                JC.qi("NoPinReq").i = LatchToBe.qi("NoPinReq").ii(0)
                ' This branch reads LatchToBe but never assigns it. Only the Dravebex branch sets
                ' it, so it must already hold a latch configuration here.
                JC.qi("PassageMode").i = LatchToBe.qi("PassageMode").ii(0)
                ' LockOpenTime takes element 5 of LatchToBe's list, while the other latch values
                ' take element 0.
                JC.AddInt("LockOpenTime", LatchToBe.qi("LockOpenTime").ii(5))
                JC.AddInt("PwrSave", Me.cmbPwrSave.ListIndex)
                JC.AddInt("LowBattProt", CInt(Me.chkNoLowBatUnlk.Value))
                JC.AddInt("RequireCanOpen", LatchToBe.qi("RequireCanOpen").ii(0))
                ' The DoorAlarm sub-list is taken from DoorAlarmToBe, not from controls on this
                ' form.
                JC.AddList("DoorAlarm", DoorAlarmToBe.qi("DoorAlarm"))
#End Region
            End If

#Region "Write the LOCKS record"
            ' JC is serialized here after all of its entries are set, so anything added to JC
            ' after this line would not reach the database.
            SqlDb.AddColValForInsertUpdate("JCObject", JC.dumpString(), True, qCols, qVals)
            q = "INSERT INTO Locks (" & qCols & ") VALUES(" & qVals & ")"
            ADOExtension.ExecuteSqlNonQuery(db, q)

            'LS2017-455
            HandleLatchConfigAdd(Me.txtSN.Text, LatchToBe)

            ' Up to five MFUsers entries, indexes 0 to 4, are considered.
            If Me.chkAddUsers.Checked Then
                '
                '~~~~~~~
                '
                'Add default User if specified
                'Write access record for user
                '
                Dim eps As String = ""
                Dim eds As String = ""
                Dim DualCred As Boolean = False
                Dim eds2 As String
                Dim newUser As Boolean
                Dim supVal As Long = 1
                Dim userid As Integer = 0
                For i = 0 To 4
                    ' An entry is skipped unless both its PIN and its Type are non-empty.
                    If MFUsers(i).Pin <> "" And MFUsers(i).Type <> "" Then
                        eps = GetCredTypeFromLabel(MFUsers(i).Type)
                        eds = EncryptCredType(MFUsers(i).Pin, eps) 'Encrypt the default PIN
                        ' Usernames are fixed per slot; for example, slot 2 becomes ManufUser2.
                        UName = "ManufUser" & i
                        ' The first lookup needs both the PIN and the username to match. If it
                        ' throws, the Catch counts the rows matching either one and resolves the
                        ' user from that count.
                        Try
                            q = String.Format("SELECT UserID FROM UserDef WHERE PIN = '{0}' AND Username = '{1}'", Replace(eds, "'", "''"), UName)
                            userid = GetSqlScalar(q)
                            newUser = False
                        Catch ex As Exception
                            q = String.Format("SELECT COUNT(*) FROM UserDef WHERE PIN = '{0}' OR Username = '{1}'", Replace(eds, "'", "''"), UName)
                            ncu = GetSqlScalar(q)

                            ' A count of 0 creates a new user and a count of 1 reuses that row.
                            ' More than one means the PIN and the username belong to different
                            ' users, so both are hard-deleted and a new user is created.
                            If ncu = 0 Then
                                userid = 0
                                newUser = True
                            ElseIf ncu = 1 Then
                                q = String.Format("SELECT UserID FROM UserDef WHERE PIN = '{0}' OR Username = '{1}'", Replace(eds, "'", "''"), UName)
                                userid = GetSqlScalar(q)
                                newUser = False
                            Else 'Too many
                                'Not legal unique but was programmed
                                q = String.Format("SELECT UserID FROM UserDef WHERE PIN = '{0}'", Replace(eds, "'", "''"))
                                userid = GetSqlScalar(q)
                                HardDeleteUser(userid)
                                q = String.Format("SELECT UserID FROM UserDef WHERE Username = '{0}'", UName)
                                userid = GetSqlScalar(q)
                                HardDeleteUser(userid)

                                userid = 0
                                newUser = True
                            End If
                        End Try

                        ' supVal is 9 for a supervisor and 1 otherwise, and is passed straight to
                        ' SaveUserDef.
                        If MFUsers(i).Supervisor Then
                            supVal = 9 'Supervisor = True
                        Else
                            supVal = 1
                        End If

                        ' The dual PIN is always encrypted with cred type "EA", regardless of the
                        ' primary type in eps.
                        If Not MFUsers(i).DualPin = "" Then
                            DualCred = True
                            eds2 = EncryptCredType(MFUsers(i).DualPin, "EA")
                        Else
                            DualCred = False
                            eds2 = ""
                        End If

                        Try
                            ' AccessRights rows are inserted only when userid is positive after
                            ' SaveUserDef, with one row for each active latch of this lock serial.
                            SaveUserDef(userid, UName, String.Empty, String.Empty, eds, eps, supVal, False, DualCred, eds2, "Manuf", newUser)
                            If userid > 0 Then
                                q = String.Format("SELECT LatchID FROM Latch WHERE Active = 1 and LockSN = '{0}'", Replace(txtSN.Text, "'", "''"))
                                Using rs = ADOExtension.ExecuteQuery(db, q)
                                    While rs.EOF = False
                                        ' qCols and qVals are reset for each row because they
                                        ' still hold the Locks columns and the previous row's
                                        ' values.
                                        qCols = ""
                                        qVals = ""
                                        SqlDb.AddColValForInsertUpdate("UserID", CLng(userid), True, qCols, qVals)
                                        SqlDb.AddColValForInsertUpdate("LatchID", CLng(CInt(rs.Fields("LatchID").Value)), True, qCols, qVals)
                                        SqlDb.AddColValForInsertUpdate("LockSN", txtSN.Text, True, qCols, qVals)
                                        ' Each right is written with SlotNum 99999, Deleted False,
                                        ' Completed False and Changed True.
                                        SqlDb.AddColValForInsertUpdate("SlotNum", 99999L, True, qCols, qVals)
                                        SqlDb.AddColValForInsertUpdate("Deleted", False, True, qCols, qVals, False)
                                        SqlDb.AddColValForInsertUpdate("Completed", False, True, qCols, qVals, False)
                                        SqlDb.AddColValForInsertUpdate("Changed", True, True, qCols, qVals, False)
                                        q = "INSERT INTO AccessRights (" & qCols & ") VALUES(" & qVals & ")"

                                        ADOExtension.ExecuteSqlNonQuery(db, q)

                                        rs.MoveNext()
                                    End While
                                End Using
                            End If
                        Catch ex As Exception
                            ' A failure for one user is reported here and the loop continues with
                            ' the next entry.
                            FormHelper.ModalMsgError(ex)
                        End Try
                    End If
                Next
            End If
#End Region

            ' JC is cleared only on the success path; an exception skips this call.
            JC.ZAP()

            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Flags are tested in the order 2, 16, 32, 1, 8 and the first match wins. A lock matching both
    ''' 2 and 16 gets "A", and "X" is returned when none match.
    ''' </summary>
    Private Function GetAlphaLockType() As String
        If LockToBeProgrammed.IsLockType(2) Then Return "A"
        If LockToBeProgrammed.IsLockType(16) Then Return "C"
        If LockToBeProgrammed.IsLockType(32) Then Return "B"
        If LockToBeProgrammed.IsLockType(1) Then Return "U"
        If LockToBeProgrammed.IsLockType(8) Then Return "O"
        Return "X"
    End Function

    ''' <summary>
    ''' Affected locks are stamped before AccessRights is deleted, because after the delete the
    ''' query would find no LockSN. Dependent tables are cleared before UserDef. An exception is
    ''' only logged and skips the remaining deletes.
    ''' </summary>
    Private Sub HardDeleteUser(ByVal uid As Integer)
        Try
            SetUpdateTimeOfAffectedLockSNs("SELECT DISTINCT LockSN FROM AccessRights WHERE UserID = " & uid)
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM AccessRights WHERE UserID = " & uid)
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM LockUserReminders WHERE UserID = " & uid)
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM UserHistory WHERE UserID = " & uid)
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM UserGroup WHERE UserID = " & uid)
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM UserDef WHERE UserID = " & uid)
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the characters at positions 2, 4, … 32, giving at most 16 characters; for example,
    ''' "a1b2c3" returns "123". Mid returns "" past the end, so shorter input gives a shorter
    ''' result.
    ''' </summary>
    Private Function UCunshuffle(ByVal str As String) As String
        Dim Xr As String = ""
        Dim I As Short = 2
        While I <= 32
            Xr = Xr & Mid(str, I, 1)
            I = I + 2
        End While
        Return Xr
    End Function

    ''' <summary>
    ''' NetType is cleared before each showing, so only a fresh "w" or "e" set by the dialog ends
    ''' the loop.
    ''' </summary>
    Private Sub ProgramLan()
        Do
            NetType = ""
            frmManufNetwMod.Show(1, Nothing)
        Loop Until NetType = "w" OrElse NetType = "e"

        If NetType = "w" Then
            ' The Tag passes the module type and preset ID to the config form as "Wireless,<id>"
            ' or "Ethernet,<id>".
            frmNetwModuleConfig.Tag = "Wireless," & GetPresetID(cmbPresets.Text)
        ElseIf NetType = "e" Then
            frmNetwModuleConfig.Tag = "Ethernet," & GetPresetID(cmbPresets.Text)
        End If
        Cursor = Cursors.Default
        RPFW = ""
        frmNetwModuleConfig.Show(1, Nothing)

        ' When NetTwice is set, the config form is shown again with "-2" appended to the preset
        ' ID.
        If NetTwice = True Then
            If Strings.Left(NetType, 1) = "w" Then
                frmNetwModuleConfig.Tag = "Wireless," & GetPresetID(cmbPresets.Text) & "-2"
            ElseIf Strings.Left(NetType, 1) = "e" Then
                frmNetwModuleConfig.Tag = "Ethernet," & GetPresetID(cmbPresets.Text) & "-2"
            End If
            frmNetwModuleConfig.Show(1, Nothing)
        End If
        ' The wait cursor comes back after the dialogs, which are shown with the default cursor.
        Cursor = Cursors.WaitCursor
    End Sub

    ''' <summary>
    ''' Returns True only when the records are written and the lock update is triggered. Exceptions
    ''' are logged and give False. Finally resets the form state and closes the progress bar on
    ''' every path.
    ''' </summary>
    Private Function TriggerLockUpdate() As Boolean
        Try
            lblStatus.Caption = "Upload new parameters to lock ..."
            lblStatus.Refresh()
            InitPBar(100, "Uploading data to lock ...")
            ' New memory chip locks are triggered with UpdateLockSn; other locks go through
            ' FUSendModeRequestM2.
            If LockToBeProgrammed.IsNewMemChip() Then
                If ScreenToTables() Then
                    ' Narc locks get their scan parameters before the first M2, and a failure
                    ' aborts the whole update.
                    If LockToBeProgrammed.IsNarc() Then
                        If Not WriteScanParams() Then
                            Throw New Exception("Failed to write Narc Lock Scan Params.")
                        End If
                    End If

                    XLog("Send first M2 to trigger update.", "", "DEBUG")
                    Dim busyCnt As Integer = 0
                    ' When UpdateLockSn fails it is not retried. Yes sleeps 9 s and asks again, No
                    ' continues with programming, and Cancel throws. busyCnt counts the Yes
                    ' answers.
                    If UpdateLockSn(_snTransient, 120, True) = False Then
                        Do
                            busyCnt += 1
                            Dim MsgResult As DialogResult = FormHelper.ModalYesNoCancel(String.Format("First M2. Is the lock still busy?{0}{0}Yes - Lock is busy - keep waiting 9s{0}No - Lock is ready - continue programming{0}Cancel - Lock is hung - abort programming", vbCrLf))
                            If MsgResult = DialogResult.Yes Then
                                Thread.Sleep(9000)
                            ElseIf MsgResult = DialogResult.Cancel Then
                                Throw New Exception("Lock hung during first M2 update - user aborted.")
                            Else
                                Exit Do
                            End If
                        Loop
                    End If
                    LogThisIDE("First M2 to trigger update finished; busyCnt = " & busyCnt, "", True, "ERROR")
                    busyCnt = 0

                    ' Only hub and FlexLion locks get a second M2, sent with False as the third
                    ' argument.
                    If LockToBeProgrammed.IsHubLock() OrElse LockToBeProgrammed.IsFlexLion() Then

                        ' This 1.5 second arbitrary dead time has to be here (after the first M2 if there are going to be 
                        ' two M2's) to trap an intermittent problem in the lock SW (MM999-1).
                        Thread.Sleep(1500)

                        XLog("Send second M2 to trigger update.", "", "DEBUG")
                        If UpdateLockSn(_snTransient, 120, False) = False Then
                            Do
                                busyCnt += 1
                                Dim MsgResult As DialogResult = FormHelper.ModalYesNoCancel(String.Format("Second M2. Is the lock still busy?{0}{0}Yes - Lock is busy - keep waiting 9s{0}No - Lock is ready - continue programming{0}Cancel - Lock is hung - abort programming", vbCrLf))
                                If MsgResult = DialogResult.Yes Then
                                    Thread.Sleep(9000)
                                ElseIf MsgResult = DialogResult.Cancel Then
                                    Throw New Exception("Lock hung at second M2 update - user aborted.")
                                Else
                                    Exit Do
                                End If
                            Loop
                        End If
                        XLog("Second M2 to trigger update finished; busyCnt = " & busyCnt, "", "DEBUG")
                    End If
                Else
                    Throw New Exception("Failed to create lock records.")
                End If
            Else
                If ScreenToTables() Then
                    ' Here the prompt asks whether the update is complete, so No is the answer
                    ' that waits (8 s) and Yes continues. This is the reverse of the M2 prompts
                    ' above.
                    If Not FUSendModeRequestM2(_snTransient) Then 'Try to get lock to new FW and Config
                        XLog("Not FUSendModeRequestM2", "", "DEBUG")
                        Do
                            Dim MsgResult As DialogResult = FormHelper.ModalYesNoCancel(String.Format("Is the lock update COMPLETE?{0}{0}Yes - Lock updated successfully{0}No - Lock is busy - keep waiting 8s{0}Cancel - Lock is hung or update was unsuccessful - abort programming", vbCrLf))
                            If MsgResult = DialogResult.No Then
                                Thread.Sleep(8000)
                            ElseIf MsgResult = DialogResult.Cancel Then
                                Throw New Exception("Failed to update lock to match FW and configuration.")
                            Else
                                Exit Do
                            End If
                        Loop
                    End If
                Else
                    ' This path is reached when ScreenToTables returned False; its own error has
                    ' already been shown.
                    Throw New Exception("Failed to create lock records.")
                End If
            End If

            Return True
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            SetStandardState()
            ClosePBar()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends M2 over TCP and polls until ModeState shows the transfer finished, or until no
    ''' progress is seen for too long.
    ''' </summary>
    Private Function FUSendModeRequestM2(ByVal lsn As String) As Boolean
        '
        'Same as modLockServ.SendModeRequestM2 but comes to conclusion at specific ModeState
        '
        LogThisIDE("BEGIN FUSendModeRequestM2", "", True, "INFO")
        ' Every return path after this call runs DecrKillUSBTimer exactly once, keeping the
        ' counter balanced.
        IncrKillUSBTimer()
        Dim i, TimeoutPeriod As Short
        Dim UploadState As Short = 0
        Dim TimeErr As Boolean
        Dim TransfersComplete As Boolean = False
        Dim ErrMsgP1 As String = ""
        Dim TimeoutPeriodSec As Short = 30
        If Not SetLockToTalk(lsn) Then
            DecrKillUSBTimer()
            Return False
        End If
        ErrMsgP1 = "Please wait as data transfers..."
        ' ModeState and the error flags are cleared before sending, so the loop only reacts to
        ' values set after this M2.
        ModeState = 0
        ErrFlag = False
        TimeErr = False
        ErrFlagText = ""
        i = 0
        TimeoutPeriod = 0
        ' If the send fails, "T" is sent, the timer counter is decremented and False is returned.
        If SendTCPmsg("M2", "M:", Nothing, 15) Then 'Look for return GoAhead=M:,l lock SN,lock version, IdleFlag, KnowNum, PurchsSaleType, LastDiagnostic
            LogThisIDE("Sent M2 but didn't WATCH or WAIT?", "", True, "WARNING")

            InitPBar(100, ErrMsgP1)
            ' Any change in the progress bar value resets the timeout, so a slow but moving
            ' transfer never times out.
            Dim Cur As Integer = CInt(frmMain.ProgressBar1.Value)

            Do While Not (TransfersComplete Or TimeErr)
                DoEvents6()
                If frmMain.ProgressBar1.Value <> Cur Then
                    TimeoutPeriod = 0
                    Cur = CInt(frmMain.ProgressBar1.Value)
                Else
                    ' Each idle pass sleeps 150 ms, and ten idle passes add 1 to TimeoutPeriod.
                    ' One unit is therefore about 1.5 s plus DoEvents time, making the limits
                    ' about 45 s in state 0 and 15 s in state 1.
                    Thread.Sleep(150)
                    i += 1
                    If i > 9 Then
                        i = 0
                        TimeoutPeriod += 1
                    End If
                End If


                ' A timeout in state 1 counts as success, while a timeout in state 0 is a failure.
                If TimeoutPeriod >= TimeoutPeriodSec Then
                    If UploadState = 1 Then
                        TransfersComplete = True
                    Else
                        TimeErr = True
                    End If
                End If

                Select Case UploadState

                    Case 0 '$M2 sent; telling user 1 or 2 of N
                        ' Bits 1 and 4 must both be set (mask 5; for example, ModeState 5 or 7) to
                        ' reach state 1. ModeState is then cleared so that state 1 waits for a
                        ' fresh bit 1.
                        If (ModeState And 5) = 5 Then
                            ModeState = 0
                            TimeoutPeriod = 0
                            XLog("Set successCnt = 1", "", "DEBUG")
                            UploadState = 1
                            TimeoutPeriodSec = 10
                        End If

                    Case 1 '#M2 sent; Watch = QShells.Count. Look for ModeState = 1
                        ' Bit 1 alone ends the transfer in state 1.
                        If (ModeState And 1) = 1 Then
                            TimeoutPeriod = 0
                            TransfersComplete = True
                        End If
                End Select ' Case UploadState
            Loop
            ' The progress bar is closed only on the path where the send succeeded, since only
            ' that path opened it.
            ClosePBar()
            DecrKillUSBTimer()
            Return TransfersComplete
        Else
            SendTCPmsg("T", "", Nothing, 15)
            DecrKillUSBTimer()
            Return False
        End If
    End Function

End Class
