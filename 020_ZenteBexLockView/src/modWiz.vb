' Holds the shared state and constants of the setup wizards and saves their results to the
' database. The wizard's panels, mode and current position live in module-level fields that the
' wizard forms read and write between steps. SaveLock merges the wizard's lock settings into the
' collection stored in the Locks row's JCObject column and then inserts or updates that row.
' SaveUser writes the user definition and time restrictions and reacts when the restrictions
' change. RefreshWizList repopulates whichever wizard list is open.
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate
Imports ZenteBex.LockView.Helpers

Module modWiz

    Public Const MAX_USER_PANELS As Short = 26
    Public Const MAX_LOCK_PANELS As Short = 40
    Public Const MAX_CONNECT_PANELS As Short = 5

    ''' <summary>
    ''' Key types are single-bit values (1, 2, 4, 8, 16), so several can be combined in one number:
    ''' NUMKEY Or HEXKEY gives 5, and each type can still be tested alone with And.
    ''' </summary>
    Public Const NUMKEY As Short = 1
    Public Const CHARKEY As Short = 2
    Public Const HEXKEY As Short = 4
    Public Const BARKEY As Short = 8
    Public Const NAMEKEY As Short = 16
    ''' <summary>The names LOCKVIEW_WIZ gives the key types above.</summary>
    Public Const ValidKeyTypeNum As Short = NUMKEY, ValidKeyTypeAlpha As Short = CHARKEY, ValidKeyTypeHex As Short = HEXKEY, ValidKeyTypeBC As Short = BARKEY, ValidKeyTypeName As Short = NAMEKEY
    Public Const SEC_PER_MIN As Short = 60, SEC_PER_HOUR As Short = 3600
    ''' <summary>Defaults SaveLock falls back on: the bad-credential lockout as frmBadCred shows it (3 tries,
    ''' 300 s base time and penalty), the open time of eLock2_frmLockUser (5 s), the loudest volume (9).</summary>
    Public Const COUNT_MIN As Short = 3, BASETIME_MIN As Short = 300, PENALTY_MIN As Short = 300, LKOPEN_DEFAULT As Short = 5, AUDVOL_MAX As Short = 9

    ''' <summary>
    ''' Event flags are bits too. EV_DEFAULT is 1 + 2 + 4 = 7, which means exit, back and next
    ''' together, with no text button or save.
    ''' </summary>
    Public Const EV_NONE As Short = 0
    Public Const EV_EXIT As Short = 1
    Public Const EV_BACK As Short = 2
    Public Const EV_NEXT As Short = 4
    Public Const EV_TXTBUTTON As Short = 8
    Public Const EV_SAVE As Short = 16
    Public Const EV_DEFAULT As Short = 1 + 2 + 4

    ''' <summary>
    ''' Panel records for the active wizard; each Panel carries its own previous and next indexes.
    ''' </summary>
    Public Panels() As Panel
    Public ValidKeyType() As Byte
    Public WizType As String = "" 'U=User, L=Lock, C=Connection, P=Parameter, W=WAMS, P=Power
    Public WizMode As String = "" 'N or E for New or Edit
    Public iCurrPanelIdx As Short
    Public sThisLUname As String = ""
    Public sCurrPanelName As String = ""
    Public bYesClicked As Boolean
    Public bAutoMode As Boolean 'If TRUE then all the MSG_YES_NO msgboxes already answered.
    Public bWizMainUnload As Boolean
    Public iPinLen As Short

    ''' <summary>
    ''' Inserts or updates the Locks row keyed by LockSN. Errors are logged and then passed on to
    ''' the caller.
    ''' </summary>
    Public Sub SaveLock(ByVal jc As JColDLL.jCollection, ByVal jcDb As JColDLL.jCollection, ByVal iWasTempLock As Short)

        Try

            Dim jcLocks As New JColDLL.jCollection
            Dim bNew As Boolean
            Dim fldNames As String = ""
            Dim fldVals As String = ""
            Dim sSql As String = ""
            Dim LockSN As String = jcDb.qi("LSN").st

            ' The count decides between insert and update. LockSN has its single quotes doubled,
            ' so a serial containing an apostrophe still forms valid SQL.
            sSql = String.Format("SELECT COUNT(*) FROM Locks WHERE LockSN = '{0}'", Replace(LockSN, "'", "''"))
            If Utility.GetSqlScalar(sSql) > 0 Then
                bNew = False
                'lock already exists. Get the existing jc object.
                jcLocks = GetJcObjectFromLocksProxy(LockSN)
            Else
                bNew = True
            End If

            ' Each call appends a column and its value to fldNames and fldVals, so the same list
            ' of calls serves both the INSERT and the UPDATE built below.
            AddColValForInsertUpdate("LockName", jcDb.qi("lockname").st, bNew, fldNames, fldVals)
            AddColValForInsertUpdate("LockLocation", jcDb.qi("Location").st, bNew, fldNames, fldVals)
            AddColValForInsertUpdate("LockSN", LockSN, bNew, fldNames, fldVals)
            AddColValForInsertUpdate("LockType", jcDb.qi("LockType").st, bNew, fldNames, fldVals)
            AddColValForInsertUpdate("AudioVolume", jc.qi("AudVolume").ii(AUDVOL_MAX), bNew, fldNames, fldVals)
            AddColValForInsertUpdate("Voltage", jc.qi("Voltage").i, bNew, fldNames, fldVals)

            ' A reader flag is true when its three-letter code appears anywhere in CardAccessType,
            ' so "KBD,PRX" sets both Reader_KBD and Reader_PRX.
            AddColValForInsertUpdate("Reader_KBD", jc.qi("CardAccessType").Contains("KBD"), bNew, fldNames, fldVals, False)
            AddColValForInsertUpdate("Reader_PRX", jc.qi("CardAccessType").Contains("PRX"), bNew, fldNames, fldVals, False)
            AddColValForInsertUpdate("Reader_MAG", jc.qi("CardAccessType").Contains("MAG"), bNew, fldNames, fldVals, False)
            AddColValForInsertUpdate("Reader_BAR", jc.qi("CardAccessType").Contains("BAR"), bNew, fldNames, fldVals, False)
            AddColValForInsertUpdate("Reader_XBA", jc.qi("CardAccessType").Contains("XBA"), bNew, fldNames, fldVals, False)

            ' A Galletec section from the wizard replaces any stored one and switches the LAN time
            ' defaults to set 2. Without it, set 1 is used.
            If jc.Contains("Galletec") Then
                jcLocks.removeName("Galletec")
                jcLocks.AddList("Galletec", jc.qi("Galletec").clone)
                SetDefaultLanTimesValues(2)
            Else
                SetDefaultLanTimesValues(1)
            End If

            ' The fallbacks are passed in minutes. BASETIME_MIN and PENALTY_MIN are 300 seconds,
            ' and 300 \ 60 gives 5, so the base time and penalty fall back to 5 minutes each, with
            ' 3 tries for Count.
            Call SetObjectLockout(jcLocks, jc.qi("BadPinPenalties").qi("Count").ii(COUNT_MIN), jc.qi("BadPinPenalties").qi("BaseTime").ii(BASETIME_MIN \ SEC_PER_MIN), jc.qi("BadPinPenalties").qi("Penalty").ii(PENALTY_MIN \ SEC_PER_MIN))

            ' The LAN intervals are passed in seconds while their fallbacks are kept in hours or
            ' minutes, so each fallback is multiplied first; an SRhh of 2 would give 7200 seconds.
            SetObjectLanTimes(jcLocks, frmWiz.bNetOn, jc.qi("LanTimes").qi("SuccessRepeat").ii(SRhh * SEC_PER_HOUR), jc.qi("LanTimes").qi("RetryRepeat").ii(RRmm * SEC_PER_MIN), jc.qi("LanTimes").qi("RetryCount").ii(RCnum), jc.qi("LanTimes").qi("FailureRepeat").ii(FRhh * SEC_PER_HOUR))

            If jc.Contains("TempList") Then
                jcLocks.removeName("TempList")
                jcLocks.AddList("TempList", jc.qi("TempList").clone())
            End If

            ' The Time section is created only for a lock that has none. An edit therefore keeps
            ' the stored time zone and DST values instead of resetting them from the wizard.
            If Not jcLocks.Contains("Time") Then
                jcLocks.AddList("Time", New jCollection)
                jcLocks.qi("Time").AddInt("Timezone", jc.qi("Time").qi("Timezone").i)
                jcLocks.qi("Time").AddString("TimezoneName", jc.qi("Time").qi("TimezoneName").st)
                jcLocks.qi("Time").AddInt("UseDST", 1)
                jcLocks.qi("Time").AddInt("FirstSpring", 7)
                jcLocks.qi("Time").AddInt("LastFall", 124)
            End If

            ' These values are overwritten on every save, for new and existing locks alike,
            ' falling back to 0 or LKOPEN_DEFAULT.
            jcLocks.qi("LowBattProt").i = jc.qi("LowBattProt").ii(0)
            jcLocks.qi("TempLock").i = jc.qi("TempLock").ii(0)
            jcLocks.qi("PwrSave").i = jc.qi("PwrSave").ii(0)
            ' LatchFunc and DoorAlarm are both dropped. DoorAlarm is then re-added from the
            ' wizard, but LatchFunc is not re-added here.
            jcLocks.removeName("LatchFunc")
            jcLocks.qi("LockOpenTime").i = jc.qi("LockOpenTime").ii(LKOPEN_DEFAULT)
            jcLocks.qi("PassageMode").i = jc.qi("PassageMode").ii(0)
            jcLocks.qi("NoPinReq").i = jc.qi("NoPinReq").ii(0)
            jcLocks.qi("RequireCanOpen").i = jc.qi("RequireCanOpen").ii(0)
            jcLocks.removeName("DoorAlarm")
            jcLocks.AddList("DoorAlarm", jc.qi("DoorAlarm").clone)

            If jcDb.Contains("Alerts") Then
                jcLocks.removeName("Alerts")
                jcLocks.AddList("Alerts", jcDb.qi("Alerts").clone)
            End If

            ' JCObject is added only after all edits to jcLocks, so the serialized text includes
            ' them.
            AddColValForInsertUpdate("JCObject", jcLocks.dumpString, bNew, fldNames, fldVals)

            ' For an update, fldVals is not used, so fldNames alone must carry the whole SET list.
            If bNew Then
                sSql = String.Format("INSERT INTO Locks ({0}) VALUES({1})", fldNames, fldVals)
            Else
                sSql = String.Format("UPDATE Locks SET {0} WHERE LockSN = '{1}'", fldNames, Replace(LockSN, "'", "''"))
            End If

            Call ADOExtension.ExecuteSqlNonQuery(db, sSql)

            ' Existing log rows take the lock's current name, so the history shows a renamed lock
            ' under its new name.
            sSql = String.Format("UPDATE EntryLogHistory SET LockName='{0}' WHERE LockSN = '{1}'", Replace(jcDb.qi("lockname").st, "'", "''"), Replace(LockSN, "'", "''"))
            Call ADOExtension.ExecuteSqlNonQuery(db, sSql)

            If jcDb.Contains("SetupCode") Then
                StoreLsPasscode(LockSN, jcDb.qi("SetupCode").st)
            End If

            'SeGet the overdue time only if this is not a network lock.
            If jc.qi("NetworkLock").ii(0) = 0 Then
                Call SetOverdueTime(LockSN)
            End If

            jcLocks.ZAP()
            jcLocks = Nothing

        Catch ex As Exception
            ' The error is logged and rethrown, so the caller sees the failure. SaveUser instead
            ' shows its errors and swallows them.
            LogThisIDE(ex)
            Throw
        End Try

    End Sub

    Public Sub SaveUser(ByVal name As String, ByVal user As jCollection, ByVal jcLvDbOnly As jCollection, ByVal edited As Boolean, ByVal groupName As String)

        Try

            Dim oldRestrictions As String = ""
            Dim groupId As Integer
            Dim userId As Integer = 0

            ' The old restrictions and user id are read before SaveUserDef writes anything, so the
            ' comparison at the end sees the state from before this save. A new user keeps userId
            ' 0.
            If edited Then
                oldRestrictions = GetRestrictions(name)
                userId = GetUserIdFromName(name)
            End If

            Dim pin As String
            Dim pinReq As Boolean

            ' An empty PIN counts as no PIN: pinReq is False and an empty string is stored.
            If user.Contains("Pin") Then
                If user.qi("PIN").sst("") = "" Then
                    pin = ""
                    pinReq = False
                Else
                    pin = user.qi("PIN").st
                    pinReq = True
                End If
            Else
                pin = ""
                pinReq = False
            End If

            ' The last argument, Not edited, marks a new user. The credential type comes from the
            ' PIN in jcLvDbOnly, not from the PIN in the user object.
            Call SaveUserDef(userId, name, jcLvDbOnly.qi("FullName").sst(""), jcLvDbOnly.qi("Company").sst(""), jcLvDbOnly.qi("PIN").sst(""), GetCredTypeFromPin(jcLvDbOnly.qi("PIN").sst("")), user.qi("AccessLevel").ii(1), user.qi("PassageMode").ii(0) <> 0, pinReq, pin, OperatorName, Not edited)

            ' An empty group name maps to group 0.
            If groupName <> "" Then
                groupId = modGlobal.GetGroupIDFromName(groupName)
            Else
                groupId = 0
            End If

            Call New ZenteBex.lvupdate.clsUpdate().FillTimeRestTableFromUserObject(user, userId, groupId)

            ' Permission handling runs only for edits whose restriction text actually changed, so
            ' saving a new user never triggers it.
            If edited AndAlso oldRestrictions <> modDayTimeRestricts.GetRestrictions(name) Then
                modGlobal.HandleUserPermissionChange(userId)
            End If

        Catch ex As Exception
            ' Errors are shown to the operator and not rethrown, so callers cannot tell that the
            ' save failed.
            FormHelper.ModalMsgError(ex)
        End Try

    End Sub

    Public Sub RefreshWizList()

        ' The user wizard is checked first, so if both flags are set only the user list is
        ' refreshed. If neither flag is set, nothing happens.
        If bUserWizOpen Then
            Call frmWiz.FillList("U")
        ElseIf bLockWizOpen Then
            Call frmWiz.FillList("L")
        End If

    End Sub

End Module
