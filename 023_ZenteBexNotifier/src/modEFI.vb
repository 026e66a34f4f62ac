' Imports employee records from CSV files placed in a configured folder into the UserDef table,
' files each one away, and raises a notification when anything went wrong. DoEFI walks the folder.
' For each file it resets the shared ImportErrs flags, calls ProcessEFI, then calls NotifyEFI.
' ProcessEFI runs the format and size checks and then ProcessEmployeeImportFile; NotifyEFI turns
' the flags into a Notifications row. Messages from every step pile up in sEFILog and are appended
' to a daily log file when the run ends. A DoingEFI database key keeps runs from overlapping and
' is set back to False when the run finishes, including after a trapped error.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.lvupdate
Imports System.IO

Module modEFI

    ''' <summary>
    ''' Prefix of the daily log file, named Import plus yyyyMMdd plus .log; runs on the same day
    ''' append to the same file.
    ''' </summary>
    Const LOG_FILENAME As String = "Import"
    ''' <summary>
    ''' Most data rows a file may hold, header excluded; MeetsUserLimit checks it before any
    ''' database change is made.
    ''' </summary>
    Const IMPORT_USERLIMIT As Integer = 15000
    Const IMPORTARCHIVE_FOLDERNAME As String = "ImportArchive"
    Const IMPORTERROR_FOLDERNAME As String = "ImportError"
    ''' <summary>
    ''' Stamped into modifyuser on every row this import inserts or updates; EfiUserState reads it
    ''' back to spot a username already handled earlier in the same file.
    ''' </summary>
    Const USER_EFI As String = "EF Import"

    ''' <summary>
    ''' Run-wide log buffer: DoEFI clears it at the start and writes it out at the end, so all files
    ''' of one pass land in one log entry.
    ''' </summary>
    Public sEFILog As String = ""
    ''' <summary>
    ''' ImportErrType flags combined with Or; reset per file in DoEFI and read by NotifyEFI to
    ''' choose the message lines.
    ''' </summary>
    Public ImportErrs As Byte

    ''' <summary>
    ''' Because flags are Or-ed in, noting the same type twice changes nothing and different types
    ''' accumulate.
    ''' </summary>
    Public Sub NoteImportError(ByVal errType As ImportErrType)
        ImportErrs = ImportErrs Or errType
    End Sub

    Public Sub EFILog(ByVal inLog As String)
        sEFILog = sEFILog & inLog & vbCrLf
    End Sub

    Public Sub DoEFI()
        On Error GoTo hell
        Dim FSO As New VB6FileSystemObject
        Dim ts As VB6TextStream
        Dim treeFolder As VB6Folder
        Dim testFile As VB6File
        Dim sLogFolder As String = ""
        Dim sImportFolder As String = ""
        Dim sLogTarget As String = ""
        Dim dumpFolder As String = ""
        Dim UpdUtil As New clsUpdate
        ' Re-entry guard: while another run has DoingEFI set to True, this call returns at once
        ' and touches nothing.
        If Not CBool(modMain.GetDbKeyValue("DoingEFI", "False")) Then

            modMain.SetDbKeyValue("DoingEFI", "True")

            'logging setup
            sEFILog = ""

            'process import folder
            sImportFolder = modMain.GetDbKeyValue("EFI_ImportFolder", "")

            '++ EF Access Control Pre-Check by checking for the existence of Import folder
            If Directory.Exists(sImportFolder) Then

                'run over the folder
                treeFolder = FSO.GetFolder(sImportFolder)
                ' Each file gets its own flags, processing and notification; ProcessEFI moves the
                ' file into a subfolder when done with it.
                For Each testFile In treeFolder.Files

                    'reset user import error flags
                    ImportErrs = ImportErrType.ERROR_FREE

                    'onward with file processing
                    EFILog("Filename " & testFile.Name & " import started at " & Now)
                    ProcessEFI(testFile)
                    NotifyEFI(testFile.Name)

                Next

            Else
                EFILog("EFI Import Folder is invalid or unavailable: " & sImportFolder & vbCrLf & _
                                  "Import Terminated")
                NoteImportError(ImportErrType.EFI_FAILURE)

            End If


            'log cleanup
Overout:
            ' From here errors are ignored, so the log write is always attempted and DoingEFI
            ' still gets reset afterwards.
            On Error Resume Next
            If sEFILog <> "" Then

                'get the log folder
                sLogFolder = modMain.GetDbKeyValue("EFI_LogFolder", "")

                'check to see if folder exists
                If Directory.Exists(sLogFolder) Then
                    ' Prefixes one timestamped header for the whole run, not one per file.
                    sEFILog = " ---- Import Event Log ----> " & Now & vbCrLf & _
                                     sEFILog

                    'append a path separator if needed
                    If Right$(sLogFolder, 1) <> "\" Then
                        ' A folder value without a trailing backslash gets one, so the target
                        ' becomes folder\ImportyyyyMMdd.log either way.
                        dumpFolder = "\"
                    Else
                        dumpFolder = ""
                    End If

                    'compose log filename
                    sLogTarget = sLogFolder & dumpFolder & _
                                 LOG_FILENAME & DateTime.Now.ToString("yyyyMMdd") & ".log"

                    'and write the log
                    ts = FSO.OpenTextFile(sLogTarget, Scripting.IOMode.ForAppending, True)
                    ts.WriteLine(sEFILog)
                    ts.Close()

                Else

                    ' Without a usable log folder the whole run log goes to the application log
                    ' instead of being dropped.
                    LogThisIDE("EFI Log Folder '" & sLogFolder & "' is invalid or unavailable..." & vbCrLf & "-->EFI Log Dump: " & _
                               sEFILog)
                End If

                sEFILog = ""
            End If
        Else
            Exit Sub

        End If

        'clean up
        ts = Nothing
        FSO = Nothing
        ' Reached on the normal path and, via GoTo Overout, after the error handler, so the guard
        ' key is released in both cases.
        modMain.SetDbKeyValue("DoingEFI", "False")
        Exit Sub


' Any untrapped error counts toward iFailCount, is logged, flagged and notified under the name
' UNKNOWN. It then jumps to Overout, skipping any files not yet processed.
hell:
        modMain.iFailCount += 1
        EFILog("Error " & Err.Number & " " & Err.Description & " in DoEFI")
        NoteImportError(ImportErrType.EFI_FAILURE)
        Call NotifyEFI("UNKNOWN")
        GoTo Overout

    End Sub

    ''' <summary>
    ''' Builds the alert text from ImportErrs, one sentence per flag that is set. A file with both
    ''' FILE_REJECT and UNDEFINED_ERROR set gets both sentences.
    ''' </summary>
    Private Sub NotifyEFI(ByVal errFilename As String)
        On Error GoTo hell
        Dim sNotifyText As String = ""

        'if this were not an error, well...just go home now
        If ImportErrs = ImportErrType.ERROR_FREE Then Return

        'compose the body of the email
        If errFilename <> "" Then
            ' With an empty name the heading line is left out and only the reason lines remain.
            sNotifyText = Now & " An issue was encountered while processing file: " & errFilename & ":" & vbCrLf
        End If

        If (ImportErrs And ImportErrType.FILE_REJECT) Then
            sNotifyText &= "The file format is incorrect or it contains too many employees." & vbCrLf
        End If

        If (ImportErrs And ImportErrType.USER_REJECT) Then
            sNotifyText &= "One or more employees were rejected during import." & vbCrLf
        End If

        If (ImportErrs And ImportErrType.USER_IMPORT_ERROR) Then
            sNotifyText &= "An error occurred while importing one or more employees." & vbCrLf
        End If

        If (ImportErrs And ImportErrType.ACCESS_GRANT_ERROR) Then
            sNotifyText &= "Note: An error occurred which may produce inconsistancies in the Access Rights screen." & vbCrLf
        End If

        If (ImportErrs And ImportErrType.EFI_FAILURE) Then
            sNotifyText &= "An error resulted in the import process being aborted." & vbCrLf
        End If

        If (ImportErrs And ImportErrType.UNDEFINED_ERROR) Then
            sNotifyText &= "An undefined error occurred during the import process." & vbCrLf
        End If

        sNotifyText &= vbCrLf & "Examine the import log file for more details." & vbCrLf

        'insert the configured alert into the Notifications table
        InsertEFINotification(sNotifyText)

        Exit Sub

' Failures here are only written to the application log; ImportErrs and the import log are left
' alone.
hell:
        LogThisIDE("Error in NotifyEFI: " & Err.Number & " " & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True when the file's data row count is within IMPORT_USERLIMIT. It reads the whole
    ''' file and uses the stream's line position as the count.
    ''' </summary>
    Private Function MeetsUserLimit(ByVal inFile As VB6File) As Boolean
        On Error GoTo hell
        Dim returnBool As Boolean = False
        Dim csvFile As VB6TextStream

        'check if user count is less than or equal to the limit defined above
        'open file as text stream
        csvFile = inFile.OpenAsTextStream(Scripting.IOMode.ForReading, Scripting.Tristate.TristateFalse)
        Dim sContent As String = csvFile.ReadAll()

        'check line count against predefined user limit--1 for header row and 1 for the line after a final line break
        If (csvFile.Line - If(sContent.EndsWith(vbLf) OrElse sContent.EndsWith(vbCr), 2, 1)) <= IMPORT_USERLIMIT Then
            returnBool = True
        End If

' The error path also lands here with returnBool still False, so a read failure rejects the file.
overout:
        On Error Resume Next
        MeetsUserLimit = returnBool

        'cleanup
        csvFile.Close()
        csvFile = Nothing

        Exit Function

hell:
        EFILog("Error " & Err.Number & " " & Err.Description & " in MeetsUserLimit")
        NoteImportError(ImportErrType.UNDEFINED_ERROR)
        GoTo overout
        Exit Function

    End Function

    ''' <summary>
    ''' Accepts a file only if its first line splits on commas into exactly 11 fields, with the
    ''' fourth equal to CREDENTIAL** in any letter case.
    ''' </summary>
    Private Function IsImportFile(ByVal testFile As VB6File) As Boolean
        On Error GoTo hell
        Dim returnBool As Boolean = False
        Dim strSplit() As String
        Dim tsHead As VB6TextStream = Nothing

        'see if the first line contains the expected format:
        ' 11 columns with CREDENTIAL** as the fourth one

        'read the first line of the file
        tsHead = testFile.OpenAsTextStream(Scripting.IOMode.ForReading, _
                                                    Scripting.Tristate.TristateFalse)
        strSplit = Split6(tsHead.ReadLine, ",", -1, CompareMethod.Binary)

        'check number of columns
        If UBound6(strSplit, 1) = 10 Then
            'alright--check for key value
            If UCase$(strSplit(3)) = "CREDENTIAL**" Then returnBool = True

        End If
' Shared exit closes the stream on both paths; Return sits above hell, so the success path never
' runs the handler.
overout:
        On Error Resume Next
        tsHead.Close()
        tsHead = Nothing
        Return returnBool

hell:
        EFILog("Error " & Err.Number & " " & Err.Description & " in IsImportFile")
        NoteImportError(ImportErrType.UNDEFINED_ERROR)
        GoTo overout
    End Function

    ''' <summary>
    ''' Inserts one alert row whose body is the text built by NotifyEFI, with apostrophes doubled by
    ''' SqlText so they stay inside the string literal.
    ''' </summary>
    Private Sub InsertEFINotification(ByVal sBody As String)
        Dim sSQL As String = ""

        On Error GoTo hell
        sSQL = "INSERT INTO Notifications (StatusID, FirstSent, Subject, Body, RepeatTime, Status, AlertMore) "
        sSQL &= "VALUES(" & SPECIAL_ID.EFI & ", GETDATE(), 'Lockview EFI Issue', '" & SqlText(sBody) & "', GETDATE(), 'REPEATL1T0M0L2T0M0L3T1M5','F')"

        ADOExtension.ExecuteSqlNonQuery(db, sSQL)

        Exit Sub

hell:
        ' The error is logged and cleared, so NotifyEFI carries on as if the insert worked.
        LogThisIDE("InsertEFINotification Error: " & Err.Number & ":" & Err.Description)
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Checks the file, imports it if it passes, then moves it into an ImportArchive or ImportError
    ''' folder next to it. The checks and the move run whatever the outcome.
    ''' </summary>
    Private Sub ProcessEFI(ByVal inFile As VB6File)
        Dim sDestination As String = ""
        Dim testFSO As New VB6FileSystemObject

        On Error GoTo hell

        'set default state to import error
        sDestination = IMPORTERROR_FOLDERNAME

        'check that this is the correct file to process
        If IsImportFile(inFile) Then
            If MeetsUserLimit(inFile) Then

                'open the file and process it
                ProcessEmployeeImportFile(inFile)

                'set folder destination to archive
                sDestination = IMPORTARCHIVE_FOLDERNAME

            Else
                EFILog("ATTN-> Import file rejected: Exceeds system user limit of " & IMPORT_USERLIMIT)
                NoteImportError(ImportErrType.FILE_REJECT)
            End If
        Else
            EFILog("ATTN-> This file is not a properly formatted Import file")
            NoteImportError(ImportErrType.FILE_REJECT)

        End If

CleanUp:
        On Error Resume Next
        'archive the file
        'check and or create the folder in which to put it in
        sDestination = testFSO.GetParentFolderName(inFile.Path) & "\" & sDestination & "\"
        If Not testFSO.FolderExists(sDestination) Then
            testFSO.CreateFolder(sDestination)
            If Not testFSO.FolderExists(sDestination) Then
                Err.Raise(4440, "ProcessEFI", "Unable to create file destination: " & sDestination)
            End If
        End If

        ' Clearing first means the Err check below reflects only the Move.
        Err.Clear()
        ' The moved name gets a yyMMdd_HHmmss_ prefix, so repeated uploads of the same file name
        ' do not collide in the destination.
        inFile.Move(sDestination & DateTime.Now.ToString("yyMMdd_HHmmss") & "_" & inFile.Name)
        If Err.Number = 0 Then
            EFILog("  File " & inFile.Name & " has been moved to " & sDestination)
        Else
            EFILog("  File " & inFile.Name & " could not be moved to " & sDestination & ": " & Err.Number & " " & Err.Description)
            NoteImportError(ImportErrType.UNDEFINED_ERROR)
        End If

        'cleanup
        testFSO = Nothing
        Exit Sub

' An error in the checks logs, flags and still falls into CleanUp, so the file is moved with
' whatever destination was set.
hell:
        EFILog("Error " & Err.Number & " " & Err.Description & " in ProcessEFI")
        NoteImportError(ImportErrType.UNDEFINED_ERROR)
        GoTo CleanUp


    End Sub

    ''' <summary>
    ''' Outcomes of EfiUserState that decide whether a CSV row is updated, inserted or rejected.
    ''' </summary>
    Enum UserState
        USER_EXISTS = 1
        USER_PIN_CHANGE = 12
        USER_NEW = 13
        USER_MISMATCH = 14
        USER_DUPLICATE = 15
    End Enum

    ''' <summary>
    ''' Doubles single quotes so a value such as O'Neil stays inside its SQL string literal.
    ''' </summary>
    Private Function SqlText(ByVal sValue As String) As String
        Return Replace(sValue, "'", "''")
    End Function

    Private Function SqlNum(ByVal sValue As String) As String
        ' Accepts an optional minus sign, digits and an optional decimal part, with surrounding
        ' spaces: "12" and " -3.5 " pass, while "", "1e3" and "12," throw. The callers' Try blocks
        ' turn that throw into a failed row.
        If Not System.Text.RegularExpressions.Regex.IsMatch(sValue, "^\s*-?\d+(\.\d+)?\s*$") Then
            Throw New ArgumentException("Invalid numeric value: " & sValue)
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Classifies a CSV row by looking up UserDef rows whose username or PIN matches it. Exactly
    ''' one row matching both fields, not yet touched by this run, means an update.
    ''' </summary>
    Private Function EfiUserState(ByVal sUname As String, ByVal sCred As String) As UserState
        Dim sSql As String

        'query for existing credential or username
        Try
            ' Matches on either column, so one query finds both the username's row and any other
            ' row that already holds the credential.
            sSql = String.Format("SELECT Username, PIN, ModifyUser FROM UserDef 
                                WHERE Username='{0}' OR PIN='{1}'", SqlText(sUname), SqlText(sCred))

            Using rAux As ADORecordset = ADOExtension.ExecuteQuery(db, sSql)

                If rAux.EOF Then
                    Return UserState.USER_NEW
                End If

                'check for duplicate lines
                If rAux.RecordCount > 1 Then
                    Return UserState.USER_MISMATCH
                End If

                'is this record a user name match?
                If (UCase(rAux.Fields("UserName").Value) = UCase(sUname)) Then

                    'have we already done this?
                    If (rAux.Fields("ModifyUser").Value = USER_EFI) Then
                        Return UserState.USER_DUPLICATE
                    End If

                    'is it an user update
                    If (rAux.Fields("Pin").Value = sCred) Then
                        Return UserState.USER_EXISTS
                    End If

                    'no, it is a credential change
                    Return UserState.USER_PIN_CHANGE

                Else

                    'no, username is already taken
                    Return UserState.USER_MISMATCH

                End If

            End Using

        Catch ex As Exception
            LogThisIDE("Error in EfiUserState: " & ex.ToString)

            ' A failed lookup is treated as a new user, so an insert is attempted; if the PIN or
            ' name clashes, that insert fails and the row is counted as an import error.
            Return UserState.USER_NEW

        End Try

    End Function

    ''' <summary>
    ''' Syncs UserDef to the file by mark and sweep. Every user is marked 'deleteme', and each CSV
    ''' row that updates or inserts a user stamps it EF Import. Users still marked afterwards are
    ''' soft-deleted and counted, then all users are granted access. Per-row outcomes are tallied
    ''' and turned into log lines and ImportErrs flags.
    ''' </summary>
    Private Sub ProcessEmployeeImportFile(ByVal csvFile As VB6File)
        Dim sSql As String = ""
        Dim sAuditAppend As String = ""
        Dim UpdUtil As New clsUpdate
        Dim sLine As String = ""
        Dim iAffectedUsers As Integer
        Dim iRejectedUsers As Integer
        Dim iImportErrorUsers As Integer
        Dim iPinChangeUsers As Integer
        Dim iNewUsers As Integer

        Try
            'mark all users for deletion until proven otherwise
            sSql = "UPDATE UserDef SET ModifyUser = 'deleteme'"
            ADOExtension.ExecuteSqlNonQuery(db, sSql)

            Using txtStream As VB6TextStream = csvFile.OpenAsTextStream(Scripting.IOMode.ForReading, _
                                                                        Scripting.Tristate.TristateFalse)

                'pass by the header row, if there is one
                If Not txtStream.AtEndOfStream Then sLine = txtStream.ReadLine()

                'scan for elements
                Do Until txtStream.AtEndOfStream
                    sLine = Trim(txtStream.ReadLine)
                    ' Blank or whitespace-only lines are skipped and are not counted as processed
                    ' records.
                    If Len6(sLine) > 0 Then
                        iAffectedUsers += 1
                        Dim TestArray() As String = UpdUtil.SetValsCSV(sLine, False)
                        ' Only rows whose field 10 is "0" are imported; that same value is written
                        ' to the deleted column. Any other value rejects the row and logs fields
                        ' 10 and 9.
                        If TestArray(10) = "0" Then

                            'what do we do with it?
                            Select Case EfiUserState(TestArray(0), TestArray(3))

                                Case UserState.USER_EXISTS

                                    ' normal update
                                    If Not UpdateUserVals(TestArray) Then
                                        EFILog("--> Error updating Employee '" & TestArray(0) & "'")
                                        iImportErrorUsers += 1
                                    End If

                                Case UserState.USER_PIN_CHANGE

                                    ' credential change
                                    If UpdateUserVals(TestArray) Then
                                        iPinChangeUsers += 1
                                    Else
                                        EFILog("--> Error updating Employee '" & TestArray(0) & "'")
                                        iImportErrorUsers += 1
                                    End If

                                Case UserState.USER_NEW

                                    If InsertUserVals(TestArray) Then
                                        Dim UID As Integer
                                        Try

                                            'query for the user ID
                                            UID = modMain.GetSqlScalar(String.Format( _
                                                                       "SELECT MAX(UserID) FROM UserDef WHERE PIN = '{0}'", _
                                                                       SqlText(TestArray(3))))

                                            'assign access right
                                            ADOExtension.ExecuteSqlNonQuery(db, String.Format( _
                                                                       "INSERT INTO UserGroup(UserID,GroupID) VALUES({0}, 0)", _
                                                                       UID))
                                            iNewUsers += 1

                                        Catch ex As Exception
                                            EFILog("--> Error in UID query on PIN '" & _
                                                   TestArray(3) & "'" & vbCrLf & ex.ToString)
                                            iImportErrorUsers += 1
                                        End Try
                                    Else
                                        EFILog("--> Error inserting Employee '" & TestArray(0) & "'")
                                        iImportErrorUsers += 1
                                    End If

                                Case UserState.USER_MISMATCH
                                    ' credential is tied to another username or duplicate username with different credential
                                    EFILog("--> Rejected Employee Name '" & TestArray(0) & "': credential already taken")
                                    iRejectedUsers += 1

                                Case UserState.USER_DUPLICATE
                                    ' reject duplicate username
                                    EFILog("--> Rejected Employee Name '" & TestArray(0) & "': duplicate record")
                                    iRejectedUsers += 1

                            End Select

                        Else
                            ' tis a bad record
                            EFILog("--> Invalid record on Employee Name '" & TestArray(0) & "': " & TestArray(10) & " " & TestArray(9))
                            iRejectedUsers += 1
                        End If

                    End If

                Loop

            End Using

            'log results
            EFILog("File Summary: Processed " & iAffectedUsers & " Employee records...")

            'log rejected users
            If iRejectedUsers > 1 Then
                EFILog("-> " & iRejectedUsers & " Employee records were rejected as flawed")
                NoteImportError(ImportErrType.USER_REJECT)
            ElseIf iRejectedUsers > 0 Then
                EFILog("-> one Employee record was rejected as flawed")
                NoteImportError(ImportErrType.USER_REJECT)
            End If

            If iImportErrorUsers > 1 Then
                EFILog("-> " & iImportErrorUsers & " Employees failed to import properly")
                NoteImportError(ImportErrType.USER_IMPORT_ERROR)
            ElseIf iImportErrorUsers > 0 Then
                EFILog("-> one Employee failed to import properly")
                NoteImportError(ImportErrType.USER_IMPORT_ERROR)
            End If

            If iNewUsers > 1 Then
                EFILog("-> " & iNewUsers & " new Employees added")
            ElseIf iNewUsers > 0 Then
                EFILog("-> one new Employee added")
            End If

            If iPinChangeUsers > 1 Then
                EFILog("-> " & iPinChangeUsers & " Employees had credential changed")
            ElseIf iPinChangeUsers > 0 Then
                EFILog("-> one Employee had credential changed")
            End If

            'count the users not mentioned in the import file
            sSql = "SELECT Count(*) FROM UserDef WHERE ModifyUser = 'deleteme' AND Deleted = 0"
            Dim iDeletedUsers As Integer = modMain.GetSqlScalar(sSql)

            If iDeletedUsers > 1 Then
                EFILog("-> " & iDeletedUsers & " Employees were deleted")
            ElseIf iDeletedUsers > 0 Then
                EFILog("-> one Employee was deleted")
            End If

            'delete any user not mentioned in the import file
            sSql = "UPDATE UserDef SET Deleted = 1, ModifyUser = 'EF Import' WHERE ModifyUser = 'deleteme'"
            ADOExtension.ExecuteSqlNonQuery(db, sSql)

            'grant all users access
            sAuditAppend = UpdUtil.GiveAllUsersAccess()

            ' The audit text is scanned for the method's own name, which marks a failure reported
            ' inside GiveAllUsersAccess.
            If InStr(1, sAuditAppend, "GiveAllUsersAccess") > 0 Then
                NoteImportError(ImportErrType.ACCESS_GRANT_ERROR)
            End If

            'log the access feedback
            EFILog(sAuditAppend)

        Catch ex As Exception
            'log the error
            EFILog("Error in ProcessEmployeeImportFile: " & vbCrLf & ex.ToString)
            ' An exception before the sweep skips it, leaving users marked 'deleteme' until the
            ' next run marks them all again.
            NoteImportError(ImportErrType.UNDEFINED_ERROR)

        End Try

    End Sub

    ''' <summary>
    ''' Inserts one CSV row as a new user stamped EF Import; returns False on any database or
    ''' number-check failure.
    ''' </summary>
    Private Function InsertUserVals(ByVal aryVals() As String) As Boolean
        Dim sSql As String

        Try
            ' Fields 0-4 and 8 go in as quoted text, 5-7 and 10 as checked numbers. EF Import
            ' fills both createuser and modifyuser; field 9 is not stored.
            sSql = String.Format("INSERT INTO UserDef (Username,fullname,company,pin,pintype,passagemode,superlevel,pinbased,dualpin,createdatetime,createuser,modifydatetime,modifyuser,deleted) VALUES('{0}','{1}','{2}','{3}','{4}',{5},{6},{7},'{8}',GETDATE(),'{9}',GETDATE(),'{9}',{10})", SqlText(aryVals(0)), SqlText(aryVals(1)), SqlText(aryVals(2)), SqlText(aryVals(3)), SqlText(aryVals(4)), SqlNum(aryVals(5)), SqlNum(aryVals(6)), SqlNum(aryVals(7)), SqlText(aryVals(8)), USER_EFI, SqlNum(aryVals(10)))
            ADOExtension.ExecuteSqlNonQuery(db, sSql)
            Return True
        Catch ex As Exception
            EFILog("in InsertUserVals: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rewrites an existing user keyed by Username, including a new PIN from field 3. The EF Import
    ''' stamp clears the 'deleteme' mark so the sweep keeps this user.
    ''' </summary>
    Private Function UpdateUserVals(ByVal aryVals() As String) As Boolean
        Dim sSql As String

        Try
            sSql = String.Format("UPDATE UserDef SET fullname = '{0}', company = '{1}', passagemode = '{2}', superlevel = '{3}', pinbased = '{4}', dualpin = '{5}', modifydatetime = GETDATE(), modifyuser = '{6}', deleted = {7}, PIN = '{8}' WHERE Username = '{9}'", SqlText(aryVals(1)), SqlText(aryVals(2)), SqlText(aryVals(5)), SqlText(aryVals(6)), SqlText(aryVals(7)), SqlText(aryVals(8)), USER_EFI, SqlNum(aryVals(10)), SqlText(aryVals(3)), SqlText(aryVals(0)))
            ADOExtension.ExecuteSqlNonQuery(db, sSql)
            Return True
        Catch ex As Exception
            EFILog("in UpdateUserVals: " & ex.Message)
            Return False
        End Try

    End Function

End Module
