' Runs one notifier cycle against the lock database through the shared ADO connection db.
' DoYourThing connects, schedules service restarts from due dates kept in DbKeys, and turns new
' LockStatus rows into Notifications rows for breakin, ajar, temperature, battery, overdue and
' narc alerts, or squelches existing ones. SendNotifications then takes each due Notifications row
' through the REPEAT level string stored in its Status column to pick recipient devices, and
' delivers by SMTP email or by an XML post to an SMS provider, logging each attempt in
' NotifiedRecipDevice. The per-lock helpers share module state (glbLSN, glbLname, iStatusID,
' jcObjUnderExam), so the current lock must be set before they are called. Cleanup and archiving
' run after sending, and log processing and EFI work are started on background threads.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Linq
Imports System.Xml.Linq
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library

Module modMain
    Public Const SWVERSION As String = "200324"
    Public Declare Function CoCreateGuid Lib "OLE32.DLL" (ByRef pGuid As GUID) As Integer
    Public Const S_OK As Short = 0
    ''' <summary>
    ''' Reserved StatusID values that mark notifications not tied to a real LockStatus row.
    ''' GetNotificationsDueRS selects each kind by its value. Test is also used as the RecipID of
    ''' the test devices in RecipDevice and NotifiedRecipDevice.
    ''' </summary>
    Public Enum SPECIAL_ID
        Test = 999999999
        EFI = 999999991
        NarcAlert = 999999997
        NarcExpire = 999999998
    End Enum
    ''' <summary>
    ''' Each member maps to one DbKeys name (LSBDUE, NBDUE, NXDUE) in SetActionDueDate and
    ''' GetActionDueDate, which must map the members the same way.
    ''' </summary>
    Private Enum ACTION_DUE
        Lockserv
        Notifier
        NarcExpiration
    End Enum
    ''' <summary>
    ''' Chooses the due-row query in GetNotificationsDueRS and the recipient scope in
    ''' GetDevicesToNotifyRS and NotifyLockView. EFI, NarcAlert and NarcExpire go to all recipients,
    ''' while Alert is limited to recipients linked to the lock or marked global.
    ''' </summary>
    Private Enum NOTIFY_TYPE
        Alert
        Test
        EFI
        NarcAlert
        NarcExpire
    End Enum

    ''' <summary>
    ''' Filled by SetDisplayFormats on every cycle from DbKeys and read when ShowDate formats dates.
    ''' </summary>
    Public DISPLAY_DATEFORMAT As String = ""
    Public DISPLAY_TIMEFORMAT As String = ""
    ''' <summary>
    ''' Sentinel returned by GetActionDueDate when no DbKeys row exists. Callers compare against it
    ''' to tell "never scheduled" from a real due date and then seed one.
    ''' </summary>
    Private BOGUSDATE As Date = DateSerial(2099, 9, 9)
    ''' <summary>
    ''' Set by SetTimerIntervalMilliseconds to a value from 10000 to 60000, or 15000 on failure, and
    ''' copied into the startup form's timer.
    ''' </summary>
    Public TIMER_INTERVAL_MILLISECONDS As Integer
    Public db As ADOConnection
    ''' <summary>
    ''' Settings object of the lock currently being examined. It is loaded per lock in
    ''' ExamineLockStatus and read by GetLockAlertsObject, SetOverdueTime and ArmBattAlert. It is
    ''' set to Nothing when that scan ends, so those helpers only see real data during the scan.
    ''' </summary>
    Private jcObjUnderExam As ZenteBex.JColDLL.jCollection

    ''' <summary>
    ''' Serial and name of the lock being handled. The scan loops set the serial, and
    ''' SetLockNameFromSN fills the name from it. The Notify* and Insert* methods read both
    ''' implicitly instead of taking parameters.
    ''' </summary>
    Private glbLSN As String = ""
    Private glbLname As String = ""
    ''' <summary>
    ''' LockStatus row under examination. InsertNotifications stores it as the new notification's
    ''' StatusID, and GetStatusWasVals uses it to find the row just before it.
    ''' </summary>
    Private iStatusID As Integer
    Private sStatusDate As String = ""
    ''' <summary>
    ''' True while DoYourThing runs. It is cleared both in its Finally block and before the early
    ''' exit after a notifier bounce.
    ''' </summary>
    Public bInDoYourThing As Boolean
    ''' <summary>
    ''' Incremented by the error paths of the cycle and its helpers. BounceServices requests a
    ''' notifier restart once it exceeds 10.
    ''' </summary>
    Public iFailCount As Short '----- keeps DoYourThing from getting in an endless fail/exception loop
    Public bXlog As Boolean  '----- extended log entries OFF by default
    ''' <summary>
    ''' These defaults are overwritten at the start of every DoYourThing from machine-level
    ''' settings.
    ''' </summary>
    Public sqlRetryWait As Integer = 199
    Public sqlMaxRetries As Integer = 10

    ''' <summary>
    ''' A module constructor runs before the first use of any module member, so the VB6 support
    ''' library is ready before Main or any helper touches it.
    ''' </summary>
    Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    ''' <summary>
    ''' Logs versions, flushes the log, loads the Startup form and then runs a message loop with no
    ''' main form. The process stays alive until the application exits explicitly.
    ''' </summary>
    Public Sub Main()
        Dim errCode As Integer
        ADOConfig.LibraryKind = ADOLibraryKind.Microsoft
        LogVersions()
        SaveLog()
        Load6(Startup)
        Application.Run()
    End Sub
    Public Function isNarcLock(lsn As String) As Boolean
        '---05/07/15---HEXLSN - change to substr(4,2) = "71"
        Dim sModel As String = lsn.Substring(4, 2)
        ' Takes the two characters at zero-based index 4 and 5 of the serial. For example,
        ' "ABCD71XX" is a narc lock. A serial shorter than six characters makes Substring throw
        ' ArgumentOutOfRangeException.
        If sModel = "71" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Has an empty body, so calls to it do nothing.
    ''' </summary>
    Public Sub dwl(msg As String)
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a SQL string literal, for example
    ''' O'Brien becomes O''Brien. Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Replaces a key by deleting every row with that name and then inserting one row stamped with
    ''' the server time, which keeps one row per key. Each step's error is logged and swallowed, so
    ''' the caller never sees a failure.
    ''' </summary>
    Public Sub SetDbKeyValue(sKeyname As String, sKeyval As String)
        Dim sSQL As String = ""

        '---must be same as Lockserv_psql, updated at that location
        Try
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("DELETE FROM DbKeys WHERE DbKeyName='{0}'", sKeyname))
        Catch ex As Exception
            LogThisIDE("<--ERROR on DELETE SetDbKeyValue(" + sKeyname + ", " + sKeyval + ")-->" + vbCrLf + ex.ToString)
        End Try

        ' Runs even when the delete above failed. If the insert fails, the key is absent
        ' afterwards and GetDbKeyValue will return its default.
        Try
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES('{0}','{1}',GETDATE())", sKeyname, sKeyval))
        Catch ex As Exception
            LogThisIDE("<--ERROR on INSERT SetDbKeyValue(" + sKeyname + ", " + sKeyval + ")-->" + vbCrLf + ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Same delete-then-insert replacement as SetDbKeyValue, but the date comes from the caller and
    ''' is formatted by SQLdbHandler.DateToStringForDb. Because sKeyVal defaults to an empty string,
    ''' setting a date clears the key's previous value.
    ''' </summary>
    Public Sub SetDbKeyDate(sKeyname As String, keyDate As Date, Optional sKeyVal As String = "")
        '---NOTE: KeyValue is cleared by default
        Dim sSQL As String = ""

        '---must be same as Lockserv_psql, updated at that location
        Try
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("DELETE FROM DbKeys WHERE DbKeyName='{0}'", sKeyname))
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR on DELETE SetDbKeyDate('{0}'...)-->{1}{2}", sKeyname, vbCrLf, ex.ToString))
        End Try

        Try
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES('{0}','{1}','{2}')", sKeyname, sKeyVal, SQLdbHandler.DateToStringForDb(keyDate)))
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR on INSERT SetDbKeyDate('{0}'...)-->{1}{2}", sKeyname, vbCrLf, ex.ToString))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the value of the first matching row, or sDefault when there is no row or the query
    ''' fails. Errors are logged, not rethrown, unlike GetDbKeyDate.
    ''' </summary>
    Public Function GetDbKeyValue(sKeyName As String, Optional sDefault As String = "") As String
        '---must be same as Lockserv_psql, updated at that location
        Dim sVal As String = sDefault
        Try
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, String.Format("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName='{0}'", sKeyName))
                If Not rs.EOF Then sVal = CStr(rs("DbKeyValue").Value)
                rs.Close()
            End Using
            Return sVal
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR in GetDbKeyValue({0}, {1})-->{2}{3}", sKeyName, sDefault, vbCrLf, ex.ToString))
            Return sVal
        End Try
    End Function
    ''' <summary>
    ''' The due time is today at midnight plus 24 hours plus hourTomorrow. For example, 3.7 gives
    ''' 03:42 tomorrow (0.7 h = 42 min), and 7.9 gives 07:54 tomorrow.
    ''' </summary>
    Private Sub SetActionDueDate(keydue As ACTION_DUE, Optional hourTomorrow As Double = 3.7)
        Dim keyname As String = ""
        Select Case keydue
            Case ACTION_DUE.Lockserv
                keyname = "LSBDUE"
            Case ACTION_DUE.Notifier
                keyname = "NBDUE"
            Case ACTION_DUE.NarcExpiration
                keyname = "NXDUE"
        End Select

        SetDbKeyDate(keyname, Date.Today.AddHours(24 + hourTomorrow))
    End Sub
    ''' <summary>
    ''' Returns BOGUSDATE when the key has never been written. A database error propagates, because
    ''' GetDbKeyDate rethrows.
    ''' </summary>
    Private Function GetActionDueDate(keydue As ACTION_DUE) As Date
        Dim keyname As String = ""
        Select Case keydue
            Case ACTION_DUE.Lockserv
                keyname = "LSBDUE"
            Case ACTION_DUE.Notifier
                keyname = "NBDUE"
            Case ACTION_DUE.NarcExpiration
                keyname = "NXDUE"
        End Select

        Return GetDbKeyDate(keyname, BOGUSDATE)
    End Function
    Private Function BounceNotifier(sReason As String) As Boolean
        Try
            ' The count is discarded. The query acts as a connectivity probe: if it fails, the
            ' exception is logged and rethrown and no bounce is attempted.
            GetSqlScalar("SELECT COUNT(*) from lsLocks WHERE RecordType = 79")

            Dim upd As New ZenteBex.lvupdate.clsUpdate
            If Not upd.HaltLogProcessing Then   'will be false once every x days to let Lockserv(s) catch up
                BounceNotifier = False
                Exit Function
            End If

            ' With Option Strict Off the returned string is converted to Boolean here. "True"
            ' blocks the bounce, "False" lets it continue, and any other text throws
            ' InvalidCastException into the Catch.
            If GetDbKeyValue("DoingEFI", "False") Then '---this key only exists while DoEFI is active
                '---we are importing Logs, don't bounce
                BounceNotifier = False
                Exit Function
            End If

            ' The next notifier due date is pushed to tomorrow before the restart is launched, so
            ' later cycles do not keep retrying while the restart is pending.
            SetActionDueDate(ACTION_DUE.Notifier, 3.7)
            LogThisIDE("Notifier Bounce attempt: " + sReason)
            SaveLog()
            ' Shell starts the service helper minimized and returns without waiting. This call
            ' passes "-b 1", while BounceLockserv passes "-b 0" to the same executable.
            Shell("""" + GetAppPath() + "\LockService\XYNTService.exe"" -b 1", AppWinStyle.MinimizedFocus)
            BounceNotifier = True
        Catch ex As Exception
            LogThisIDE("Error in BounceNotifier-->")
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Restarts the lock service only while holding the MULTI_SRVR database lock from lvupdate.
    ''' When the lock is not granted, the restart and the due-date reset are both skipped, so the
    ''' next cycle tries again.
    ''' </summary>
    Private Sub BounceLockserv()
        '---don't bounce if a GetGlbLock() is already active
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        Try
            If upd.GetDbLock(ZenteBex.lvupdate.DBLOwner.MULTI_SRVR, "") Then
                SetDbKeyDate("LastLSB", Date.UtcNow) 'not currently used in any code, but might provide valuable diag info
                Shell("""" + GetAppPath() + "\LockService\XYNTService.exe"" -b 0", AppWinStyle.MinimizedFocus)
                SetActionDueDate(ACTION_DUE.Lockserv, 3.7)
                LogThisIDE("LockServ Bounced")
            Else
                LogThisIDE("BounceLockserv skipped; unable to GetDbLock()")
            End If
        Catch ex As Exception
            LogThisIDE("Error in BounceLockserv-->")
            Throw
        Finally
            ' Runs on every path, including when GetDbLock returned False.
            upd.DropDbLock(ZenteBex.lvupdate.DBLOwner.MULTI_SRVR, "")
        End Try
    End Sub
    ''' <summary>
    ''' Checks the lock-service due date first, then the notifier's. Returns True only when a
    ''' notifier restart was launched, which makes DoYourThing end the cycle early. A missing key
    ''' reads as BOGUSDATE, which is later than now, so it falls past the overdue test into the
    ''' branch that seeds a real due date.
    ''' </summary>
    Private Function BounceServices() As Boolean
        Dim dDue As Date
        Try
            dDue = GetActionDueDate(ACTION_DUE.Lockserv)
            If dDue < Date.Now Then
                BounceLockserv()
            ElseIf dDue = BOGUSDATE Then
                SetActionDueDate(ACTION_DUE.Lockserv, 3.7)
            End If

            dDue = GetActionDueDate(ACTION_DUE.Notifier)
            If dDue < Date.Now Then
                If BounceNotifier("Scheduled") Then Return True
            ElseIf iFailCount > 10 Then
                If BounceNotifier("High FailCount") Then Return True
            ElseIf dDue = BOGUSDATE Then
                SetActionDueDate(ACTION_DUE.Notifier, 3.7)
            End If
        Catch ex As Exception
            LogThisIDE("Error in BounceServices-->")
            Throw
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Unlike GetDbKeyValue, this logs and rethrows on any query or conversion error, so callers
    ''' such as ExamineNarcExpiration see the failure.
    ''' </summary>
    Private Function GetDbKeyDate(sKeyName As String, datDefault As Date) As Date
        '---must be same as Lockserv_psql, updated at that location
        Dim dVal As Date = datDefault
        Try
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, String.Format("SELECT DbKeyDate FROM DbKeys WHERE DbKeyName='{0}'", sKeyName))
                If Not rs.EOF Then dVal = CDate(rs("DbKeyDate").Value)
                rs.Close()
            End Using
            Return dVal
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR in GetDbKeyDate({0})-->", sKeyName))
            Throw
        End Try
    End Function

    Private Function IsIDE() As Boolean
        If Debugger.IsAttached Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Under a debugger, prefers a Lockview5 folder in Program Files (x86), then in Program Files.
    ''' Otherwise, when neither exists, or on any exception, it returns the running executable's
    ''' folder. The service helper paths in the bounce methods are built from this result.
    ''' </summary>
    Private Function GetAppPath() As String
        Dim sPath As String
        Try
            If IsIDE() Then
                sPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\Lockview5"
                If IO.Directory.Exists(sPath) Then Return sPath

                sPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Lockview5"
                If IO.Directory.Exists(sPath) Then Return sPath
            End If
            Return My.Application.Info.DirectoryPath
        Catch ex As Exception
            Return My.Application.Info.DirectoryPath
        End Try
    End Function

    Private Sub SetDisplayFormats()
        '---read from DbKeys, set date and time formats for calls to ShowDate()
        DISPLAY_DATEFORMAT = GetDbKeyValue("SysDateFormat", "NONE")
        ' "European" maps to dd/MM/yy, and "American" or a missing key maps to MM/dd/yy. Any other
        ' stored text is used verbatim as the .NET format string. The time format likewise
        ' defaults to h:mm:ss tt when the key is missing and is otherwise used as stored.
        If DISPLAY_DATEFORMAT = "European" Then
            DISPLAY_DATEFORMAT = "dd/MM/yy"
        ElseIf DISPLAY_DATEFORMAT = "American" OrElse DISPLAY_DATEFORMAT = "NONE" Then
            DISPLAY_DATEFORMAT = "MM/dd/yy"
        End If

        DISPLAY_TIMEFORMAT = GetDbKeyValue("SysTimeFormat", "NONE")
        If DISPLAY_TIMEFORMAT = "NONE" Then DISPLAY_TIMEFORMAT = "h:mm:ss tt"
    End Sub

    ''' <summary>
    ''' Reads NotifyInterval in seconds (default 15), clamps it to 10..60 and writes a clamped value
    ''' back so the stored key stays in range. For example, 5 becomes 10 (10000 ms) and 90 becomes
    ''' 60. Non-numeric text makes CInt throw, which gives 15000 ms without any write-back.
    ''' </summary>
    Public Sub SetTimerIntervalMilliseconds()
        Try
            Dim secs As Integer = CInt(GetDbKeyValue("NotifyInterval", 15))
            If secs < 10 Then
                secs = 10
                SetDbKeyValue("NotifyInterval", secs)
            ElseIf secs > 60 Then
                secs = 60
                SetDbKeyValue("NotifyInterval", secs)
            End If
            TIMER_INTERVAL_MILLISECONDS = secs * 1000
        Catch ex As Exception
            TIMER_INTERVAL_MILLISECONDS = 15000
        End Try
    End Sub
    ''' <summary>
    ''' Resets the DoingEFI flag that BounceNotifier checks and removes the ImportProgress key.
    ''' DoingEFI is set with an UPDATE, so no row is created if the key does not exist.
    ''' </summary>
    Private Sub ClearBusyStates()
        Dim sSQL As String

        sSQL = "UPDATE DbKeys SET DbKeyValue = 'False' WHERE DbKeyName = 'DoingEFI'"
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)

        '---02/28/17
        sSQL = "DELETE FROM DbKeys WHERE DbKeyName = 'ImportProgress'"
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
    End Sub
    ''' <summary>
    ''' One full cycle. It returns True after starting the background threads, and False after an
    ''' exception or after the early exit that follows a service bounce. The Finally block always
    ''' saves the log and clears bInDoYourThing.
    ''' </summary>
    Public Function DoYourThing() As Boolean
        bInDoYourThing = True
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        Try
            '---set SQLRetryWait and SqlMaxRetries
            sqlRetryWait = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("SqlRetryWait", "199")
            ' Both machine values arrive as strings and are converted to Integer implicitly under
            ' Option Strict Off.
            sqlMaxRetries = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("sqlMaxRetries", "10")

            ' A failed connection throws, so the Catch below counts it in iFailCount and the cycle
            ' returns False.
            If Not ConnectToDSN() Then
                Throw New OperationCanceledException("ConnectToDSN (" + ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("DSN", "") + ") FAILED!")
            End If

            ' Any value above 1 resets both restart due dates to tomorrow before the value is
            ' classified for logging. For the inactivity message, minutes are integer-divided by
            ' 60; for example, 725 minutes is logged as 12 hours.
            Dim longest As Integer = upd.GetNotifierPingMins
            If longest > 1 Then
                LogThisIDE("Re-launch of Notifier, resetting bounce times...")
                SetActionDueDate(ACTION_DUE.Notifier, 3.7)
                SetActionDueDate(ACTION_DUE.Lockserv, 3.7)
            End If
            If longest < 0 Then
                LogThisIDE("First launch of Notifier on this system")
            ElseIf longest > 2600000 Then
                LogThisIDE("Ridiculously high NotifierPingMins: " & longest)
            ElseIf longest > 360 Then
                LogThisIDE(String.Format("Notifier has been inactive for {0} hours; purging out-of-date LockStatus records...", longest \ 60))
            End If
            upd.NewPurgeLockStatus() '---just call the function; it will do its own work
            ' When a notifier restart was launched, the rest of the cycle is skipped. The Finally
            ' block still runs.
            If BounceServices() Then
                bInDoYourThing = False
                Exit Function
            End If

            '---if boot (or Event Viewer error), set the correct timer interval now
            If Startup.tmrNotify.Interval = 5000 Then
                ' An interval of exactly 5000 ms marks the first cycle. Once it is replaced by the
                ' clamped 10–60 second value, this block, including ClearBusyStates, no longer
                ' runs.
                SetTimerIntervalMilliseconds()
                Startup.tmrNotify.Interval = TIMER_INTERVAL_MILLISECONDS
                ClearBusyStates()
            End If

            '---do DB cleanup, ensures client is correct
            SetDisplayFormats() 'must be reset at each timer event (instead of PSQL update to DBreg Notifier)
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM DbKeys WHERE DbKeyName='DbAlertMsgBox'")    '---don't display Alert Message Box at unattended systems
            ' The examine steps create or squelch Notifications rows, and SendNotifications sends
            ' them in the same cycle. Sending can mark rows COMPLETE or SQUELCH, which
            ' CleanAndArchive then moves to the archive before the cycle ends.
            ExamineNarcExpiration() '--exception to normal GetDbKeyDate/SetDbKeyDate calls
            ExamineNarcStatus()
            ExamineLockStatus()
            SendNotifications()     '---always after lockstatus changes
            SendReports()   '---sends queued reports
            CleanAndArchive()   '---after Notifications and Reports are created

            ' The log-processing thread is not joined. The Finally block runs while it may still
            ' be working, and it updates iFailCount concurrently with the next cycle.
            Dim procThread As New System.Threading.Thread(AddressOf DoProcessLogs) '---next
            procThread.Start()

            ' DoEFI is started only when the EFI_Init key is exactly "True".
            If GetDbKeyValue("EFI_Init", "") = "True" Then
                Dim efiThread As New System.Threading.Thread(AddressOf DoEFI)
                efiThread.Start()
            End If
            Return True

        Catch ex As Exception
            iFailCount += 1
            LogThisIDE("DoYourThing Error: " + ex.ToString)
            Return False
        Finally
            upd = Nothing
            SaveLog()
            bInDoYourThing = False
        End Try
    End Function

    ''' <summary>
    ''' Writes the notifier's SWVERSION and the version reported by lvupdate's clsUpdate into the
    ''' log once at startup.
    ''' </summary>
    Public Sub LogVersions()
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        LogThisIDE("Notifier version: " + SWVERSION + "; lvupdate.dll version: " + CStr(upd.GetVersion))
        upd = Nothing
    End Sub

    ''' <summary>
    ''' Runs on a worker thread started by DoYourThing. A nonzero return code from ProcessLogs is
    ''' only logged, while a raised error also increments iFailCount.
    ''' </summary>
    Public Sub DoProcessLogs()
        Dim errCode As Integer
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        On Error GoTo errBlock
        errCode = upd.ProcessLogs()

        If errCode = 0 Then
            Return
        Else
            LogThisIDE("ProcessLogs returned code " + CStr(errCode))
            Exit Sub
        End If

' Reached only through On Error; the two normal paths above leave before this label.
errBlock:
        '---This verbiage is on my short list of things to get right
        iFailCount += 1
        LogThisIDE("Error " & CStr(Err.Number) & " " & Err.Description & " in DoProcessLogs")
    End Sub
    ''' <summary>
    ''' Runs in four steps. It removes test traffic, archives and deletes finished notifications,
    ''' deletes older OK and NEW rows per lock, and then archives and deletes any remaining older
    ''' non-NARC rows that no notification references. The latest non-NEW, non-NARC row of each lock
    ''' is never touched. Any error logs the last SQL text and increments iFailCount.
    ''' </summary>
    Private Sub CleanAndArchive()
        Dim rs As New ADORecordset
        Dim sSQL As String
        Dim sWHERE As String
        Dim sTEMP As String = ""

        Try
            '---first, delete all the useless "test" notifications and reports
            '---there are at least TWO bugs that load the NxDevice first, the kludge
            '   below seems to solve the FK constraint issue that these bugs cause
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM Notifications WHERE StatusID=" & SPECIAL_ID.Test)
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM RecipDevice WHERE RecipID=" & SPECIAL_ID.Test)
            ' Only test deliveries recorded with status '100' (the success code SendViaSMTP
            ' writes) are removed. Failed test deliveries stay in the table.
            sSQL = "DELETE FROM NotifiedRecipDevice WHERE RecipID=" & SPECIAL_ID.Test & " AND Msg_Response_STATUS='100'"
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)

            '---now ARCHIVE and DELETE all but the last (MAX SID) OK and NEW Status Records
            '---archive and delete all SQUELCHED and COMPLETED notification alerts...
            sTEMP = "INSERT INTO NotificationsArchive SELECT * FROM Notifications WHERE Status = 'SQUELCH' OR Status = 'COMPLETE'"
            ' Copies whole rows with SELECT *, so NotificationsArchive must keep the same column
            ' order as Notifications. The delete uses the same WHERE clause, so exactly the copied
            ' rows are removed.
            ADOExtension.ExecuteSqlNonQuery(db, sTEMP)
            sTEMP = "DELETE FROM Notifications WHERE Status = 'SQUELCH' OR Status = 'COMPLETE'"
            ADOExtension.ExecuteSqlNonQuery(db, sTEMP)

            '---------delete all OK and NEW Status records except the max StatusID for each lock
            sTEMP = "SELECT Max(StatusID) as MaxID, LockSN FROM LockStatus WHERE Status<>'NEW' AND Status<>'NARC' GROUP BY LockSN"
            ' Rows with Status NEW or NARC are left out of the max, so a lock whose rows are all
            ' NEW has no group here and its rows are untouched.
            rs = ADOExtension.ExecuteQuery(db, sTEMP)
            If Not rs.EOF Then
                While Not rs.EOF
                    ' Older OK and NEW rows are deleted without being archived. For example, a
                    ' lock with rows 10 (OK), 11 (Alerts: Battery) and 12 (OK) has MaxID 12: row
                    ' 10 is deleted here, and row 11 is left for the archive pass below.
                    sTEMP = "DELETE FROM LockStatus WHERE (Status='OK' OR Status='NEW') AND LockSN='" & SqlText(CStr(rs("LockSN").Value)) & "' AND StatusID < " & rs("MaxID").Value
                    ADOExtension.ExecuteSqlNonQuery(db, sTEMP)
                    rs.MoveNext()
                End While
                ' The same grouped rows are walked a second time, so the recordset must support
                ' moving back to its first row.
                rs.MoveFirst()
                While Not rs.EOF
                    '---add a test to make sure we don't delete a Status Record that 
                    '   needs to be associated to a Report (eg No Comms Alert, etc)
                    '   once we've queued it, we assume it is no longer needed. sorry!
                    sWHERE = String.Format("WHERE LockSN='{0}' AND Status<>'NARC' AND StatusID < {1} AND StatusID NOT IN(SELECT DISTINCT StatusID FROM Notifications)", SqlText(CStr(rs("LockSN").Value)), rs("MaxID").Value)
                    sTEMP = String.Format("INSERT INTO LockStatusArchive SELECT * FROM LockStatus {0}", sWHERE)
                    ADOExtension.ExecuteSqlNonQuery(db, sTEMP)
                    sTEMP = String.Format("DELETE FROM LockStatus {0}", sWHERE)

                    ADOExtension.ExecuteSqlNonQuery(db, sTEMP)

                    rs.MoveNext()
                End While
            End If
            rs.Close()
            rs = Nothing

        Catch ex As Exception
            LogThisIDE("CleanAndArchive Error: " + CStr(Err.Number) + ":" + Err.Description + vbCrLf + " - at SQL: " + sTEMP)
            iFailCount += 1
        End Try
    End Sub

    ''' <summary>
    ''' Sets when the status row counts as overdue. For a networked lock with HardNetEnable and
    ''' LANTimes, the value is the lock's Overdue alert seconds plus the LanTimes SuccessRepeat
    ''' seconds, integer-divided by 60 and added as minutes to InsertDate; for example, 600 + 86400
    ''' = 87000, and 87000 \ 60 = 1450 minutes. Every other lock gets InsertDate plus 25 years, so
    ''' the overdue scan never picks it. Errors are logged and the row keeps its previous
    ''' OverdueTime.
    ''' </summary>
    Private Sub SetOverdueTime(iSID As Integer)
        Dim sSQL As String = ""
        Dim iSumMins As Integer
        Dim joLock As New ZenteBex.JColDLL.jCollection
        On Error GoTo errBlock
        joLock = GetLockAlertsObject()
        If (jcObjUnderExam.qi("NetworkLock").ii(1) = 1 AndAlso jcObjUnderExam.qi("HardNetEnable").ii(1) = 1 AndAlso jcObjUnderExam.contains("LANTimes")) Then
            iSumMins = (joLock.qi("Alerts").qi("Overdue").ii(600) + jcObjUnderExam.qi("LanTimes").qi("SuccessRepeat").ii(86400)) \ 60
            sSQL = "UPDATE LockStatus SET OverdueTime = DATEADD(mi," + CStr(iSumMins) + ",InsertDate) WHERE StatusID=" + CStr(iSID)
        Else
            sSQL = "UPDATE LockStatus SET OverdueTime = DATEADD(yy,25,InsertDate) WHERE StatusID=" + CStr(iSID)
        End If
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        joLock.ZAP()
        joLock = Nothing
        Exit Sub

errBlock:
        LogThisIDE("SetOverdueTime Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Wraps clsUpdate.GetLockObject with a fresh clsUpdate instance. The "WAS" argument used by
    ''' the limit getters is passed through as given.
    ''' </summary>
    Public Function GetLockObjectProxy(inLSN As String, sIsWas As String) As ZenteBex.JColDLL.jCollection
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        Dim jc As ZenteBex.JColDLL.jCollection = upd.GetLockObject(inLSN, sIsWas)
        upd = Nothing
        Return jc
    End Function
    Public Function GetJcObjectFromLocksProxy(inLSN As String) As ZenteBex.JColDLL.jCollection
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        Dim jc As ZenteBex.JColDLL.jCollection = upd.GetJcObjectFromLocks(inLSN)
        upd = Nothing
        Return jc
    End Function
    ''' <summary>
    ''' Finds the NotifyID of a live notification of type sType raised for any status row of the
    ''' current lock. GetSqlScalar throws when there is none, and that case becomes -1, which the
    ''' alert logic treats as "no notification yet".
    ''' </summary>
    Private Function GetNotifyIdFromSnType(sType As String) As Integer
        Try
            Return GetSqlScalar("Select NotifyID FROM Notifications WHERE StatusID IN(SELECT StatusID FROM LockStatus WHERE LockSN='" + SqlText(glbLSN) + "') AND AlertMore='" + SqlText(sType) + "'")
        Catch ex As Exception
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Returns the first column of the first row as Int32. An empty result or a NULL value throws,
    ''' with the SQL text appended, so callers can use the exception as a "not found" signal.
    ''' </summary>
    Public Function GetSqlScalar(ByVal sSQL As String) As Integer
        '---generic, function will be error-trapped by caller (possible null result)
        '---08/08/14---adding BEGIN/COMMIT TRANSACTION adds about 1 sec to function
        Try
            Using rsDB As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                If rsDB.EOF Then
                    Throw New Exception("FYI - Empty recordset")
                Else
                    If IsNull6(rsDB(0).Value) Then
                        Throw New NullReferenceException("FYI - NULL value returned")
                    Else
                        GetSqlScalar = Convert.ToInt32(rsDB(0).Value)
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message + " in GetSqlScalar on query:" + vbCrLf + " --> " + sSQL)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the existing notification instead of inserting a new one. Setting Status to SQUELCH
    ''' and RepeatTime to now makes GetNotificationsDueRS pick it up on the next send, which sends
    ''' the termination text to the devices that received the alert. The wording follows isNarcLock,
    ''' as in NotifyBreakin.
    ''' </summary>
    Private Sub NotifyBreakinSquelch(iNID As Integer, sBreakInTime As String)
        Dim sSubject As String = ""
        Dim sBody As String = ""
        Dim sSQL As String = ""
        SetLockNameFromSN()

        If isNarcLock(glbLSN) Then
            sBody = "Lock " + glbLname + ": Key Override alert TERMINATED " + sBreakInTime
            sSubject = "Key Override Alert TERMINATED"
        Else
            sBody = "Lock " + glbLname + ": unauthorized entry alert TERMINATED " + sBreakInTime
            sSubject = "Unauthorized Entry Alert TERMINATED"
        End If
        sSQL = String.Format("UPDATE Notifications SET Subject='{0}', Body='{1}', Status='SQUELCH', RepeatTime=GETDATE() WHERE NotifyID={2}", SqlText(sSubject), SqlText(sBody), iNID)
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
    End Sub
    ''' <summary>
    ''' Same squelch pattern as NotifyBreakinSquelch, with door-closed wording and the status date
    ''' of the row that cleared the flags.
    ''' </summary>
    Private Sub NotifyAjarSquelch(iNID As Integer, sBreakInTime As String)
        Dim sSubject As String = "Door Ajar Alert TERMINATED"
        Dim sBody As String = ""
        Dim sSQL As String = ""

        SetLockNameFromSN()
        sBody = "Lock " + glbLname + ": door ajar alert TERMINATED; door closed " + sBreakInTime
        sSQL = "UPDATE Notifications SET Subject='" + SqlText(sSubject) + "', Body='" + SqlText(sBody) + "', Status='SQUELCH', RepeatTime=GETDATE() WHERE NotifyID=" + CStr(iNID)
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
    End Sub
    ''' <summary>
    ''' Squelches the battery notification and reports the new level as text from
    ''' GetBattTextFromLevel, for example level 1 as "Good".
    ''' </summary>
    Private Sub NotifyBattSquelch(iNID As Integer, iBatt As Short)
        Dim sSubject As String = "Battery Alert TERMINATED"
        Dim sBody As String = ""
        Dim sSQL As String = ""
        Dim sBatt As String = ""
        SetLockNameFromSN()
        sBatt = GetBattTextFromLevel(iBatt)
        sBody = "Lock " + glbLname + ": battery level has risen to " + sBatt + "."
        sSQL = "UPDATE Notifications SET Subject='" + SqlText(sSubject) + "', Body='" + SqlText(sBody) + "', Status='SQUELCH', RepeatTime=GETDATE() WHERE NotifyID=" + CStr(iNID)
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
    End Sub
    ''' <summary>
    ''' Same squelch pattern. ExamineLockStatus calls it once a newer status row shows the lock has
    ''' called in.
    ''' </summary>
    Private Sub NotifyOverdueSquelch(iNID As Integer)
        Dim sSubject As String = "Overdue Alert TERMINATED"
        Dim sBody As String = ""
        Dim sSQL As String = ""
        SetLockNameFromSN()
        sBody = "Lock " + glbLname + ": overdue alert TERMINATED; lock has called in."
        sSQL = "UPDATE Notifications SET Subject='" + SqlText(sSubject) + "', Body='" + SqlText(sBody) + "', Status='SQUELCH', RepeatTime=GETDATE() WHERE NotifyID=" + CStr(iNID)
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
    End Sub
    Private Sub NotifyTempSquelch(iNID As Integer, iTempIs As Single, iUpLimit As Single, iLowLimit As Single, sWHY As String)
        Dim sSQL As String = ""
        Dim sSubject As String = "Temperature Alert TERMINATED"
        Dim sBody As String = ""
        SetLockNameFromSN()
        If sWHY = "M" Then
            sBody = "Lock: " + glbLname + " : Temperature alarm MUTED at the lock." + vbCrLf
        ElseIf sWHY = "I" Then
            sBody = "Lock: " + glbLname + " : Temperature is in range." + vbCrLf
        ElseIf sWHY = "O" Then
            sBody = "Lock: " + glbLname + " : Temperature alarm turned OFF." + vbCrLf
        End If
        sBody += "Current conditions: "

        ' Readings below 100.01 K or above 652.79 K are reported as a probe failure instead of a
        ' temperature, the same thresholds NotifyTemp uses.
        If iTempIs < 100.01 Or iTempIs > 652.79 Then
            sBody += "Indicating temperature probe failure"
        Else
            Dim upd As New ZenteBex.lvupdate.clsUpdate
            ' A "C" lock gets Kelvin minus 273.15; for example, 298.15 becomes 25.0C. Any other
            ' unit goes through ConvertTempFromTo from K to F.
            If GetTempUnitFromSN(glbLSN) = "C" Then
                sBody += "Temperature " + upd.FormatToTenths(iTempIs - 273.15) + "C : Limits are " + upd.FormatToTenths(iLowLimit - 273.15) + "C to " + upd.FormatToTenths(iUpLimit - 273.15) + "C."
            Else
                sBody += "Temperature " + upd.FormatToTenths(ConvertTempFromTo(iTempIs, "K", "F")) + "F : Limits are " + upd.FormatToTenths(ConvertTempFromTo(iLowLimit, "K", "F")) + "F to " + upd.FormatToTenths(ConvertTempFromTo(iUpLimit, "K", "F")) + "F."
            End If
            upd = Nothing
        End If
        sSQL = "UPDATE Notifications SET Subject='" + SqlText(sSubject) + "', Body='" + SqlText(sBody) + "', Status='SQUELCH', RepeatTime=GETDATE() WHERE NotifyID=" + CStr(iNID)
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
    End Sub
    ''' <summary>
    ''' Reads Flags and BatteryState from the newest non-NARC row of glbLSN older than iStatusID.
    ''' When no such row exists or the query fails, both outputs are cleared, so a lock's first
    ''' status compares against "no alarm before".
    ''' </summary>
    Private Sub GetStatusWasVals(ByRef sFlagVal As String, ByRef iStatVal As Short)
        Dim rs As New ADORecordset
        Dim sSQL As String
        On Error GoTo errBlock
        sSQL = String.Format("SELECT TOP 1 Flags, BatteryState FROM LockStatus WHERE LockSN='{0}' AND Status<>'NARC' AND StatusID<{1} ORDER BY StatusID DESC", SqlText(glbLSN), iStatusID)
        rs = ADOExtension.ExecuteQuery(db, sSQL)
        If Not rs.EOF Then
            sFlagVal = CStr(rs("Flags").Value)
            iStatVal = CType(rs("BatteryState").Value, Short)
        Else
            sFlagVal = ""
            iStatVal = 0
        End If
        rs.Close()
        rs = Nothing
        Exit Sub

errBlock:
        sFlagVal = ""
        iStatVal = 0
    End Sub
    ''' <summary>
    ''' Decides whether a flags string shows an alarm: B needs both f and j, A needs both e and k,
    ''' and T needs b without n. For example, "bfj" is a breakin and a temperature alarm, and "bn"
    ''' is not a temperature alarm. Any other type returns False.
    ''' </summary>
    Private Function GetAlarmStateForTypeFromFlags(sType As String, sFlags As String) As Boolean
        Select Case sType
            Case "B"
                If ((InStr(sFlags, "f") > 0) And (InStr(sFlags, "j") > 0)) Then
                    Return True
                Else
                    Return False
                End If
            Case "A"
                If ((InStr(sFlags, "e") > 0) And (InStr(sFlags, "k") > 0)) Then
                    Return True
                Else
                    Return False
                End If
            Case "T"
                If ((InStr(sFlags, "b") > 0) And (InStr(sFlags, "n") = 0)) Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function
    '---03/05/16
    Private Sub ArchiveAndDeleteNarcLockStatus(lastID As String)
        '---ARCHIVE ALL "X" records - should be only Ajar/BreakIn handling
        If CType(lastID, Double) > 0 Then
            ' A lastID of 0 means no NARC rows were read, so nothing is archived. Rows with higher
            ' IDs that arrived during the scan are left for the next cycle.
            Dim sSQL As String = "INSERT INTO LockStatusArchive SELECT * FROM LockStatus WHERE Status='NARC' AND StatusID <= " + lastID
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)

            sSQL = "DELETE FROM LockStatus WHERE Status='NARC' AND StatusID <= " + lastID
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        End If
    End Sub
    ''' <summary>
    ''' Turns NARC status rows into narc notifications in StatusID order. Missing and Tampered map
    ''' to alert type M, Broken, Expired and Lost map to type U, and any other flag is only logged.
    ''' All rows up to the highest ID read, including unrecognized ones, are then archived and
    ''' deleted.
    ''' </summary>
    Private Sub ExamineNarcStatus()
        '---only Ajar/BreakIn handling
        Dim sSQL As String = "SELECT * FROM LockStatus WHERE Status='NARC' ORDER BY StatusID"

        Try
            Dim iMaxID As Integer = 0
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                Dim sType As String = ""
                While Not rs.EOF
                    Dim sFlags As String
                    Dim sData() As String
                    Dim bCustomFlag As Boolean = False
                    sFlags = CStr(rs("Flags").Value)
                    If sFlags = "Missing" OrElse sFlags = "Tampered" Then
                        sType = "M"
                    ElseIf sFlags = "Broken" OrElse sFlags = "Expired" OrElse sFlags = "Lost" Then
                        sType = "U"
                    Else
                        bCustomFlag = True
                    End If

                    If bCustomFlag Then
                        LogThisIDE("Unrecognized Narc Fate String: " + sFlags + " at LockStatus ID: " & rs("StatusID").Value)
                    Else
                        ' MoreData is split at its first colon into subject and body; for example,
                        ' "Tag 12:Count off: 3" gives subject "Tag 12" and body "Count off: 3".
                        ' Text without a colon leaves no second element, and the resulting
                        ' exception ends the loop in the Catch before the archive step.
                        sData = rs("MoreData").Value.ToString.Split(New Char() {":"c}, 2)
                        InsertNarcNotification(SPECIAL_ID.NarcAlert, sData(0), sData(1), sType)
                    End If
                    ' With rows ordered by StatusID, this ends as the highest ID read, which
                    ' bounds the archive and delete.
                    iMaxID = rs("StatusID").Value
                    rs.MoveNext()
                End While
            End Using
            ArchiveAndDeleteNarcLockStatus(CStr(iMaxID))
        Catch ex As Exception
            iFailCount += 1
            LogThisIDE("Error in ExamineNarcStatus: " + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Scans in three phases. It raises or squelches alerts for each NEW status row, marks the
    ''' newest row of each lock whose check-in time has passed as overdue, and squelches overdue
    ''' notifications whose lock has since reported. Each NEW row ends with a status of "OK" or
    ''' "Alerts: ..." built by AppendToStatus. Any error stops the scan, increments iFailCount and
    ''' releases both settings objects in Finally.
    ''' </summary>
    Private Sub ExamineLockStatus()
        Dim joLock As New ZenteBex.JColDLL.jCollection
        Dim fUpLimit As Single, fLoLimit As Single, fTROTemp As Single
        Dim sStat As String = ""
        Dim sFlags As String = ""
        Dim sWasFlags As String = ""
        Dim iWasBatt As Short
        Dim iNID As Integer
        Dim bWasAlarm As Boolean
        Dim bIsAlarm As Boolean
        Dim sPrevLSN As String = ""

        jcObjUnderExam = New ZenteBex.JColDLL.jCollection
        Try
            Dim sSQL As String = "SELECT * FROM LockStatus WHERE Status='NEW' ORDER BY StatusID"
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                While Not rs.EOF
                    ' DoEvents6 is called on each row so the message loop keeps running during
                    ' long scans.
                    DoEvents6()

                    glbLSN = CStr(rs("LockSN").Value)
                    ' Settings are reloaded only when the serial differs from the previous row's.
                    ' Rows come in StatusID order, so interleaved locks reload each time they
                    ' alternate.
                    If glbLSN <> sPrevLSN Then     'hit only once per lock, unless needs true global
                        jcObjUnderExam.ZAP()        '---then jcObjUnderExam contains GLOBAL Alert settings
                        jcObjUnderExam = GetJcObjectFromLocksProxy(glbLSN)    '---alerts/servs only use this jcObj

                        '---hit this once per lock
                        joLock.ZAP()
                        joLock = GetLockAlertsObject() 'gets the active PARCHY with .Alerts(pon) and .AlertRepeats objects
                        sPrevLSN = glbLSN
                    End If

                    ' iStatusID must be set before GetStatusWasVals and SetOverdueTime, and before
                    ' any Notify* call that inserts a notification, because all of them read it.
                    iStatusID = CType(rs("StatusID").Value, Integer)
                    sStatusDate = ShowDate(CDate(rs("InsertDate").Value), True, False)
                    sFlags = CStr(rs("Flags").Value)
                    sStat = ""

                    GetStatusWasVals(sWasFlags, iWasBatt)
                    SetOverdueTime(iStatusID)

                    '---Handle BREAKIN (BOTH NON-NARC AND NARC LOCKS)
                    iNID = GetNotifyIdFromSnType("B")
                    ' Alerts fire on a rising edge only: the current flags show the alarm, the
                    ' previous row's did not, the alert is enabled and no notification exists yet.
                    ' An alarm that persists across rows adds nothing, while a disabled alert adds
                    ' the NC ("not configured") marker to the status.
                    bIsAlarm = GetAlarmStateForTypeFromFlags("B", sFlags)
                    bWasAlarm = GetAlarmStateForTypeFromFlags("B", sWasFlags)
                    If bIsAlarm = True And bWasAlarm = False Then
                        If joLock.qi("Alerts").qi("BreakIn").ii(0) = 1 Then
                            If iNID < 0 Then
                                NotifyBreakin(sStatusDate)
                                AppendToStatus("Breakin", sStat)
                            End If
                        Else    '---BREAKIN ALERT STATE IS ALLOWED TO BE FALSE !BEFORE! OR AFTER! ForceAjar has been set 
                            AppendToStatus("BreakinNC", sStat)
                        End If
                    ElseIf iNID >= 0 And bIsAlarm = False Then
                        NotifyBreakinSquelch(iNID, sStatusDate)
                        AppendToStatus("BreakinSQ", sStat)
                    End If

                    '---Handle AJAR 'A'
                    iNID = GetNotifyIdFromSnType("A")
                    bIsAlarm = GetAlarmStateForTypeFromFlags("A", sFlags)
                    bWasAlarm = GetAlarmStateForTypeFromFlags("A", sWasFlags)
                    If bIsAlarm = True And bWasAlarm = False Then
                        ' Ajar counts as enabled for any value above 0, while BreakIn and
                        ' TempAlert must equal 1.
                        If joLock.qi("Alerts").qi("Ajar").ii(0) > 0 Then
                            If iNID < 0 Then
                                NotifyAjar(CType(rs("AjarPeriod").Value, Integer))
                                AppendToStatus("Door ajar", sStat)
                            End If
                        Else
                            AppendToStatus("AjarNC", sStat)
                        End If
                    ElseIf iNID >= 0 And bIsAlarm = False Then
                        NotifyAjarSquelch(iNID, sStatusDate)
                        AppendToStatus("AjarSQ", sStat)
                    End If

                    '---Handle TEMP 'T'
                    iNID = GetNotifyIdFromSnType("T")
                    bIsAlarm = GetAlarmStateForTypeFromFlags("T", sFlags)
                    bWasAlarm = GetAlarmStateForTypeFromFlags("T", sWasFlags)
                    If bIsAlarm = True And bWasAlarm = False Then
                        If joLock.qi("Alerts").qi("TempAlert").ii(0) = 1 Then
                            If iNID < 0 Then
                                fLoLimit = GetCurrentLoLimit()
                                fUpLimit = GetCurrentHiLimit()
                                ' currtemp is stored in hundredths of a kelvin; for example, 29815
                                ' becomes 298.15.
                                fTROTemp = CSng(rs("currtemp").Value / 100) '--method takes a Single type value for current temp
                                NotifyTemp(fTROTemp, fUpLimit, fLoLimit)
                                AppendToStatus("Temperature", sStat)
                            End If
                        Else
                            AppendToStatus("TemperatureNC", sStat)
                        End If
                    ElseIf iNID >= 0 And bIsAlarm = False Then
                        fLoLimit = GetCurrentLoLimit()
                        fUpLimit = GetCurrentHiLimit()
                        fTROTemp = CSng(rs("currtemp").Value / 100) '--method takes a Single type value for current temp

                        ' The reason is chosen in order. An "n" flag (muted) wins, then a reading
                        ' strictly between the limits, and otherwise the alarm is reported as
                        ' switched off.
                        If InStr(sFlags, "n") > 0 Then
                            NotifyTempSquelch(iNID, fTROTemp, fUpLimit, fLoLimit, "M")
                        ElseIf fTROTemp < fUpLimit And fTROTemp > fLoLimit Then
                            NotifyTempSquelch(iNID, fTROTemp, fUpLimit, fLoLimit, "I")
                        Else
                            NotifyTempSquelch(iNID, fTROTemp, fUpLimit, fLoLimit, "O")
                        End If
                        AppendToStatus("TemperatureSQ", sStat)
                    End If

                    '---Handle BATTERY 'Y'
                    iNID = GetNotifyIdFromSnType("Y")
                    ' BatteryState above 2 (Low or Critical) is an alarm, and below 2 (Excellent
                    ' or Good) re-arms the alert. For example, level 2 (Fair) with the alert
                    ' enabled matches neither branch, so an existing notification and the armed
                    ' flag stay as they are.
                    Dim bAlertEnabled As Boolean = joLock.qi("Alerts").qi("BattAlert").ii(0) > 0
                    Dim bHasNotification As Boolean = (iNID >= 0)
                    Dim bAlarm As Boolean = rs("BatteryState").Value > 2
                    Dim bAlertNow As Boolean = bAlertEnabled And bAlarm
                    Dim bReset As Boolean = rs("BatteryState").Value < 2
                    Dim bGoOK As Boolean = bReset Or Not bAlertEnabled

                    If bAlertNow Then
                        ' The armed flag allows one alert per low-battery episode. It is cleared
                        ' right after sending and set again only when a later row reports a level
                        ' below 2.
                        If Not bHasNotification And BatteryAlertIsArmed() Then
                            NotifyBatt(CType(rs("BatteryState").Value, Short))
                            AppendToStatus("Battery", sStat)
                            ArmBattAlert(False)
                        Else
                            AppendToStatus("BatteryNC", sStat)
                        End If
                    ElseIf bGoOK Then
                        ' With the alert disabled while still in alarm, the existing notification
                        ' is squelched but the status records BatteryNC instead of BatterySQ.
                        If bHasNotification Then
                            NotifyBattSquelch(iNID, CType(rs("BatteryState").Value, Short))
                            If bAlarm Then
                                AppendToStatus("BatteryNC", sStat)
                            Else
                                AppendToStatus("BatterySQ", sStat)
                            End If
                        ElseIf bAlarm Then
                            AppendToStatus("BatteryNC", sStat)
                        End If
                        If bReset Then
                            ArmBattAlert()
                        End If
                    End If

                    ' A row with no alert activity is marked "OK", which also keeps it eligible
                    ' for CleanAndArchive's OK-row cleanup.
                    If sStat = "" Then sStat = "OK"
                    UpdateLockStatusStatus(sStat, iStatusID)
                    rs.MoveNext()
                End While
            End Using

            '---now find un-called-in locks and set their Status and channel messages
            sSQL = "SELECT StatusID, LS.LockSN, OverdueTime, LS.Status FROM LockStatus as LS, " & _
                   "(SELECT MAX(StatusID) as MAXID, LockSN FROM LockStatus WHERE Status<>'NARC' GROUP BY LockSN)LSmax " & _
                   "WHERE LS.StatusID = LSMAX.MAXID AND OverdueTime<GETDATE() AND LS.Status NOT LIKE '%Overdue' AND LS.Status NOT LIKE '%OverdueSQ'"
            ' The query finds the newest non-NARC row per lock whose OverdueTime has passed and
            ' whose status does not already end in Overdue or OverdueSQ. Its existing status is
            ' extended; for example, "OK" becomes "Alerts: Overdue" and "Alerts: Battery" becomes
            ' "Alerts: Battery-Overdue".
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                While Not rs.EOF
                    glbLSN = CStr(rs("LockSN").Value)
                    iStatusID = CType(rs("StatusID").Value, Integer)
                    sStat = CStr(rs("Status").Value)
                    joLock.ZAP()
                    joLock = GetLockAlertsObject() 'gets the active PARCHY with .Alerts(pon) and .AlertRepeats objects
                    If joLock.qi("Alerts").qi("Overdue").ii(0) > 0 Then
                        NotifyOverDue(ShowDate(CDate(rs("OverDueTime").Value), True, False))
                        AppendToStatus("Overdue", sStat)
                    ElseIf Right(sStat, 9) <> "OverdueNC" Then
                        AppendToStatus("OverdueNC", sStat)
                    End If

                    UpdateLockStatusStatus(sStat, iStatusID)
                    rs.MoveNext()
                End While
            End Using

            '---test for Overdue Alert--
            '---now find and squelch called-in locks that were formerly overdue....
            sSQL = "SELECT NotifyID, StatusID FROM Notifications WHERE AlertMore = 'O'"
            ' For each overdue notification, the lock's newest non-NARC row is compared with the
            ' row that raised the alert. A different ID means the lock has reported since, so the
            ' notification is squelched and OverdueSQ is appended to the newest row. For example,
            ' an alert on row 40 with newest row 45 "OK" turns row 45 into "Alerts: OverdueSQ".
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                While Not rs.EOF
                    iNID = CType(rs("NotifyID").Value, Integer)
                    iStatusID = CType(rs("StatusID").Value, Integer)
                    '---09/10/13--- avoids polling 2+ statuses for the same lock
                    glbLSN = GetSnFromStatusID(iStatusID)
                    sSQL = "SELECT TOP 1 MAX(StatusID) as MaxSID, Status FROM LockStatus WHERE LockSN = '" + SqlText(glbLSN) + "' AND Status<>'NARC' GROUP BY Status ORDER BY MaxSID DESC"
                    Using r1 As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                        ' The grouped query ordered by MaxSID DESC returns the highest StatusID
                        ' together with the status of that row.
                        If iStatusID <> r1("MaxSID").Value Then
                            NotifyOverdueSquelch(iNID)
                            sStat = CStr(r1("Status").Value)
                            AppendToStatus("OverdueSQ", sStat)
                            UpdateLockStatusStatus(sStat, r1("MaxSID").Value)
                        End If
                    End Using
                    rs.MoveNext()
                End While
            End Using
        Catch ex As Exception
            iFailCount += 1
            LogThisIDE("ExamineLockStatus Error: " + ex.ToString)
        Finally
            jcObjUnderExam.ZAP()
            jcObjUnderExam = Nothing
            '---04/09/15
            joLock.ZAP()
            joLock = Nothing
        End Try
    End Sub
    Private Sub UpdateLockStatusStatus(newStatus As String, SID As Integer)
        Dim sSQL As String = String.Format("UPDATE LockStatus SET Status = '{0}' WHERE StatusID = {1}", SqlText(newStatus), SID)
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
    End Sub
    ''' <summary>
    ''' Writes the whole settings object back to Locks.jcObject with BattAlertArmed set to 1 or 0.
    ''' It works on a clone of jcObjUnderExam; when the lock has no Alerts list, one is copied from
    ''' the global alerts first. Errors are logged and nothing is written.
    ''' </summary>
    Private Sub ArmBattAlert(Optional bArm As Boolean = True)
        Dim sSQL As String
        Dim jcUpd As New ZenteBex.JColDLL.jCollection
        On Error GoTo errBlock

        '---NOTE: we should already have this Alerts list in our private jcObj variable, built by ExamineLockStatus
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        jcUpd = jcObjUnderExam.clone
        Dim jcAns As New ZenteBex.JColDLL.jCollection
        If Not jcUpd.contains("Alerts") Then
            jcAns = upd.GetGlobalAlertsObject()
            jcUpd.AddList("Alerts", jcAns.qi("Alerts").clone)
            jcAns = Nothing
        End If
        upd = Nothing
        If bArm Then
            jcUpd.qi("Alerts").qi("BattAlertArmed").i = 1
        Else
            jcUpd.qi("Alerts").qi("BattAlertArmed").i = 0
        End If

        ' Only the Locks row is updated. The in-memory jcObjUnderExam is not changed by this
        ' method.
        sSQL = "UPDATE Locks SET jcObject='" & SqlText(jcUpd.dumpString()) & "' WHERE LockSN='" & SqlText(glbLSN) & "'"
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        jcUpd.ZAP()
        jcUpd = Nothing
        Exit Sub

errBlock:
        LogThisIDE("ArmBattAlert Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns True only when the lock's merged alert settings hold BattAlertArmed equal to 1. Any
    ''' error returns False, which suppresses the battery alert.
    ''' </summary>
    Private Function BatteryAlertIsArmed() As Boolean
        Dim joLock As New ZenteBex.JColDLL.jCollection
        On Error GoTo errBlock
        BatteryAlertIsArmed = False
        joLock = GetLockAlertsObject()
        If joLock.qi("Alerts").qi("BattAlertArmed").ii(1) = 1 Then BatteryAlertIsArmed = True
        joLock.ZAP()
        Exit Function

errBlock:
        LogThisIDE("BatteryAlertIsArmed Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Function
    End Function
    ''' <summary>
    ''' Returns an empty string when the row does not exist or the lookup fails.
    ''' </summary>
    Private Function GetSnFromStatusID(sSID As Integer) As String
        Try
            GetSnFromStatusID = GetSqlString("SELECT LockSN FROM LockStatus WHERE StatusID=" + CStr(sSID))
        Catch ex As Exception
            GetSnFromStatusID = ""
        End Try
    End Function
    ''' <summary>
    ''' String counterpart of GetSqlScalar. It returns the first column of the first row and throws,
    ''' with the query appended, when there is no row or the value is NULL.
    ''' </summary>
    Public Function GetSqlString(sSQL As String) As String
        Try
            Dim rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
            If rs.EOF Then
                rs.Close()
                Throw New NullReferenceException("FYI - Empty recordset")
            Else
                If IsNull6(rs(0).Value) Then
                    rs.Close()
                    Throw New NullReferenceException("FYI - NULL value returned")
                Else
                    GetSqlString = Convert.ToString(rs(0).Value)
                    rs.Close()
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message + " in GetSqlString on query:" + vbCrLf + " --> " + sSQL)
        End Try
    End Function

    ''' <summary>
    ''' The default is assigned first, so a missing TempList or any error returns it. MaxK is stored
    ''' in hundredths of a kelvin; for example, 47215 becomes 472.15.
    ''' </summary>
    Public Function GetCurrentHiLimit() As Single
        GetCurrentHiLimit = 472.15!     'default range - 199F
        On Error GoTo errBlock
        Dim joLock As New ZenteBex.JColDLL.jCollection
        joLock = GetLockObjectProxy(glbLSN, "WAS")
        If joLock.contains("TempList") Then GetCurrentHiLimit = CSng(joLock.qi("TempList").qi("MaxK").ii(47215) / 100)
        joLock = Nothing
        Exit Function

errBlock:
        LogThisIDE("GetCurrentHiLimit Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Function
    End Function
    ''' <summary>
    ''' Same pattern as GetCurrentHiLimit for MinK; for example, a stored 7415 becomes 74.15 K.
    ''' </summary>
    Public Function GetCurrentLoLimit() As Single

        GetCurrentLoLimit = 74.15!      '---default range - NEGATIVE 199F
        On Error GoTo errBlock
        Dim joLock As New ZenteBex.JColDLL.jCollection
        joLock = GetLockObjectProxy(glbLSN, "WAS")
        If joLock.contains("TempList") Then GetCurrentLoLimit = CSng(joLock.qi("TempList").qi("MinK").ii(7415) / 100)
        joLock.ZAP()
        joLock = Nothing
        Exit Function

errBlock:
        LogThisIDE("GetCurrentLoLimit Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Function
    End Function
    ''' <summary>
    ''' Builds the effective alert settings for the current lock. Alerts with Global equal to 1 get
    ''' the global alerts merged with the lock's object through jcUnion. Other Alerts lists are
    ''' copied from the lock alone. A lock without Alerts gets the global object. The caller always
    ''' receives a clone; on error it gets a clone of whatever was built, possibly an empty
    ''' collection.
    ''' </summary>
    Private Function GetLockAlertsObject() As ZenteBex.JColDLL.jCollection
        On Error GoTo errBlock
        Dim joLock As New ZenteBex.JColDLL.jCollection
        Dim upd As New ZenteBex.lvupdate.clsUpdate

        If jcObjUnderExam.contains("Alerts") Then
            If jcObjUnderExam.qi("Alerts").qi("Global").ii(1) = 1 Then
                joLock = upd.GetGlobalAlertsObject()
                ' BattAlertArmed is removed from the global copy before the union, so the global
                ' object contributes no value for that key.
                joLock.qi("Alerts").removeName("BattAlertArmed")
                joLock = upd.jcUnion(joLock, jcObjUnderExam) '-----this call cLONES the joLock root child query everytime called
            Else ' set joLock to object with children HL, Alerts, AlertRepeats, ForceAjar and deep clone them from jcObjUnderExam
                joLock.AddList("Alerts", jcObjUnderExam.qi("Alerts").clone)
            End If
        Else
            joLock = upd.GetGlobalAlertsObject()
        End If
L0:
        upd = Nothing
        GetLockAlertsObject = joLock.clone
        joLock.ZAP()
        joLock = Nothing
        Exit Function

errBlock:
        LogThisIDE("Error in GetLockAlertsObject: " + CStr(Err.Number) + " " + Err.Description)
        Resume L0
    End Function

    ''' <summary>
    ''' Works on the format built by MakeRepeatString. For example, "REPEATL1T2M5L2T1M10L3T1M15" at
    ''' level 1 with no setting becomes "REPEATL1T1M5L2T1M10L3T1M15". A level whose count falls
    ''' below 1 is passed to the next level with "-1", which keeps that level's count as read. At
    ''' level 3 a count below 1 returns "COMPLETE". Errors return Nothing.
    ''' </summary>
    Public Function SetRepeatLevelTimes(ByVal sRepeatString As String, ByVal iLevel As Short, Optional sNewTimesSetting As String = "") As String
        'PURPOSE:   Return sRepeatString with 1 subtracted from level iLevel TimesRepeat value,
        '           if sNewTimesSetting = "", and SET TO sNewTimesSetting if sNewTimesSetting<>"".
        '           Also, return the Squelch code if sNewTimesSetting = "" and TimesRepeat at iLevel
        '           is currently 1 for iLevel #3. NOTE: we DO NOT ZERO OUT THE MINS VALUE

        'PARAMTERS  sRepeatString = The Status field value from LockStatus
        '           iLevel = the current NTF_LEVEL, 1 to 3
        '           sNewTimesSetting = either a null string or the value to be assigned to iLevel
        '               Repeat's TimesRepeat value

        'RETURN     sNewRepeatString = see PURPOSE above

        Dim i As Short
        Dim sSQL As String = ""
        Dim sTemp As String = ""
        Dim sNewRepeat As String = ""
        Dim sOutString As String = ""
        On Error GoTo errBlock

        ' Level 0 means no level has a count left, as reported by GetCurrentNotifyLevel, so the
        ' notification is complete.
        If iLevel = 0 Then
            sOutString = "COMPLETE"     '---Complete for all repeat "X" records
            SetRepeatLevelTimes = sOutString
            Exit Function
        End If

        ' For level 1 in the example, "L1" is at position 7 and the next "T" is at 9. The next "M"
        ' is at 11, so the count is the text between them ("2").
        i = InStr(1, sRepeatString, "L" + CStr(iLevel), CompareMethod.Binary)   'set i to "L#"
        i = InStr(i, sRepeatString, "T", CompareMethod.Binary)  'set i to "T*"...
        Dim iTimesLoc As Short = i                              '---reset i to location of subsequent "M" pointer
        Dim iEndLoc As Short = InStr(i, sRepeatString, "M", CompareMethod.Binary)   'set iEndLoc to "M*"
        sNewRepeat = Left(sRepeatString, iTimesLoc)   '---"REPEATL1T"
        Dim sNewMins As String = Mid(sRepeatString, iEndLoc)  '---"M5L2T1M5"

        Dim iTimesRepeat As Short
        ' An empty setting decrements the count. A negative setting keeps the count as read, which
        ' is used when carrying over to the next level. Any other value replaces the count;
        ' GetDevicesToNotifyRS passes "0" to skip a level with no recipients.
        If sNewTimesSetting = "" Then 'Decrement Repeat
            iTimesRepeat = CType(Mid(sRepeatString, iTimesLoc + 1, iEndLoc - iTimesLoc - 1), Short) - 1
        ElseIf CType(sNewTimesSetting, Short) < 0 Then
            iTimesRepeat = CType(Mid(sRepeatString, iTimesLoc + 1, iEndLoc - iTimesLoc - 1), Short) 'do nothing
        Else 'sNewTimesSetting is > -1, so SET IT
            iTimesRepeat = CType(sNewTimesSetting, Short)
        End If

        ' Example carry-over: "REPEATL1T1M5..." at level 1 decrements to 0 and recurses with
        ' "REPEATL1T0M5L2T1M10L3T1M15" at level 2. Level 2 keeps its 1, and that string is
        ' returned.
        If iTimesRepeat < 1 And iLevel = 3 Then 'complete - we are done sending lvl 3
            sOutString = "COMPLETE"
        ElseIf iTimesRepeat < 1 Then 'now we must set Mins count for check and also the status string
            sOutString = SetRepeatLevelTimes(sNewRepeat + "0" + sNewMins, iLevel + 1, "-1")
        Else 'status is REPEAT so set iTimesRepeat
            sOutString = sNewRepeat + CStr(iTimesRepeat) + sNewMins
        End If
        SetRepeatLevelTimes = sOutString
        Exit Function

errBlock:
        LogThisIDE("SetRepeatLevelTimes Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the first level from 1 to 3 whose times count is nonzero, or 0 when none is. For
    ''' example, "REPEATL1T0M5L2T1M10L3T1M15" gives 2, and "SQUELCH" or "COMPLETE" give 0.
    ''' </summary>
    Public Function GetCurrentNotifyLevel(ByVal sRepeatStr As String) As Short
        Dim iLvl As Short = 1
        Dim bFound As Boolean

        While iLvl < 4 And Not bFound
            If GetLevelRepeatVal(sRepeatStr, iLvl, "T") Then
                bFound = True
            Else
                iLvl += 1
            End If
        End While
        If iLvl = 4 Then
            Return 0
        Else
            Return iLvl
        End If
    End Function
    ''' <summary>
    ''' Reads one field of a level from the REPEAT string. T is the digits between that level's T
    ''' and the next M. For levels 1 and 2, M runs up to the next L; level 3's M runs to the end.
    ''' For example, level 2 "M" of "REPEATL1T2M5L2T1M10L3T1M15" is 10. Errors are logged and return
    ''' 0.
    ''' </summary>
    Public Function GetLevelRepeatVal(ByVal sRepeatString As String, ByVal iLevel As Short, ByVal sParam As String) As Short
        'PURPOSE:   Parse and return Times or Mins subfield(sPARAM, where "T" or "M") from Level iLevel
        'PARAMTERS  sRepeatString = The Status column contents from the appropriate LockStatus record
        '           iLevel = the Notification Level requested
        '           sPARAM = either Times Repeat or Mins until next repeat ("T" or "M")

        'RETURN     The appropriate MINS or TIMES value from sRepeatString

        Dim sSQL As String = "" 'for debugging only
        Dim i As Short
        Dim iTemp As Short
        On Error GoTo errBlock

        ' Strings without REPEAT, such as SQUELCH or COMPLETE, return 0 for every level and field.
        If InStr(1, sRepeatString, "REPEAT", CompareMethod.Binary) = 0 Then
            Return 0
        End If

        i = InStr(1, sRepeatString, "L" + CStr(iLevel), CompareMethod.Binary)
        If sParam = "T" Then
            i = InStr(i, sRepeatString, "T", CompareMethod.Binary)
            iTemp = InStr(i, sRepeatString, "M", CompareMethod.Binary)
            GetLevelRepeatVal = CType(Mid(sRepeatString, i + 1, iTemp - i - 1), Short)
        ElseIf iLevel = 3 Then
            i = InStr(i, sRepeatString, "M", CompareMethod.Binary)
            GetLevelRepeatVal = CType(Mid(sRepeatString, i + 1), Short)
        Else
            i = InStr(i, sRepeatString, "M", CompareMethod.Binary)
            iTemp = InStr(i, sRepeatString, "L", CompareMethod.Binary)
            GetLevelRepeatVal = CType(Mid(sRepeatString, i + 1, iTemp - i - 1), Short)
        End If
        Exit Function

errBlock:
        LogThisIDE("GetLevelRepeatVal Error: " + CStr(Err.Number) + ":" + Err.Description + " Rstr:" + sRepeatString + " Lvl:" + CStr(iLevel) + " Param:" + sParam)
        Err.Clear()
        Exit Function
    End Function
    ''' <summary>
    ''' Builds "REPEAT" followed by L, T and M groups for levels 1 to 3 from the AlertRepeats
    ''' values. For example, times 2,1,1 and minutes 5,10,15 give "REPEATL1T2M5L2T1M10L3T1M15". On
    ''' error it returns Nothing, which InsertNotifications turns into an empty Status.
    ''' </summary>
    Private Function MakeRepeatString() As String
        'PURPOSE:   Build the REPEAT string from the current collection of ALERTREPEAT times
        'PARAMTERS  none
        'RETURN     sRepStr = Repeat string for Notifications table
        Dim i As Short
        On Error GoTo errBlock

        Dim joLock As New ZenteBex.JColDLL.jCollection
        Dim bldStr As New System.Text.StringBuilder("REPEAT", 40)
        joLock = GetLockAlertsObject() 'gets the active PARCHY with .Alerts(pon) and .AlertRepeats objects
        joLock = joLock.qi("Alerts").qi("AlertRepeats").clone  '---work on a copy of the AlertRepeats object
        For i = 1 To 3
            bldStr.Append("L" + CStr(i))
            bldStr.Append("T" + CStr(joLock.qi("TimesLevel" + CStr(i)).i))
            bldStr.Append("M" + CStr(joLock.qi("MinsLevel" + CStr(i)).i))
        Next i
        MakeRepeatString = bldStr.ToString
        joLock.ZAP()
        joLock = Nothing
        Exit Function

errBlock:
        LogThisIDE("MakeRepeatString Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the open (Archived=0) history session of the current lock. When the lookup throws,
    ''' for any reason, a new session is created with a GUID from clsUpdate and the lock's name, and
    ''' that GUID is returned.
    ''' </summary>
    Private Function GetHistoryLogID() As String
        GetHistoryLogID = ""
        Try
            GetHistoryLogID = GetSqlString(String.Format("SELECT SessionID FROM EntryLogHistory WHERE LockSN='{0}' AND Archived=0", SqlText(glbLSN)))
        Catch ex As Exception
            Dim upd As New ZenteBex.lvupdate.clsUpdate
            GetHistoryLogID = upd.GetGUID
            Dim sSQL As String = String.Format("INSERT INTO EntryLogHistory (SessionID,DateTimeRead,Archived,LockSN,Lockname) VALUES('{0}', GETDATE(), 0, '{1}','{2}')", SqlText(GetHistoryLogID), SqlText(glbLSN), SqlText(upd.GetLockNameFromSN(glbLSN)))
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)
            upd = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Creates a notification for the current status row with its RepeatTime set to now, so it is
    ''' due on this cycle's send pass. The type letter stored in AlertMore (B, A, T, Y or O) is what
    ''' GetNotifyIdFromSnType later uses to find it for squelching. Callers must set glbLname first,
    ''' which every Notify* method does.
    ''' </summary>
    Private Sub InsertNotifications(sSubject As String, sBody As String, sType As String)
        Dim sSQL As String = ""
        Dim sRepeatString As String = ""
        Dim sSessionID As String = ""
        On Error GoTo errBlock
        sRepeatString = MakeRepeatString()
        sSQL = String.Format("INSERT INTO Notifications (StatusID, FirstSent, Subject, Body, RepeatTime, Status, AlertMore) VALUES({0}, GETDATE(), '{1}', '{2}', GETDATE(), '{3}','{4}')", iStatusID, SqlText(sSubject), SqlText(sBody), SqlText(sRepeatString), SqlText(sType))
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        ' Locks whose name lookup failed get the notification row but no EntryLog entry.
        If glbLname = "UNKNOWN" Then Exit Sub   '---don't log unknown lock's notifications

        '---insert a EntryLog record (no Comms alerts for deleted locks or never-regged locks! )
        sSessionID = GetHistoryLogID()
        ' The entry log records the alert as "<subject> SENT" under the lock's open history
        ' session.
        sSQL = String.Format("INSERT INTO EntryLog (SessionID, LockSN, UserName, TypeofAccess, AccessCodeUsed, Status, StatusCode, ExtraData, DateOfEntry, TimeOfEntry) VALUES('{0}','{1}','N/A','N/A','N/A','{2} SENT', '00','',GETDATE(),GETDATE())", SqlText(sSessionID), SqlText(glbLSN), SqlText(sSubject))
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        Exit Sub

errBlock:
        LogThisIDE("InsertNotifications Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs once for each due notification, before its devices are queried with AvailableNow = 1.
    ''' Every recipient is rewritten: 0 when NotifyOf lacks the alert code, 1 for codes containing
    ''' X, and otherwise the result of the weekly schedule check in RecipAvailable.
    ''' </summary>
    Private Sub UpdateRecipAvailableNow(alertTypeCode As String)
        '---LIMIT ACCESS TO THIS SECTION TO AVOID LOCKING WHILE EDITING lvSetup, RegistrationControl, etc.
        Dim rs As New ADORecordset
        Dim sSQL As String = ""
        Dim iRID As Integer
        On Error GoTo errBlock
        sSQL = "SELECT RecipID, Availability, NotifyOf FROM Recipients"
        rs = ADOExtension.ExecuteQuery(db, sSQL)
        While Not rs.EOF
            If InStr(1, CStr(rs("NotifyOf").Value), alertTypeCode, CompareMethod.Binary) > 0 Then
                ' Codes containing X, such as the narc-expiration codes "X(07)", skip the schedule
                ' and always make the recipient available.
                If InStr(1, alertTypeCode, "X", CompareMethod.Binary) > 0 Then
                    '---for SPECIAL_IDs only
                    sSQL = String.Format("UPDATE Recipients SET AvailableNow = 1 WHERE RecipID = {0}", CInt(rs("RecipID").Value))

                Else
                    If RecipAvailable(CStr(rs("Availability").Value)) Then
                        sSQL = String.Format("UPDATE Recipients SET AvailableNow = 1 WHERE RecipID = {0}", CInt(rs("RecipID").Value))
                    Else
                        sSQL = String.Format("UPDATE Recipients SET AvailableNow = 0 WHERE RecipID = {0}", CInt(rs("RecipID").Value))
                    End If
                End If
            Else
                sSQL = String.Format("UPDATE Recipients SET AvailableNow = 0 WHERE RecipID = {0}", CInt(rs("RecipID").Value))
            End If
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        Exit Sub

errBlock:
        LogThisIDE("UpdateRecipAvailableNow Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Starts a new list when the status is empty or "OK" and otherwise joins with a dash. For
    ''' example, "OK" plus "Breakin" gives "Alerts: Breakin", and adding "Door ajar" gives "Alerts:
    ''' Breakin-Door ajar".
    ''' </summary>
    Private Sub AppendToStatus(sAdd As String, ByRef sWas As String)
        If sWas = "" Or sWas = "OK" Then
            sWas = "Alerts: " + sAdd
        Else
            sWas += "-" + sAdd
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' sAvail holds one 10-character slot per weekday, with Sunday's 8 characters starting at
    ''' position 3: HHMM start followed by a 4-digit duration in minutes. For example, a Monday
    ''' value of "08000480" means 08:00 for 480 minutes, so 10:30 (630) lies between 480 and 960 and
    ''' returns True. Both bounds are exclusive. Errors return False.
    ''' </summary>
    Private Function RecipAvailable(sAvail As String) As Boolean
        Dim sTime As String = ""
        Dim iDow As Short
        Dim iCurrT As Short
        Dim iStartT As Short
        Dim iFinT As Short
        Dim iNdow As Short
        Dim sToday As String = ""
        Dim sYesterday As String = ""
        On Error GoTo errBlock

        sTime = TimeString
        iDow = Weekday6(CDate(DateString), FirstDayOfWeek.Sunday) - 1 '-----SUNDAY = 0 ..... SATURDAY = 6 (gets base 0 value)
        '---first see if we are within todays times, or todayONLY (Sun - Tues)...
        sToday = Mid(sAvail, iDow * 10 + 3, 8) '---based on 0 base above
        ' Sunday's previous day wraps around to Saturday's slot (6).
        If iDow = 0 Then '-----Handle "SATURDAY"
            iNdow = 6
        Else
            iNdow = iDow - 1
        End If
        sYesterday = Mid(sAvail, iNdow * 10 + 3, 8)

        ' "00001440" means available all day. A zero duration returns False at once.
        If sToday = "00001440" Then Return True 'We good for ALL DAY TODAY, LEAVE!
        If Right(sToday, 4) = "0000" Then Return False 'Not in business

        '---If here, we are within duration of sToday, if current start of availability
        Dim iPos As Short = InStr(1, sTime, ":", CompareMethod.Binary)
        Dim iPos2 As Short = InStr(iPos + 1, sTime, ":", CompareMethod.Binary)
        Dim iHours As Short
        Dim iMins As Short
        iHours = CType(Left(sTime, iPos - 1), Short)
        iMins = CType(Mid(sTime, iPos + 1, iPos2 - iPos - 1), Short)
        iCurrT = CType(iHours * 60, Short) + iMins

        iStartT = CType(Left(sToday, 2) * 60, Short) + CType(Mid(sToday, 3, 2), Short)
        iFinT = iStartT + CType(Right(sToday, 4), Short)

        ' The current time is compared in minutes since midnight, built from the hours and minutes
        ' of TimeString.
        If iCurrT > iStartT And iCurrT < iFinT Then Return True 'we are active today and active NOW!
        '---If here, we are not currently within NOW() today. now see if we set to start tonight....
        iStartT = CType(Left(sYesterday, 2) * 60, Short) + CType(Mid(sYesterday, 3, 2), Short)
        ' Yesterday's window counts only when it runs past midnight. For example, "22000480"
        ' starts at 1320 and ends at 1800, so 02:00 (120) is before 1800 - 1440 = 360 and the
        ' recipient is available.
        iFinT = iStartT + CType(Right(sYesterday, 4), Short)
        '---if tomorrow not overnight, and start is > now, it is now false, we may hit the first IF
        '   and return per today, so we don't check rollover
        If iFinT < 1440 Then Return False
        '---if iWkCurT < iFinT here, we are tonight, where iStartT = 1440 + (TOTAL_MINS - ENDMINS) and iWkCurT= REALMINS + 1440
        If iCurrT < iFinT - 1440 Then Return True
        '---if we get here it's false
        Return False

errBlock:
        LogThisIDE("RecipAvailable Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
    End Function
    ''' <summary>
    ''' Narc locks get the "Key Override" wording, and the others get "unauthorized entry". Both
    ''' store alert type B.
    ''' </summary>
    Private Sub NotifyBreakin(sBreakInTime As String)
        Dim sSubject As String
        Dim sBody As String
        SetLockNameFromSN()
        If isNarcLock(glbLSN) Then
            sBody = "Lock: " + glbLname + " reported Key Override Entry " + sBreakInTime
            sSubject = "LockView Alert: Key Override Entry"
        Else
            sBody = "Lock: " + glbLname + " reported unauthorized entry " + sBreakInTime
            sSubject = "LockView Alert: Unauthorized Entry"
        End If
        InsertNotifications(sSubject, sBody, "B")
    End Sub
    ''' <summary>
    ''' Stores alert type O, which the overdue squelch pass in ExamineLockStatus searches for.
    ''' </summary>
    Private Sub NotifyOverDue(sTime As String)
        Dim sSubject As String = "LockView Alert: Lock Overdue for Check-In"
        Dim sBody As String = ""
        SetLockNameFromSN()
        sBody = "Lock: " + glbLname + " is overdue for check-in as of " + sTime
        InsertNotifications(sSubject, sBody, "O")
    End Sub
    ''' <summary>
    ''' The period comes from the status row's AjarPeriod column and is reported in seconds.
    ''' </summary>
    Private Sub NotifyAjar(iPeriod As Integer)
        Dim sSubject As String = "LockView Alert: Door is Ajar"
        Dim sBody As String = ""
        SetLockNameFromSN()
        sBody = "Lock: " + glbLname + " reports the door was left ajar for over " + CStr(iPeriod) + " seconds."
        InsertNotifications(sSubject, sBody, "A")
    End Sub
    Private Sub NotifyTemp(iTempIs As Single, iUpLimit As Single, iLowLimit As Single)
        Dim sSubject As String = ""
        Dim sBody As String = ""
        SetLockNameFromSN()
        ' Out-of-range readings produce a probe-failure alert. Otherwise the current temperature
        ' and both limits are converted from Kelvin to the lock's unit, as in NotifyTempSquelch.
        If iTempIs < 100.01 Or iTempIs > 652.79 Then
            sSubject = "LockView Alert: Temperature Probe Failure"
            sBody = "Lock: " + glbLname + " : Indicates the temperature probe has failed"
        Else
            Dim upd As New ZenteBex.lvupdate.clsUpdate
            sSubject = "LockView Alert: Temperature Outside of Limits"
            If GetTempUnitFromSN(glbLSN) = "C" Then
                sBody = "Lock: " + glbLname + " : Current Temp " + upd.FormatToTenths(iTempIs - 273.15) + "C : Limits are " + upd.FormatToTenths(iLowLimit - 273.15) + "C to " + upd.FormatToTenths(iUpLimit - 273.15) + "C."
            Else
                sBody = "Lock: " + glbLname + " : Current Temp " + upd.FormatToTenths(ConvertTempFromTo(iTempIs, "K", "F")) + "F : Limits are " + upd.FormatToTenths(ConvertTempFromTo(iLowLimit, "K", "F")) + "F to " + upd.FormatToTenths(ConvertTempFromTo(iUpLimit, "K", "F")) + "F."
            End If
            sBody += vbCrLf + "The alarm must be reset at the lock to end alerts."
        End If
        InsertNotifications(sSubject, sBody, "T")
    End Sub
    ''' <summary>
    ''' Battery alerts store type Y and report the level as text; for example, 3 is shown as "Low".
    ''' </summary>
    Private Sub NotifyBatt(iBatt As Short)
        Dim sSubject As String = "LockView Alert: Battery State"
        Dim sBody As String = ""
        Dim sBatt As String = ""

        SetLockNameFromSN()
        sBatt = GetBattTextFromLevel(iBatt)

        sBody = "Lock: " + glbLname + " battery level has fallen to " + sBatt + "."
        InsertNotifications(sSubject, sBody, "Y")
    End Sub
    ''' <summary>
    ''' Levels 0 to 4 map to names, and any other number is returned as its digits.
    ''' </summary>
    Private Function GetBattTextFromLevel(iBatt As Short) As String
        Select Case iBatt
            Case 0
                Return "Excellent"
            Case 1
                Return "Good"
            Case 2
                Return "Fair"
            Case 3
                Return "Low"
            Case 4
                Return "Critical"
            Case Else
                Return iBatt.ToString
        End Select
    End Function
    ''' <summary>
    ''' Posts the alert to the "LockView App" recipient as a message box stored under the
    ''' DbAlertMsgBox key, which DoYourThing deletes at the start of each cycle. Returns True when
    ''' posted, and False when there is no connection, no matching recipient, the level is too low,
    ''' or an error occurs.
    ''' </summary>
    Private Function NotifyLockView(theType As NOTIFY_TYPE, sLockSN As String, sSubject As String, sBody As String, sStatus As String) As Boolean
        Try
            If db Is Nothing Then Return False

            'Install code as THE NEW LockView App will define subject and body and make the call from the recipient list
            Dim sSQL As String
            ' EFI and narc types go to any undeleted LockView App recipient, while Alert and Test
            ' require it to be global or linked to the lock.
            If theType = NOTIFY_TYPE.EFI OrElse theType = NOTIFY_TYPE.NarcAlert OrElse theType = NOTIFY_TYPE.NarcExpire Then
                '---always to ALL LockView App recipients
                sSQL = "SELECT * FROM Recipients WHERE RecipName='LockView App' AND Deleted=0"
            Else    '---Alert or Test
                sSQL = String.Format("SELECT * FROM Recipients WHERE RecipName='LockView App' AND Deleted=0 AND (Global=1 OR RecipID IN(SELECT RecipID FROM LockRecip WHERE LockSN = '{0}'))", SqlText(sLockSN))
            End If
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                ' Only the first matching row is checked, and it must be available now.
                If Not rs.EOF AndAlso CType(rs("AvailableNow").Value, Boolean) Then 'at least 1 to notify
                    Dim upd As New ZenteBex.lvupdate.clsUpdate
                    If InStr(sStatus, "SQUELCH") > 0 Then
                        upd.DbKeysMsgBox(sBody, 0, sSubject, "DbAlertMsgBox")
                        Return True
                    Else
                        ' A squelch always posts. Other alerts post only once the current repeat
                        ' level reaches the recipient's NotifyLevel.
                        If GetCurrentNotifyLevel(sStatus) >= rs("NotifyLevel").Value Then
                            upd.DbKeysMsgBox(sBody, 0, sSubject, "DbAlertMsgBox")
                            Return True
                        End If
                    End If
                End If
            End Using
        Catch ex As Exception
            LogThisIDE("Error in NotifyLockview: " + ex.ToString)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Narc and expiration notifications use StatusID values from SPECIAL_ID instead of a
    ''' LockStatus row. They get the fixed string "REPEATL1T0M0L2T0M0L3T1M5", so
    ''' GetCurrentNotifyLevel reports level 3. One send decrements level 3 to 0, which
    ''' SetRepeatLevelTimes turns into COMPLETE. Errors are logged only.
    ''' </summary>
    Private Sub InsertNarcNotification(specialID As SPECIAL_ID, sSubject As String, sBody As String, sAlertType As String)
        'woulda made sense for new tables to be recorded with their PK values....
        Try
            Dim sSQL As String = ""
            sSQL = String.Format("INSERT INTO Notifications (StatusID, FirstSent, Subject, Body, RepeatTime, Status, AlertMore) VALUES({0},{1},'{2}','{3}',{1},'{4}','{5}')", CInt(specialID), "GETDATE()", SqlText(sSubject), SqlText(sBody), "REPEATL1T0M0L2T0M0L3T1M5", SqlText(sAlertType))
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        Catch ex As Exception
            LogThisIDE("InsertNarcNotification Error: " + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when at least one recipient's NotifyOf contains the code; for example, "X(07)"
    ''' matches any NotifyOf containing that text.
    ''' </summary>
    Private Function AnyResponderCares(notifyCode As String) As Boolean
        '---this routine could snatch BOTH the NotifyID and the "Segmented" name list, if
        '   the Message Name is ever to be prepended to the subject
        If GetSqlScalar(String.Format("SELECT COUNT(*) FROM Recipients WHERE CHARINDEX('{0}', NotifyOf, 1) > 0", SqlText(notifyCode))) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs only after the stored due time has passed. On success the next run is set for 07:54
    ''' tomorrow. An error leaves the due time unchanged, so the check repeats on the next cycle. A
    ''' missing key, or a due time more than 48 hours past today's midnight, is reset to the normal
    ''' schedule.
    ''' </summary>
    Private Sub ExamineNarcExpiration()
        Dim keydue As Date = GetActionDueDate(ACTION_DUE.NarcExpiration)
        If Date.Now > keydue Then   'NOTE: should NOT let 48 hours elapse between checks
            Try
                Dim sSQL As String = "SELECT TagNumber, ExpirationDate, DATEDIFF(D,GETDATE(),ExpirationDate) AS DaysTil FROM Drugs WHERE ExpirationDate IS NOT NULL AND ExpirationDate >= GETDATE() ORDER BY DaysTil"
                Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                    While Not rs.EOF
                        Dim body As System.Text.StringBuilder
                        ' Day counts are padded to two digits: 7 becomes "X(07)", 12 stays
                        ' "X(12)", and 120 gives "X(120)".
                        Dim daysTil As String = CStr(rs("DaysTil").Value)
                        Dim notifyCode As String
                        If daysTil.Length = 1 Then
                            notifyCode = "X(0" + daysTil + ")"
                        Else
                            notifyCode = "X(" + daysTil + ")"
                        End If

                        ' Rows are ordered by DaysTil. When someone wants this day count, all tags
                        ' with the same count are collected into one notification body. Otherwise
                        ' only this row is skipped, and the next row with the same count is
                        ' checked again.
                        If AnyResponderCares(notifyCode) Then
                            body = New System.Text.StringBuilder
                            body.AppendLine("Narc(s) expiring in " + daysTil + " days:")
                            While Not rs.EOF AndAlso daysTil = rs("DaysTil").Value
                                body.AppendLine(CStr(rs("TagNumber").Value))
                                rs.MoveNext()
                            End While

                            '---add Notifications entry
                            InsertNarcNotification(SPECIAL_ID.NarcExpire, "Expiring Narcs", body.ToString(), notifyCode)
                        Else
                            '---just skip this Tag and keep looking for one a responder cares about
                            rs.MoveNext()
                        End If
                    End While
                End Using
                ' Reached only when the whole scan completed without an exception.
                SetActionDueDate(ACTION_DUE.NarcExpiration, 7.9)
            Catch ex As Exception
                LogThisIDE("Error examining Narc Expiration: " + ex.ToString)
                iFailCount += 1
            End Try
        ElseIf keydue = BOGUSDATE OrElse keydue > System.DateTime.Today.AddHours(48) Then
            ' Keeps the schedule sane when no due date exists or the stored one lies too far
            ' ahead.
            SetActionDueDate(ACTION_DUE.NarcExpiration, 7.9)
        End If
    End Sub

    ''' <summary>
    ''' Loads the SMTP and SMS provider rows once and processes each notification type in turn:
    ''' Alert, Test, EFI, NarcAlert, then NarcExpire. A missing provider row leaves its recordset at
    ''' EOF, which SendDueNotifications uses to decide whether anything can be sent.
    ''' </summary>
    Private Sub SendNotifications()
        Try
            Using rsSMTP As ADORecordset = ADOExtension.ExecuteQuery(db, "SELECT * FROM ServiceProviders WHERE ProviderName='SMTP Server'")
                Using rsTele As ADORecordset = ADOExtension.ExecuteQuery(db, "SELECT * FROM ServiceProviders WHERE ProviderName='TeleMessage'")

                    Using rs As ADORecordset = GetNotificationsDueRS(NOTIFY_TYPE.Alert)
                        SendDueNotifications(NOTIFY_TYPE.Alert, rs, rsTele, rsSMTP)
                    End Using

                    Using rs As ADORecordset = GetNotificationsDueRS(NOTIFY_TYPE.Test)
                        SendDueNotifications(NOTIFY_TYPE.Test, rs, rsTele, rsSMTP)
                    End Using

                    Using rs As ADORecordset = GetNotificationsDueRS(NOTIFY_TYPE.EFI)
                        SendDueNotifications(NOTIFY_TYPE.EFI, rs, rsTele, rsSMTP)
                    End Using

                    Using rs As ADORecordset = GetNotificationsDueRS(NOTIFY_TYPE.NarcAlert)
                        SendDueNotifications(NOTIFY_TYPE.NarcAlert, rs, rsTele, rsSMTP)
                    End Using

                    Using rs As ADORecordset = GetNotificationsDueRS(NOTIFY_TYPE.NarcExpire)
                        SendDueNotifications(NOTIFY_TYPE.NarcExpire, rs, rsTele, rsSMTP)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            LogThisIDE("SendNotifications Error: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' For each due row, it refreshes recipient availability and gets the device list, which also
    ''' advances and saves the notification's repeat status. When at least one provider exists, it
    ''' records and sends to each device, then moves RepeatTime forward. Errors are logged per
    ''' device and per row, and the loop always moves on.
    ''' </summary>
    Private Sub SendDueNotifications(theType As NOTIFY_TYPE, rsDue As ADORecordset, rsSMS As ADORecordset, rsSMTP As ADORecordset)
        Dim iNotifyID As Integer
        Dim sSubject As String = ""
        Dim sBody As String = ""
        While Not rsDue.EOF
            Try
                DoEvents6()
                iNotifyID = CType(rsDue("NotifyID").Value, Integer)
                ' Availability must be recomputed for this row's alert code before the device
                ' query, which filters on AvailableNow = 1.
                UpdateRecipAvailableNow(CStr(rsDue("AlertMore").Value))
                Dim sSQL As String

                Using rsSendTo As ADORecordset = GetSendToRS(theType, rsDue)
                    ' With neither provider configured, no device is contacted, but the status
                    ' change already made by GetSendToRS and the RepeatTime update below still
                    ' happen.
                    If Not rsSMS.EOF OrElse Not rsSMTP.EOF Then
                        While Not rsSendTo.EOF
                            Try
                                ' The delivery row is inserted before sending because the send
                                ' methods find it again through GetMruNrdId (the highest NRD_ID
                                ' for this notification, recipient and device type) to store the
                                ' result.
                                sSQL = "INSERT INTO NotifiedRecipDevice (DeviceNumber, NotifyID, RecipID, DeviceType, DateSent) VALUES('" + SqlText(Trim(CStr(rsSendTo("DeviceNumber").Value))) + "'," + CStr(iNotifyID) + "," & CStr(CInt(rsSendTo("RecipID").Value)) & ",'" & SqlText(CStr(rsSendTo("DeviceType").Value)) & "',GETDATE())"
                                ADOExtension.ExecuteSqlNonQuery(db, sSQL)

                                sSubject = rsDue("subject").Value
                                sBody = rsDue("Body").Value
                                ' Only Email devices get the do-not-reply footer.
                                If rsSendTo("DeviceType").Value = "Email" Then
                                    '---add a line to tell "eternal Noobs" not to reply to the alert!
                                    sBody &= vbCrLf & vbCrLf & _
                                             "     ***** DO NOT REPLY to this email *****"
                                End If

                                'send via SMTP if Email and its enabled
                                If Not rsSMTP.EOF AndAlso rsSendTo("DeviceType").Value = "Email" Then
                                    ' Email goes over SMTP when an SMTP provider exists. Every
                                    ' other device, including Email when no SMTP provider exists,
                                    ' goes to the SMS provider if one is configured.
                                    SendViaSMTP(iNotifyID, sSubject, sBody, rsSendTo, rsSMTP)
                                ElseIf Not rsSMS.EOF Then
                                    SendViaSmsService(iNotifyID, sSubject, sBody, rsSendTo, rsSMS)
                                End If
                            Catch ex As Exception
                                LogThisIDE("Error handling 'SendTo' record in SendDueNotifications: " + ex.ToString)
                            Finally
                                rsSendTo.MoveNext()
                            End Try
                        End While
                    End If
                End Using

                ' The level and minutes come from the Status read before this pass updated it. For
                ' example, "REPEATL1T2M5..." is level 1, so RepeatTime moves forward 5 minutes.
                ' SQUELCH and COMPLETE rows give 0 and keep their RepeatTime; CleanAndArchive
                ' removes them later in the cycle.
                Dim iLvl As Short = GetCurrentNotifyLevel(CStr(rsDue("Status").Value))
                Dim iNextTimeDelta As Short = GetLevelRepeatVal(CStr(rsDue("Status").Value), iLvl, "M")
                sSQL = "UPDATE Notifications SET RepeatTime=DATEADD(mi," + CStr(iNextTimeDelta) + ",RepeatTime) WHERE NotifyID =" + CStr(iNotifyID)
                ADOExtension.ExecuteSqlNonQuery(db, sSQL)
            Catch ex As Exception
                LogThisIDE("Error handling 'Due' record in SendDueNotifications: " + ex.ToString)
            Finally
                rsDue.MoveNext()
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Alert rows are due when their status is REPEAT or SQUELCH and RepeatTime has passed, and
    ''' they are joined to LockStatus for the serial. Each special type returns every row with its
    ''' SPECIAL_ID StatusID, whatever its status or RepeatTime, with an empty LockSN. An unknown
    ''' type returns an empty recordset.
    ''' </summary>
    Private Function GetNotificationsDueRS(theType As NOTIFY_TYPE) As ADORecordset
        Dim sSQL As String
        Select Case theType
            Case NOTIFY_TYPE.Alert
                sSQL = "SELECT NT.NotifyID, NT.Subject, NT.Body, NT.Status, NT.AlertMore, LS.LockSN FROM Notifications as NT, " + _
                        "LockStatus as LS WHERE ((NT.Status LIKE 'REPEAT%' OR NT.Status = 'SQUELCH') AND GetDate() > NT.RepeatTime AND NT.StatusID = LS.StatusID)"
                Return ADOExtension.ExecuteQuery(db, sSQL)
            Case NOTIFY_TYPE.EFI
                sSQL = "SELECT *, '' as LockSN FROM Notifications WHERE StatusID=" & SPECIAL_ID.EFI
                Return ADOExtension.ExecuteQuery(db, sSQL)
            Case NOTIFY_TYPE.NarcAlert
                sSQL = "SELECT *, '' as LockSN FROM Notifications WHERE StatusID=" & SPECIAL_ID.NarcAlert
                Return ADOExtension.ExecuteQuery(db, sSQL)
            Case NOTIFY_TYPE.NarcExpire
                sSQL = "SELECT *, '' as LockSN FROM Notifications WHERE StatusID=" & SPECIAL_ID.NarcExpire
                Return ADOExtension.ExecuteQuery(db, sSQL)
            Case NOTIFY_TYPE.Test
                sSQL = "SELECT *, '' as LockSN FROM Notifications WHERE StatusID=" & SPECIAL_ID.Test
                Return ADOExtension.ExecuteQuery(db, sSQL)
            Case Else
                sSQL = "SELECT *, '' as LockSN FROM Notifications WHERE 1=0"
                Return ADOExtension.ExecuteQuery(db, sSQL)
        End Select
    End Function
    ''' <summary>
    ''' Test notifications go to the test devices without any repeat-level processing. Every other
    ''' type goes through GetDevicesToNotifyRS.
    ''' </summary>
    Private Function GetSendToRS(theType As NOTIFY_TYPE, rsDue As ADORecordset) As ADORecordset
        Select Case theType
            Case NOTIFY_TYPE.Test   '---makes for a smaller, cleaner bagel
                Return GetTestDevicesRS()
            Case Else
                Return GetDevicesToNotifyRS(CInt(rsDue("NotifyID").Value), CStr(rsDue("Status").Value),
                                            CStr(rsDue("LockSN").Value), CStr(rsDue("subject").Value),
                                            CStr(rsDue("Body").Value), theType)
        End Select
    End Function
    ''' <summary>
    ''' The constant RecipName column gives test rows the RecipName field that SendViaSMTP reads.
    ''' </summary>
    Private Function GetTestDevicesRS() As ADORecordset
        Return ADOExtension.ExecuteQuery(db, "SELECT *, 'ReceiptTest' as RecipName FROM RecipDevice WHERE RecipID=" & SPECIAL_ID.Test)
    End Function

    ''' <summary>
    ''' Returns the devices to contact for one due notification and saves its updated status. A
    ''' squelch goes to the devices already notified. A level-0 string becomes COMPLETE with no
    ''' devices. Otherwise levels without available recipients are skipped until devices are found
    ''' or the string completes, and then the current level's count is decremented once. COMPLETE
    ''' and SQUELCH also write an EntryLog line for known locks.
    ''' </summary>
    Private Function GetDevicesToNotifyRS(iNID As Integer, sStatusStrIn As String, sLSN As String,
                                          sSubject As String, sBody As String, theType As NOTIFY_TYPE) As ADORecordset
        Dim rs As New ADORecordset
        Dim sBatchID As String = ""
        Dim sActivity As String = ""
        Dim iNewLvl As Short
        Dim sSQL As String = ""
        Dim bDone As Boolean
        Dim sStatusStr As String = sStatusStrIn
        Try
            If InStr(sStatusStr, "SQUELCH") > 0 Then
                NotifyLockView(theType, sLSN, sSubject, sBody, sStatusStr)

                'we are done, SQUELCH all records for iNID
                sSQL = "SELECT RD.*, RC.RecipName FROM Recipients as RC, RecipDevice as RD " & _
                            "WHERE RC.RecipID IN(SELECT DISTINCT RecipID FROM NotifiedRecipDevice WHERE NotifyID=" & iNID & _
                            ") AND RC.RecipID = RD.RecipID AND RD.DeviceActive = 1"
                ' Devices come from recipients listed in NotifiedRecipDevice for this
                ' notification, so the termination reaches the same people who received the alert.
                rs = ADOExtension.ExecuteQuery(db, sSQL)
            Else
                iNewLvl = GetCurrentNotifyLevel(sStatusStr)
                ' Level 0 comes from a status with no counts left or from text that is not a
                ' REPEAT string, and the notification is simply marked complete.
                If iNewLvl = 0 Then    '---means past last repeat
                    sStatusStr = "COMPLETE"
                    sActivity = " completed"
                    rs = ADOExtension.ExecuteQuery(db, "SELECT RecipID FROM Recipients WHERE 1=0")
                Else
                    bDone = False
                    Dim bNotify As Boolean
                    Do
                        ' The first pass sees the unopened recordset created at declaration, and
                        ' later passes close the previous query first.
                        If rs.State = ADOObjectStateEnum.adStateOpen Then rs.Close()

                        If theType = NOTIFY_TYPE.NarcAlert OrElse theType = NOTIFY_TYPE.EFI OrElse theType = NOTIFY_TYPE.NarcExpire Then
                            '---always to all call-in devices
                            sSQL = String.Format("SELECT RD.*, RC.RecipName FROM Recipients as RC, RecipDevice as RD WHERE Deleted=0 AND NotifyLevel <= {0} AND AvailableNow = 1 AND RC.RecipID = RD.RecipID AND RD.DeviceActive = 1", iNewLvl)
                        Else    '---all other type records
                            ' Recipients qualify when their NotifyLevel is at or below the current
                            ' level, so higher levels reach more people. Alert and Test types also
                            ' require a link to the lock or the global flag.
                            sSQL = String.Format("SELECT RD.*, RC.RecipName FROM Recipients as RC, RecipDevice as RD WHERE Deleted=0 AND NotifyLevel <= {0} AND AvailableNow = 1 AND (RC.RecipID IN(SELECT RecipID FROM LockRecip WHERE LockSN = '{1}') OR RC.Global=1) AND RC.RecipID = RD.RecipID AND RD.DeviceActive = 1", iNewLvl, SqlText(sLSN))
                        End If
                        rs = ADOExtension.ExecuteQuery(db, sSQL)
                        bNotify = NotifyLockView(theType, sLSN, sSubject, sBody, sStatusStr)
                        ' When neither a device nor the LockView App can be reached, the current
                        ' level is zeroed and the next level is tried. For example, with no
                        ' level-1 recipients, "REPEATL1T2M5L2T1M10L3T1M15" becomes
                        ' "REPEATL1T0M5L2T1M10L3T1M15" at level 2.
                        If rs.EOF AndAlso Not bNotify Then
                            '---Decrement repeat string, reset Mins if necessary and update Notifications.Status from:
                            '   DATED REPEATS (times and mins to notify at level iNewLvl) to NULL/COMPLETE
                            sStatusStr = SetRepeatLevelTimes(sStatusStr, iNewLvl, "0")
                            ' Zeroing level 3 returns COMPLETE and ends the loop with an empty
                            ' device list.
                            If sStatusStr = "COMPLETE" Then
                                sActivity = " completed"
                                bDone = True
                            Else
                                iNewLvl = GetCurrentNotifyLevel(sStatusStr)
                            End If
                        End If
                    Loop While Not bDone AndAlso rs.EOF AndAlso Not bNotify

                    '---still not done
                    If Not bDone Then
                        '---notification has a potential available device to notify---
                        '   we still need to amass a recordset of possible devices to 
                        '   notify before we can cleanly exit to the notification senders
                        sStatusStr = SetRepeatLevelTimes(sStatusStr, iNewLvl)
                        ' The decrement for this send can itself finish level 3, in which case the
                        ' devices are still returned and the status is saved as COMPLETE.
                        If sStatusStr = "COMPLETE" Then sActivity = " completed"
                    End If
                End If
            End If

            'we are done set this event to complete
            sSQL = String.Format("UPDATE Notifications SET Status='{0}' WHERE NotifyID={1}", SqlText(sStatusStr), iNID)
            ' Status is written on every path. A squelch writes SQUELCH back unchanged.
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)

            ' COMPLETE logs "<subject> completed", and SQUELCH logs the subject alone because
            ' sActivity stays empty.
            If sStatusStr = "COMPLETE" Or sStatusStr = "SQUELCH" Then
                SetLockNameSNFromSN(sLSN)
                '---don't write log, if unknown lock (deleted, etc)
                If glbLname <> "UNKNOWN" Then
                    ' Special types carry an empty LockSN, so the name lookup fails (unless a lock
                    ' has an empty serial), glbLname becomes UNKNOWN and nothing is logged.
                    sBatchID = GetHistoryLogID()
                    sSQL = String.Format("INSERT INTO EntryLog (SessionID, LockSN, UserName, TypeofAccess, AccessCodeUsed, Status, StatusCode, ExtraData, DateOfEntry, TimeOfEntry) VALUES('{0}','{1}','N/A','N/A','N/A','{2}{3}', '00','',GETDATE(),GETDATE())", SqlText(sBatchID), SqlText(glbLSN), SqlText(sSubject), sActivity)
                    ADOExtension.ExecuteSqlNonQuery(db, sSQL)
                End If
            End If
        Catch ex As Exception
            ' The recordset is closed and the error rethrown. SendDueNotifications then logs it
            ' and skips this row's sends and RepeatTime update.
            LogThisIDE("GetDevicesToNotifyRS Error -->")
            rs.Close()
            Throw
        End Try
        Return rs
    End Function
    ''' <summary>
    ''' Passes the stored credential text to lvCred's clsCrypt.decrypt_password and returns its
    ''' result.
    ''' </summary>
    Public Function decodeString(sEncoded As String) As String
        Dim clsCRYPT As New ZenteBex.lvCred.clsCrypt
        decodeString = clsCRYPT.decrypt_password(sEncoded)
        clsCRYPT = Nothing
    End Function
    ''' <summary>
    ''' Sends one email with settings from the SMTP provider row's MiscObj collection and login
    ''' columns, then records the outcome on the matching delivery row. Errors are logged and leave
    ''' that row without a response.
    ''' </summary>
    Private Sub SendViaSMTP(iNotifyID As Integer, sSubject As String, sBody As String, rsSendTo As ADORecordset, rsSMTP As ADORecordset)
        Dim joSmtpInfo As ZenteBex.JColDLL.jCollection = New ZenteBex.JColDLL.jCollection
        Dim iResult As Integer
        Dim sEncryptType As String = ""
        Dim sAuthMethod As String = ""
        Dim mailman As Chilkat.MailMan
        Dim email As Chilkat.Email

        On Error GoTo errBlock
        With joSmtpInfo
            .importString(CStr(rsSMTP("MiscObj").Value))
        End With
        ' Encryption and auth method are compared in upper case, so any letter case works in the
        ' stored settings.
        sEncryptType = UCase(joSmtpInfo.qi("EncryptType").st)
        sAuthMethod = UCase(joSmtpInfo.qi("AuthMethod").st)

        mailman = New Chilkat.MailMan()
        mailman.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
        mailman.SmtpHost = joSmtpInfo.qi("SmtpHost").st
        mailman.SmtpPort = CType(joSmtpInfo.qi("SmtpPort").st, Integer)
        mailman.ConnectTimeout = joSmtpInfo.qi("Timeout").i          'seconds
        '---next two lines are about 5.5secs total
        mailman.SmtpUsername = CStr(rsSMTP("LoginName").Value)
        mailman.SmtpPassword = decodeString(CStr(rsSMTP("LoginPW").Value))
        ' SSL and TLS:
        If sEncryptType = "SSL" Then
            ' SSL selects an encrypted connection from the start, and TLS upgrades a plain
            ' connection with STARTTLS. Any other value sends unencrypted.
            mailman.SmtpSsl = True
        ElseIf sEncryptType = "TLS" Then
            mailman.StartTLS = True
        End If
        ' An auth method is set only when a login name exists, and AUTODETECT leaves the library's
        ' own choice in place.
        If rsSMTP("LoginName").Value <> "" Then
            If sAuthMethod <> "AUTODETECT" Then mailman.SmtpAuthMethod = sAuthMethod
        End If

        email = New Chilkat.Email()
        email.Subject = sSubject
        email.Body = sBody
        email.AddTo(CStr(rsSendTo("Recipname")), CStr(rsSendTo("DeviceNumber")))
        email.FromAddress = joSmtpInfo.qi("FromAddress").st
        email.FromName = joSmtpInfo.qi("fromName").st

        joSmtpInfo.ZAP()
        joSmtpInfo = Nothing
        ' SendEmail returns a Boolean. Converting it to Integer gives -1 for True and 0 for False,
        ' so the test below treats 0 as failure.
        iResult = CType(mailman.SendEmail(email), Integer) '---returns true/false (bool)
        ' Returns -1 when no delivery row is found, and an update with NRD_ID=-1 changes nothing.
        Dim iMruNrdId As Integer = GetMruNrdId(iNotifyID, CInt(rsSendTo("RecipID").Value), CStr(rsSendTo("DeviceType").Value))
        Dim sSQL As String
        ' Failures store status '0' with the mail library's LastErrorText, and successes store
        ' '100', the code CleanAndArchive looks for.
        If iResult = 0 Then
            sSQL = "UPDATE NotifiedRecipDevice SET Msg_Response_Status='0', Msg_Response_Desc='" + SqlText(mailman.LastErrorText) + "' WHERE NRD_ID=" + CStr(iMruNrdId)
        Else
            sSQL = "UPDATE NotifiedRecipDevice SET Msg_Response_Status='100', Msg_Response_Desc='SMTP email successful' WHERE NRD_ID=" + CStr(iMruNrdId)
        End If
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        email = Nothing
        mailman = Nothing
        Exit Sub

errBlock:
        LogThisIDE("SendViaSMTP Error: " + CStr(Err.Number) + ":" + Err.Description)
        email = Nothing
        mailman = Nothing
        Err.Clear()
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Picks the newest delivery row for this notification, recipient and device type, the one
    ''' SendDueNotifications inserted just before sending. Returns -1 when none exists.
    ''' </summary>
    Private Function GetMruNrdId(iNID As Integer, iRID As Integer, sDT As String) As Integer
        Try
            GetMruNrdId = GetSqlScalar(String.Format("SELECT MAX(NRD_ID) FROM NotifiedRecipDevice WHERE NotifyID={0} AND RecipID ={1} AND DeviceType ='{2}'", iNID, iRID, SqlText(sDT)))
        Catch ex As Exception
            GetMruNrdId = -1
        End Try
    End Function
    ''' <summary>
    ''' Returns False only when a RESPONSE child named RESPONSE_STATUS holds "100". Any other value,
    ''' or no such element, logs the status and description and returns True. Errors resume at the
    ''' next statement.
    ''' </summary>
    Public Function ResponseError(xmlDOM As Xml.XmlDocument) As Boolean
        Dim i As Short
        Dim respStr As String = ""
        Dim respDesc As String = ""
        On Error GoTo errBlock
        ResponseError = True
        Dim nodeList As Xml.XmlNodeList = xmlDOM.SelectNodes("//RESPONSE/*")
        For i = 0 To nodeList.Count - 1
            Select Case UCase(nodeList(i).Name)
                Case "RESPONSE_STATUS"
                    respStr = nodeList(i).InnerText
                Case "RESPONSE_STATUS_DESC"
                    respDesc = nodeList(i).InnerText
            End Select
        Next
        'log the error
        If respStr <> "100" Then
            LogThisIDE("In SendFileViaSmsService, TeleMessage responded with error " + respStr + " '" + respDesc + "'")
            Exit Function
        End If
        ResponseError = False
        Exit Function

errBlock:
        LogThisIDE("ResponseError Error: " + CStr(Err.Number) + ":" + Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Opens the file through the VB6 file-system object and returns its whole content.
    ''' </summary>
    Public Function GetStringFromTextFile(sFilePath As String) As String
        Dim strmIn As VB6TextStream = New VB6FileSystemObject().OpenTextFile(sFilePath)
        GetStringFromTextFile = strmIn.ReadAll
        strmIn.Close()
    End Function

    ''' <summary>
    ''' Builds the provider's XML message from the subject, body, login and mapped device type, and
    ''' posts it to the provider row's url as text/xml. A parsable reply is stored by
    ''' StoreMsgResponse. An unparsable one marks the delivery row 'Bad'. Errors are logged and the
    ''' row keeps no response.
    ''' </summary>
    Private Sub SendViaSmsService(iNotifyID As Integer, sSubject As String, sBody As String, rsSendTo As ADORecordset, rsSMS As ADORecordset)
        Dim objXmlDoc As New System.Xml.XmlDocument()
        Dim xmlResponse As String

        On Error GoTo errBlock
        ' The device type is mapped by GetXmlDevType, and the device number is trimmed before it
        ' goes into the message.
        Dim sDevType As String = GetXmlDevType(CStr(rsSendTo("DeviceType").Value))
        Dim sDevValue As String = Trim(CStr(rsSendTo("DeviceNumber").Value))

        Dim sInputXml As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<TELEMESSAGE>" &
            "<TELEMESSAGE_CONTENT>" &
            "<MESSAGE>" &
            "<MESSAGE_INFORMATION>" &
            "<SUBJECT>" + sSubject + "</SUBJECT>" &
            "</MESSAGE_INFORMATION>" &
            "<USER_FROM>" &
            "<CIML>" &
            "<NAML>" &
            "<LOGIN_DETAILS>" &
            "<USER_NAME>" & rsSMS("LoginName").Value & "</USER_NAME>" &
            "<PASSWORD>" & decodeString(CStr(rsSMS("LoginPW").Value)) & "</PASSWORD>" &
            "</LOGIN_DETAILS>" &
            "</NAML>" &
            "</CIML>" &
            "</USER_FROM>" &
            "<MESSAGE_CONTENT>" &
            "<TEXT_MESSAGE>" &
            "<MESSAGE_INDEX>0</MESSAGE_INDEX>" &
            "<TEXT>" & sBody & "</TEXT>" &
            "</TEXT_MESSAGE>" &
            "</MESSAGE_CONTENT>" &
            "<USER_TO>" &
            "<CIML>" &
            "<DEVICE_INFORMATION>" &
            "<DEVICE_TYPE DEVICE_TYPE=" & """" & sDevType & """" & " />" &
            "<DEVICE_VALUE>" & sDevValue & "</DEVICE_VALUE>" &
            "</DEVICE_INFORMATION>" &
            "</CIML>" &
            "</USER_TO>" &
            "</MESSAGE>" &
            "</TELEMESSAGE_CONTENT>" &
            "<VERSION>1.34</VERSION>" &
            "</TELEMESSAGE>"
        'https://msdn.microsoft.com/en-us/library/debx8sh9(v=vs.110).aspx
        Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(rsSMS("url").Value)
        request.Method = "POST"
        request.ContentType = "text/xml"

        ' The request body is written and its stream closed before GetResponse. A non-success HTTP
        ' status makes GetResponse throw a WebException, which goes to the error handler.
        Dim srWriter As New System.IO.StreamWriter(request.GetRequestStream())
        srWriter.Write(sInputXml)
        srWriter.Close()

        Dim response As System.Net.HttpWebResponse = request.GetResponse
        Dim respStream As New System.IO.StreamReader(response.GetResponseStream())
        xmlResponse = respStream.ReadToEnd()
        respStream.Close()
        response.Close()

        If LoadXMLDoc(objXmlDoc, xmlResponse) Then
            StoreMsgResponse(iNotifyID, CInt(rsSendTo("RecipID").Value), CStr(rsSendTo("DeviceType").Value), objXmlDoc)
        Else
            Dim iMruNrdId As Integer = GetMruNrdId(iNotifyID, CInt(rsSendTo("RecipID").Value), CStr(rsSendTo("DeviceType").Value))
            Dim sSQL As String = "UPDATE NotifiedRecipDevice SET Msg_Response_Status='Bad', Msg_Response_Desc='Bad XML Response' WHERE NRD_ID=" + CStr(iMruNrdId)
            ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        End If
        objXmlDoc = Nothing
        Exit Sub

errBlock:
        LogThisIDE("SendViaSmsService Error: " + CStr(Err.Number) + ":" + Err.Description)
        Err.Clear()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Clearing XmlResolver stops the document from resolving external entities or DTDs while
    ''' loading. Returns False instead of throwing when the text is not well-formed XML.
    ''' </summary>
    Friend Function LoadXMLDoc(ByRef doc As System.Xml.XmlDocument, ByVal xmlValue As String) As Boolean
        Try
            doc.XmlResolver = Nothing
            doc.LoadXml(xmlValue)
            LoadXMLDoc = True
        Catch ex As Exception
            LoadXMLDoc = False
        End Try
    End Function
    ''' <summary>
    ''' Copies MESSAGE_ID, MESSAGE_KEY, RESPONSE_STATUS and RESPONSE_STATUS_DESC from the children
    ''' of any RESPONSE element onto the newest matching delivery row. When an element appears more
    ''' than once, the last value wins. Errors resume at the next statement.
    ''' </summary>
    Private Sub StoreMsgResponse(iNID As Integer, iRID As Integer, sDT As String, xmlDOM As System.Xml.XmlDocument)
        Dim i As Short
        Dim msgID As String = ""
        Dim msgKEY As String = ""
        Dim respStr As String = ""
        Dim respDesc As String = ""
        On Error GoTo errBlock
        Dim nodeList As Xml.XmlNodeList = xmlDOM.SelectNodes("//RESPONSE/*")
        For i = 0 To nodeList.Count - 1
            Select Case UCase(nodeList(i).Name)
                Case "MESSAGE_ID"
                    msgID = nodeList(i).InnerText
                Case "MESSAGE_KEY"
                    msgKEY = nodeList(i).InnerText
                Case "RESPONSE_STATUS"
                    respStr = nodeList(i).InnerText
                Case "RESPONSE_STATUS_DESC"
                    respDesc = nodeList(i).InnerText
            End Select
        Next

        Dim iMruNrdId As Integer = GetMruNrdId(iNID, iRID, sDT)
        Dim sSQL As String = "UPDATE NotifiedRecipDevice SET Message_ID='" + SqlText(msgID) + "', Message_KEY='" + SqlText(msgKEY) + "', Msg_Response_Status='" + SqlText(respStr) + "', Msg_Response_Desc='" + SqlText(respDesc) + "' WHERE NRD_ID=" + CStr(iMruNrdId)
        ADOExtension.ExecuteSqlNonQuery(db, sSQL)
        Exit Sub

errBlock:
        LogThisIDE("StoreMsgResponse Error: " & CStr(Err.Number) & ":" & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Sets both the serial and the name. If the lookup fails, both become "UNKNOWN", which also
    ''' replaces glbLSN for later code that reads it.
    ''' </summary>
    Private Sub SetLockNameSNFromSN(sLockSN As String)
        Try
            glbLname = GetSqlString(String.Format("SELECT LockName FROM Locks WHERE LockSN = '{0}'", SqlText(sLockSN)))
            glbLSN = sLockSN
        Catch ex As Exception
            glbLname = "UNKNOWN"
            glbLSN = "UNKNOWN"
        End Try
    End Sub
    ''' <summary>
    ''' Uses the serial already in glbLSN. A missing lock becomes "UNKNOWN", which
    ''' InsertNotifications and GetDevicesToNotifyRS check before writing EntryLog rows.
    ''' </summary>
    Private Sub SetLockNameFromSN()
        Try
            glbLname = GetSqlString(String.Format("SELECT LockName FROM Locks WHERE LockSN = '{0}'", SqlText(glbLSN)))
        Catch ex As Exception
            glbLname = "UNKNOWN"
        End Try
    End Sub
    ''' <summary>
    ''' Maps stored device types, in any letter case, to the provider's device type names. Unknown
    ''' types are sent as "Unrecognized".
    ''' </summary>
    Private Function GetXmlDevType(sInType As String) As String
        Select Case UCase(sInType)
            Case "EMAIL"
                Return "EmailAddress"
            Case "VOX1", "VOX2"
                Return "MobileNumber"
            Case "FAX"   '------for faxing the graphic or picture
                Return "BusinessFax"
            Case "SMS"   '-----for texting to mobile device
                Return "SMS"
            Case "PAGE"  '------for paging to cell phone (older version)
                Return "BusinessNumber"
            Case Else
                Return "Unrecognized"
        End Select
    End Function
End Module
