' Drives the lock, user and group editing tabs of the lock-management form, turning control values
' into SQL against GroupDef, DayTimeRestrictions, Locks and related tables. Saving a lock runs
' DoSaveLockSetup when editing starts, then ValidateFormLock inside DoSaveLock, then
' DoSaveLockCleanup once the save succeeds or the edit is cancelled. Per-lock configuration is
' merged into one jCollection and written to the JCObject column. Group and lock saves take a
' named database lock through SqlDb and release it in a Finally block. Shared form state
' (_isAddingLock, _isEditingGroup, LockType, the LatchToBe collections and bKillAllTimers) decides
' which branches run.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers
Imports LVCommonAppData
Imports LvConstants
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers

Partial Friend Class eLock2_frmLockUser
	Inherits DorteTia.VB6Library.VB6Form
	
	''' <summary>
	''' Saves the group tab by always inserting a fresh DayTimeRestrictions row, then either
	''' pointing an existing group and its member users at that row or creating a new GroupDef.
	''' ValidateGroupTab must pass first. The tab is disabled while the save runs.
	''' </summary>
	Private Sub cmdGroupOK_Click() Handles cmdGroupOK.Click
        ' Tracks whether the Finally block still owes a DropDbLock; it is cleared once the lock is
        ' dropped on the success path, so the lock is not released twice.
        Dim dbLockHeld As Boolean = False
        Try
            Dim DOW As String = ""
            Dim GroupID As Integer
            Dim FromDaCol As Short
            Dim oldGroupName As String = txtGroupname.Text

            Dim DayNames As String = ""
            Dim DayVals As String = ""
            Dim nextSQL As String = ""

            If ValidateGroupTab() Then
                EnableGroupTabForEdit(False)
                ' The global lock is requested only when editing. If it is refused, the tab is
                ' re-enabled and nothing is written.
                If _isEditingGroup AndAlso Not SqlDb.GetDbLock("", True) Then
                    EnableGroupTabForEdit(True)
                    Return
                End If
                dbLockHeld = True

                If optNoRes.Value Then
                    ' Each of the seven days adds a From and a To column, named from GetDOW's
                    ' prefix plus "F" or "T"; with "No restrictions" selected, every pair gets the
                    ' NoRestrictions marker.
                    For FromDaCol = 0 To 6
                        ' 0 = Monday, 1 = tues, 2 = weds, 3 = thurs, 4=Fri, 5=Sat, 6=sun

                        DOW = GetDOW(CInt(FromDaCol))
                        ' The leading comma each step adds is stripped later by Mid(...,2). For
                        ' example, after one day with prefix P the list is ",PF,PT".
                        DayNames = String.Format("{0},{1}F,{1}T", DayNames, DOW)
                        ' The value is quoted once per column, so each day adds two SQL string
                        ' literals to match its two column names.
                        DayVals = String.Format("{0},'{1}','{1}'", DayVals, NoRestrictions)

                    Next
                ElseIf optRes.Value Then
                    For FromDaCol = 0 To 6
                        ' 0 = Monday, 1 = tues, 2 = weds, 3 = thurs, 4=Fri, 5=Sat, 6=sun

                        DOW = GetDOW(CInt(FromDaCol))
                        DayNames = String.Format("{0},{1}F,{1}T", DayNames, DOW)

                        ' "__:__ __" is the text of an empty masked time box. Equal from and to
                        ' times count as all-day only when they are filled in, e.g. "08:00 AM" to
                        ' "08:00 AM" gives NoRestrictions.
                        If (chkSetTime.Item(FromDaCol).Checked And chkAllDay(FromDaCol).Checked) Or ((chkSetTime.Item(FromDaCol).Checked) And (txtFromTime.Item(FromDaCol).Text = txtToTime.Item(FromDaCol).Text) And _
                        (txtFromTime.Item(FromDaCol).Text <> "__:__ __" Or txtToTime.Item(FromDaCol).Text <> "__:__ __")) Then
                            ' unrestricted access: All Day (24-hour) access selected,
                            ' or time checked with equal from time and to time
                            DayVals = String.Format("{0},'{1}','{1}'", DayVals, NoRestrictions)
                        ElseIf (Not chkSetTime.Item(FromDaCol).Checked) Or (txtFromTime.Item(FromDaCol).Text = "__:__ __") Or (txtToTime.Item(FromDaCol).Text = "__:__ __") Then
                            ' no access
                            DayVals = String.Format("{0},'{1}','{1}'", DayVals, NoAccess)
                        Else
                            ' Only a checked day with two different filled-in times stores the
                            ' literal from and to text.
                            DayVals = String.Format("{0},'{1}','{2}'", DayVals, txtFromTime.Item(FromDaCol).Text, txtToTime.Item(FromDaCol).Text)
                        End If
                    Next
                End If

                ' Column and value lists line up by position because both loops append in the same
                ' day order.
                nextSQL = "INSERT INTO DayTimeRestrictions (" & Mid(DayNames, 2) & ")" & " VALUES(" & Mid(DayVals, 2) & ")"

                ADOExtension.ExecuteSqlNonQuery(db, nextSQL)
                nextSQL = "SELECT MAX(DTRID) FROM DayTimeRestrictions"

                ' The new row's key is read back as MAX(DTRID), which the following statements
                ' treat as the row just inserted.
                Dim DTRID As Integer = Utility.GetSqlScalar(nextSQL)

                If _isEditingGroup Then
                    ' The group is found by the name now in the text box; the quote doubling keeps
                    ' names containing apostrophes valid SQL.
                    GroupID = Utility.GetSqlScalar(String.Format("SELECT GroupID FROM GroupDef WHERE GroupName = '{0}'", StrHelper.Replace(txtGroupname.Text, "'", "''")))
                    ' GroupName is written from the text captured when the handler began, together
                    ' with the new DTRID.
                    nextSQL = String.Format("UPDATE GroupDef SET GroupName = '{0}', DTRID = {1} WHERE GroupID = {2}", StrHelper.Replace(oldGroupName, "'", "''"), DTRID, GroupID)
                    ADOExtension.ExecuteSqlNonQuery(db, nextSQL)
                    ' Every user in the group takes the group's new restriction row directly, so
                    ' later reads of UserDef see the change without going through GroupDef.
                    nextSQL = String.Format("UPDATE UserDef SET DTRID = {0} WHERE UserID IN(SELECT UserID FROM UserGroup WHERE GroupID = {1})", DTRID, GroupID)
                    ADOExtension.ExecuteSqlNonQuery(db, nextSQL)

                    ' Setting Changed on the members' AccessRights rows flags them so that later
                    ' processing picks up the new schedule.
                    nextSQL = String.Format("UPDATE AccessRights SET Changed = 1 WHERE UserID IN(SELECT UserID FROM UserGroup WHERE GroupID = {0})", GroupID)
                    ADOExtension.ExecuteSqlNonQuery(db, nextSQL)
                    RefreshARG(GroupID)
                    ' Only locks with non-deleted AccessRightsGroup rows for this group get their
                    ' update time bumped.
                    SetUpdateTimeOfAffectedLockSNs(String.Format("SELECT DISTINCT LockSN FROM AccessRightsGroup WHERE GroupID = {0} AND Deleted = 0", GroupID))
                Else
                    ' A new group just gets its name and restriction row; no users or access
                    ' rights exist yet to update.
                    nextSQL = String.Format("INSERT INTO GroupDef (GroupName, DTRID) Values('{0}', {1})", StrHelper.Replace(oldGroupName, "'", "''"), DTRID)
                    ADOExtension.ExecuteSqlNonQuery(db, nextSQL)
                End If

                ' The lock is released before GroupsRefresh, so the refresh runs without holding
                ' it.
                SqlDb.DropDbLock("")
                dbLockHeld = False

                GroupsRefresh()
            End If

        Catch ex As Exception
            ' Any SQL or conversion failure above lands here and is shown modally; the Finally
            ' block still releases the lock if it is held.
            FormHelper.ModalMsgError(ex)

        Finally
            If dbLockHeld Then SqlDb.DropDbLock("")
        End Try
    End Sub

    Public Sub cmdLockCancel_Click() Handles cmdLockCancel.Click
        DoSaveLockCleanup()
    End Sub

    ''' <summary>
    ''' Checks the lock tab and returns False at the first failure, after selecting the offending
    ''' field. Errors thrown inside are caught and shown, so callers only see True or False.
    ''' </summary>
    Private Function ValidateFormLock() As Boolean
        Try
            ' LockType is a bit set. Bit 4 enables the tilt checks, and CDbl on non-numeric text
            ' throws, which the Catch turns into a message.
            If (LockType And 4) <> 0 Then
                If txtTiltAlarmTime.Text = "" Then
                    SelectText(txtTiltAlarmTime)
                    Throw New Exception("The Tilt Alarm Time is a required value.")
                ElseIf CDbl(txtTiltAlarmTime.Text) < 0 Or CDbl(txtTiltAlarmTime.Text) > 59880 Then
                    SelectText(txtTiltAlarmTime)
                    Throw New Exception("Tilt Alarm Time must be a number between 0 and 59880 seconds (inclusive).")
                End If
            End If

            If (LockType And 2) <> 0 Then
                ' For bit 2 types, the frame validator runs first, then the relock warning is
                ' compared with LatchToBe's open time. The check applies only when both values are
                ' positive, e.g. warn 30 with open 20 fails, while open 0 skips it.
                If Not ValidateFraGalletec(Me) Then
                    Return False
                Else
                    ' 7/14/10 - new check for Galletec relock alarm warning value vs. unlock time
                    If Val(txtRelockWarn.Text) > 0 And LatchToBe.qi("LockOpenTime").ii(5) > 0 And Val(txtRelockWarn.Text) > LatchToBe.qi("LockOpenTime").ii(5) Then
                        SelectText(txtRelockWarn)
                        Throw New Exception("The Relock Alarm Warning time cannot exceed the Open time.")
                    End If
                End If

            End If

            ' Same relock-versus-open rule for products whose _product reports HasAlarmWarning,
            ' using the other warning text box.
            If (_product IsNot Nothing) AndAlso _product.HasAlarmWarning AndAlso (Val(txtNugentOrSRVRelockWarning.Text) > 0 And LatchToBe.qi("LockOpenTime").ii(5) > 0 And Val(txtNugentOrSRVRelockWarning.Text) > LatchToBe.qi("LockOpenTime").ii(5)) Then
                SelectText(txtNugentOrSRVRelockWarning)
                Throw New Exception("The Relock Alarm Warning time cannot exceed the Open time.")
            End If

            ' Length is checked after DoSaveLock has removed spaces, so spaced input of 16 visible
            ' characters passes.
            If VB6Methods.Len6(txtLockSN.Text) <> 16 Then
                SelectText(txtLockSN)
                Throw New Exception("The Lock Serial Number must be exactly 16 characters long.")
            End If

            ' The setup code is optional: empty passes, and one to three characters fail.
            If VB6Methods.Len6(txtLockFRC.Text) > 0 Then
                If VB6Methods.Len6(txtLockFRC.Text) < 4 Then
                    SelectText(txtLockFRC)
                    Throw New Exception("The Setup Code number must be at least 4 digits long or be left blank.")
                End If
            End If

            ' The duplicate serial check runs only for a new lock, since an edit keeps its own
            ' serial.
            If _isAddingLock Then
                If Utility.GetSqlScalar("SELECT COUNT(LockSN) FROM Locks WHERE LockSN = '" + StrHelper.Replace(txtLockSN.Text, "'", "''") + "'") > 0 Then
                    SelectText(txtLockSN)
                    Throw New Exception("A Lock with that Serial Number already exists, please use a different Serial Number.")
                End If
            End If

            'check whether Lock Name already exists
            If Not ValidateLockName(txtLockName.Text, _origLockName <> txtLockName.Text, False) Then
                ' ValidateLockName is told whether the name changed from _origLockName, which
                ' DoSaveLockSetup set.
                SelectText(txtLockName)
                Return False
            End If


            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

        Return False
    End Function

	''' <summary>
	''' Writes the lock form to the Locks table and returns True only after the whole save
	''' completes. A validation failure, a refused lock or an exception returns False, and the form
	''' stays in edit mode because cmdLockOK_Click only cleans up on True.
	''' </summary>
	Private Function DoSaveLock() As Boolean
	
		' Remove any leading or trailing whitespace on input data
        txtLockName.Text = Trim(txtLockName.Text)
        ' All spaces, not just leading and trailing ones, are removed from the serial and setup
        ' code before validation sees them.
        txtLockSN.Text = StrHelper.Replace(txtLockSN.Text, " ", "")
        txtLockFRC.Text = StrHelper.Replace(txtLockFRC.Text, " ", "")
		
		Dim ThisLockSN As String
		Dim rs As String = ""
		
		ThisLockSN = txtLockSN.Text
		
		Dim jcLanNow As New ZenteBex.JColDLL.jCollection
        Dim FieldNames As String = ""
        Dim FieldVals As String = ""
        Dim nextSQL As String = ""
        Dim bTempMode As Boolean = False

        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            If ValidateFormLock() Then
                ' Only edits take the per-lock database lock; a new lock has no row that could be
                ' syncing yet.
                If Not _isAddingLock Then
                    ' get a db lock for this Lock so we can complete this save without corruption

                    If Not SqlDb.GetDbLock(ThisLockSN, True) Then
                        XLog("DoSaveLock DENIED (GetDbLock failed) for LSN " & ThisLockSN, "", "DEBUG")
                        FormHelper.ModalMsgError("This Lock is in the midst of synchronizing with the DB. Please try again.")
                        ' Jumping out of the Try still runs the Finally block, then falls through
                        ' to errHandler and returns False.
                        GoTo errHandler
                    End If
                End If

                ' The temporary-lock option is only honoured when both its checkbox and the
                ' low-power frame are visible.
                If (Not chkTempLock.Visible) OrElse (Not fraNoLowPwr.Visible) Then
                    chkTempLock.Checked = False     ' if option not available/enabled, make sure option is OFF.
                End If


                ' so jcLanToBe properly flows down into the EntryLogs soon to be submitted for server entry, jcLanToBe object contains LogFirst and LogMostRecent values
                ' A simple jCol assignment means that bothjCol and jcLan would be sharing the same Column object.  We don't want that, we just want a copy of one into the other. (but both with LogFirst and LogMostRecent values)
                Dim jcPlaceholder As String

                ' A missing or unreadable jcObject, as for a new lock, becomes an empty string, so
                ' the unions below start from the to-be collections alone.
                Try
                    jcPlaceholder = Utility.GetSqlString(String.Format("SELECT jcObject FROM Locks WHERE LockSN = '{0}'", StrHelper.Replace(ThisLockSN, "'", "''")))
                Catch readEx As Exception
                    jcPlaceholder = ""
                End Try
                jcLanNow.importString(jcPlaceholder, Nothing)

                ' but we want jcLan to have top-level, or vertical precedence in the below union, so place it first in
                ' the union, but jcLan must exist before this (thus why it's declared and initalized prior to this).
                ' This keeps the jcLan LogFirst and LogMosteRecent date ranges independent from jCol, these will then
                ' go down into the new EntryLogs without a problem, OK?
                jcLanNow = _lvu.jcUnion(jcLanToBe, jcLanNow)

                ' Each union passes the newer to-be collection as its first argument, the position
                ' the comment above gives precedence to over what is already merged.
                jcLanNow = _lvu.jcUnion(DoorAlarmToBe, jcLanNow)

                jcLanNow = _lvu.jcUnion(jcBadCredToBe, jcLanNow)

                ' In edit mode FieldNames is later used as the whole SET clause, so the helper
                ' builds column/value lists for an insert and assignments for an update.
                SqlDb.AddColValForInsertUpdate("LockName", txtLockName.Text, _isAddingLock, FieldNames, FieldVals)
                SqlDb.AddColValForInsertUpdate("LockLocation", txtLockLocation.Text, _isAddingLock, FieldNames, FieldVals)
                SqlDb.AddColValForInsertUpdate("LockSN", ThisLockSN, _isAddingLock, FieldNames, FieldVals)

                ' The stored LockType letter follows the first bit that matches: 4 gives S, 2
                ' gives A, 8 gives O, 16 gives C, 32 gives B, and anything else gives U.
                If (LockType And 4) <> 0 Then
                    ' Under an Access database, SuccessRepeat is forced to -60 on every save of a
                    ' bit 4 lock.
                    If IsAccessDb Then jcLanNow.qi("LanTimes").qi("SuccessRepeat").i = -60 ' seconds to prevent true local lockouts that we don't want to happen in a db...
                    SqlDb.AddColValForInsertUpdate("LockType", "S", _isAddingLock, FieldNames, FieldVals)
                    If chkLockOnShake.Checked Then
                        jcLanNow.qi("LockOnShake").i = 1
                    Else
                        jcLanNow.qi("LockOnShake").i = 0
                    End If

                    jcLanNow.qi("TiltAlarmTime").i = CInt(Val(txtTiltAlarmTime.Text))
                    SqlDb.AddColValForInsertUpdate("DrawerAlarm", chkDrawerAlarm.Checked, _isAddingLock, FieldNames, FieldVals, False)
                    SqlDb.AddColValForInsertUpdate("AudioVolume", cmbVolume.Text, _isAddingLock, FieldNames, FieldVals)
                    SqlDb.AddColValForInsertUpdate("TiltSensitivity", cmbTilt.Text, _isAddingLock, FieldNames, FieldVals)
                Else
                    ' Access databases cannot network locks, so NetworkLock is cleared and a
                    ' warning is logged when it was on.
                    If IsAccessDb Then
                        If jcLanNow.qi("NetworkLock").ii(0) = 1 Then LogThisIDE("Networking intentionally disabled in DoSaveLock due to Access DB", "", True, "WARNING")
                        jcLanNow.qi("NetworkLock").i = 0 ' no networking in an MS Access db
                    End If
                    'it must be latch/multi here, a choice between galletec or nuittype
                    If (LockType And 2) <> 0 Then
                        ' Bit 2 locks get their latch settings from the shared frame saver, which
                        ' writes into jcLanNow.
                        SqlDb.AddColValForInsertUpdate("LockType", "A", _isAddingLock, FieldNames, FieldVals)
                        SaveFraGalletec(Me, jcLanNow)

                    Else ' a nuittype
                        If (LockType And 8) <> 0 Then
                            SqlDb.AddColValForInsertUpdate("LockType", "O", _isAddingLock, FieldNames, FieldVals)
                        ElseIf (LockType And 16) <> 0 Then
                            SqlDb.AddColValForInsertUpdate("LockType", "C", _isAddingLock, FieldNames, FieldVals)
                        ElseIf (LockType And 32) <> 0 Then
                            SqlDb.AddColValForInsertUpdate("LockType", "B", _isAddingLock, FieldNames, FieldVals)
                        Else
                            SqlDb.AddColValForInsertUpdate("LockType", "U", _isAddingLock, FieldNames, FieldVals)
                        End If

                        ' Only a product with alarm warning support keeps the Galletec node,
                        ' holding just the relock warning read from the text box.
                        If (_product IsNot Nothing) AndAlso _product.HasAlarmWarning Then
                            jcLanNow.qi("Galletec").qi("RelockWarn").i = CInt(Val(txtNugentOrSRVRelockWarning.Text))
                        Else
                            ' Without alarm warning support the whole Galletec node is dropped,
                            ' not just RelockWarn.
                            jcLanNow.removeName("Galletec")

                        End If
                    End If
                    ' The voltage options are checked in order, and 6 is stored when neither 9V
                    ' nor 12V is selected.
                    If opt9V.Value Then
                        SqlDb.AddColValForInsertUpdate("Voltage", "9", _isAddingLock, FieldNames, FieldVals)
                    ElseIf opt12V.Value Then
                        SqlDb.AddColValForInsertUpdate("Voltage", "12", _isAddingLock, FieldNames, FieldVals)
                    Else
                        SqlDb.AddColValForInsertUpdate("Voltage", "6", _isAddingLock, FieldNames, FieldVals)
                    End If
                    jcLanNow.qi("LowBattProt").i = If(chkNoLowBatUnlk.Checked, 1, 0)
                    ' TempLock can be 1 only for bit 1 types with a visible, checked option. Other
                    ' types also get HardTempEnable cleared.
                    If (LockType And 1) <> 0 Then
                        If chkTempLock.Visible AndAlso chkTempLock.Checked Then
                            jcLanNow.qi("TempLock").i = 1
                            bTempMode = True 'make ethernet locks aware
                        Else
                            jcLanNow.qi("TempLock").i = 0
                        End If
                    Else
                        jcLanNow.qi("HardTempEnable").i = 0
                        jcLanNow.qi("TempLock").i = 0
                    End If
                    ' AudioVolume stores the beep combo's list position as text; bit 4 locks store
                    ' the volume combo's text instead.
                    SqlDb.AddColValForInsertUpdate("AudioVolume", cmbBeepVolume.ListIndex.ToString(), _isAddingLock, FieldNames, FieldVals)
                    jcLanNow.qi("PwrSave").i = cmbPwrSave.ListIndex
                    jcLanNow.qi("RequireCanOpen").i = LatchToBe.qi("RequireCanOpen").ii(0)
                End If
                ' LatchFunc is dropped from every lock's collection before it is stored.
                jcLanNow.removeName("LatchFunc")
                ' Reader columns are written only on insert, so editing a lock never changes them
                ' here.
                If _isAddingLock Then
                    SqlDb.AddColValForInsertUpdate("Reader_KBD", True, _isAddingLock, FieldNames, FieldVals, False)
                    SqlDb.AddColValForInsertUpdate("Reader_MAG", optMSlock.Checked, _isAddingLock, FieldNames, FieldVals, False)
                    SqlDb.AddColValForInsertUpdate("Reader_PRX", optPClock.Checked, _isAddingLock, FieldNames, FieldVals, False)
                    SqlDb.AddColValForInsertUpdate("Reader_BAR", optBClock.Checked, _isAddingLock, FieldNames, FieldVals, False)
                    SqlDb.AddColValForInsertUpdate("Reader_XBA", chkCACLock.Checked, _isAddingLock, FieldNames, FieldVals, False)
                End If

                ' Enter/Update Locks Record
                If _isAddingLock Then
                    'add MasterPass (if this is possible)
                    If txtLockFRC.Text <> "" Then
                        ' can only set master pass for locks that have keypads!
                        rs = EncryptCredType(txtLockFRC.Text, "EA")
                        ' The setup code is stored encrypted as a credential of type "EA", and
                        ' only for a new lock with a non-empty code.
                        StoreLsPasscode(ThisLockSN, rs)
                    End If
                End If

                ' The selected timezone name drives both the stored bias, looked up by
                ' GetTZbiasFromName, and the stored name.
                rs = cmbTZ.List(cmbTZ.ListIndex)

                ' The Time node is created when missing, so the qi lookups below always find a
                ' parent.
                If Not jcLanNow.Contains("Time") Then jcLanNow.AddList("Time", New ZenteBex.JColDLL.jCollection)

                jcLanNow.qi("Time").qi("FirstSpring").i = 7 ' Sunday
                jcLanNow.qi("Time").qi("LastFall").i = 124

                ' the timezone is always set
                jcLanNow.qi("Time").qi("Timezone").i = GetTZbiasFromName(rs)
                jcLanNow.qi("Time").qi("TimezoneName").st = rs

                If chkAutoDST.Checked Then
                    jcLanNow.qi("Time").qi("UseDST").i = 1
                Else
                    jcLanNow.qi("Time").qi("UseDST").i = 0
                End If


                ' Open time, passage mode and no-PIN flags are copied from LatchToBe for every
                ' lock type.
                jcLanNow.qi("LockOpenTime").i = LatchToBe.qi("LockOpenTime").ii(5)
                jcLanNow.qi("PassageMode").i = LatchToBe.qi("PassageMode").ii(0)
                jcLanNow.qi("NoPinReq").i = LatchToBe.qi("NoPinReq").ii(0)

                ' JCObject is serialized last, so it carries every change made to jcLanNow above.
                SqlDb.AddColValForInsertUpdate("JCObject", jcLanNow.dumpString(), _isAddingLock, FieldNames, FieldVals)

                ' An insert then records the latch configuration for the new lock. An update
                ' compares LatchToBe with LatchIs and stamps the lock's update time.
                If _isAddingLock Then
                    nextSQL = String.Format("INSERT INTO Locks ({0}) VALUES({1})", FieldNames, FieldVals)
                    ADOExtension.ExecuteSqlNonQuery(db, nextSQL)
                    HandleLatchConfigAdd(ThisLockSN, LatchToBe)
                Else
                    nextSQL = String.Format("UPDATE Locks SET {0} WHERE LockSN = '{1}'", FieldNames, StrHelper.Replace(ThisLockSN, "'", "''"))
                    ADOExtension.ExecuteSqlNonQuery(db, nextSQL)
                    HandleLatchConfigChange(ThisLockSN, LatchToBe, LatchIs)
                    SetUpdateTime(ThisLockSN)
                End If

                ' now update EntryLogHistory with possibly changed name
                ADOExtension.ExecuteSqlNonQuery(db, String.Format("UPDATE EntryLogHistory SET LockName='{0}' WHERE LockSN='{1}'", StrHelper.Replace(txtLockName.Text, "'", "''"), StrHelper.Replace(ThisLockSN, "'", "''")))

                'force to re-evaluate the overdue time (in case edited the lock to have a different open/relock warn time)
                If (LockType And 4) = 0 AndAlso Not IsAccessDb AndAlso jcLanIs.qi("NetworkLock").ii(1) = 1 AndAlso
                   jcLanNow.qi("NetworkLock").ii(0) = 0 Then
                    ' The overdue time is recalculated when a non-bit-4 lock on a non-Access
                    ' database had NetworkLock flag 1 before the save and networking is now
                    ' cleared.
                    SetOverdueTime(ThisLockSN)
                End If

                ' bTempMode is true only when a bit 1 lock was saved with TempLock on.
                RefreshSystemState(bTempMode)

                XLog("DoSaveLock completed for LSN " & ThisLockSN, "", "DEBUG")
                Return True
            Else
                LogThisIDE("ValidateFrmLU_Lock returned FALSE (did not validate) for LockSN " & ThisLockSN, "", True, "ERROR")
            End If


        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            ' A failed add may have inserted the row already, so it is hard-deleted to leave no
            ' half-saved lock.
            If _isAddingLock Then HardDeleteLock(ThisLockSN) 'if this was a failed add but the lock was part way inserted then remove it

        Finally
            ' The lock is dropped for every edit path, including the refused-lock jump, while adds
            ' never took one.
            If Not _isAddingLock Then SqlDb.DropDbLock(ThisLockSN)

            ' The merged collection is cleared and released on every exit.
            jcLanNow.ZAP()
            jcLanNow = Nothing
            Cursor = System.Windows.Forms.Cursors.Default
        End Try
errHandler:
        Return False
	End Function
	
    ''' <summary>
    ''' Prepares the lock tab for add or edit and stops the form's timers until DoSaveLockCleanup
    ''' turns them back on.
    ''' </summary>
    Private Sub DoSaveLockSetup()
        bKillAllTimers = True ' shut down all the active timer activity on this form
        bfrmLUAddEdit = True
		
		' A new lock starts with an empty _origLockName, so ValidateLockName always sees the name
		' as changed.
		If _isAddingLock Then
            _origLockName = ""
            EnableMyFrame(Me, fraLockName, True, False)
            txtLockFRC.Enabled = False
            txtLockLocation.Enabled = False
            txtManuf.Enabled = False
            lblLockFRC.Enabled = False
            lblLockLoc.Enabled = False
            lblManuf.Enabled = False
            cmdLockCancel.Enabled = True
        Else

            EnableLockFields(True, True)
            ' Editing records the current name so ValidateFormLock can tell whether it changed.
            _origLockName = txtLockName.Text
		End If
    End Sub

    ''' <summary>
    ''' Ends lock add/edit mode, resets the default lock type when bit 16 is set, refreshes the lock
    ''' list and restarts timers.
    ''' </summary>
    Private Sub DoSaveLockCleanup()
        _isAddingLock = False
        bfrmLUAddEdit = False

        ' A default with bit 16 set is replaced by 4 when the stored DefaultLockType setting is
        ' "DortaTro", and by 1 otherwise.
        If (DefaultLocktype And 16) <> 0 Then
            If SettingsHelper.DbGet("DefaultLockType", "TBD") = "DortaTro" Then
                DefaultLocktype = 4
            Else
                DefaultLocktype = 1 ' defaultLockType = Latch/AudioDefault starting in v5.5 
            End If
        End If

        ' Runs before the lock list refresh so the access control buttons leave edit mode first.
        RefreshFrmRwTab("") 'need this here to reset the Access Control buttons on the frmLU tab, from edit mode to normal mode

        Cursor = System.Windows.Forms.Cursors.Default
        RefreshLstLocks("")

        lstLocks.SetFocus()
        bKillAllTimers = False

    End Sub

    ''' <summary>
    ''' Cleanup and pushing settings to a connected lock happen only after a successful save; a
    ''' failed save leaves the form in edit mode.
    ''' </summary>
    Public Sub cmdLockOK_Click() Handles cmdLockOK.Click
        If DoSaveLock() Then
            DoSaveLockCleanup()

            UpdateConnectedLock(False, 12)
        End If
    End Sub
	
    ''' <summary>
    ''' Show(1, ...) opens the recycle bin modally, so the user list is reloaded only after it
    ''' closes.
    ''' </summary>
    Private Sub cmdRecycleBinUser_Click() Handles cmdRecycleBinUser.Click
        frmRecycleBinUser.Show(1, Nothing)
        RefreshLstUserEdit(False)
    End Sub
    ''' <summary>
    ''' Enables or disables the access control tab as a unit, and the open read/write form's
    ''' clickable controls with it.
    ''' </summary>
    Private Sub EnableAccessControls(Optional ByVal enable As Boolean = True)
        ' When disabling, the checked option button stays enabled, so the current side selection
        ' stays on screen; enabling always enables both.
        If enable Or Not optUsersLeft.Checked Then optUsersLeft.Enabled = enable
        If enable Or Not optLocksLeft.Checked Then optLocksLeft.Enabled = enable

        cmdRemove.Enabled = enable
        cmdRemoveAll.Enabled = enable
        cmdAdd.Enabled = enable
        cmdAddAll.Enabled = enable
        tvLeft.Enabled = enable
        cmdRefresh.Enabled = enable
        tvNoAccess.Enabled = enable
        tvAccess.Enabled = enable
        cmdARuserFinder.Enabled = enable
        cmdARlockFinder.Enabled = enable
        cmdClose.Enabled = enable

        ' 7/14/10 - have access to the PrintReports button here on the AccessControl tab
        cmdReport.Enabled = enable

        ' The read/write form is only touched when IsReadWriteOpen reports it open.
        If IsReadWriteOpen Then eLock2_frmReadWrite.EnableClickableControls(enable, True)
    End Sub


    Private Sub cmdReportNewUsers_Click() Handles cmdReportNewUsers.Click
        AskNameNewUsers(Me, True, True)
    End Sub

    ''' <summary>
    ''' Selects the first user list entry that sorts at or after the typed prefix, or the last entry
    ''' when none does.
    ''' </summary>
    Private Sub cmdSearch_Click() Handles cmdSearch.Click
        Try
            Dim SearchFor As String = ""
            Dim nextListEntry As String = ""
            Dim listIdx_low As Short
            Dim listIdx_high As Short
            Dim ndx As Short

            Dim targetFound As Boolean

            SearchFor = FormHelper.ModalInput("Type the leading characters of the user name you wish to locate.", "")
            If SearchFor <> "" Then
                ' An empty list skips the search, so no index is selected.
                listIdx_high = CShort(lstUserEdit.ListCount)
                If listIdx_high > 0 Then
                    'search is always case-insensitive
                    'take the first entry that starts with the search text or would follow it alphabetically

                    listIdx_low = 0

                    targetFound = False
                    While Not targetFound And listIdx_low < listIdx_high
                        nextListEntry = lstUserEdit.List(listIdx_low)

                        ' StrComp returns -1 or 0 when SearchFor sorts at or before the entry. For
                        ' example, "bo" skips "Adam" (1) and stops at "Bob" (-1).
                        If StrComp(SearchFor, nextListEntry, CompareMethod.Text) < 1 Then
                            ' match either on partial string or where it would appear alphabetically (rather than if the string actually exists)
                            targetFound = True
                        Else
                            listIdx_low = listIdx_low + 1
                        End If
                    End While

                    ' All selections are cleared first, so exactly one entry ends up selected.
                    For ndx = 0 To lstUserEdit.ListCount - 1
                        lstUserEdit.Selected(ndx) = False
                    Next

                    ' If every entry sorts before the search text, the last entry is selected.
                    If Not targetFound Then listIdx_low = lstUserEdit.ListCount - 1

                    lstUserEdit.Selected(listIdx_low) = True

                End If
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the lock options dialog modally for the lock shown on the tab, handing over its name
    ''' through the dialog's Tag.
    ''' </summary>
    Private Sub cmdTemp_Click() Handles cmdTemp.Click
        If StrHelper.IsNothingOrEmpty(txtLockName.Text) Then
            FormHelper.ModalMsgInfo("You must select a lock to perform this action.")
            Exit Sub
        End If

        elock3Options.Tag = txtLockName.Text
        elock3Options.Show(1, Nothing)
    End Sub

    ''' <summary>
    ''' Leaves user edit mode, reloads the selected user's details through the list click handler
    ''' and restarts timers.
    ''' </summary>
    Public Sub cmdUserEditCancel_Click() Handles cmdUserEditCancel.Click
        EnableUserEdit(False)
        lstUserEdit_Click()
        lstUserEdit.SetFocus()
        bKillAllTimers = False
    End Sub

    ''' <summary>
    ''' Clearing Tag forces ValidateUser to check and encrypt the PIN again on the next save.
    ''' </summary>
    Private Sub ClearTxtPin(ByVal bTxtPinSetFocus As Boolean)
        txtPIN.Text = ""
        txtPIN.Tag = ""
        txtPINRetype.Text = ""
        If txtPIN.Enabled And bTxtPinSetFocus Then txtPIN.SetFocus()
    End Sub

    Private Sub ClearTxtDual(ByVal bTxtDualSetFocus As Boolean)
        txtDual.Text = ""
        txtDual.Tag = ""
        txtDualRetype.Text = ""
        If txtDual.Enabled And bTxtDualSetFocus Then txtDual.SetFocus()
    End Sub

    ''' <summary>
    ''' Validates the user tab and caches the encrypted PIN and dual PIN in the text boxes' Tag. It
    ''' returns False at the first failure and shows any thrown message. The name check is skipped
    ''' when editing.
    ''' </summary>
    Private Function ValidateUser(ByVal credType As String, ByVal isEditing As Boolean) As Boolean
        Try
            If Not isEditing Then
                If Not ValidateUserName(txtUserName.Text, True, False) Then
                    SelectText(txtUserName)
                    Return False
                End If
            End If

            'check PIN validity and encrypt/store in Tag field if ready to go
            If txtPIN.Tag = "" Then
                ' An empty Tag means the typed PIN has not yet been checked and encrypted; a
                ' filled Tag skips these checks.
                If Not ValidCred(txtPIN.Text, credType, False) Then
                    SelectText(txtPIN)
                    Return False
                End If

                ' Only pushbutton ("EA") PINs need a matching retype; other credential types are
                ' encrypted straight away.
                If credType = "EA" And (txtPIN.Text <> txtPINRetype.Text) Then
                    ClearTxtPin(True)
                    Throw New Exception("Pushbutton PIN boxes do not match. Please enter the correct PIN in both boxes.")
                Else
                    txtPIN.Tag = EncryptCredType(txtPIN.Text, credType)

                End If
            End If

            'is this a unique pin? unless existing user again
            If Not CredIsUnique(txtPIN.Tag, txtUserName.Text) Then
                ' Uniqueness is tested on the encrypted value, and the user name is passed so an
                ' existing user does not clash with itself.
                ClearTxtPin(True)
                Return False
            End If

            'optional new PIN for arming/disarming the door sensor
            If chkDual.Checked Then
                ' The dual PIN follows the same Tag caching and is always checked and encrypted as
                ' a pushbutton credential.
                If txtDual.Tag = "" Then
                    If Not ValidCred(txtDual.Text, "EA", False) Then
                        ClearTxtDual(True)
                        Throw New Exception("Please fix the Dual Credential PIN.")
                    End If

                    If txtDual.Text <> txtDualRetype.Text Then
                        ClearTxtDual(True)
                        Throw New Exception("The Dual Credential PIN boxes do not match. Please enter the same correct PIN in both boxes.")
                    End If

                    txtDual.Tag = EncryptCredType(txtDual.Text, "EA")
                End If

                ' For pushbutton users, the encrypted primary and dual values are compared, so
                ' identical PINs are rejected.
                If optPBuser.Checked And txtDual.Tag = txtPIN.Tag Then
                    ClearTxtDual(True)
                    Throw New Exception("The Dual Credential PIN cannot be the same as the Primary PIN.")
                End If

                'is this a unique dual? unless existing user again
                If IsUniqueDual Then
                    ' Dual uniqueness is enforced only when the IsUniqueDual setting is on.
                    If Not DualIsUnique(txtDual.Tag, txtUserName.Text, True) Then
                        ClearTxtDual(True)
                        Return False
                    End If
                End If

            End If

            'supervisor level 
            If Val(txtSuper.Text) < 1 Then
                ' Val of empty or non-numeric text is 0, so such input fails this check too.
                SelectText(txtSuper)
                Throw New Exception("The Supervisor level must be a value between 1 and 9.")
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
            Return False
        End Try

        Return True
    End Function

End Class
