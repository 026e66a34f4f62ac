' Moves data from a source database, chosen among ODBC DSNs named with "LOCKVIEW4-", into the
' target database in fixed steps: verify both databases, then import locks and user details, audit
' logs, groups with their day/time restrictions, and finally the remaining tables.
' ChangeUpgradeState records the step reached and enables only the frame for the next step. It
' saves every state except InProcess through SettingsHelper, so Load can resume after a restart.
' Each step sets InProcess, runs, then advances; on an exception it offers its rollback, which
' empties that step's target tables after a Yes. Copies go through SqlBulkCopy or Access
' INSERT...SELECT, depending on sourceDbIsAccess and targetDbIsAccess.
Imports System.Data.SqlClient
Imports DorteTia.LightODBC
Imports System.IO
Imports DorteTia.VB6Library
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil
Imports ZenteBex.LockView.Helpers

Public Class frmUpgradeWiz
    ''' <summary>
    ''' Steps in wizard order, with InProcess marking a step that is running. States are saved and
    ''' reloaded by member name (ToString and Enum.TryParse), so renaming a member makes a saved
    ''' state fail to parse and Load falls back to Loaded.
    ''' </summary>
    Enum UPGRPROG
        Loaded = 0
        DbSelected
        InProcess
        LocksImported
        AuditImported
        GroupsImported
        RemainderImported
    End Enum

    ''' <summary>
    ''' Base name of both the copied .mdb file in the data path and the ODBC DSN created for it;
    ''' once an Access source is prepared, lv4DSN holds this name instead of the selected DSN.
    ''' </summary>
    Const TmpAccessFile As String = "ImpWizCopy"
    ''' <summary>
    ''' Source connection; SetConnObject in Lv4DbReady points it at lv4DSN, and most source reads
    ''' and source-side edits in the import steps go through it.
    ''' </summary>
    Private db4 As ADOConnection
    ''' <summary>
    ''' Source DSN name: the "LOCKVIEW4-" prefix plus the combo value, or TmpAccessFile for an
    ''' Access source. The SqlConnection and OdbcConnection copies build their connection strings
    ''' from it.
    ''' </summary>
    Private lv4DSN As String
    ''' <summary>
    ''' Target DSN read from the INI "DSN" key at load; the bulk copies build their target
    ''' connection strings from it.
    ''' </summary>
    Private lv5DSN As String
    ''' <summary>
    ''' Kept in memory even when not saved; FormClosing reads it, and DoRemainderRollback checks it
    ''' for InProcess to tell a failed import from a rollback started by the button.
    ''' </summary>
    Private upgradeState As UPGRPROG
    ''' <summary>
    ''' Rows per SqlBulkCopy batch in the block copy; set only in SetAdvancedParams, 10000 unless a
    ''' value from 1000 to 100000 is entered.
    ''' </summary>
    Private BATCH_SIZE As Integer
    ''' <summary>
    ''' Seconds for command and bulk-copy timeouts, 120 unless a value from 30 to 600 is entered. It
    ''' is still 0 when Load first calls VerifyDbs, and SetAdvancedParams then assigns the real
    ''' value to both connections.
    ''' </summary>
    Private CMD_TIMEOUT As Integer
    ''' <summary>
    ''' Set by Lv4DbReady from the source DSN's database type; together with targetDbIsAccess it
    ''' chooses the copy method for every table.
    ''' </summary>
    Private sourceDbIsAccess As Boolean = False
    ''' <summary>
    ''' Set by Lv5DbReady, which refuses an Access target with a SQL Server source, so once
    ''' verification passes an Access target implies an Access source.
    ''' </summary>
    Private targetDbIsAccess As Boolean = False

    Private Sub frmUpgradeWiz_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The form reports Yes only once the remaining-tables step has finished; any other state,
        ' including a resumed but unfinished run, closes with No.
        DialogResult = If(upgradeState = UPGRPROG.RemainderImported, System.Windows.Forms.DialogResult.Yes, System.Windows.Forms.DialogResult.No)
    End Sub

    Private Sub frmUpgradeWiz_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' 0 matches no case in EnableFrameNum, so every frame stays disabled while the form loads
        ' and checks the databases.
        EnableFrameNum(0)
        lv5DSN = GetIni("DSN", "")
        lblLV5DSN.Text = lv5DSN
        ' db4 must exist before VerifyDbs and SetAdvancedParams below, which both set its
        ' CommandTimeout.
        db4 = New ADOConnection
        ShowDbMsg("Prepare for Upgrade...")
        Dim scrhost As String = SettingsHelper.DbGet("ServerLive", "False")
        Dim allDSNs As List(Of String) = GetOdbcDsnNames()
        ' A DSN is listed if "LOCKVIEW4-" appears anywhere in its name, ignoring case. The first
        ' Len6("LOCKVIEW4-") characters are dropped for display, so "LOCKVIEW4-Main" shows as
        ' "Main", and GetSelectedLv4DSN puts the prefix back.
        For Each dsnName As String In allDSNs
            If InStr(1, UCase(dsnName), UCase("LOCKVIEW4-")) > 0 Then
                cmbLV4DSNs.Properties.Items.Add(Mid(dsnName, Len6("LOCKVIEW4-") + 1))
            End If
        Next
        ShowDbMsg("Databases are NOT READY...")
        ' The saved source DSN is written only after a successful database step in
        ' btnDbNext_Click.
        Dim lastDSN As String = SettingsHelper.DbGet("UpgradeFromDSN", "")
        If lastDSN <> "" Then
            ' Setting EditValue raises EditValueChanged, which fills lv4DSN; VerifyDbs below
            ' depends on that having happened first.
            cmbLV4DSNs.EditValue = lastDSN
            ' Resume happens only if both databases still verify; a missing saved DSN or a failed
            ' check starts over at Loaded, which enables just the database frame.
            If VerifyDbs() Then
                Dim loadedUpgState As UPGRPROG
                ' A saved text that matches no member falls back to Loaded, and so does a missing
                ' setting, whose default text is "Loaded".
                If [Enum].TryParse(SettingsHelper.DbGet("UpgradeState", UPGRPROG.Loaded.ToString), loadedUpgState) Then
                    ChangeUpgradeState(loadedUpgState)
                Else
                    ChangeUpgradeState(UPGRPROG.Loaded)
                End If
            Else
                ChangeUpgradeState(UPGRPROG.Loaded)
            End If
        Else
            ChangeUpgradeState(UPGRPROG.Loaded)
        End If
        ' Runs last so the textbox values, or the defaults, replace the CMD_TIMEOUT of 0 that
        ' VerifyDbs applied above.
        SetAdvancedParams()
    End Sub

    ''' <summary>
    ''' Each completed state enables the frame for the following step, so the frame numbers are not
    ''' in enum order. LocksImported opens the audit frame (6), AuditImported the group frame (3),
    ''' GroupsImported the remaining frame (4), and RemainderImported leaves only the remainder
    ''' rollback button (5). InProcess disables everything and is not saved, so a step interrupted
    ''' by a crash resumes at the last completed state.
    ''' </summary>
    Private Sub ChangeUpgradeState(newState As UPGRPROG)
        Try
            upgradeState = newState
            Dim writeToReg As Boolean = True
            Select Case newState
                Case UPGRPROG.Loaded
                    EnableFrameNum(1)
                Case UPGRPROG.DbSelected
                    EnableFrameNum(2)
                Case UPGRPROG.LocksImported
                    EnableFrameNum(6)
                Case UPGRPROG.AuditImported
                    EnableFrameNum(3)
                Case UPGRPROG.GroupsImported
                    EnableFrameNum(4)
                Case UPGRPROG.RemainderImported
                    EnableFrameNum(5)
                Case UPGRPROG.InProcess
                    EnableFrameNum(0)
                    writeToReg = False
            End Select
            ' Saved by name under "UpgradeState", which Load reads back with Enum.TryParse.
            If writeToReg Then SettingsHelper.DbSet("UpgradeState", newState.ToString)
        Catch ex As Exception
            ' upgradeState was assigned before anything here could fail, so after a logged error
            ' the in-memory state and the saved value can differ.
            LogThisIDE(ex.ToString, "", True, "ERROR")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLV4DSNs_EditValueChanged(sender As Object, e As EventArgs) Handles cmbLV4DSNs.EditValueChanged
        ShowDbMsg(cmbLV4DSNs.EditValue.ToString & " selected")
        ' lv4DSN is reset on every change; Lv4DbReady may later replace it with TmpAccessFile for
        ' an Access source.
        lv4DSN = GetSelectedLv4DSN()
    End Sub

    Private Function GetSelectedLv4DSN() As String
        ' Rebuilds the full DSN name from the combo text, so it still names the selected DSN after
        ' lv4DSN has been switched to the temporary copy.
        Return "LOCKVIEW4-" & cmbLV4DSNs.EditValue.ToString
    End Function

    Private Sub ShowDbMsg(msg As String)
        lblDbMsg.Text = msg
        ' Refresh repaints the label at once, because the long imports run on the UI thread
        ' between DoEvents6 calls.
        lblDbMsg.Refresh()
        LogThisIDE(msg, "", True, "INFO")
    End Sub

    ''' <summary>
    ''' Turns a field value into text for a quoted SQL literal: Nothing or DBNull become "", and
    ''' each single quote is doubled, so O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return value.ToString.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns True only if the source connects, DbLevel and ScriptLevel are at least 450, and the
    ''' required feature keys are True. An Access source is first copied and opened through a new
    ''' DSN, so later source writes such as AccessDbRepair change the copy. Exceptions from the file
    ''' copy, the DSN creation or CShort are not caught here; VerifyDbs turns them into False.
    ''' </summary>
    Private Function Lv4DbReady() As Boolean
        Dim retval As Boolean
        ' InStr returns the match position, and any nonzero position counts as True, so a database
        ' type containing "*.mdb" marks an Access source.
        If InStr(GetDatabaseType(lv4DSN), "*.mdb") Then
            'lv4DSN is being updated from the LV4 Access Db... make a copy and switch to that DSN for the import...
            sourceDbIsAccess = True
            ' Closing here makes SetConnObject below open a fresh connection on the copy rather
            ' than reuse one still open on the previous DSN.
            If db4 IsNot Nothing AndAlso db4.Connection.State = ConnectionState.Open Then db4.Close() 'force an update in case connection is already open
            ' DBQ of the selected DSN holds the .mdb path; File.Copy overwrites any earlier copy,
            ' so each verification starts again from the file the DSN points to.
            Dim tpDbLoc As String = GetDsnRegValue(GetSelectedLv4DSN(), "DBQ")
            Dim importCopyLoc As String = Path.Combine(GetDataPath(), TmpAccessFile & ".mdb")
            File.Copy(tpDbLoc, importCopyLoc, True)
            If Not CreateAccessODBC(TmpAccessFile, importCopyLoc) Then
                Throw New InvalidExpressionException("Unable to get LV4 Db Copy ready for import!")
            Else
                lv4DSN = TmpAccessFile
            End If
        Else
            sourceDbIsAccess = False
        End If
        If SetConnObject(lv4DSN, db4) Then
            LogThisIDE("Is target Access? " & sourceDbIsAccess.ToString, "", True, "INFO")
            ShowDbMsg("LV4 Connected")
            ' Missing keys read as "100" and fail the check; for example DbLevel 460 with
            ' ScriptLevel 440 fails. A non-numeric value makes CShort throw.
            If CShort(GetDbKeyValue4(db4, "DbLevel", "100")) < 450 OrElse CShort(GetDbKeyValue4(db4, "ScriptLevel", "100")) < 450 Then
                ShowDbMsg("LV4 DbLevel and/or ScriptLevel are below 450")
                retval = False
            Else
                ' Required feature keys are IndiSlave and IndiMain when IsDortaTroSystem is set,
                ' otherwise IndiLatch. Multilatch32 is required in both cases. A missing key reads
                ' as False.
                If IsDortaTroSystem Then
                    If CBool(GetDbKeyValue4(db4, "IndiSlave", "False")) AndAlso CBool(GetDbKeyValue4(db4, "IndiMain", "False")) Then
                    Else
                        ShowDbMsg("LV4 Db has not been updated for the IndiSlave and/or IndiMain feature")
                        retval = False
                        Exit Function
                    End If
                Else
                    If CBool(GetDbKeyValue4(db4, "IndiLatch", "False")) Then
                    Else
                        ShowDbMsg("LV4 Db has not been updated for the IndiLatch feature")
                        retval = False
                        Exit Function
                    End If
                End If
                If CBool(GetDbKeyValue4(db4, "Multilatch32", "False")) Then
                    retval = True
                Else
                    ShowDbMsg("LV4 Db has not been updated for the Multilatch32 feature")
                    retval = False
                End If
            End If
        Else
            ShowDbMsg("NO LV4 DB CONNECTION!")
            retval = False
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Must run after Lv4DbReady because it compares against sourceDbIsAccess; the AndAlso in
    ''' VerifyDbs keeps that order and skips this check when the source fails. Any row in
    ''' lsPasscodes counts as a populated target, and continuing then needs a Yes.
    ''' </summary>
    Private Function Lv5DbReady() As Boolean
        targetDbIsAccess = IsAccessDb
        LogThisIDE("Is target Access? " & targetDbIsAccess.ToString, "", True, "INFO")
        If targetDbIsAccess AndAlso (Not sourceDbIsAccess) Then
            ModalMsgInfo("Importing a SQL Server database to an Access database is prohibited.")
            Return False
        ElseIf GetSqlScalar("SELECT COUNT(*) FROM lsPasscodes") > 0 Then
            Return (ModalYesNo("This LockView5 database is fully populated! Are you sure you want to use it?") = System.Windows.Forms.DialogResult.Yes)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets both timeouts and returns True only when both checks pass. Every other path, including
    ''' a caught exception, ends without Return and so yields False.
    ''' </summary>
    Private Function VerifyDbs() As Boolean
        Try
            If Lv4DbReady() AndAlso Lv5DbReady() Then
                db4.CommandTimeout = CMD_TIMEOUT
                db.CommandTimeout = CMD_TIMEOUT
                ShowDbMsg("Databases are ready.")
                Return True
            Else
                ShowDbMsg("Databases are NOT READY.")
            End If
        Catch ex As Exception
            ShowDbMsg("ERROR initializing Databases")
            LogThisIDE(ex)
        End Try
    End Function

    ''' <summary>
    ''' Disables all four frames and the remainder rollback button, then enables the one control
    ''' matching num; 0, or any value outside 1 to 6, leaves everything disabled.
    ''' </summary>
    Private Sub EnableFrameNum(num As Integer)
        fraDBs.Enabled = False
        fraImportLocks.Enabled = False
        fraAuditImport.Enabled = False
        fraImportGroup.Enabled = False
        fraImportRemaining.Enabled = False
        btnRemainingRollback.Enabled = False
        Select Case num
            Case 1
                fraDBs.Enabled = True
            Case 2
                fraImportLocks.Enabled = True
            Case 3
                fraImportGroup.Enabled = True
            Case 4
                fraImportRemaining.Enabled = True
            Case 5
                btnRemainingRollback.Enabled = True
            Case 6
                fraAuditImport.Enabled = True
        End Select
    End Sub


    ''' <summary>
    ''' Runs only for an Access source, so it edits the temporary copy. For each RecordID found more
    ''' than once in EntryLogArchive, it reads one row with that RecordID, deletes every row
    ''' carrying it, and reinserts the row it read. This leaves RecordID unique before the log
    ''' tables are copied. For example, three rows with RecordID 42 become one row with the values
    ''' of the first row returned.
    ''' </summary>
    Private Sub AccessDbRepair()
        If sourceDbIsAccess Then 'update for new Identity Value
            Dim colNames As New List(Of String) From {"SessionID", "Username", "TypeofAccess", "AccessCodeUsed", "Status", "StatusCode", "ExtraData", "LockSN"}
            'Check for Duplicate RecordIDs and force unique RecordIDs.
            Dim sql As String = "SELECT RecordID, Count(*) " & _
                "FROM EntryLogArchive " & _
                "GROUP BY RecordID " & _
                "HAVING Count(*) > 1"
            Using rsdups As ADORecordset = db4.ExecuteQuery(sql)
                Dim sqlCols, sqlVals As String
                While Not rsdups.EOF
                    sqlCols = "" : sqlVals = ""
                    sql = "SELECT * FROM EntryLogArchive WHERE RecordID = " & rsdups.Fields("RecordID").Value
                    Using rs As ADORecordset = db4.ExecuteQuery(sql)
                        If Not rs.EOF Then
                            Dim dateOfEntryval As Date = rs.Fields("DateOfEntry").Value
                            AddColValForInsertUpdate("RecordID", CLng(rs.Fields("RecordID").Value), True, sqlCols, sqlVals)
                            AddColValForInsertUpdate("DateOfEntry", dateOfEntryval, True, sqlCols, sqlVals, True)
                            AddColValForInsertUpdate("TimeOfEntry", dateOfEntryval, True, sqlCols, sqlVals, True)
                            ' A column that is missing, or whose value CStr cannot convert (such
                            ' as DBNull), throws and is left out of the INSERT column list.
                            For Each colname As String In colNames
                                Try
                                    AddColValForInsertUpdate(colname, CStr(rs.Fields(colname).Value), True, sqlCols, sqlVals)
                                Catch ex As Exception
                                    'Do nothing
                                End Try
                            Next
                        End If
                    End Using
                    ' The delete must come after the read, because the values to keep are gathered
                    ' from the rows it removes.
                    sql = "DELETE FROM EntryLogArchive WHERE RecordID = " & rsdups.Fields("RecordID").Value
                    db4.ExecuteSqlNonQuery(sql)
                    sql = String.Format("INSERT INTO EntryLogArchive ({0}) VALUES({1})", sqlCols, sqlVals)
                    db4.ExecuteSqlNonQuery(sql)
                    rsdups.MoveNext()
                End While
            End Using
        End If
    End Sub

    Private Sub btnDbNext_Click(sender As System.Object, e As System.EventArgs) Handles btnDbNext.Click
        ' InProcess disables all frames while the checks and repair run. On success, the DSN
        ' choice is saved for Load to resume with, system parameters are reorganized on the
        ' source, duplicate archive ids are merged, and the lock frame opens. Any failure returns
        ' to the database frame.
        Try
            Me.Cursor = Cursors.WaitCursor
            ChangeUpgradeState(UPGRPROG.InProcess)
            If VerifyDbs() Then
                SettingsHelper.DbSet("UpgradeFromDSN", cmbLV4DSNs.EditValue.ToString)
                ReOrganizeSystemParams(db4)
                AccessDbRepair()
                ChangeUpgradeState(UPGRPROG.DbSelected)
            Else
                ChangeUpgradeState(UPGRPROG.Loaded)
            End If
        Catch ex As Exception
            ShowDbMsg("Error initializing databases for Import!")
            LogThisIDE(ex.ToString, "", True, "ERROR")
            ChangeUpgradeState(UPGRPROG.Loaded)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnLockImportNext_Click(sender As System.Object, e As System.EventArgs) Handles btnLockImportNext.Click
        Me.Cursor = Cursors.WaitCursor
        ' DoLockImport catches its own exceptions, so control normally comes back here to restore
        ' the cursor; the other step buttons work the same way.
        DoLockImport()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies ten named settings from the source DbKeys table into SettingsHelper; a key absent
    ''' from the source leaves the current setting unchanged.
    ''' </summary>
    Private Sub ImportFromDbKeys()
        Dim dbkeys As New List(Of String) From {"AAInterval", "AALast", "DefaultTZname", "DefaultLockType", _
                                                "UniqueDual", "NotifierPing", "MWP", "EFI_Init", "EFI_ImportFolder", "EFI_LogFolder"}
        Dim sql As String
        For Each dbkey As String In dbkeys
            sql = String.Format("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = '{0}'", dbkey)
            Using rsDbKey As ADORecordset = db4.ExecuteQuery(sql)
                If Not rsDbKey.EOF Then
                    SettingsHelper.DbSet(dbkey, rsDbKey.Fields("DbKeyValue").Value)
                End If
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Reads each lock joined with its lsLocks record (RecordType 0) from the source, passes its
    ''' LockIs through clsU, and updates the matching target Locks and lsLocks rows. It then copies
    ''' lsLockBin and lsLockLogInfo, drops two DbKeys entries, and copies user full names and
    ''' companies. Locks and users are only updated, never inserted, so a LockSN or Username missing
    ''' in the target changes nothing. Any exception leads to DoLockRollback.
    ''' </summary>
    Private Sub DoLockImport()
        ChangeUpgradeState(UPGRPROG.InProcess)
        Try
            progBar.Visible = True
            lblProgBar.Visible = True
            Me.Refresh()
            ShowDbMsg("WAIT - Gather Lock Data...")
            ImportFromDbKeys()
            ' Doubles the source timeout for the join below, so 120 seconds becomes 240; it stays
            ' doubled until VerifyDbs or SetAdvancedParams sets it again.
            db4.CommandTimeout = 2 * CMD_TIMEOUT
            Dim sql As String = "SELECT Lockname, LockLocation, jcObject, LockType, LS.LockSN, LockIs " &
                "FROM lsLocks AS LS, Locks AS L " &
                "WHERE Recordtype = 0 AND L.LockSN = LS.LockSN"
            Using lockLatchRs As ADORecordset = db4.ExecuteQuery(sql)
                ShowDbMsg("WAIT - Import Lock Data...")
                ' Progress is set up only when rows exist; an empty result skips the loop and goes
                ' on to the table copies.
                If Not lockLatchRs.EOF Then
                    progBar.EditValue = 0
                    ' Three progress steps per lock, one after each stage in the loop, so 50 locks
                    ' give a maximum of 150.
                    progBar.Properties.Maximum = lockLatchRs.RecordCount * 3
                    DoEvents6()
                    Me.Refresh()
                End If
                Dim clsU As New lvupdate.clsUpdate
                While Not lockLatchRs.EOF
                    Dim lockSn As String = lockLatchRs._Field("LockSN").Value
                    Dim lockIs As String
                    Try
                        ' For type "S" locks, the LatchFunc list from the JCObject column is added
                        ' to the collection parsed from LockIs; other types use LockIs unchanged.
                        ' A parse failure is logged with the LockSN and rethrown, which ends the
                        ' whole step.
                        If lockLatchRs._Field("LockType").Value.ToString = "S" Then
                            Dim lockIsJc As New JColDLL.jCollection
                            Dim lockWasJc As New JColDLL.jCollection
                            lockWasJc.importString(lockLatchRs._Field("JCObject").Value)
                            lockIsJc.importString(lockLatchRs._Field("LockIs").Value)
                            lockIsJc.AddList("LatchFunc", lockWasJc.qi("LatchFunc"))
                            lockIs = lockIsJc.dumpString
                        Else
                            lockIs = lockLatchRs._Field("LockIs").Value
                        End If
                    Catch ex As Exception
                        LogThisIDE(String.Format("In DoLockImport, in LockIs-LatchFunc eval for {0}:{1}{2}", lockSn, vbCrLf, ex), "", True, "ERROR")
                        Throw
                    End Try
                    ' The result of GetUpdate is what NotifyOfCompletedUpdate receives for this
                    ' LockSN.
                    lockIs = clsU.GetUpdate(lockSn, lockIs)
                    DoEvents6() : progBar.Increment(1) : Me.Refresh()
                    clsU.NotifyOfCompletedUpdate(lockSn, lockIs)
                    sql = String.Format("UPDATE Locks SET Lockname = '{0}', LockLocation = '{1}' WHERE LockSN = '{2}'", _
                                        SqlText(lockLatchRs._Field("Lockname").Value), SqlText(lockLatchRs._Field("LockLocation").Value), SqlText(lockSn))
                    db.ExecuteSqlNonQuery(sql)
                    DoEvents6() : progBar.Increment(1) : Me.Refresh()
                    ' LockWas receives the source LockIs as read, not the result of GetUpdate.
                    ' TIMEFUNCTION is placed in the SQL as an expression rather than as a quoted
                    ' value.
                    sql = String.Format("UPDATE lsLocks SET LockWas = '{0}', UpdateTime = {1} WHERE RecordType = 1 AND LockSN = '{2}'", _
                            SqlText(lockLatchRs._Field("LockIs").Value), TIMEFUNCTION, SqlText(lockSn))
                    db.ExecuteSqlNonQuery(sql)
                    lockLatchRs.MoveNext()
                    DoEvents6() : progBar.Increment(1) : Me.Refresh()
                End While
            End Using

            ' Lock binary pages go through the block copy, and the log info through a single-pass
            ' copy.
            DirectCopyBigTable("lsLockBin")
            DirectCopy("lsLockLogInfo")
            sql = "DELETE FROM DbKeys WHERE DbKeyName = 'NewLock' or DbKeyName = 'DbMsgBox'"
            db.ExecuteSqlNonQuery(sql)
            ' Only users with a full name or a company are read; each one updates the target
            ' UserDef row with the same Username.
            sql = "SELECT Username, Fullname, Company FROM LockUsers WHERE Fullname <> '' OR Company <> ''"
            Using userDetRs As ADORecordset = db4.ExecuteQuery(sql)
                ShowDbMsg("WAIT - Import User Detail...")
                If Not userDetRs.EOF Then
                    progBar.EditValue = 0
                    progBar.Properties.Maximum = userDetRs.RecordCount
                    DoEvents6() : Me.Refresh()
                End If
                While Not userDetRs.EOF
                    sql = String.Format("UPDATE UserDef SET Fullname = '{0}', Company = '{1}' WHERE Username = '{2}'", _
                                        SqlText(userDetRs.Fields("Fullname").Value), SqlText(userDetRs.Fields("Company").Value), _
                                        SqlText(userDetRs.Fields("UserName").Value))
                    db.ExecuteSqlNonQuery(sql)
                    userDetRs.MoveNext()
                    DoEvents6() : progBar.Increment(1)
                End While
            End Using
            ShowDbMsg("Lock Data Import Complete")
            ChangeUpgradeState(UPGRPROG.LocksImported)
        Catch ex As Exception
            ' The cursor is reset before the modal error so the prompt does not show a wait
            ' cursor. DoLockRollback then asks for confirmation and sets DbSelected if the tables
            ' were emptied, or LocksImported otherwise.
            Me.Cursor = Cursors.Default
            ShowDbMsg("ERROR while performing Lock Data Import...")
            LogThisIDE(ex)
            ModalMsgError("An error occurred during the Upgrade action. This action should be rolled back." & vbCrLf &
                         "Contact support for help remedying the issue.")
            DoLockRollback()
        Finally
            progBar.Visible = False
            lblProgBar.Visible = False
            Me.Refresh()
        End Try
    End Sub

    Private Sub btnImportAudit_Click(sender As System.Object, e As System.EventArgs) Handles btnImportAudit.Click
        Me.Cursor = Cursors.WaitCursor
        DoAuditImport()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' With chkNoLogs checked, nothing is copied but the state still moves to AuditImported.
    ''' Otherwise the four log tables are copied in order, and an exception after some are done
    ''' leaves their rows until DoAuditRollback empties all four.
    ''' </summary>
    Private Sub DoAuditImport()
        ChangeUpgradeState(UPGRPROG.InProcess)
        Try
            If Not chkNoLogs.Checked Then
                Dim logTables As New List(Of String) From {"EntryLog", "EntryLogArchive", "EntryLogHistory", "TempLog"}
                For Each logTable As String In logTables
                    DirectCopyBigTable(logTable)
                Next
                ShowDbMsg("Audit Trail Import COMPLETE!")
            Else
                ShowDbMsg("Bypassed Audit Trail Import")
            End If
            ChangeUpgradeState(UPGRPROG.AuditImported)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            LogThisIDE(ex)
            ShowDbMsg("ERROR while performing Audit Trail Import...")
            ModalMsgError("An error occurred during the Upgrade action. This action should be rolled back." & vbCrLf &
                          "Contact support for help remedying the issue.")
            DoAuditRollback()
        End Try
    End Sub

    ''' <summary>
    ''' Same routing as DirectCopy, except that two SQL Server databases use the block copy. Unlike
    ''' DirectCopySQL2SQL, the block copy does not empty the target first, so only a rollback clears
    ''' rows copied earlier.
    ''' </summary>
    Private Sub DirectCopyBigTable(table As String)
        If targetDbIsAccess Or sourceDbIsAccess Then
            If targetDbIsAccess Then
                DirectCopyAccess(table)
            Else
                DirectCopyAccess2SQL(table)
            End If
            Exit Sub
        End If
        'copy from a SQL Server database to a SQL Server database
        DirectCopyBigTableSQL2SQL(table)
    End Sub

    ''' <summary>
    ''' Copies a table from source to target in id ranges, from the highest id downward. Each block
    ''' gets its own target connection and transaction, so a failure rolls back only the current
    ''' block and leaves earlier blocks committed. Rows with a NULL LockSN are skipped, and
    ''' KeepIdentity keeps the source identity values.
    ''' </summary>
    Private Sub DirectCopyBigTableSQL2SQL(table As String)
        Dim sql As String
        Dim maxId As Integer = 0
        Dim minId As Integer = 0
        Dim range As Integer
        Dim tbLastId As Integer
        Dim BLOCK_SIZE As Integer
        Dim sourceTbIdCol As String
        ' TempLog is keyed by RecID and lsLockBin by Page; every other table by RecordID.
        If String.Equals(table, "TempLog", StringComparison.OrdinalIgnoreCase) Then
            sourceTbIdCol = "RecID"
        ElseIf String.Equals(table, "lsLockBin", StringComparison.OrdinalIgnoreCase) Then
            sourceTbIdCol = "Page"
        Else
            sourceTbIdCol = "RecordID"
        End If
        Using rsMx As ADORecordset = db4.ExecuteQuery(String.Format("SELECT MAX({0}), MIN({0}) FROM {1}", sourceTbIdCol, table))
            ' An empty table returns NULL for both aggregates, so maxId stays 0 and the copy below
            ' is skipped; a table whose highest id is 0 or less is skipped too.
            If Not IsNull6(rsMx.Fields(0)) Then
                maxId = rsMx.Fields(0).Value
                minId = rsMx.Fields(1).Value
            End If
        End Using
        If maxId > 0 Then
            ' Blocks are sized by id range, not by row count. A range of 2,500,000 gives
            ' 100,000-id blocks and 25 progress steps; 250,000 gives 25,000-id blocks and 10
            ' steps; 50,000 is one block with no progress bar.
            range = (1 + maxId) - minId
            progBar.EditValue = 0
            If range > 1000000 Then
                BLOCK_SIZE = 100000 'ranges of 100K records
                progBar.Properties.Maximum = range \ BLOCK_SIZE
                progBar.Visible = True : lblProgBar.Visible = True
            ElseIf range > 100000 Then
                'for smaller ranges, break up the table into 10 separate transfers with 10 progress updates
                BLOCK_SIZE = range \ 10
                progBar.Properties.Maximum = 10
                progBar.Visible = True : lblProgBar.Visible = True
            Else
                progBar.Properties.Maximum = 1
                BLOCK_SIZE = range
                progBar.Visible = False : lblProgBar.Visible = False
            End If
            DoEvents6() : Me.Refresh()

            tbLastId = maxId
            ' Each pass takes ids above lastBlockMin up to tbLastId. With min 1, max 250,000 and
            ' 25,000-id blocks, the passes cover 225,001 to 250,000, then 200,001 to 225,000, and
            ' so on down to 1 to 25,000. After that tbLastId is 0, below minId, and the loop ends.
            Dim lastBlockMin As Integer = maxId - BLOCK_SIZE
            Using db4Con As New SqlConnection(GetSqlConnString(lv4DSN))
                ShowDbMsg("Copying table: " & table & " in " & progBar.Properties.Maximum & " block(s)...")
                db4Con.Open()
                While tbLastId >= minId
                    sql = String.Format("SELECT * FROM {0} WHERE {1} <= {2} AND {1} > {3} AND LockSN IS NOT NULL", _
                                        table, sourceTbIdCol, tbLastId, lastBlockMin)
                    Dim cmd As SqlCommand = New SqlCommand(sql, db4Con)
                    cmd.CommandTimeout = CMD_TIMEOUT
                    Using reader As SqlDataReader = cmd.ExecuteReader
                        Using lv5Con As New SqlConnection(GetSqlConnString(lv5DSN))
                            lv5Con.Open()
                            Dim lv5Tran As SqlTransaction = lv5Con.BeginTransaction
                            Using bulkCopy As New SqlBulkCopy(lv5Con, SqlBulkCopyOptions.KeepIdentity, lv5Tran)
                                With bulkCopy
                                    .BatchSize = BATCH_SIZE
                                    .BulkCopyTimeout = CMD_TIMEOUT
                                    .DestinationTableName = table
                                    Try
                                        If reader.HasRows Then
                                            Dim colName As String
                                            For icol As Integer = 0 To reader.FieldCount - 1
                                                colName = reader.GetName(icol)
                                                ' For EntryLog and EntryLogArchive, the LogEntryID,
                                                ' DateOfRead and TimeOfRead columns are left
                                                ' unmapped. Every other column, and every column of
                                                ' other tables, is mapped to the same name, so the
                                                ' target must use matching column names.
                                                If (String.Compare(table, "EntryLog", True) <> 0 AndAlso
                                                    String.Compare(table, "EntryLogArchive", True) <> 0) OrElse
                                                   (String.Compare(colName, "LogEntryID", True) <> 0 AndAlso
                                                    String.Compare(colName, "DateOfRead", True) <> 0 AndAlso
                                                    String.Compare(colName, "TimeOfRead", True) <> 0) Then
                                                    .ColumnMappings.Add(New SqlBulkCopyColumnMapping(colName, colName))
                                                End If
                                            Next icol
                                        End If
                                        ' With no rows, no mappings are added and nothing is
                                        ' written, and the empty transaction is still committed.
                                        .WriteToServer(reader)
                                        lv5Tran.Commit()
                                    Catch ex As Exception
                                        ' Undoes only this block, then rethrows so the step's
                                        ' rollback deals with the blocks already committed.
                                        lv5Tran.Rollback()
                                        Throw
                                    End Try
                                End With
                            End Using
                        End Using
                    End Using
                    tbLastId = lastBlockMin
                    lastBlockMin = lastBlockMin - BLOCK_SIZE
                    DoEvents6() : progBar.Increment(1)
                    lblDbMsg.Text = String.Format("Table {0}: {1} of {2} blocks complete...", table, CStr(progBar.EditValue), CStr(progBar.Properties.Maximum))
                    Me.Refresh()
                End While
                progBar.Visible = False : lblProgBar.Visible = False
                Me.Refresh()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Each value is first reset to its default, then replaced only by a numeric entry inside its
    ''' range. An out-of-range entry shows a message and keeps the default; a blank box keeps it
    ''' silently. Both boxes are checked on every call, so leaving either box repeats the message
    ''' for the other if it is out of range. The string defaults convert implicitly to Integer.
    ''' </summary>
    Private Sub SetAdvancedParams()
        Try
            BATCH_SIZE = "10000"
            If Not String.IsNullOrEmpty(txtBatchSize.Text) AndAlso IsNumeric(txtBatchSize.Text) Then
                ' Bounds are inclusive: 1000 and 100000 are accepted, while 999 shows the message.
                ' Text that IsNumeric accepts but CInt rejects throws and is caught below.
                If CInt(txtBatchSize.Text) < 1000 Or CInt(txtBatchSize.Text) > 100000 Then
                    ModalMsgInfo("Batch Size must be between 1000 and 100,000")
                Else
                    BATCH_SIZE = CInt(txtBatchSize.Text)
                    ShowDbMsg("new BATCH_SIZE = " & txtBatchSize.Text)
                End If
            End If
        Catch ex As Exception
            ModalMsgInfo("Invalid Entry: BATCH_SIZE")
        End Try
        Try
            CMD_TIMEOUT = "120"
            If Not String.IsNullOrEmpty(txtBulkTimeout.Text) AndAlso IsNumeric(txtBulkTimeout.Text) Then
                If CInt(txtBulkTimeout.Text) < 30 Or CInt(txtBulkTimeout.Text) > 600 Then
                    ModalMsgInfo("Cmd Timeout must be between 30 and 600")
                Else
                    CMD_TIMEOUT = CInt(txtBulkTimeout.Text)
                    ShowDbMsg("new CMD_TIMEOUT = " & txtBulkTimeout.Text)
                End If
            End If
        Catch ex As Exception
            ModalMsgError("Invalid Entry: CMD_TIMEOUT")
        End Try
        'To also change the db timeouts:
        db4.CommandTimeout = CMD_TIMEOUT
        db.CommandTimeout = CMD_TIMEOUT
    End Sub

    Private Sub btnImportGroup_Click(sender As System.Object, e As System.EventArgs) Handles btnImportGroup.Click
        Me.Cursor = Cursors.WaitCursor
        DoGroupImport()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' For each source DayTimeGroups row, a target user is picked whose access rights become the
    ''' group's. The method inserts one DayTimeRestrictions row and one GroupDef row, copies that
    ''' user's target AccessRights into AccessRightsGroup, adds the group's users, and calls
    ''' RefreshARG. A group with no matching target user is skipped. Errors in the DTRID and
    ''' per-user lookups are logged and only change the final message; any other exception leads to
    ''' DoGroupRollback.
    ''' </summary>
    Private Sub DoGroupImport()
        ChangeUpgradeState(UPGRPROG.InProcess)
        Dim sql As String
        Dim colnames As String
        Dim vals As String
        Dim dtrId As Integer
        Dim groupId As Integer
        Dim allUsers(0) As Integer
        Dim hasErrors As Boolean = False
        Try
            sql = "SELECT * FROM DayTimeGroups"
            Dim photonUid As Integer
            Using dtrRs As ADORecordset = db4.ExecuteQuery(sql)
                If Not dtrRs.EOF Then
                    ShowDbMsg("WAIT - Import Group & DTR Data...")
                    progBar.EditValue = 0
                    sql = "SELECT COUNT(*) FROM DayTimeRestrictions WHERE GroupName <> ''"
                    Using dtrcount As ADORecordset = db4.ExecuteQuery(sql)
                        ' One progress step per source DayTimeRestrictions row that names a group,
                        ' plus one.
                        progBar.Properties.Maximum = CInt(dtrcount.Fields(0).Value) + 1
                    End Using
                    '    wait, progress as well as import...
                    DoEvents6()
                    progBar.Visible = True : lblProgBar.Visible = True
                    Me.Refresh()
                End If
                Dim groupName As String
                While Not dtrRs.EOF
                    groupName = dtrRs.Fields("Groupname").Value
                    'NEED A VALID Photon USER... Find User...
                    If sourceDbIsAccess Then
                        sql = "SELECT COUNT(*) AS arcnt, AR.Username " & _
                        "FROM AccessRights AS AR, DayTimeRestrictions AS DTR " & _
                        "WHERE Deleted = 0 AND AR.Username = DTR.UserName AND Groupname = '" & SqlText(groupName) & "' " & _
                        "GROUP BY AR.Username ORDER BY COUNT(*) DESC"
                    Else
                        sql = "SELECT COUNT(*) AS arcnt, AR.Username " & _
                        "FROM AccessRights AS AR, DayTimeRestrictions AS DTR " & _
                        "WHERE Deleted = 0 AND AR.Username = DTR.UserName AND Groupname = '" & SqlText(groupName) & "' " & _
                        "GROUP BY AR.Username ORDER BY arcnt DESC"
                    End If
                    Using dbUsers As ADORecordset = db4.ExecuteQuery(sql)
                        photonUid = 0
                        ' Takes the first candidate whose Username has a UserDef row in the
                        ' target; a failed lookup counts as 0 and the next candidate is tried. If
                        ' none matches, photonUid stays 0 and the group is skipped.
                        While photonUid = 0 AndAlso Not dbUsers.EOF
                            'HAVE A POSSIBLE USERNAME.... CHECK IF WE HAVE A UID?
                            sql = String.Format("SELECT UserID FROM UserDef WHERE Username = '{0}'", SqlText(dbUsers.Fields("Username").Value))
                            Try
                                photonUid = GetSqlScalar(sql)
                            Catch ex As Exception
                                photonUid = 0
                            End Try
                            dbUsers.MoveNext()
                        End While
                    End Using
                    If photonUid > 0 Then
                        colnames = "" : vals = ""
                        ' The 14 From/To day columns of the source group row form the group's new
                        ' DayTimeRestrictions row.
                        AddColValForInsertUpdate("SunF", CStr(dtrRs.Fields("SunF").Value), True, colnames, vals)
                        AddColValForInsertUpdate("SunT", CStr(dtrRs.Fields("SunT").Value), True, colnames, vals)
                        AddColValForInsertUpdate("MonF", CStr(dtrRs.Fields("MonF").Value), True, colnames, vals)
                        AddColValForInsertUpdate("MonT", CStr(dtrRs.Fields("MonT").Value), True, colnames, vals)
                        AddColValForInsertUpdate("TueF", CStr(dtrRs.Fields("TueF").Value), True, colnames, vals)
                        AddColValForInsertUpdate("TueT", CStr(dtrRs.Fields("TueT").Value), True, colnames, vals)
                        AddColValForInsertUpdate("WedF", CStr(dtrRs.Fields("WedF").Value), True, colnames, vals)
                        AddColValForInsertUpdate("WedT", CStr(dtrRs.Fields("WedT").Value), True, colnames, vals)
                        AddColValForInsertUpdate("ThuF", CStr(dtrRs.Fields("ThuF").Value), True, colnames, vals)
                        AddColValForInsertUpdate("ThuT", CStr(dtrRs.Fields("ThuT").Value), True, colnames, vals)
                        AddColValForInsertUpdate("FriF", CStr(dtrRs.Fields("FriF").Value), True, colnames, vals)
                        AddColValForInsertUpdate("FriT", CStr(dtrRs.Fields("FriT").Value), True, colnames, vals)
                        AddColValForInsertUpdate("SatF", CStr(dtrRs.Fields("SatF").Value), True, colnames, vals)
                        AddColValForInsertUpdate("SatT", CStr(dtrRs.Fields("SatT").Value), True, colnames, vals)
                        sql = String.Format("INSERT INTO DayTimeRestrictions ({0}) VALUES({1})", colnames, vals)
                        db.ExecuteSqlNonQuery(sql)
                        Try
                            ' The new row's id is read back as the highest DTRID, which holds only
                            ' while this insert is the newest row. On failure the group gets DTRID
                            ' 0 and the import continues with hasErrors set.
                            sql = "SELECT MAX(DTRID) FROM DayTimeRestrictions"
                            dtrId = GetSqlScalar(sql)
                        Catch ex As Exception
                            dtrId = 0
                            hasErrors = True
                            LogThisIDE(String.Format("Failed to set DayTimeRestrictions for Group {0}", groupName) & vbCrLf & ex.ToString, "", True, "ERROR")
                        End Try
                        sql = String.Format("INSERT INTO GroupDef (GroupName, DTRID) VALUES('{0}', {1})", SqlText(groupName), dtrId)
                        db.ExecuteSqlNonQuery(sql)
                        sql = String.Format("SELECT GroupID FROM GroupDef WHERE GroupName = '{0}'", SqlText(groupName))
                        groupId = GetSqlScalar(sql)
                        ' Each target AccessRights row of the chosen user becomes an
                        ' AccessRightsGroup row for the group, marked completed and neither
                        ' deleted nor changed.
                        sql = String.Format("SELECT LatchID, LockSN FROM AccessRights WHERE UserID = {0}", photonUid)
                        Using arrs As ADORecordset = db.ExecuteQuery(sql)
                            While Not arrs.EOF
                                colnames = "" : vals = ""
                                AddColValForInsertUpdate("GroupID", CLng(groupId), True, colnames, vals)
                                AddColValForInsertUpdate("LatchID", CLng(arrs.Fields("LatchID").Value), True, colnames, vals)
                                AddColValForInsertUpdate("LockSN", CStr(arrs.Fields("LockSN").Value), True, colnames, vals)
                                AddColValForInsertUpdate("Deleted", False, True, colnames, vals, False)
                                AddColValForInsertUpdate("Changed", False, True, colnames, vals, False)
                                AddColValForInsertUpdate("Completed", True, True, colnames, vals, False)
                                sql = String.Format("INSERT INTO AccessRightsGroup ({0}) VALUES({1})", colnames, vals)
                                db.ExecuteSqlNonQuery(sql)
                                arrs.MoveNext()
                            End While
                        End Using
                        'DO USERS ASSIGNED TO GROUP (Old way - tied to DTR entry)
                        sql = String.Format("SELECT Username FROM DayTimeRestrictions WHERE GroupName = '{0}'", SqlText(groupName))
                        '    Now we have groupid, add users to this group
                        Using userrs As ADORecordset = db4.ExecuteQuery(sql)
                            ' Each source user assigned to the group is resolved to a target
                            ' UserID and added through a one-element array; a user that cannot be
                            ' resolved or added is logged and skipped.
                            While Not userrs.EOF
                                Try
                                    sql = String.Format("SELECT UserID FROM UserDef WHERE Username = '{0}'", SqlText(userrs.Fields("Username").Value))
                                    allUsers(0) = GetSqlScalar(sql)
                                    AddUsersToGroup(allUsers, groupId)
                                Catch ex As Exception
                                    LogThisIDE(String.Format("Unable to add User {0} to Group {1}", userrs.Fields("Username").Value, groupName) & vbCrLf &
                                               ex.ToString, "", True, "ERROR")
                                    hasErrors = True
                                End Try
                                DoEvents6() : progBar.Increment(1) : Me.Refresh()
                                userrs.MoveNext()
                            End While
                        End Using
                        ' Runs once per imported group, after its rights and users are in place.
                        RefreshARG(groupId)
                    End If
                    dtrRs.MoveNext()
                End While
            End Using
            ' Logged issues change only the message; the state advances either way.
            If hasErrors Then
                ShowDbMsg("...Group Import completed, with some issues logged...")
            Else
                ShowDbMsg("...Group Import Success!")
            End If
            ChangeUpgradeState(UPGRPROG.GroupsImported)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ShowDbMsg("Error performing Group/DTR Data Import...")
            LogThisIDE(ex)
            ModalMsgError("An error occurred during the Upgrade action. This action should be rolled back." & vbCrLf &
                          "Contact support for help remedying the issue.")
            DoGroupRollback()
        Finally
            progBar.Visible = False
            lblProgBar.Visible = False
            Me.Refresh()
        End Try
    End Sub

    Private Sub btnRemaining_Click(sender As System.Object, e As System.EventArgs) Handles btnRemaining.Click
        Me.Cursor = Cursors.WaitCursor
        DoRemainderImport()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes to the source through db4, setting NULL values in each listed LANMRU column to ''
    ''' before the table is copied. Each column is updated separately, so a failing update is logged
    ''' and the others still run.
    ''' </summary>
    Private Sub FixLANMRU()
        Dim fieldNames As New List(Of String) From {
            "RadiusCA", "RadiusUname", "RadiusUPW", "RadiusDomain", "ClientCA",
             "ClientPrivKeyENC ", "SharedSecretENC", "RCAfilename", "CCAfilename", "CPKfilename"
        }
        For Each fieldName As String In fieldNames
            Try
                db4.ExecuteSqlNonQuery(String.Format("UPDATE LANMRU SET {0} = '' WHERE {0} IS NULL", fieldName))
            Catch ex As Exception
                LogThisIDE(ex)
            End Try
        Next
    End Sub

    Private Sub DoRemainderImport()
        ' An Access source or target takes the shorter table list; only two SQL Server databases
        ' use the full list.
        If sourceDbIsAccess OrElse targetDbIsAccess Then
            DoRemainderImportAccess()
            Exit Sub
        End If
        DoRemainderImportSQL2SQL()
    End Sub

    ''' <summary>
    ''' Copies InterfaceUsers and Reminders, rebuilds LockUserReminders, and copies lsPasscodes
    ''' last. Lv5DbReady asks for confirmation when lsPasscodes has rows, so a target that went
    ''' through this step will prompt on any later verification. An exception leads to
    ''' DoRemainderRollback, which sees the InProcess state.
    ''' </summary>
    Private Sub DoRemainderImportAccess()
        ChangeUpgradeState(UPGRPROG.InProcess)
        Dim simpleCopyE4 As New List(Of String) From {
            "InterfaceUsers", "Reminders"
        }
        Dim tblName As String = ""
        Try
            ShowDbMsg("WAIT - Import Remaining Data...")
            progBar.Visible = True
            lblProgBar.Visible = True
            progBar.EditValue = 0
            progBar.Properties.Maximum = simpleCopyE4.Count + 1
            Me.Refresh()
            For Each tblName In simpleCopyE4
                DirectCopy(tblName)
                DoEvents6() : progBar.Increment(1) : Me.Refresh()
            Next
            tblName = "LockUserReminders"
            TransferTableLUR()
            tblName = "lsPasscodes"
            DirectCopy(tblName)
            ShowDbMsg("Database Import/Data Upgrade Complete!")
            ChangeUpgradeState(UPGRPROG.RemainderImported)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            LogThisIDE(ex.ToString, "", True, "ERROR")
            ShowDbMsg("Import Remaining FAILED! Attempt Rollback...")
            ModalMsgError("An error occurred during the Upgrade action. This action should be rolled back." & vbCrLf &
                          "Contact support for help remedying the issue.")
            DoRemainderRollback()
        Finally
            progBar.Visible = False
            lblProgBar.Visible = False
            Me.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Blanks NULLs in the source LANMRU, copies the listed tables, and moves LockRecip and
    ''' ReportLock from LockID to LockSN. It then rebuilds LockUserReminders and copies lsPasscodes
    ''' last. Progress has one step per listed and translated table, plus one.
    ''' </summary>
    Private Sub DoRemainderImportSQL2SQL()
        ChangeUpgradeState(UPGRPROG.InProcess)
        Dim simpleCopyE4 As New List(Of String) From {
            "Reminders", "Destination", "InterfaceUsers",
            "LockStatus", "LockStatusArchive", "Notifications ", "NotifiedRecipDevice", "RecipDevice", "Recipients", "ReportDef", "ReportDestination", "ServiceProviders",
            "LANMRU"
        }
        Dim xlateE4 As New List(Of String) From {"LockRecip", "ReportLock"}
        Dim tblName As String = ""
        Try
            ShowDbMsg("WAIT - Import Remaining Data.")
            progBar.Visible = True
            lblProgBar.Visible = True
            progBar.EditValue = 0
            progBar.Properties.Maximum = simpleCopyE4.Count + xlateE4.Count + 1
            Me.Refresh()
            ' Must come before the loop, because LANMRU is among the tables it copies.
            FixLANMRU()
            For Each tblName In simpleCopyE4
                DirectCopy(tblName)
                DoEvents6() : progBar.Increment(1) : Me.Refresh()
            Next
            For Each tblName In xlateE4
                TranslateLockID(tblName)
                DoEvents6() : progBar.Increment(1) : Me.Refresh()
            Next
            tblName = "LockUserReminders"
            TransferTableLUR()

            tblName = "lsPasscodes"
            DirectCopy(tblName)
            ShowDbMsg("Database Import/Data Upgrade Complete!")
            ChangeUpgradeState(UPGRPROG.RemainderImported)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            LogThisIDE(ex)
            ShowDbMsg("Import Remaining FAILED! Attempt Rollback...")
            ModalMsgError("An error occurred during the Upgrade action... This action should be rolled back." & vbCrLf &
                          " Contact support for help remedying the issue.")
            DoRemainderRollback()
        Finally
            progBar.Visible = False
            lblProgBar.Visible = False
            Me.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the target table with TRUNCATE, then streams the whole source table in through one
    ''' SqlBulkCopy. That copy has no transaction and keeps SqlBulkCopy's default of a single batch,
    ''' so a failure midway leaves the rows already sent. Columns are mapped by name, except
    ''' XmlTemplate, which the target does not receive. An empty source leaves the target empty.
    ''' BulkCopyTimeout 0 removes the time limit.
    ''' </summary>
    Private Sub DirectCopySQL2SQL(table As String)
        Dim sql As String = "TRUNCATE TABLE " & table
        db.ExecuteSqlNonQuery(sql)

        Using db4Con As New SqlConnection(GetSqlConnString(lv4DSN))
            ShowDbMsg("Copy table: " & table & "...")

            db4Con.Open()
            sql = "SELECT * FROM " & table
            Dim cmd As SqlCommand = New SqlCommand(sql, db4Con)
            cmd.CommandTimeout = CMD_TIMEOUT
            Using reader As SqlDataReader = cmd.ExecuteReader
                Using bulkCopy As New SqlBulkCopy(GetSqlConnString(lv5DSN), SqlBulkCopyOptions.KeepIdentity)
                    With bulkCopy
                        .BulkCopyTimeout = 0
                        .DestinationTableName = table
                        If reader.HasRows Then
                            Dim colName As String
                            For icol As Integer = 0 To reader.FieldCount - 1
                                colName = reader.GetName(icol)
                                If String.Compare(colName, "XmlTemplate", True) <> 0 Then
                                    .ColumnMappings.Add(New SqlBulkCopyColumnMapping(colName, colName))
                                End If
                            Next icol
                            .WriteToServer(reader)
                        End If
                    End With
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Access source, SQL Server target: the target rows are deleted, then the source table, read
    ''' through the source DSN, is bulk-copied in by column name as DirectCopySQL2SQL does.
    ''' </summary>
    Private Sub DirectCopyAccess2SQL(table As String)
        db.ExecuteSqlNonQuery("DELETE FROM " & table)
        ShowDbMsg("Copy table: " & table & "...")
        ' The source is read over ODBC with the DSN name and GetPassword, so for an Access source
        ' it reads the temporary copy.
        Using src As New System.Data.Odbc.OdbcConnection("DSN=" & lv4DSN & ";PWD=" & GetPassword), bulkCopy As New SqlBulkCopy(GetSqlConnString(lv5DSN), SqlBulkCopyOptions.KeepIdentity)
            src.Open()
            Using reader = New System.Data.Odbc.OdbcCommand("SELECT * FROM " & table, src).ExecuteReader()
                bulkCopy.BulkCopyTimeout = 0
                bulkCopy.DestinationTableName = table
                ' Every source column is mapped, even when there are no rows; XmlTemplate is not
                ' excluded here as it is in DirectCopySQL2SQL.
                For icol As Integer = 0 To reader.FieldCount - 1
                    bulkCopy.ColumnMappings.Add(reader.GetName(icol), reader.GetName(icol))
                Next
                bulkCopy.WriteToServer(reader)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs a single INSERT...SELECT through db, whose FROM clause names the source .mdb file, its
    ''' password and the table directly, the way Access SQL refers to an external database. DBQ is
    ''' read from lv4DSN, which after Lv4DbReady names the temporary copy. The log tables use fixed
    ''' column lists; all other tables use SELECT *.
    ''' </summary>
    Private Sub DirectCopyAccess(table As String)
        Dim sql As String
        Dim fromC As String = String.Format("[;PWD={0};DATABASE={1}].[{2}]", GetPassword, GetDsnRegValue(lv4DSN, "DBQ"), table)
        Dim colNames As String = "*"
        If String.Compare(table, "EntryLog", True) = 0 Or String.Compare(table, "EntryLogArchive", True) = 0 Then
            colNames = "RecordID, SessionID, Username, TypeofAccess, AccessCodeUsed, Status, StatusCode, ExtraData, DateOfEntry, TimeOfEntry, LockSN"
        ElseIf String.Compare(table, "EntryLogHistory", True) = 0 Then
            colNames = "RecordID, SessionID, LastNumber, DateTimeRead, Archived, LockSN, LockName"
        End If
        Dim selectSql As String = String.Format("SELECT {0} FROM {1}", colNames, fromC)
        sql = "DELETE FROM " & table
        db.ExecuteSqlNonQuery(sql)
        ' Without a column list the INSERT matches columns by position, so SELECT * relies on
        ' source and target sharing the same column order.
        If colNames = "*" Then
            sql = String.Format("INSERT INTO {0} {1}", table, selectSql)
        Else
            sql = String.Format("INSERT INTO {0} ({1}) {2}", table, colNames, selectSql)
        End If
        db.ExecuteSqlNonQuery(sql)
        ' In this file the method is reached only when targetDbIsAccess is True, so the counter
        ' reset runs after every copy.
        If targetDbIsAccess Then ResetAccessIdent(table)
    End Sub

    ''' <summary>
    ''' Rows are inserted with their ids, so the AutoNumber seed is moved past them: if
    ''' MAX(ReminderID) is 500, the column becomes COUNTER(501, 1) and the next new row gets 501.
    ''' Tables not listed keep their counter. Failures of the query or the ALTER are logged and not
    ''' rethrown; only an error outside them reaches the outer catch, which rethrows.
    ''' </summary>
    Private Sub ResetAccessIdent(table As String)
        Try
            Dim counterField As String = ""
            Select Case table.ToLower
                Case "reminders"
                    counterField = "ReminderID"
                Case "interfaceusers"
                    counterField = "UID"
                Case "entrylog", "entryloghistory"
                    counterField = "RecordID"
                Case "templog"
                    counterField = "RecID"
            End Select
            If Not String.IsNullOrWhiteSpace(counterField) Then
                Dim sql As String = String.Format("SELECT MAX({0}) FROM {1}", counterField, table)
                Try
                    Dim newCounterValue As Integer = GetSqlScalar(sql)
                    Try
                        sql = String.Format("ALTER TABLE {0} ALTER COLUMN {1} COUNTER({2}, 1)", table, counterField, newCounterValue + 1)
                        db.ExecuteSqlNonQuery(sql)
                    Catch ex As Exception
                        LogThisIDE("Table: " & table & "-" & vbCrLf & ex.ToString, "", True, "ERROR")
                        Throw
                    End Try
                Catch ex As Exception
                    LogThisIDE(ex.ToString, "", True, "ERROR")
                End Try
            End If
        Catch ex As Exception
            LogThisIDE(ex.ToString, "", True, "ERROR")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Routes a single-pass copy. An Access target uses DirectCopyAccess, an Access source with a
    ''' SQL Server target uses DirectCopyAccess2SQL, and two SQL Server databases use
    ''' DirectCopySQL2SQL, which empties the target first.
    ''' </summary>
    Private Sub DirectCopy(table As String)
        If targetDbIsAccess Or sourceDbIsAccess Then
            If targetDbIsAccess Then
                DirectCopyAccess(table)
            Else
                DirectCopyAccess2SQL(table)
            End If
            Exit Sub
        End If
        'copy from a SQL Server database to a SQL Server database
        DirectCopySQL2SQL(table)
    End Sub

    ''' <summary>
    ''' Copies a table keyed by LockID into a target keyed by LockSN: the join adds each row's
    ''' LockSN from the source Locks, and the LockID column is left unmapped. Rows whose LockID has
    ''' no Locks row are dropped by the join, and the target is not emptied first.
    ''' </summary>
    Private Sub TranslateLockID(table As String)
        Dim sql As String
        Using db4Con As New SqlConnection(GetSqlConnString(lv4DSN))
            ShowDbMsg("Copy table: " & table & "...")

            db4Con.Open()
            sql = String.Format("SELECT l.LockSN, tn.* FROM {0} AS tn, Locks AS l WHERE l.LockID = tn.LockID", table)
            Dim cmd As SqlCommand = New SqlCommand(sql, db4Con)
            cmd.CommandTimeout = CMD_TIMEOUT
            Using reader As SqlDataReader = cmd.ExecuteReader
                Using bulkCopy As New SqlBulkCopy(GetSqlConnString(lv5DSN), SqlBulkCopyOptions.KeepIdentity)
                    With bulkCopy
                        .BulkCopyTimeout = 0
                        .DestinationTableName = table
                        If reader.HasRows Then
                            Dim colName As String
                            For icol As Integer = 0 To reader.FieldCount - 1
                                colName = reader.GetName(icol)
                                If String.Compare(colName, "LockID", True) <> 0 Then
                                    .ColumnMappings.Add(New SqlBulkCopyColumnMapping(colName, colName))
                                End If
                            Next icol
                            .WriteToServer(reader)
                        End If
                    End With
                End Using
            End Using
        End Using
    End Sub

    'TABLE UPGRADE/TRANSLATIONS---------------------------------
    Private Sub TransferTableLUR()
        ' Rebuilds LockUserReminders row by row. A source row whose LockID maps to a LockSN
        ' becomes a lock reminder with UserID 0. Otherwise, a row with a UserID becomes a user
        ' reminder with an empty LockSN and the target UserID found by username. For example,
        ' LockID 0 and UserID 7, whose Username maps to target UserID 31, inserts ('', ReminderID,
        ' 31). Rows with neither are logged and skipped.
        Dim sql As String
        Dim lsn As String
        Dim uid As Integer
        Using rs As ADORecordset = db4.ExecuteQuery("SELECT * FROM LockUserReminders")
            While Not rs.EOF
                If CInt(rs.Fields("LockID").Value) > 0 Then
                    'check if table even has LockSN value - old tech - sometimes this was never populated.
                    Try
                        sql = String.Format("SELECT LockSN FROM Locks WHERE LockID = {0}", rs.Fields("LockID").Value)
                        ' A failed lookup is treated like a missing LockSN, so the row falls
                        ' through to the user branch.
                        lsn = GetSqlString4(db4, sql)
                    Catch ex As Exception
                        lsn = ""
                    End Try
                Else
                    lsn = ""
                End If
                If lsn = "" Then
                    'OR Look for an entry in the table with username but NO LsN... get the Lock
                    If CInt(rs.Fields("UserID").Value) > 0 Then
                        Try
                            sql = String.Format("SELECT Username from LockUsers WHERE UserID = {0}", rs.Fields("UserID").Value)
                            Dim uname As String = GetSqlString4(db4, sql)
                            sql = String.Format("SELECT UserID FROM UserDef WHERE Username = '{0}'", SqlText(uname))
                            uid = GetSqlScalar(sql)
                            sql = String.Format("INSERT INTO LockUserReminders (LockSN, ReminderID, UserID) VALUES('', {0}, {1})", rs.Fields("ReminderID").Value, uid)
                            db.ExecuteSqlNonQuery(sql)
                        Catch ex As Exception
                            LogThisIDE("Bypassed invalid LUR record (Invalid UserID)", "", True, "ERROR")
                        End Try
                    Else
                        LogThisIDE("Bypassed invalid LUR record (Both Lock and User absent)", "", True, "ERROR")
                    End If
                Else
                    sql = String.Format("INSERT INTO LockUserReminders (LockSN, ReminderID, UserID) VALUES('{0}', {1}, 0)", SqlText(lsn), rs.Fields("ReminderID").Value)
                    db.ExecuteSqlNonQuery(sql)
                End If
                rs.MoveNext()
            End While
        End Using
    End Sub

    Private Function RollbackRUSure() As Boolean
        Return (ModalYesNo("Are you sure you want to Roll Back the last Upgrade Action?") = System.Windows.Forms.DialogResult.Yes)
    End Function

    ''' <summary>
    ''' Asks first; a No returns False without touching the state, which is left to the caller.
    ''' After a Yes the state is InProcess and each listed table is emptied in order, with DELETE on
    ''' an Access target and TRUNCATE otherwise. An error stops at that table, with the earlier
    ''' tables already emptied, and returns False.
    ''' </summary>
    Private Function DoRollback(toDelete As List(Of String)) As Boolean
        Dim result As Boolean = False
        If RollbackRUSure() Then
            ChangeUpgradeState(UPGRPROG.InProcess)
            Try
                Me.Cursor = Cursors.WaitCursor
                ShowDbMsg("Begin Rollback...")
                Dim delSql As String
                For Each tname As String In toDelete
                    If (targetDbIsAccess) Then
                        delSql = "DELETE FROM " & tname
                    Else
                        delSql = "TRUNCATE TABLE " & tname
                    End If
                    db.ExecuteSqlNonQuery(delSql)
                Next
                ShowDbMsg("Rollback Successful")
                result = True
            Catch ex As Exception
                ShowDbMsg("Rollback Failed")
                ModalMsgError(ex)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
        Return result
    End Function

    Private Sub btnRemainingRollback_Click(sender As System.Object, e As System.EventArgs) Handles btnRemainingRollback.Click
        DoRemainderRollback()
    End Sub

    Private Sub DoRemainderRollback()
        Dim toDelete As List(Of String)
        ' The two lists match the tables written by the Access and SQL Server remainder paths,
        ' including the rebuilt LockUserReminders.
        If targetDbIsAccess Then
            toDelete = New List(Of String) From {
                "Reminders", "InterfaceUsers", "LockUserReminders",
                "lsPasscodes"
            }
        Else
            toDelete = New List(Of String) From {
                "Reminders", "Destination", "InterfaceUsers",
                "LockStatus", "LockStatusArchive", "Notifications ", "NotifiedRecipDevice", "LockRecip", "ReportLock",
                "LockUserReminders",
                "RecipDevice", "Recipients", "ReportDef", "ReportDestination", "ServiceProviders",
                "LANMRU",
                "lsPasscodes"
            }
        End If
        ' After a successful rollback the remaining step can run again; otherwise only its
        ' rollback stays available. After a failed import (the state still InProcess) the
        ' state is not saved, so the run is not taken for finished.
        Dim importFailed As Boolean = (upgradeState = UPGRPROG.InProcess)
        If DoRollback(toDelete) Then
            ChangeUpgradeState(UPGRPROG.GroupsImported)
        ElseIf importFailed Then
            EnableFrameNum(5)
        Else
            ChangeUpgradeState(UPGRPROG.RemainderImported)
        End If
        ' InterfaceUsers is among the emptied tables, so this runs after either outcome of
        ' DoRollback, once the table is empty (a declined prompt, or a failure before it, leaves
        ' its rows); any error is only logged. The SQL Server insert lists no columns, so its
        ' values must follow the table's column order.
        Try
            If GetSqlScalar("SELECT COUNT(*) FROM InterfaceUsers") > 0 Then
            ElseIf targetDbIsAccess Then
                db.ExecuteSqlNonQuery(String.Format("INSERT INTO InterfaceUsers (Username,Password,Acl,CreateDateTime,ModifyDateTime,ModifyUser) VALUES ('admin','<DEFAULT_ADMIN_PASSWORD_HASH>',0,{0},{0},'admin')", TIMEFUNCTION))
            Else
                db.ExecuteSqlNonQuery(String.Format("INSERT INTO InterfaceUsers VALUES ('admin','<DEFAULT_ADMIN_PASSWORD_HASH>',0,{0},{0},'admin')", TIMEFUNCTION))
            End If
        Catch ex As Exception
            LogThisIDE(ex.ToString, "", True, "ERROR")
        End Try
    End Sub

    Private Sub btnGroupRollback_Click(sender As System.Object, e As System.EventArgs) Handles btnGroupRollback.Click
        DoGroupRollback()
    End Sub

    ''' <summary>
    ''' A confirmed rollback empties the three group tables, then sets every UserDef.DTRID and
    ''' UserGroup.GroupID to 0, so no user row still refers to removed groups. The state returns to
    ''' AuditImported so the group step can run again. A No or a failed rollback keeps
    ''' GroupsImported, which opens the remaining frame.
    ''' </summary>
    Private Sub DoGroupRollback()
        Dim toDelete As New List(Of String) From {
            "AccessRightsGroup", "GroupDef", "DayTimeRestrictions"
        }
        Try
            If DoRollback(toDelete) Then
                Dim sql As String = "UPDATE UserDef SET DTRID = 0"
                db.ExecuteSqlNonQuery(sql)
                sql = "UPDATE UserGroup SET GroupID = 0"
                db.ExecuteSqlNonQuery(sql)
                ChangeUpgradeState(UPGRPROG.AuditImported)
            Else
                ChangeUpgradeState(UPGRPROG.GroupsImported)
            End If
        Catch ex As Exception
            ShowDbMsg("Rollback Failed")
            MessageBox.Show(ex.ToString, "Error During Rollback")
            LogThisIDE(ex.ToString, "", True, "ERROR")
            ChangeUpgradeState(UPGRPROG.GroupsImported)
        End Try
    End Sub

    Private Sub btnLockRollback_Click(sender As System.Object, e As System.EventArgs) Handles btnLockRollback.Click
        DoLockRollback()
    End Sub

    ''' <summary>
    ''' A confirmed rollback empties the listed lock, latch, user, rights and passcode tables and
    ''' returns to DbSelected so the lock step can run again; otherwise LocksImported opens the
    ''' audit frame.
    ''' </summary>
    Private Sub DoLockRollback()
        Dim toDelete As New List(Of String) From {
            "Locks", "Latch", "UserDef", "AccessRights",
            "UserGroup",
            "lsPasscodes", "lsLockLogInfo", "lsLocks", "lsLockBin"
        }
        Try
            If DoRollback(toDelete) Then
                ChangeUpgradeState(UPGRPROG.DbSelected)
            Else
                ChangeUpgradeState(UPGRPROG.LocksImported)
            End If
        Catch ex As Exception
            ShowDbMsg("Rollback Failed")
            MessageBox.Show(ex.ToString, "Error During Rollback")
            LogThisIDE(ex.ToString, "", True, "ERROR")
            ChangeUpgradeState(UPGRPROG.LocksImported)
        End Try
    End Sub

    Private Sub chkNoLogs_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkNoLogs.CheckedChanged
        If chkNoLogs.Checked Then
            ' The label is hidden while the log import is bypassed.
            lblLockImport.Visible = False
        Else
            lblLockImport.Visible = True
        End If
    End Sub

    Private Sub btnAuditRollback_Click(sender As System.Object, e As System.EventArgs) Handles btnAuditRollback.Click
        DoAuditRollback()
    End Sub

    ''' <summary>
    ''' A confirmed rollback empties the four log tables and returns to LocksImported so the audit
    ''' step can run again; otherwise AuditImported keeps the group frame open.
    ''' </summary>
    Private Sub DoAuditRollback()
        Dim toDelete As New List(Of String) From {"EntryLog", "EntryLogArchive", "EntryLogHistory", "TempLog"}
        Try
            If DoRollback(toDelete) Then
                ChangeUpgradeState(UPGRPROG.LocksImported)
            Else
                ChangeUpgradeState(UPGRPROG.AuditImported)
            End If
        Catch ex As Exception
            ShowDbMsg("Rollback Failed")
            MessageBox.Show(ex.ToString, "Error During Rollback")
            LogThisIDE(ex.ToString, "", True, "ERROR")
            ChangeUpgradeState(UPGRPROG.AuditImported)
        End Try
    End Sub

    Private Sub btnDbRollback_Click(sender As System.Object, e As System.EventArgs) Handles btnDbRollback.Click
        ' Only returns to the database frame; no tables are emptied, and the saved UpgradeFromDSN
        ' stays in place.
        ChangeUpgradeState(UPGRPROG.Loaded)
    End Sub

    Private Sub txtBatchSize_LostFocus(sender As Object, e As EventArgs) Handles txtBatchSize.LostFocus
        ' Re-reads both boxes and reapplies the timeout to both connections, so the new values
        ' apply to later commands and copies.
        SetAdvancedParams()
    End Sub

    Private Sub txtBulkTimeout_LostFocus(sender As Object, e As EventArgs) Handles txtBulkTimeout.LostFocus
        SetAdvancedParams()
    End Sub

End Class
