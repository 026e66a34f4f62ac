' Holds application-wide state for the lock viewer: open-window flags, login and connection
' globals, display date and time formats, and the scanner parameter block. UpdateSystemForNewDb
' must run once a database connection is available. It reads TimeFunction to choose Access or
' non-Access mode, then derives the display formats that the rest of the program reads from the
' public format fields. RefreshSystemState queries the Locks table to set the lock-presence flags,
' then calls UpdateFrmMain to show or hide main-window icons and their menu items. Scan parameters
' round-trip between the ScanParams dictionary and a packed string, and USB polling halts are
' counted through IncrProhibitUsbUpdate and DecrProhibitUsbUpdate.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports EntityFramework.Utilities
Imports IxlaLix.Helper
Imports IxlaLix.Product
Imports ZenteBex.ExList
Imports ZenteBex.JColDLL
Imports ZenteBex.lvCred
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Properties
Imports ZenteBex.VB6Winsock
Imports System.Linq
Imports System.Data
Imports ZenteBex.LockView.Classes
Imports ZenteBex.LockView.Helpers

Partial Public Module modGlobal

#Region "DoctypeRelated"
    Public chosenDocType As Doctype = Doctype.None

#End Region 'DoctypeRelated

#Region "DISPLAYFORMATS"

#Region "local consts and values"

#Region "possible formats for dates and times"

    ''' <summary>
    ''' Single-digit day and month with a four-digit year; SetNarcDateDisplayFormat picks one of
    ''' these two to keep the same day/month order as DISPLAY_DATEFORMAT.
    ''' </summary>
    Private Const DateFormatNarcDisplayDm As String = "d/M/yyyy"

    Private Const DateFormatNarcDisplayMd As String = "M/d/yyyy"

#End Region 'possible formats for dates and times

    Private Const ZeroZero As String = "00"

    ''' <summary>
    ''' Sentinel passed as the default to DbGet and GetRegistry, so an absent setting can be told
    ''' apart from a stored value by comparing against it.
    ''' </summary>
    Private Const None As String = "NONE"

#End Region 'local consts and values

#Region "Globals"

    ''' <summary>
    ''' Holds either a value read from the SysDateFormat setting or "MM/dd/yy" / "dd/MM/yy" from
    ''' SetDateDisplayFormat; DisplayDateFormatIsAmerican compares the exact string.
    ''' </summary>
    Public DISPLAY_DATEFORMAT As String = ""

    ''' <summary>
    ''' Derived from DISPLAY_DATEFORMAT; it goes stale unless SetNarcDateDisplayFormat runs after
    ''' every change to the main date format.
    ''' </summary>
    Public DISPLAY_DATEFORMAT_NARC As String = ""

    Public DISPLAY_TIMEFORMAT As String = ""

#End Region 'Globals

#End Region 'DISPLAYFORMATS

    Public Const MAX_METRO_SERVOS As Short = 4

    ''' <summary>
    ''' NodeIsMain compares the end of a tree node's text against this suffix, so node names for
    ''' main units must end with exactly "-Main".
    ''' </summary>
    Public Const MAIN_APPEND As String = "-Main"

    Public Const AAINTERVAL_DEFAULT As Short = 365

    Public LatchIs As New jCollection
    Public LatchToBe As New jCollection

    Public DoorAlarmIs As New jCollection
    Public DoorAlarmToBe As New jCollection


#Region "Scan Params"

    ''' <summary>
    ''' Keys and values must each be four characters, because the string form packs every entry into
    ''' an eight-character record that GetScanParamDictFromString splits at fixed offsets.
    ''' </summary>
    Public ScanParams As Dictionary(Of String, String)

    ''' <summary>
    ''' Packed string that WriteScanParams sends as block 30; it is not filled in by this module.
    ''' </summary>
    Public ScanParamsStr As String

    ''' <summary>
    ''' Replaces the whole dictionary with the default set, discarding any entries edited earlier.
    ''' </summary>
    Public Sub SetScanParams()
        ScanParams = New Dictionary(Of String, String) From {
                        {"0031", "07D0"}, 'Reboot Time                                                
                        {"0040", "0010"}, 'Max Index per Lock
                        {"0043", "0001"}, 'Pri Transceiver Enabled (--Fixed--)
                        {"0042", "0002"}, 'Server Transceiver Enabled
                        {"00A1", "0763"}, 'Chan Config (--Fixed--)                               
                        {"0047", "0001"}, 'Channel filter mode
                        {"0060", "0001"}, 'Tx only on specified channel
                        {"0063", "0001"}, 'Tx only during alarm
                        {"0064", "0020"}, 'Tx alarm duration
                        {"0065", "0001"}, 'Alarm Channel
                        {"FF80", "0000"}, 'Option Config (--Fixed--)                             
                        {"FF00", "0500"}, 'PTDC Config (--Fixed--)                                
                        {"FF01", "3C00"}, 'RFID Format Selection                                                                                                 
                        {"FF02", "0200"}, 'Ind Time RFID without Presence (.01 sec intervals)    
                        {"FF03", "0003"}, 'Ind Time RFID with Presence (sec)                    
                        {"00D0", "0000"} 'RFID Reader in Use      
            }
    End Sub

    ''' <summary>
    ''' Header "FEED0001" is itself eight characters, so it parses back as one record with key
    ''' "FEED" that the reader skips. Example: the entry {"0031","07D0"} appends "003107D0".
    ''' </summary>
    Public Function GetScanParamStringFromDict() As String
        Dim sb = New StringBuilder("FEED0001")

        For Each kvp As KeyValuePair(Of String, String) In ScanParams
            sb.Append(kvp.Key).Append(kvp.Value)
        Next
        LogThisIDE("GetScanParamStringFromDict: " & sb.ToString, "", True, "INFO")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Walks the string in eight-character records: four for the key, four for the value. Example:
    ''' "FEED0001003107D0" skips record 0 (key "FEED") and maps "0031" to "07D0". A repeated key
    ''' keeps its last value.
    ''' </summary>
    Public Function GetScanParamDictFromString(ByVal str As String) As Dictionary(Of String, String)
        Dim inc = 0
        Dim key As String
        Dim dict = New Dictionary(Of String, String)
        Do While inc * 8 < str.Length
            ' The key is taken outside the Try, so a trailing fragment shorter than four
            ' characters throws out of the function. A fragment of four to seven characters fails
            ' only on the value, which is logged and skipped.
            key = str.Substring(inc * 8, 4)
            ' The comparison ignores case, so a lowercase "feed" header is skipped as well.
            If Not String.Equals(key, "FEED", StringComparison.CurrentCultureIgnoreCase) Then
                Try
                    dict(key) = str.Substring((inc * 8) + 4, 4)
                Catch ex As Exception
                    LogThisIDE(ex)
                End Try
            End If
            inc += 1
        Loop
        Return dict
    End Function

    Public Function WriteScanParams() As Boolean
        ' PC exchange mode is switched off only for the duration of the block write and turned
        ' back on before returning the write result.
        ModTCP.CloakPcExMode(False)
        Dim result As Boolean = modNorviRel.SetBlock(30, ScanParamsStr, False)
        ModTCP.CloakPcExMode(True)
        Return result
    End Function

#End Region 'Scan Params

    Public IsInstalledAsServer As Boolean
    Public IsDortaTroSystem As Boolean
    ''' <summary>
    ''' Set by UpdateSystemForNewDb; it hides the alert and NarcId features and skips the notifier
    ''' purge check.
    ''' </summary>
    Public IsAccessDb As Boolean
    ''' <summary>
    ''' Outside a DortaTro system RefreshSystemState always sets this to True.
    ''' </summary>
    Public NonDortaTroExist As Boolean
    Public TempLocksExist As Boolean
    Public MetroLocksExist As Boolean
    Public sProxilatorResult As String = ""
    Public sSelectedPrinter As String = ""
    Public iCopies As Short

    ' gives display main window AutoRefresh Treeview / Popup windows visible
    Public bAutoRefreshOn As Boolean
    ' switch function to start or stop flash timer
    Public bFlashOn As Boolean


    'PurgeLockStatus
    Private Const X_SRhh As Short = 12
    Private Const X_RRmm As Short = 5
    Private Const X_RCnum As Short = 3

    Private Const X_FRhh As Short = 3

    Private Const A_SRhh As Short = 24
    Private Const A_RRmm As Short = 0
    Private Const A_RCnum As Short = 0
    Private Const A_FRhh As Short = 24

    Public SRhh As Integer
    Public RRmm As Integer
    Public RCnum As Integer
    Public FRhh As Integer

    Public iKillUSBTimer As Short
    Public bKillAllTimers As Boolean

    'LOCK USB UPDATE to prohibit
    'cnt>0 --> prohibit,
    'cnt=0 --> allow
    Public UsbUpdateHaltCnt As Short

    Public IsUniqueDual As Boolean
    Public IsUnloading As Boolean
    Public DefaultLocktype As Byte
    Public IsXlogOn As Boolean = False
    ''' <summary>
    ''' Evaluated once, when the module is first initialised, so attaching a debugger later does not
    ''' change it.
    ''' </summary>
    Public IsPingPong As Boolean = Debugger.IsAttached 'True when used with IDE

    'Global status found in the database.
    Public byteUSBstatus As UsbType
    ''' <summary>
    ''' Shared connection used by every query in this module; it must be open before
    ''' RefreshSystemState, GetLastPollTime or SaveUserDef run.
    ''' </summary>
    Public db As ADOConnection
    Public OleDbConnString As String

    'wizard window coordinates
    Public Const WIZARDTOP As Short = 1200
    Public Const WIZARDLEFT As Short = 2100

    Public bScanParamsOpen As Boolean
    Public bSSIDlistOpen As Boolean
    Public bConnStatOpen As Boolean
    Public bWizardsOpen As Boolean
    Public bConnectWizOpen As Boolean
    Public bLockWizOpen As Boolean
    Public bUserWizOpen As Boolean
    Public IsWizardMode As Boolean  'used for turn-on guidance

    Public ApprovedDsn As Boolean
    Public CalibratorOpen As Boolean
    Public FwMgrOpen As Boolean

    Public MyMsgBoxResponse As Integer
    Public NetwConfigOpen As Boolean
    Public OptionsOpen As Boolean

    Public IsBcpOpen As Boolean
    Public IsCmdConnOneOpen As Boolean
    Public IsCycleCountOpen As Boolean
    Public IsFrmMsgSvcConfigOpen As Boolean
    Public IsLockUserOpen As Boolean
    Public IsLoginOpen As Boolean
    Public IsMainOpen As Boolean
    Public IsManufAdminLogged As Boolean
    Public IsManufOpen As Boolean
    Public IsManufUsersOpen As Boolean
    Public IsNarcIdOpen As Boolean
    Public IsNewNameOpen As Boolean
    Public IsOperatorOpen As Boolean
    Public IsReadWriteOpen As Boolean

    Public bfrmLUAddEdit As Boolean

    Public bCancel As Boolean
    Public bNotifyUnsync As Boolean
    Public bForceExit As Boolean

    Public OperatorName As String = ""
    Public sMfrAdminName As String = ""
    Public Dsn As String = ""

    Public sAddedNewDSN As String = ""
    'At most 4 users logged-in at one time
    Public MFUsers(4) As MfUser

    ''' <summary>
    ''' Standard Win32 mouse notification message identifiers, for comparison against received
    ''' message values.
    ''' </summary>
    Public Const WM_LBUTTONDBLCLK As Short = &H203S
    Public Const WM_LBUTTONDOWN As Short = &H201S
    Public Const WM_LBUTTONUP As Short = &H202S
    Public Const WM_RBUTTONDBLCLK As Short = &H206S
    Public Const WM_RBUTTONDOWN As Short = &H204S
    Public Const WM_RBUTTONUP As Short = &H205S

    Private Const SqlSuccess As Integer = 0
    Private Const SqlFetchNext As Integer = &H1I
    Private Const SqlFetchFirstSystem As Integer = 32
    Private Const SrcCopy As Integer = &HCC0020

    <DllImport("kernel32", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function CloseHandle(ByVal hObject As IntPtr) As Integer
    End Function

    <DllImport("gdi32", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Function BitBlt(ByVal hDcDest As IntPtr, ByVal XDest As Integer, ByVal YDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hDCSrc As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    End Function

    <DllImport("user32", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function BringWindowToTop(ByVal hWnd As IntPtr) As Integer
    End Function

    Private ReadOnly _lvu As New clsUpdate
    Private ReadOnly _lvc As New clsCrypt

    ''' <param name="henv"> - Handle to environment created by a prior call to SQLAllocEnv  </param>
    ''' <param name="fDir"> - Direction to fetch                                              </param>
    ''' <param name="szDSN"> - Buffer that stores the data source names.                     </param>
    ''' <param name="cbDSNMax"> - Length of the szDSN buffer.                                </param>
    ''' <returns> Returns SQL_SUCCESS or SQL_ERROR                                             </returns>
    <DllImport("ODBC32.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Function SQLDataSources(ByVal henv As IntPtr,
                                    ByVal fdir As Short,
                                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szDSN As String,
                                    ByVal cbDSNMax As Short,
                                    ByRef pcbDSN As Short,
                                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szDesc As String,
                                    ByVal cbDescMax As Short,
                                    ByRef pcbDesc As Short) _
        As Short
    End Function

    ''' <param name="env"> - Handle to the module that wants to use ODBC   </param>
    ''' <remarks>
    ''' To call SQLDataSources, an application must pass a valid environment handle.
    ''' To obtain a valid environment handle, an application can call
    ''' SQLAllocEnv to allocate the environment, or call SQLAllocHandle with fHandleType = SQL_HANDLE_ENV.
    ''' </remarks>
    <DllImport("ODBC32.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Function SQLAllocEnv(ByRef env As IntPtr) _
        As Short
    End Function

    ''' <summary>
    ''' Replaces every occurrence of "Metro", matched without regard to case, with "BrasaLor" when
    ''' IsDylan reports true for the serial. Otherwise the text is returned unchanged.
    ''' </summary>
    Public Function FormatFwVersionMfrPerSsn(ByVal str As String, ByVal lsn As String) As String
        If modLockServ.IsDylan(lsn) Then
            Return Strings.Replace(str, "Metro", "BrasaLor", 1, -1, CompareMethod.Text)
        Else
            Return str
        End If
    End Function

    Public Sub UpdateSystemForNewDb()
        ' An empty TimeFunction aborts with DataException before any format or mode is set.
        ' SqlDb.TIMEFUNCTION is left empty in that case.
        SqlDb.TIMEFUNCTION = SettingsHelper.DbGet("TimeFunction", "")
        If SqlDb.TIMEFUNCTION = "" Then
            Throw New DataException("Unable to setup system for use with this DB Connection.")
        End If
        ' The value "NOW()" marks an Access database; the two modes then use different unambiguous
        ' date layouts for SQL text.
        If SqlDb.TIMEFUNCTION = "NOW()" Then
            IsAccessDb = True
            SqlDb.UNAMBIG_DB_DATEFORMAT = "yyyy-MM-dd HH:mm:ss"
        Else
            IsAccessDb = False
            SqlDb.UNAMBIG_DB_DATEFORMAT = "yyyyMMdd HH:mm:ss"
        End If

        ' Precedence is database setting, then the registry "Date Format" value, then whether the
        ' current culture is en-US. SetDateDisplayFormat saves its result, so later runs take the
        ' database path. Because it saves the format string itself rather than "American" or
        ' "European", a stored value like "MM/dd/yy" matches neither branch and is kept as read.
        DISPLAY_DATEFORMAT = SettingsHelper.DbGet("SysDateFormat", None)
        If DISPLAY_DATEFORMAT = None Then
            Dim regDateFormat As String = clsSysParamUtil.GetRegistry("Date Format", None)
            If regDateFormat = "European" Then
                SetDateDisplayFormat(False)
            ElseIf regDateFormat = "American" Then
                SetDateDisplayFormat(True)
            Else
                SetDateDisplayFormat(CultureInfo.CurrentCulture.Name = "en-US")
            End If
        ElseIf DISPLAY_DATEFORMAT = "American" Then
            SetDateDisplayFormat(True)
        ElseIf DISPLAY_DATEFORMAT = "European" Then
            SetDateDisplayFormat(False)
        End If
        ' Needed because the database-read path may skip SetDateDisplayFormat, which is where the
        ' NarcId format is normally refreshed.
        SetNarcDateDisplayFormat()

        DISPLAY_TIMEFORMAT = SettingsHelper.DbGet("SysTimeFormat", None)
        If DISPLAY_TIMEFORMAT = None Then
            ' Only an absent setting falls back to the 12-hour AM/PM format, which is then
            ' persisted. Any stored value is used as read.
            SetTimeDisplayFormat(True)
        End If

        If Not IsAccessDb Then
            ' The status purge runs only when the notifier has never pinged or has been silent for
            ' more than a day.
            Select Case GetNotifierState()
                Case NotifierState.Never, NotifierState.Dead
                    _lvu.NewPurgeLockStatus()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the application is unloading. lacl 0 sees every tool, lacl 1 also gets
    ''' Alert, and lacl 2 also gets NarcId when it is enabled. The menu items copy the icon
    ''' visibility, so the icons must be set first.
    ''' </summary>
    Private Sub UpdateFrmMain()
        If Not IsUnloading Then
            My.Forms.frmMain.ImgUserEditor.Visible = lacl = 0
            My.Forms.frmMain.ImgLockUser.Visible = lacl = 0
            My.Forms.frmMain.ImgTemp.Visible = lacl = 0 AndAlso TempLocksExist
            My.Forms.frmMain.ImgLogTrail.Visible = lacl = 0
            My.Forms.frmMain.ImgWizard.Visible = lacl = 0 And Not IsDortaTroSystem
            If IsAccessDb Then
                My.Forms.frmMain.ImgAlert.Visible = False
                My.Forms.frmMain.ImgNarcId.Visible = False
            Else
                My.Forms.frmMain.ImgAlert.Visible = lacl = 0 OrElse lacl = 1
                My.Forms.frmMain.ImgNarcId.Visible = Constant.NarcIdEnabled AndAlso (lacl = 0 OrElse lacl = 2)
            End If
            My.Forms.frmMain.mnuInterfaceUserEditor.Visible = My.Forms.frmMain.ImgUserEditor.Visible
            My.Forms.frmMain.mnuLockUserEditor.Visible = My.Forms.frmMain.ImgLockUser.Visible
            My.Forms.frmMain.mnuTemp.Visible = My.Forms.frmMain.ImgTemp.Visible
            My.Forms.frmMain.mnuLogTrails.Visible = My.Forms.frmMain.ImgLogTrail.Visible
            My.Forms.frmMain.mnuWizards.Visible = My.Forms.frmMain.ImgWizard.Visible
            My.Forms.frmMain.mnuAlert.Visible = My.Forms.frmMain.ImgAlert.Visible
            My.Forms.frmMain.mnuNarcID.Visible = My.Forms.frmMain.ImgNarcId.Visible
            My.Forms.frmMain.mnuMore.Visible = lacl = 0
        End If
    End Sub

    ''' <summary>
    ''' Callers that already know a temporary lock exists pass True to skip the row-by-row scan in
    ''' TempLockIsInSystem.
    ''' </summary>
    Public Sub RefreshSystemState(Optional ByVal bKnowTempExist As Boolean = False)
        If bKnowTempExist Then
            TempLocksExist = True
        Else
            TempLocksExist = TempLockIsInSystem()
        End If
        MetroLocksExist = MetroLockIsInSystem()
        If IsDortaTroSystem Then
            ' Short-circuiting skips the count query when a cheaper condition already holds.
            ' Outside a DortaTro system the flag is always True.
            If TempLocksExist OrElse Constant.NarcIdEnabled OrElse MetroLocksExist OrElse NonDortaTroLockIsInSystem() Then
                NonDortaTroExist = True
            Else
                NonDortaTroExist = False
            End If
        Else
            NonDortaTroExist = True
        End If
        UpdateFrmMain()
    End Sub

    ''' <summary>
    ''' Maps the notifier's minutes since its last ping to a state. Negative means Never, 0–1 means
    ''' Active, 2–1440 means Dying, and above 1440 (one day) means Dead. Example: 30 minutes gives
    ''' Dying.
    ''' </summary>
    Public Function GetNotifierState() As NotifierState
        Dim pingMins As Integer = _lvu.GetNotifierPingMins()
        If pingMins < 0 Then
            Return NotifierState.Never
        ElseIf pingMins < 2 Then
            Return NotifierState.Active
        ElseIf pingMins > 1440 Then
            Return NotifierState.Dead
        Else
            Return NotifierState.Dying
        End If
    End Function

    ''' <summary>
    ''' Deserialises each 'U' lock's stored jCollection into one reused object and returns True at
    ''' the first one whose TempLock item gives 1. The Using block closes the recordset on that
    ''' early return too.
    ''' </summary>
    Private Function TempLockIsInSystem() As Boolean
        Dim sql As String = "SELECT jcObject FROM Locks WHERE LockType = 'U'"
        Using rs As ADORecordset = db.ExecuteQuery(sql)
            Dim jc As New jCollection
            Do While Not rs.EOF
                jc.importString(CStr(rs.Fields("JCObject").Value), Nothing)
                If jc.qi("TempLock").ii(0) = 1 Then
                    Return True
                End If
                rs.MoveNext()
            Loop
        End Using
        Return False
    End Function

    Private Function NonDortaTroLockIsInSystem() As Boolean
        ' Counts every lock whose type is anything other than 'S'.
        Return Utility.GetSqlScalar("SELECT COUNT(*) FROM Locks WHERE LockType <> 'S'") > 0
    End Function

    ''' <summary>
    ''' Builds one LIKE clause per Metro product, ordered by Ssn, each matching serials that start
    ''' with "0000" plus the Ssn. Example: Ssn "12" gives "LockSN LIKE '000012%'". Any match makes
    ''' the count positive.
    ''' </summary>
    Private Function MetroLockIsInSystem() As Boolean
        Dim likeClauses As New List(Of String)
        For Each lock As ILock In ProductHelper.LockProducts.Where(Function(p) p.IsMetro).OrderBy(Function(p) p.Ssn)
            likeClauses.Add(String.Format("LockSN LIKE '0000{0}%'", lock.Ssn))
        Next
        Return Utility.GetSqlScalar(String.Format("SELECT COUNT(*) FROM Locks WHERE {0}", String.Join(" OR ", likeClauses))) > 0
    End Function

    Public Function DisplayDateFormatIsAmerican() As Boolean
        Return DISPLAY_DATEFORMAT = "MM/dd/yy"
    End Function

    Public Function DisplayTimeFormatIsAMPM() As Boolean
        Return DISPLAY_TIMEFORMAT = "h:mm:ss tt"
    End Function

    ''' <summary>
    ''' Also refreshes the NarcId format and stores the chosen format string under SysDateFormat.
    ''' </summary>
    Public Sub SetDateDisplayFormat(ByVal american As Boolean)
        If american Then
            DISPLAY_DATEFORMAT = "MM/dd/yy"
        Else
            DISPLAY_DATEFORMAT = "dd/MM/yy"
        End If
        SetNarcDateDisplayFormat()
        SettingsHelper.DbSet("SysDateFormat", DISPLAY_DATEFORMAT)
    End Sub

    Public Sub SetNarcDateDisplayFormat()
        If DISPLAY_DATEFORMAT = "MM/dd/yy" Then
            DISPLAY_DATEFORMAT_NARC = DateFormatNarcDisplayMd
            Return
        End If
        DISPLAY_DATEFORMAT_NARC = DateFormatNarcDisplayDm
    End Sub

    ''' <summary>
    ''' Stores the format string itself under SysTimeFormat; DisplayTimeFormatIsAMPM later compares
    ''' against "h:mm:ss tt".
    ''' </summary>
    Public Sub SetTimeDisplayFormat(ByVal isAmPm As Boolean)
        If isAmPm Then
            DISPLAY_TIMEFORMAT = "h:mm:ss tt"
        Else
            DISPLAY_TIMEFORMAT = "HH:mm:ss"
        End If
        SettingsHelper.DbSet("SysTimeFormat", DISPLAY_TIMEFORMAT)
    End Sub

    ''' <summary>
    ''' Without a serial, takes the first row of all type-1 records sorted newest first. With a
    ''' serial, takes that lock's first type-1 row, with quotes in the serial doubled. No row
    ''' returns a fixed fallback date.
    ''' </summary>
    Public Function GetLastPollTime(Optional ByVal lsn As String = "") As Date
        Dim sql As String
        If lsn = "" Then
            sql = "SELECT PollTime FROM lsLocks WHERE RecordType = 1 ORDER BY PollTime DESC"
        Else
            sql = String.Format("SELECT PollTime FROM lsLocks WHERE RecordType = 1 and LockSN = '{0}'", Replace(lsn, "'", "''"))
        End If
        Using rs As ADORecordset = db.ExecuteQuery(sql)
            If rs.EOF Then
                Return DateSerial(2011, 11, 11)
            End If
            Return CDate(rs.Fields("PollTime").Value)
        End Using
    End Function

    ''' <summary>
    ''' Collects column/value pairs through AddColValForInsertUpdate for either form of statement,
    ''' adding the Create columns only on insert. uid is ByRef: on insert it receives the new ID,
    ''' looked up by PIN, and that user is added to group 0. Any failure sets uid to 0 and shows the
    ''' error.
    ''' </summary>
    Public Sub SaveUserDef(ByRef uid As Integer, ByVal username As String, ByVal fullname As String, ByVal company As String, ByVal pin As String, ByVal pinType As String, ByVal superLevel As Long, ByVal psgMode As Boolean, ByVal pinBased As Boolean, ByVal dualPIN As String, ByVal sysop As String, ByVal insert As Boolean)
        Dim cols As String = ""
        Dim vals As String = ""
        Dim sql As String = ""
        Try
            SqlDb.AddColValForInsertUpdate("UserName", username, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("Fullname", fullname, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("Company", company, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("PIN", pin, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("PINType", pinType, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("SuperLevel", superLevel, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("PassageMode", psgMode, insert, cols, vals, False)
            SqlDb.AddColValForInsertUpdate("PINbased", pinBased, insert, cols, vals, False)
            SqlDb.AddColValForInsertUpdate("DualPIN", dualPIN, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("ModifyUser", sysop, insert, cols, vals)
            SqlDb.AddColValForInsertUpdate("ModifyDateTime", Now, insert, cols, vals, False)
            If insert Then
                SqlDb.AddColValForInsertUpdate("CreateUser", sysop, insert, cols, vals)
                SqlDb.AddColValForInsertUpdate("CreateDateTime", Now, insert, cols, vals, False)
            End If
            If insert Then
                sql = String.Format("INSERT INTO UserDef ({0}) VALUES({1})", cols, vals)
            Else
                sql = String.Format("UPDATE UserDef SET {0} WHERE UserID = {1}", cols, uid)
            End If
            db.ExecuteSqlNonQuery(sql)
            If insert Then
                uid = Utility.GetSqlScalar(String.Format("SELECT UserID FROM UserDef WHERE PIN = '{0}'", Replace(pin, "'", "''")))
                db.ExecuteSqlNonQuery(String.Format("INSERT INTO UserGroup (UserID, GroupID) VALUES ({0}, 0)", uid))
            End If
        Catch ex As Exception
            uid = 0
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Retries the query until it succeeds or the user declines. Each attempt waits about two
    ''' seconds and uses the current timeout, and each failure triples the timeout before asking.
    ''' Example: 60 becomes 180, and the prompt says "3 minutes"; next it becomes 540, or 9 minutes.
    ''' The Finally block restores a 60-second timeout, the cursor and the progress bar.
    ''' </summary>
    Public Function GetWaitForRS(ByVal sql As String, Optional ByVal wait As Long = 60) As ADORecordset
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim rs As New ADORecordset
            Do
                Try
                    InitPBar(4, "Loading... PLEASE WAIT...")
                    SetPBar(-91)
                    Thread.Sleep(1000)
                    SetPBar(-91)
                    db.CommandTimeout = CInt(wait)
                    Thread.Sleep(1000)
                    SetPBar(-91)
                    rs = db.ExecuteQuery(sql)
                    SetPBar(-91)
                    Return rs
                Catch ex As Exception
                    wait = 3 * wait
                    If FormHelper.ModalYesNo("The database did not return a result. " & vbCrLf & "Are you willing to wait " & CStr(wait \ 60) & " minutes longer?") = DialogResult.No Then
                        Throw New TimeoutException("Failed to get RecordSet in GetWaitForRS")
                    End If
                End Try
            Loop
        Catch ex As Exception
            Throw
        Finally
            ClosePBar()
            db.CommandTimeout = 60
            Cursor.Current = Cursors.Default
        End Try
    End Function

    Public Sub HaltLockServUsbPolling(Optional ByVal allow As Boolean = False)
        ' "P0" halts LockServ USB polling and "P1" resumes it (LockServ clears its halt on "P1").
        ModTCP.SendTCPmsg(If(allow, "P1", "P0"), "", Nothing, 15)
    End Sub

    ''' <summary>
    ''' Sends the halt message on every call, even when polling is already halted, then raises the
    ''' count.
    ''' </summary>
    Public Sub IncrProhibitUsbUpdate()
        HaltLockServUsbPolling(False)
        UsbUpdateHaltCnt += 1S
    End Sub

    ''' <summary>
    ''' The count never drops below zero. Resume is sent whenever it ends at zero, including a call
    ''' made when it was already zero.
    ''' </summary>
    Public Sub DecrProhibitUsbUpdate()
        If UsbUpdateHaltCnt > 0 Then
            UsbUpdateHaltCnt -= 1S
        End If
        If UsbUpdateHaltCnt < 1 Then
            HaltLockServUsbPolling(True)
        End If
    End Sub

    Public Function NodeIsMain(ByVal node As VB6Node) As Boolean
        ' A node counts as main only if bit value 4 is set in the lock-type byte for its serial
        ' and its text ends with MAIN_APPEND.
        If (Utility.GetByteLockTypeFromSN(GetLsnFromName(modAccessRights.GetNameFromNode(node, False))) And 4) <> 0 AndAlso Right(node.Text, VB6Methods.Len6(MAIN_APPEND)) = MAIN_APPEND Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsMainCartPlus(ByVal lsn As String) As Boolean
        ' A lock counts as a main cart-plus if it has several servos or its open mode is 2.
        Return IsMultiServo(lsn) OrElse GetOpenMode(lsn) = 2
    End Function

    ''' <summary>
    ''' LatchConfig values above 3 encode the open mode as value minus 4. Example: 6 gives 2. Values
    ''' of 3 or less, a missing row, or any conversion error give -1.
    ''' </summary>
    Public Function GetOpenMode(ByVal lsn As String) As Short
        Try
            Dim latchConfig As Short = CShort(Utility.GetSqlScalar(String.Format("SELECT LatchConfig FROM Locks WHERE LockSN = '{0}'", Replace(lsn, "'", "''"))))
            If latchConfig > 3 Then
                Return latchConfig - 4S
            End If
        Catch ex As Exception
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Optionally asks LockServ for a fresh lock list with "L", then scans the serial list with the
    ''' matching description list at the same index. Only entries whose description contains "USB"
    ''' or "COM" count. Without a serial to match, the first such entry returns True. Errors are
    ''' logged and give False.
    ''' </summary>
    Public Function LockIsConnected(Optional ByVal lsnToMatch As String = "", Optional ByVal refresh As Boolean = True) As Boolean
        Dim matchLsn As Boolean
        Try
            If refresh Then
                ModTCP.SendTCPmsg("L", "L:", Nothing, 15)
            End If
            If lsnToMatch <> "" Then
                matchLsn = True
            End If
            If Not IsNothing(ModTCP.LocksSn) Then
                For i As Short = 0 To CShort(VB6ArrayMethods.UBound6(ModTCP.LocksSn, 1))
                    If ModTCP.LocksSn(i) <> "" Then
                        If InStr(1, ModTCP.LocksDesc(i), "USB") > 0 OrElse InStr(1, ModTCP.LocksDesc(i), "COM") > 0 Then
                            If matchLsn Then
                                If ModTCP.LocksSn(i) = lsnToMatch Then
                                    Return True
                                End If
                            Else
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function
End Module
