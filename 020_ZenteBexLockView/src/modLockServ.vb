' Coordinates the LockServ helper process and Windows service, lock refreshes over TCP, and
' database upkeep around reminders, passcodes and unnamed users or locks. Launch paths choose
' between the service (on server installs, with a one-time activation prompt) and a plain
' LockServ.exe process; CloseLockServ and StopLockService undo them. Lock refreshes go through
' UpdateLockSn, which wraps SendModeRequest with UI lockout and USB timer bookkeeping;
' UpdateConnectedLock and UpdateFreshlyConnectedLock feed it serials. The naming prompts share the
' _askingNow flag so only one runs at a time. The remaining helpers convert credential codes, time
' codes and slider values, and fill jCollection settings objects.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports System.Data.Entity
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate
Imports ZenteBex.VB6Winsock
Imports ZenteBex.lvupdate.Models
Imports ZenteBex.LockView.UserControls
Imports IxlaLix.Helper
Module modLockServ

    ''' <summary>
    ''' Used as the desired-access mask for OpenProcess; 1 is the Win32 PROCESS_TERMINATE right.
    ''' </summary>
    Public Const ProcessTerminate As Short = 1
    ''' <summary>
    ''' Process handle that CloseLockServ terminates when the "#BYE" message cannot be sent; it is
    ''' reset to IntPtr.Zero whenever it is closed.
    ''' </summary>
    Public LockServHandle As IntPtr
    ''' <summary>
    ''' Shared by AskNameNewUsers and AskNameNewLocks, so a prompt cannot start while the other is
    ''' still showing its dialog.
    ''' </summary>
    Private _askingNow As Boolean
    Public DoAbort As Boolean
    Public Const SNAPTILTMAX As Short = 8
    Public Const SNAPAUDIOMAX As Short = 9
    Public Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwDA As Integer, ByVal bIH As Integer, ByVal dwPID As Integer) As IntPtr
    Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As IntPtr, ByVal uExitCode As Integer) As Integer
    ''' <summary>
    ''' Single updater instance, used both for the notifier ping age and for log processing.
    ''' </summary>
    Private ReadOnly _lvu As New clsUpdate

    Public Function NotifierActive() As Boolean
        ' Minutes since the notifier last pinged; only 0 or 1 count as active, so 2 or more, or a
        ' negative value, means log processing must be done here.
        Dim minLs = _lvu.GetNotifierPingMins
        Dim isInvalidOrTooHigh = minLs >= 2 Or minLs < 0
        Return Not isInvalidOrTooHigh
    End Function

    Public Sub ProcessLogsLocally()
        Try
            Dim rslt = _lvu.ProcessLogs()
            ' Zero means success and is not logged; 4414 goes to DEBUG with the busy-lock message,
            ' and any other code is logged as an error.
            If rslt <> 0 Then
                If rslt = 4414 Then
                    XLog("ProcessLogs was unable to obtain DbLock (already busy!)", , "DEBUG")
                Else
                    LogThisIDE("ProcessLogs returned: " & rslt, , , "ERROR")
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Public Sub DoProcessLogs(Optional ByVal force As Boolean = False)
        Try
            ' Runs only when forced or when no active notifier is handling logs; under a debugger
            ' it runs inline so breakpoints stay on the calling thread, otherwise on a new thread
            ' so the caller is not blocked.
            If force OrElse Not NotifierActive() Then
                If Debugger.IsAttached Then
                    ProcessLogsLocally()
                Else
                    Dim thread = New Threading.Thread(AddressOf ProcessLogsLocally)
                    thread.Start()
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: reminders are pruned first, and the last statement then removes
    ''' LockUserReminders rows pointing at reminders that the earlier deletes just removed.
    ''' </summary>
    Public Sub MessageMaintenance()
        'prune users removed from msgs...they never go away from parent
        ExecuteSqlNonQuery(db, "DELETE FROM Reminders WHERE ReminderID NOT IN (SELECT ReminderID FROM LockUserReminders)")
        ' Drops reminders whose Expires value is more than 365 below the database's TIMEFUNCTION
        ' value.
        ExecuteSqlNonQuery(db, $"DELETE FROM Reminders WHERE Expires<({TIMEFUNCTION}-365)")
        'keeps repeaters from slamming waiter to death (they do fix themselves/later but just lets the waiter go home at night/before dawn)
        ExecuteSqlNonQuery(db, $"DELETE FROM Reminders WHERE Repeats=4 AND Begins<({TIMEFUNCTION}-365)")
        'kill any "orphan" user msgs - but if you ever intentionally create empty reminders this will yack them
        ExecuteSqlNonQuery(db, "DELETE FROM LockUserReminders WHERE ReminderID NOT IN (SELECT ReminderID FROM Reminders)")
    End Sub

    Private Sub LaunchLockService()
        Dim lsProcess As Process = Nothing
        Try
            Dim currPath = GetAppPath()
            Dim privilegeExe = IO.Path.Combine(currPath, "Privilege.exe")
            ' Privilege.exe is asked to run the quoted XYNTservice.exe path with "-r LockService";
            ' the quotes keep an install path that contains spaces as one argument.
            Dim psi = New ProcessStartInfo With {.FileName = privilegeExe,
               .Arguments = $"CommandLockService {Chr(34)}{IO.Path.Combine(currPath, "LockService", "XYNTservice.exe")}{Chr(34)} -r LockService",
               .CreateNoWindow = True}
            lsProcess = Process.Start(psi)
            ' Waits in 5-second slices with no upper limit, so this call blocks until
            ' Privilege.exe exits.
            Do Until lsProcess.WaitForExit(5000)

            Loop

            If lsProcess.ExitCode <> 0 Then
                LogThisIDE("LaunchLockService process returned: " & lsProcess.ExitCode, , , "ERROR")
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            If (lsProcess IsNot Nothing) Then
                lsProcess.Close()
            End If
        End Try
    End Sub

    Private Function LockServBouncing() As Boolean
        ' When LastLSB has never been stored, the 2007 default date makes the difference huge, so
        ' the service is not treated as bouncing.
        Dim lsBounced = SettingsHelper.DbGetDate("LastLSB", New Date(2007, 09, 21))
        ' DateDiff counts minute boundaries crossed, so a LastLSB in the current or previous
        ' minute, or any later time, gives True.
        Return DateDiff(DateInterval.Minute, lsBounced, DateTime.UtcNow) <= 1
    End Function

    Public Sub LaunchLockServ()
        Try
            'NOTE: Just use IF instead of TRY because
            '.... LsDisabled = True to avoid starting another service when trying to stop it
            '... and calling launch again from some other routine (fool!)
            If LsDisabled Then Exit Sub

            'meanwhile just use TRY/CATCH if any fails exist on IF condition (shouldn't be if well-written)
            If IsInstalledAsServer AndAlso Not LockServBouncing() Then
                ' The activation prompt appears only while ServerLive is not "True" and no upgrade
                ' is running; once it is set, every later call launches the service without
                ' asking.
                If SettingsHelper.DbGet("ServerLive", "False") <> "True" AndAlso Not StartUpgrade Then
                    Dim result = FormHelper.ModalYesNo("Would you like to activate the Lockview Server now?")
                    If result = DialogResult.Yes Then
                        LogThisIDE("Server activated", , True, "INFO")
                        SettingsHelper.DbSet("ServerLive", "True")
                        LaunchLockService()
                    ElseIf result = DialogResult.No Then
                        StopLockService()
                        LsDisabled = True
                        LsNoConnect = True
                    End If
                Else
                    LaunchLockService()
                End If
            Else
                Process.Start(IO.Path.Combine(GetAppPath(), "LockServ.exe"))
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Public Sub CloseLockServ(Optional ByVal force As Boolean = False)
        ' Server installs keep their service running unless force is passed.
        If LsDisabled Then Exit Sub
        'nothing to do
        If IsInstalledAsServer AndAlso Not force Then Exit Sub
        Dim reply = "#BYE", str = ""
        Dim wsock As Winsock = Nothing
        ' If the "#BYE" message gets through, the code waits just over a second; if it fails, the
        ' stored process handle, when there is one, is terminated and released.
        Dim lCon = SendTCPmsg(reply, str, wsock)
        If Not lCon Then
            If (LockServHandle <> IntPtr.Zero) Then
                TerminateProcess(LockServHandle, 0)
                CloseHandle(LockServHandle)
                LockServHandle = IntPtr.Zero
            End If
        Else
            Threading.Thread.Sleep(1001)
        End If
    End Sub

    Public Sub StopLockService()
        'just stop winService without trying to begin a new process
        If Not IsInstalledAsServer Then Exit Sub
        ' Shell returns the process ID of the hidden "-k LockService" command; that handle is
        ' opened and closed at once, and LockServHandle ends up zero.
        LockServHandle = OpenProcess(ProcessTerminate, False, Shell(IO.Path.Combine(GetAppPath(), "LockService", "XYNTservice.exe") & " -k LockService", AppWinStyle.Hide))
        CloseHandle(LockServHandle)
        LockServHandle = IntPtr.Zero
    End Sub

    Public Sub ReleaseAllLocks()
        Dim lockCnt As Short
        Try
            ' Sends an "L" request and then walks ModTCP.LocksStatus and ModTCP.LocksSn as
            ' parallel arrays indexed by the same counter.
            Dim reply = "L", str = "L:"
            Dim wsock As Winsock = Nothing
            SendTCPmsg(reply, str, wsock)
            While lockCnt < UBound6(ModTCP.LocksStatus)
                ' Each status containing "Y" gets an "M0" mode request sent to the serial at the
                ' same index; any exception ends the loop without logging.
                If InStr(1, ModTCP.LocksStatus(lockCnt), "Y") > 0 Then
                    SendModeRequest("M0", ModTCP.LocksSn(lockCnt))
                End If
                lockCnt = lockCnt + 1
            End While
        Catch
        End Try
    End Sub

    Public Function GetCredTypeFromLabel(ByVal str As String) As String
        ' Takes the first access type whose Label matches exactly, case included; with no match
        ' the result is an empty string.
        Dim dbCode = ProductHelper.AccessTypes.FirstOrDefault(Function(e) e.Label = str)
        If dbCode IsNot Nothing Then Return dbCode.Code
        Return ""
    End Function

    Public Function GetCredDescrFromCredType(ByVal type As String, Optional ByVal reportAsFc As Boolean = False) As String
        Select Case type
            Case "EA"
                Return "Pushbutton"
            Case "AB"
                Return "Magstripe"
            Case "FC"
                'backwards compat
                If reportAsFc Then
                    Return "FC User"
                Else
                    Return "Proxcard"
                End If
            Case "AC", "FD"
                Return "Proxcard"
            Case "EB"
                Return "Barcode"
            Case "BA"
                Return "CAC"
            Case Else
                Return ""
        End Select
    End Function

    Public Function ScaleFromHundred(ByVal type As String, ByVal val As Short) As Short
        ' Stays 0 for any type other than "AudVol" or "TiltSens", so such calls always return 0.
        Dim mult As Short
        If type = "AudVol" Then
            mult = SNAPAUDIOMAX
        ElseIf type = "TiltSens" Then
            mult = SNAPTILTMAX
        End If
        ' Maps 0–99 onto 0–mult; for example AudVol 50 gives 50/99*9 = 4.545, rounded to 5, and
        ' TiltSens 50 gives 4.04, rounded to 4, while 99 reaches the full 9 or 8.
        Return Math.Round(val / 99 * mult)
    End Function


    Public Sub ShowNotSyncList(Optional ByVal show As Boolean = False)
        Dim ras As New ADORecordset
        Dim notSynced As New List(Of ContextSQL.Lock)
        ras.Open("SELECT LockName, LockSN FROM Locks", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        ' An empty Locks table exits here, before the "All locks are in sync." message, even when
        ' show is True.
        If ras.RecordCount = 0 Then Exit Sub
        While Not ras.EOF
            Dim curr = ras.Fields("LockSN").Value
            If Not LockIsCurrent(curr) Then
                notSynced.Add(New ContextSQL.Lock With {.LockName = ras.Fields("LockName").Value, .LockSN = ras.Fields("LockSN").Value})
            End If
            ras.MoveNext()
        End While
        ras.Close()
        ' The "all in sync" notice appears only when show is True; otherwise the dialog opens only
        ' when at least one lock is out of date.
        If notSynced.Count = 0 And show Then
            FormHelper.ModalMsgInfo("All locks are in sync.")
        ElseIf notSynced.Any Then
            Dim ls = New View.Dialogs.LocksUnsyncedDialog
            ' The grid binds directly to the list of lock name and serial pairs collected above.
            ls.Dg1.DataSource = notSynced
            Dim args = New DevExpress.XtraEditors.XtraDialogArgs(Nothing, Nothing, Nothing, Nothing, Nothing, 0) With {.Content = ls}
            args.Caption = "Locks Requiring Sync"
            DevExpress.XtraEditors.XtraDialog.Show(args)
        End If
    End Sub

    Public Sub StoreLsPasscode(ByVal lsn As String, ByVal pass As String)
        Try
            ' Single quotes are doubled in both values because they are inserted into SQL string
            ' literals.
            Dim safeLsn = Replace(lsn, "'", "''")
            Dim safePass = Replace(pass, "'", "''")
            Dim sql = $"SELECT COUNT(*) FROM lsPasscodes WHERE LockSN = '{safeLsn}'"
            ' Works as an upsert: an existing row for the serial gets its passcode updated,
            ' otherwise a new row is inserted.
            If GetSqlScalar(sql) > 0 Then
                sql = $"UPDATE lsPasscodes SET Passcode = '{safePass}' WHERE LockSN = '{safeLsn}'"
            Else
                sql = $"INSERT INTO lsPasscodes (LockSN, Passcode) VALUES('{safeLsn}', '{safePass}')"
            End If
            ExecuteSqlNonQuery(db, sql)
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    Public Sub SetObjectLanTimes(ByVal jc As JColDLL.jCollection, ByVal hasNetwork As Boolean, ByVal successSecs As Integer, ByVal retrySecs As Integer, ByVal retryCnt As Integer, ByVal failSecs As Integer)
        ' The LanTimes sub-collection is created when absent, so either branch ends with all four
        ' timing values set.
        If jc.Contains("LanTimes") Then
            jc.qi("LanTimes").qi("SuccessRepeat").i = successSecs
            jc.qi("LanTimes").qi("RetryRepeat").i = retrySecs
            jc.qi("LanTimes").qi("RetryCount").i = retryCnt
            jc.qi("LanTimes").qi("FailureRepeat").i = failSecs
        Else
            'jArr now defaults to it's proper index when added
            jc.AddList("LanTimes", New jCollection)
            jc.qi("LanTimes").qi("SuccessRepeat").i = successSecs
            jc.qi("LanTimes").qi("RetryRepeat").i = retrySecs
            jc.qi("LanTimes").qi("RetryCount").i = retryCnt
            jc.qi("LanTimes").qi("FailureRepeat").i = failSecs
        End If
        ' NetworkLock sits at the top level of jc rather than under LanTimes, stored as 1 or 0.
        jc.qi("NetworkLock").i = If(hasNetwork, 1, 0)
    End Sub

    Public Sub SetObjectDoorAlarmToDefaults(ByVal jc As JColDLL.jCollection, Optional ByVal isNarc As Boolean = False)
        ' Creates DoorAlarm when absent, so the method also works on a new object; AuxSwitch and
        ' BreakIn depend on isNarc, while Ajar 0 and DoorVolume 2 are always written.
        If Not jc.Contains("DoorAlarm") Then jc.AddList("DoorAlarm", New jCollection)
        If isNarc Then
            jc.qi("DoorAlarm").qi("AuxSwitch").i = 1
            jc.qi("DoorAlarm").qi("BreakIn").i = 1
        Else
            jc.qi("DoorAlarm").qi("AuxSwitch").i = 0
            jc.qi("DoorAlarm").qi("BreakIn").i = 0
        End If
        jc.qi("DoorAlarm").qi("Ajar").i = 0
        jc.qi("DoorAlarm").qi("DoorVolume").i = 2
    End Sub

    Public Function GetFTimeFromTimeCode(ByVal str As String) As String
        Dim mi As String, di As String, tmp As String, ampm As String
        ' Expects "HHMM" at the start of str; for example "1430" gives "02:30 PM", "0005" gives
        ' "12:05 AM" and "1215" keeps 12 with "PM".
        mi = Left(str, 2)
        di = Mid(str, 3, 2)
        ' AM/PM is decided from the 24-hour value before the hour is adjusted for 12-hour display.
        ampm = If(CShort(mi) > 11, "PM", "AM")
        If mi = "00" Then mi = "12"
        If CShort(mi) > 12 Then mi = Val(mi) - 12
        mi = Right("0" & mi, 2)
        tmp = mi & ":" & di & " " & ampm
        Return tmp
    End Function

    Public Function GetTTimeFromTimeCode(ByVal str As String) As String
        Dim hrTxt = ""
        Dim minTxt = ""
        Dim fullTxt = ""

        Dim dec As Short
        Dim hr As Short
        Dim min As Short
        Dim dayAdd As Short
        ' The last four characters are an offset in minutes, split into whole hours and leftover
        ' minutes.
        dec = Val(Microsoft.VisualBasic.Right(str, 4))
        dayAdd = dec \ 60
        dec = dec Mod 60
        ' Example: "23500075" gives an offset of 75, so 1 hour and 15 minutes; the hour becomes 24
        ' and the minutes 65, minutes carry to 5 and hour 25, which wraps to 1, and the result is
        ' "01:05 AM".
        hr = Val(Microsoft.VisualBasic.Left(str, 2)) + dayAdd
        min = Val(Mid(str, 3, 2)) + dec
        If min > 59 Then
            min = min - 60
            hr = hr + 1
        End If
        ' Only one 24-hour wrap is applied.
        If hr > 23 Then hr = hr - 24
        hrTxt = Microsoft.VisualBasic.Right("0" & hr, 2)
        minTxt = Microsoft.VisualBasic.Right("0" & min, 2)
        fullTxt = str
        ' The adjusted hour and minute overwrite the first four characters of a copy of str before
        ' formatting.
        Mid(fullTxt, 1, 2) = hrTxt
        Mid(fullTxt, 3, 2) = minTxt
        Return GetFTimeFromTimeCode(fullTxt)
    End Function

    Public Sub UpdateConnectedLock(Optional ByVal force As Boolean = False, Optional ByVal wait As Integer = 12)
        Try
            ' Does nothing unless the main form's status box has text and a connected lock serial
            ' is found.
            If frmMain.rtbStatus.Text <> "" Then
                Dim lsn = GetConnectedLsn(, True)
                If lsn <> "" Then
                    ' force calls SetUpdateTime for the serial before checking whether the lock is
                    ' current.
                    If force Then SetUpdateTime(lsn)
                    If Not LockIsCurrent(lsn) Then UpdateLockSn(lsn, wait)
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Public Sub UpdateFreshlyConnectedLock()
        Dim freshSn = SettingsHelper.DbGet("FreshUsbConn")
        ' Each pass deletes the processed DbKeys row first, so the next DbGet returns another
        ' pending serial or ""; a nonzero UsbUpdateHaltCnt stops the loop early.
        While freshSn <> "" AndAlso UsbUpdateHaltCnt = 0
            'IMPORTANT: will actually refresh the lock AFTER it is set as current
            Dim sql = $"DELETE FROM DbKeys WHERE DbKeyName = '{"FreshUsbConn"}' AND DbKeyValue = '{Replace(freshSn, "'", "''")}'"
            ExecuteSqlNonQuery(db, sql)
            ' Fresh USB connections get a wait of 600, compared with the default of 9 in
            ' UpdateLockSn.
            If LockIsConnected(freshSn, True) Then UpdateLockSn(freshSn, 600)
            freshSn = SettingsHelper.DbGet("FreshUsbConn")
        End While
        ' Clears any FreshUsbConn entries still stored, including those left when the loop was
        ' stopped by UsbUpdateHaltCnt.
        SettingsHelper.DbDel("FreshUsbConn")
    End Sub

    ''' <summary>What a lock is asked for, as the wait (in tries) that UpdateLockSn gives it.</summary>
    Public Enum LockRequestToSend As Short
        ''' <summary>
        ''' Matches the default wait value of UpdateLockSn.
        ''' </summary>
        SendLogs = 9
    End Enum

    'don't cache lock name/SN - lock sn better always be current
    'NOTE: TCP may return "" if ipLock set to self
    Public Function UpdateLockSn(ByVal lsn As String, Optional ByVal wait As Integer = 9, Optional ByVal ignoreLsErrors As Boolean = False) As Boolean
        Try
            ' The main form is disabled and the USB kill timer count raised for the length of the
            ' "M2" request; Finally reverses both and halts LockServ USB polling on every exit
            ' path.
            Application.UseWaitCursor = True
            EnableFrmMain(False)
            IncrKillUSBTimer()
            Return SendModeRequest("M2", lsn, wait, ignoreLsErrors)
        Catch ex As Exception
            LogThisIDE(ex)
            ' An exception is logged and reported as False instead of being passed to the caller.
            Return False
        Finally
            HaltLockServUsbPolling()
            DecrKillUSBTimer()
            EnableFrmMain(True)
            Application.UseWaitCursor = False
        End Try
    End Function

    Public Sub AskNameNewUsers(ByVal form As Form, Optional ByVal ignoreDelay As Boolean = False, Optional ByVal reportNone As Boolean = False)
        ' Skips when another naming or manufacturing form is open, the application is unloading,
        ' or no form is active.
        If IsManufOpen OrElse IsNewNameOpen OrElse IsUnloading OrElse Form.ActiveForm Is Nothing Then Exit Sub
        ' Unless ignoreDelay is set, an enabled tmrNewUserAlertDelay suppresses the prompt, so
        ' repeated calls do not ask again right away.
        If ignoreDelay OrElse frmMain.tmrNewUserAlertDelay.Enabled = False Then
            If Not _askingNow Then
                _askingNow = True
                ' Unnamed users are the rows whose UserName starts with "$" and that are not
                ' marked deleted.
                Dim unnamedCount As Short = GetSqlScalar("SELECT COUNT(*) FROM UserDef WHERE UserName LIKE '$%' AND Deleted=0")
                If unnamedCount > 0 Then
                    Dim ansr As Short
                    Dim tmpTxt As String
                    If unnamedCount = 1 Then
                        tmpTxt = "A new user has been added to the system by a lock. That user has not yet been given a proper user name.<br>Would you like to supply a name for that user now?"
                    Else
                        tmpTxt = "<b>" & unnamedCount & "</b> new users have been added to the system by a lock. These users have not yet been given proper user names.<br>Would you like to supply names for any of these users now?"
                    End If
                    ansr = FormHelper.ModalYesNo(tmpTxt)
                    If ansr = vbYes Then
                        frmNewName.Tag = "User"
                        frmNewName.ShowDialog(form)
                        frmNewName.Dispose()
                        VB6Methods.DoEvents6()
                    Else
                        ' Declining refreshes the lock-user form only when its current tab is
                        ' "02".
                        RefreshFrmLuTab("02")
                    End If
                    If Not IsUnloading Then
                        ' After any prompt the delay timer is started again; with nothing to name
                        ' it is turned off, so the next call can check right away.
                        frmMain.tmrNewUserAlertDelay.Enabled = True
                    End If
                Else
                    If reportNone Then FormHelper.ModalMsgInfo("There are no new users in need of naming.")
                    If Not IsUnloading Then
                        frmMain.tmrNewUserAlertDelay.Enabled = False
                    End If
                End If
                _askingNow = False
            End If
        End If
    End Sub

    Public Sub AskNameNewLocks(ByVal form As Form, Optional ByVal doPrompt As Boolean = False)
        Dim flavor As String
        flavor = ""
        If IsManufOpen OrElse IsBcpOpen OrElse IsNewNameOpen OrElse lacl Then Exit Sub
        If _askingNow OrElse IsUnloading OrElse Form.ActiveForm Is Nothing Then Exit Sub
        _askingNow = True
        ' Unnamed locks are the rows whose LockName starts with "$"; the question is worded for
        ' one lock or several.
        Dim unnamedCount As Short = GetSqlScalar("SELECT COUNT(*) FROM Locks WHERE LockName LIKE '$%'")
        If unnamedCount > 0 Then
            If unnamedCount = 1 Then
                flavor = "A new lock, automatically added by the system, has not yet been given a proper name.<br>Would you like to supply a name for that lock now?"
            Else
                flavor = "<b>" & unnamedCount & "</b> new locks, automatically added by the system, have not yet been given proper names.<br>Would you like to supply a name for any of these locks now?"
            End If
            If IsUnloading Then Exit Sub
            Dim ansr = FormHelper.ModalYesNo(flavor)
            If ansr = DialogResult.Yes Then
                ' Tag "Lock" sets the shared naming form to lock mode, as "User" does in
                ' AskNameNewUsers; it is disposed after closing.
                frmNewName.Tag = "Lock"
                frmNewName.ShowDialog(form)
                frmNewName.Dispose()
                VB6Methods.DoEvents6()
            End If
        ElseIf doPrompt Then
            FormHelper.ModalMsgInfo("There are no unnamed locks.")
        End If
        _askingNow = False
    End Sub

    Public Sub RefreshFrmRwTab(Optional ByVal str As String = "")
        ' Skips when the read/write form is closed, the application is unloading, or a wizard is
        ' open; Or evaluates every operand here.
        If Not IsReadWriteOpen Or IsUnloading Or bWizardsOpen Then Exit Sub
        Dim tabTxt As String, tmpTxt As String
        tmpTxt = My.Forms.eLock2_frmReadWrite.SSTab1.Tab
        tabTxt = str
        ' An empty str refreshes any tab; otherwise the form refreshes only when the current tab
        ' value appears inside str, so "0203" would match tab "02" or "03".
        If tabTxt = "" Or InStr(1, tabTxt, tmpTxt) > 0 Then
            My.Forms.eLock2_frmReadWrite.RefreshForm()
        End If
    End Sub

    Public Sub RefreshFrmLuTab(Optional ByVal str As String = "")
        If Not IsLockUserOpen Or IsUnloading Or bWizardsOpen Then Exit Sub
        Dim tabTxt As String, tmpTxt As String
        tmpTxt = My.Forms.eLock2_frmLockUser.SSTab1.Tab
        tabTxt = str
        ' Uses the same tab test as RefreshFrmRwTab.
        If tabTxt = "" Or InStr(1, tabTxt, tmpTxt) > 0 Then
            My.Forms.eLock2_frmLockUser.UsersNeedRefresh = True ' see comments as to why we set this flag, meaning, that the rebuild was needed.
            My.Forms.eLock2_frmLockUser.RefreshCurrentTab()
        End If
    End Sub

    ''' <summary>True when the lock product of this serial number is a Dylan (IxlaLix ILock.IsDylan).</summary>
    Public Function IsDylan(ByVal lsn As String) As Boolean
        ' Returns False when no product is found for the serial.
        Dim lk As IxlaLix.Product.ILock = IxlaLix.Helper.ProductHelper.GetByLsn(lsn)
        Return lk IsNot Nothing AndAlso lk.IsDylan
    End Function

End Module
