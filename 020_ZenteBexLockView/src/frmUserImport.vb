' Imports user accounts into the UserDef table, either from a CSV file or from the UserDef table
' of an older Access database, depending on the form's Tag. Form_Activate settles the mode and the
' secret flag. cmdBrowse picks and checks the source file, creating an ODBC DSN for an Access
' file, and cmdOK runs DoCsvImport or Do5to5Import and then closes the form. Both import paths
' skip any user whose name, or whose PIN and PIN type together, already exist. Each new user is
' added to group 0, and completed and skipped rows are counted. On an error the operator chooses
' to go on or stop; stopping sets the shared DoAbort flag, and the log is saved when the form
' unloads.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Friend Class frmUserImport
    Inherits DorteTia.VB6Library.VB6Form
    Private sAppPath As String = ""
    ''' <summary>
    ''' Passed to SetValsCsv for every CSV line. It becomes True only when the form was opened with
    ''' a Tag of "XLTS", and nothing here sets it back to False.
    ''' </summary>
    Private IsSecretOK As Boolean 'set true if xl import is secret

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Returns True only when the count is 0, meaning no existing row has this username and no row
    ''' has the same PIN and PinType pair. Quotes are doubled so a value such as O'Neil becomes
    ''' 'O''Neil' inside the literal.
    ''' </summary>
    Private Function UniqueUser(ByVal sUname As String, ByVal sCred As String, ByVal sCredType As String) As Boolean
        Return (0 = GetSqlScalar("SELECT COUNT(Username) FROM UserDef " &
                                 "WHERE Username='" & Replace(sUname, "'", "''") & "' OR (PIN='" & Replace(sCred, "'", "''") & "' AND PinType='" & Replace(sCredType, "'", "''") & "')"))
    End Function

    ''' <summary>
    ''' Copies one Access UserDef row into the SQL UserDef table. Each AddColValForInsertUpdate call
    ''' adds a column name and its value to sCols and sVals, so the INSERT contains only the columns
    ''' that were added.
    ''' </summary>
    Private Function InsertUserDef(ByVal rsIn As ADORecordset) As Boolean
        'temporary replacement for SetVals5to5
        'take ADO RS of UserDef row, return true on success, false on fail
        'Construct insert stmt dynamically so new rows don't cause problem
        'Need not take RS, could use a string array and known index numbers...

        On Error GoTo L0

        Dim sTmp As String = ""
        Dim sCols As String = ""
        Dim sVals As String = ""
        Dim sSql As String = ""
        Dim sUname As String
        Dim dTmp As Date

        ' A blank username or a null PIN returns False before any SQL runs, with no prompt, and
        ' the caller counts the row as skipped.
        If Len(rsIn.Fields.Item("Username").Value.ToString) < 1 Then Return False

        sUname = rsIn.Fields.Item("Username").Value.ToString
        Call AddColValForInsertUpdate("Username", sUname, True, sCols, sVals)
        ' DTRID always starts at 0. Do5to5Import updates it afterwards if the Access row points at
        ' a DayTimeRestrictions row.
        Call AddColValForInsertUpdate("DTRID", 0L, True, sCols, sVals) 'DTR export is probably being done in parallel with this
        If Not IsNull6(rsIn.Fields.Item("FullName").Value) Then Call AddColValForInsertUpdate("FullName", rsIn.Fields.Item("FullName").Value.ToString, True, sCols, sVals)
        If Not IsNull6(rsIn.Fields.Item("Company").Value) Then Call AddColValForInsertUpdate("Company", rsIn.Fields.Item("Company").Value.ToString, True, sCols, sVals)
        If IsNull6(rsIn.Fields.Item("PIN").Value) Then Return False
        Call AddColValForInsertUpdate("PIN", rsIn.Fields.Item("PIN").Value.ToString, True, sCols, sVals)
        Call AddColValForInsertUpdate("PINType", rsIn.Fields.Item("PINType").Value.ToString, True, sCols, sVals)
        Call AddColValForInsertUpdate("PassageMode", CBool(rsIn.Fields.Item("PassageMode").Value), True, sCols, sVals)
        Call AddColValForInsertUpdate("Superlevel", CLng(rsIn.Fields.Item("Superlevel").Value), True, sCols, sVals)
        ' When the user is not PIN-based, any DualPIN value in the source is dropped and an empty
        ' string is stored instead.
        If CBool(rsIn.Fields.Item("PinBased").Value) Then
            Call AddColValForInsertUpdate("PinBased", True, True, sCols, sVals)
            Call AddColValForInsertUpdate("DualPIN", rsIn.Fields.Item("DualPIN").Value.ToString, True, sCols, sVals)
        Else
            Call AddColValForInsertUpdate("PinBased", False, True, sCols, sVals)
            Call AddColValForInsertUpdate("DualPIN", "", True, sCols, sVals)
        End If
        dTmp = CDate(rsIn.Fields.Item("CreateDateTime").Value)
        Call AddColValForInsertUpdate("CreateDateTime", dTmp, True, sCols, sVals)
        If Not IsNull6(rsIn.Fields.Item("CreateUser").Value) Then Call AddColValForInsertUpdate("CreateUser", rsIn.Fields.Item("CreateUser").Value.ToString, True, sCols, sVals)
        ' Modify fields always record the import time and a fixed user name, not values from the
        ' source row.
        Call AddColValForInsertUpdate("ModifyDateTime", Now, True, sCols, sVals)
        Call AddColValForInsertUpdate("ModifyUser", "ImportMdbToSql", True, sCols, sVals)
        Call AddColValForInsertUpdate("Deleted", CBool(rsIn.Fields.Item("Deleted").Value), True, sCols, sVals)
        If Not IsNull6(rsIn.Fields.Item("MiscObj").Value) Then Call AddColValForInsertUpdate("MiscObj", rsIn.Fields.Item("MiscObj").Value.ToString, True, sCols, sVals)
        'no UserLastLogon in access db

        sSql = $"INSERT INTO UserDef ({sCols}) VALUES({sVals})"
        db.ExecuteSqlNonQuery(sSql)

        Return True
L0:
        sTmp = Err.Number & Err.Description
        If sSql <> "" Then sTmp &= " on SQL: " & sSql & vbCrLf
        ' MsgBox6 returns 6 for Yes. Yes only logs and returns False, so the caller skips this
        ' user. No also sets DoAbort, which ends the Do5to5Import loop after the current row.
        If 6 = MsgBox6(sTmp & vbCrLf & vbCrLf & "Error occurred processing user name " & sUname & vbCrLf & "Shall we go on with the remaining users?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Unhandled Error in SetVals5to5") Then
            LogThis("In InsertUserDef: " & sTmp & " on Username: " & sUname & "; continuing with function SetVals5to5")
        Else
            LogThis("In InsertUserDef: " & sTmp & " on Username: " & sUname & "; aborting SetVals5to5")
            DoAbort = True
        End If
        Return False

        Resume Next
    End Function

    ''' <summary>
    ''' vals is positional: 0 username, 1 full name, 2 company, 3 PIN, 4 PIN type, 5 passage mode, 6
    ''' superlevel, 7 PIN-based, 8 dual PIN, 9 create time, 10 deleted. The create user comes from
    ''' OperatorName and the modify time from TIMEFUNCTION. Since DoCsvImport calls this only when
    ''' vals(10) is "0", CSV users are always stored with deleted = 0.
    ''' </summary>
    Private Sub InsertUserVals(ByVal vals() As String)
        Dim sSql As String

        sSql = "INSERT INTO UserDef (Username,fullname,company,pin,pintype,passagemode,superlevel," & _
            "pinbased,dualpin,createdatetime,createuser,modifydatetime,modifyuser,deleted,DTRID) VALUES('" & _
            Replace(vals(0), "'", "''") & "','" & Replace(vals(1), "'", "''") & "','" & Replace(vals(2), "'", "''") & "','" & _
            Replace(vals(3), "'", "''") & "','" & Replace(vals(4), "'", "''") & "'," & NumericLiteral(vals(5)) & "," & _
            NumericLiteral(vals(6)) & "," & NumericLiteral(vals(7)) & ",'" & Replace(vals(8), "'", "''") & "','" & Replace(vals(9), "'", "''") & "','" & _
            Replace(OperatorName, "'", "''") & "'," & TIMEFUNCTION & _
            ",'import'," & NumericLiteral(vals(10)) & ",0)"
        db.ExecuteSqlNonQuery(sSql)
    End Sub

    ''' <summary>
    ''' Numeric columns go into the SQL unquoted, so the text is forced through CLng and written
    ''' with the invariant culture. For example, "7" becomes 7. Text that does not convert raises an
    ''' error, which in DoCsvImport goes to EH1.
    ''' </summary>
    Private Shared Function NumericLiteral(ByVal sVal As String) As String
        Return CLng(sVal).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function


    ''' <summary>
    ''' Reads the CSV through file number 1, one line per user. SetValsCsv turns each line into the
    ''' array used by InsertUserVals, and a non-"0" value at index 10 marks a parse error whose text
    ''' is at index 9.
    ''' </summary>
    Private Sub DoCsvImport()
        'IN: XLS Data must be entered as text to avoid ugly floating-point conversions

        Dim saUserVals() As String = {""}
        Dim iSkipped As Integer

        Const CREATEUSER As Integer = 10

        Dim clsU As New lvupdate.clsUpdate
        On Error GoTo EH1

        FileOpen6(1, txtFilePathName.Text, OpenMode.Input)
        Dim iRow As Integer = 0
        ' The first line is read and discarded as the header, so iRow counts only data lines.
        Dim sInput As String = FileLineInput6(1) 'strip the header line
NextRow:
        Do Until EOF6(1)
            iRow += 1
            sInput = FileLineInput6(1)
            saUserVals = clsU.SetValsCsv(sInput, IsSecretOK)
            If saUserVals(CREATEUSER) = "0" Then 'CREATEUSER-- error number, "0" if none
                If UniqueUser(saUserVals(0), saUserVals(3), saUserVals(4)) Then
                    Call InsertUserVals(saUserVals)
                    ' The new user's id is looked up by name, which UniqueUser has just confirmed
                    ' is not already taken, and the user is placed in group 0.
                    Dim sSql As String = $"INSERT INTO UserGroup (UserId, GroupID) VALUES({GetUserIdFromName(saUserVals(0))},0)"
                    db.ExecuteSqlNonQuery(sSql)
                Else
                    LogThis("SKIPPED USERNAME " & saUserVals(0) & " to prevent violation of uniqueness constraint.")
                    iSkipped += 1
                End If
            Else
                ' On a parse error, Yes skips the line. No sets DoAbort and jumps to EH2, which
                ' closes the file without showing the summary box.
                If 6 = MsgBox6("Error " & saUserVals(CREATEUSER) & " " & saUserVals(9) & vbCrLf & vbCrLf & "An error occurred processing user name " & saUserVals(0) & vbCrLf & "Shall we go on with the remaining users?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, "In SetValsCSV") Then
                    LogThis("Error " & saUserVals(CREATEUSER) & " " & saUserVals(9) & " on Username " & saUserVals(0) & ", continuing SetValsCSV")
                Else
                    LogThis("Error " & saUserVals(CREATEUSER) & " " & saUserVals(9) & " on Username " & saUserVals(0) & ", aborting SetValsCSV")
                    DoAbort = True
                End If
                If DoAbort Then GoTo EH2
                LogThis("SKIPPED USERNAME " & saUserVals(0) & " due to SetValsCSV issue")
                iSkipped += 1
            End If
        Loop

        ' Errors after the loop are ignored, so a failing close cannot send control back into EH1.
        On Error Resume Next 'In case of early death...
        FileClose6(1)
        ' Completed is data lines minus skipped lines. For example, 5 data lines with 2 skipped
        ' report "Users completed: 3".
        LogThis("Users completed: " & iRow - iSkipped & " - Users skipped: " & iSkipped)
        MsgBox6("Users completed: " & iRow - iSkipped & " - Users skipped: " & iSkipped & vbCrLf & vbCrLf & _
               "See UserImport.log for details.", MsgBoxStyle.OkOnly, "Import Complete")
        clsU = Nothing
        Exit Sub
' For an unexpected error, Yes counts a skip and resumes at NextRow, so the loop goes on from the
' next unread line. No falls through into EH2 without setting DoAbort.
EH1:
        If 6 = MsgBox6(Err.Number & Err.Description & vbCrLf & vbCrLf & "Error occurred processing Username " & saUserVals(0) & vbCrLf & "Shall we go on with the remaining users?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Unhandled Error in DoCsvImport") Then
            LogThis("ERROR " & Err.Number & Err.Description & "; SKIPPED username " & saUserVals(0) & ", continuing DoCsvImport")
            iSkipped += 1
            Resume NextRow
        End If
' Shared exit for an abort: it closes the file and logs the totals with "before abort".
EH2:
        On Error Resume Next 'In case of early death...
        FileClose6(1)
        LogThis("ERROR " & Err.Number & Err.Description & " on Username " & saUserVals(0) & ", aborting DoCsvImport")
        LogThis("Users completed: " & iRow - iSkipped & " - Users skipped: " & iSkipped & " before abort")
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Connects to the Access data through the DSN that cmdBrowse created, and walks its UserDef
    ''' rows until EOF or until DoAbort is set. The Finally blocks close the connection and always
    ''' log and show the totals, even after a fatal failure.
    ''' </summary>
    Private Sub Do5to5Import()
        'Assumes atleast one user exists in Access db, will create one new user in SQL db for each compliant user in Access db
        'Call only after (re)creating tables, insert manager first
        Dim iRead As Integer = 0
        Dim iSkipped As Integer = 0
        Dim sTmp As String
        Dim lNewUserId, lNewDtrid As Long
        Dim sUname As String = ""
        Dim f As ADOField
        Dim sCols As String = ""
        Dim sVals As String = ""
        Dim adoCn As ADOConnection = New ADOConnection
        DoAbort = False

        Try
            ' A failed connection throws straight to the outer Catch, so nothing is read and the
            ' totals show 0 completed.
            If Not SetConnObject(GetDsnName(DsnType.Import), adoCn) Then Throw New DataException("Aborted following failure to connect to Access DB")
            sTmp = "SELECT * FROM UserDef"
            'Open rsAccess for bulk import
            Try
            Using rsAccess As ADORecordset = adoCn.ExecuteQuery(sTmp)
                ' DoAbort is checked only here, so an abort takes effect after the current row's
                ' Finally has moved to the next record.
                Do Until rsAccess.EOF Or DoAbort
                    Try
                        iRead += 1
                        sUname = rsAccess.Fields.Item("Username").Value
                        If UniqueUser(sUname, rsAccess.Fields.Item("PIN").Value, rsAccess.Fields.Item("PINType").Value) Then
                            If InsertUserDef(rsAccess) Then
                                Try 'catch would be due to DayTimeRestrictions insert failure
                                    ' The new user's id is taken as the largest UserID, which
                                    ' relies on the row just inserted holding the highest id.
                                    sTmp = "SELECT MAX(UserID) FROM UserDef"
                                    lNewUserId = GetSqlScalar(sTmp)
                                    sTmp = $"INSERT INTO UserGroup(UserID,GroupID) VALUES({lNewUserId},0)"
                                    db.ExecuteSqlNonQuery(sTmp)
                                    'Set DTRID's
                                    If rsAccess.Fields.Item("DTRID").Value > 0 Then
                                        ' The source restriction row is copied into the SQL table
                                        ' as a new row. Its new DTRID is read back with MAX and
                                        ' written into the user's row.
                                        sTmp = $"SELECT * FROM DayTimeRestrictions WHERE DTRID = {rsAccess.Fields.Item("DTRID").Value}"
                                        Using rs As ADORecordset = adoCn.ExecuteQuery(sTmp)
                                            If Not rs.EOF Then
                                                sCols = ""
                                                sVals = ""
                                                ' DTRID is left out so the target table gives the
                                                ' copied row its own id rather than reusing the
                                                ' Access one.
                                                For Each f In rs.Fields 'write dyn insert using column headers
                                                    If f.Name <> "DTRID" Then Call AddColValForInsertUpdate(f.Name, f.Value.ToString, True, sCols, sVals)
                                                Next
                                                sTmp = $"INSERT INTO DaytimeRestrictions ({sCols}) VALUES({sVals})"
                                                db.ExecuteSqlNonQuery(sTmp)
                                                sTmp = "SELECT MAX(DTRID) FROM DayTimeRestrictions"
                                                lNewDtrid = GetSqlScalar(sTmp)
                                                sTmp = $"UPDATE UserDef SET DTRID = {lNewDtrid} WHERE UserID = {lNewUserId}"
                                                db.ExecuteSqlNonQuery(sTmp)
                                            End If
                                        End Using
                                    End If
                                Catch ex As Exception
                                    ' By this point the UserDef row is already inserted and stays
                                    ' in place. The user is still counted as skipped and logged as
                                    ' incomplete.
                                    LogThis("INCOMPLETE IMPORT OF USERNAME " & sUname & " due to error on SQL: " & sTmp)
                                    iSkipped += 1
                                End Try
                            Else
                                LogThis("SKIPPED USERNAME " & sUname & " due to InsertUserDef issue")
                                iSkipped += 1
                            End If
                        Else
                            iSkipped += 1
                            LogThis("SKIPPED USERNAME " & sUname & " to prevent violation of uniqueness constraint.")
                        End If
                    Catch ex As Exception
                        ' Catches any other failure for this row. Yes continues with the next
                        ' user, and No sets DoAbort. The Finally below runs MoveNext in both
                        ' cases, so a failing row is never read twice.
                        Dim sErr As String = "In Do5to5Import: " & ex.ToString
                        iSkipped += 1
                        If 6 = MsgBox6(ex.Message & vbCrLf & vbCrLf & "Error occurred processing Username " & sUname & vbCrLf & "Shall we go on with the remaining users?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Unexpected Error in Do5to5Import") Then
                            sErr &= "; SKIPPED username " & sUname & ", continuing Do5to5Import"
                        Else
                            sErr &= "; ABORTING Do5to5Import"
                            DoAbort = True
                        End If
                        LogThis(sErr)
                    Finally
                        'next row
                        rsAccess.MoveNext()
                    End Try
                Loop
            End Using
            Finally
                ' The Access connection is closed whether the loop ends normally, by abort, or by
                ' an exception from opening the query.
                adoCn.Close()
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Fatal Import Error")
            LogThisIDE(ex)
        Finally
            ' Completed is rows read minus rows skipped, so 10 rows read with 4 skipped report 6.
            ' This runs after a fatal error too.
            LogThisIDE("Users completed: " & iRead - iSkipped & " - Users skipped: " & iSkipped, "", True, "ERROR")

            MsgBox6("Users completed: " & iRead - iSkipped & " - Users skipped: " & iSkipped & vbCrLf & vbCrLf & _
               "See UserImport.log for additional details.", MsgBoxStyle.OkOnly, "Import Complete")
        End Try
    End Sub

    ''' <summary>
    ''' OK stays disabled until an existing file has been chosen. For an Access file, a DSN must
    ''' also be created for it. If the chosen file does not exist, the dialog opens again through
    ''' Retry.
    ''' </summary>
    Private Sub cmdBrowse_Click() Handles cmdBrowse.Click
        On Error GoTo EH
        Dim fso As New DorteTia.VB6Library.VB6FileSystemObject
Retry:
        cmdOK.Enabled = False
        If Me.Tag = "XL" Then
            cdlgFileSelect.DialogTitle = "Select CSV File to Import:"
            cdlgFileSelect.Filter = "Comma-separated value (*.csv)|*.csv"
        Else
            cdlgFileSelect.DialogTitle = "Select Database File to Transfer:"
            cdlgFileSelect.Filter = "Microsoft Access Database (*.mdb)|*.mdb"
        End If
        cdlgFileSelect.ShowOpen()
        ' An empty file name ends the browse and leaves OK disabled.
        If cdlgFileSelect.FileName = "" Then Exit Sub
        If Me.Tag = "XL" Then
            If fso.FileExists(cdlgFileSelect.FileName) Then
                txtFilePathName.Text = cdlgFileSelect.FileName
                cmdOK.Enabled = True
            Else
                MsgBox6("File does not exist, please enter a new database filename.", MsgBoxStyle.Exclamation)
                txtFilePathName.Text = ""
                cdlgFileSelect.FileName = ""
                GoTo Retry
            End If
        Else
            If fso.FileExists(cdlgFileSelect.FileName) Then
                txtFilePathName.Text = cdlgFileSelect.FileName
                ' The DSN is created under the Import name, which is the same name Do5to5Import
                ' later passes to SetConnObject.
                If CreateAccessODBC(GetDsnName(DsnType.Import), cdlgFileSelect.FileName) Then
                    cmdOK.Enabled = True
                Else
                    MsgBox6("Failed to create ODBC DSN.", MsgBoxStyle.Exclamation)
                End If
            Else
                MsgBox6("File does not exist, please enter a new database filename.", MsgBoxStyle.Exclamation)
                txtFilePathName.Text = ""
                cdlgFileSelect.FileName = ""
                GoTo Retry
            End If
        End If

        Exit Sub
EH:
        txtFilePathName.Text = ""
        ' Every error clears the path. All error numbers except 32755 are also shown and logged.
        If Err.Number <> 32755 Then
            MsgBox6(Err.Number & " " & Err.Description, MsgBoxStyle.Exclamation, "In cmdBrowse")
            LogThisIDE("In UserImport cmdBrowse: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        End If
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' DoAbort is reset before either import runs. The form closes once the import returns, whether
    ''' it finished or was aborted.
    ''' </summary>
    Private Sub cmdOK_Click() Handles cmdOK.Click
        DoAbort = False
        If Me.Tag = "XL" Then
            Call DoCsvImport()
        Else
            Call Do5to5Import()
        End If
        Me.Close()
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate
        lblDSN.Caption = "Data will be imported to: " & Dsn
        If Strings.Left(Me.Tag, 2) = "XL" Then
            lblText.Caption = " Select CSV file to import:"
            ' A Tag of "XLTS" is turned into "XL" and sets IsSecretOK. This is needed because
            ' cmdBrowse and cmdOK test for exactly "XL", and any other Tag is treated as an Access
            ' transfer.
            If Strings.Right(Me.Tag, 2) = "TS" Then
                Me.Tag = "XL"
                IsSecretOK = True
            End If
        Else
            lblText.Caption = " Select Old Access Database to transfer:"
        End If
        sAppPath = GetDataPath()
    End Sub

    ''' <summary>
    ''' The log is saved on unload under the UserImport name, which the completion messages refer
    ''' the operator to.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        SaveLog("UserImport")
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub
End Class
