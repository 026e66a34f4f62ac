' Module-level helpers for the lock-management forms. They cover acquiring exclusive mode over
' TCP, file and printer dialogs, loading and validating LAN-time and auto-lock fields, and
' encoding wrappers. They also write audit-trail rows and lock records to the database. Most
' helpers read or write shared globals such as ExclusiveLsn, SRhh/RRmm/RCnum/FRhh,
' sSelectedPrinter and the db connection. SetDefaultLanTimesValues must therefore run before
' InitLanFields or ShowLanTimes if those globals are to hold defaults.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VBPowerPack
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers.FormHelper
Imports ZenteBex.lvupdate.Helpers

Imports ZenteBex.lvCommonAppData

Imports ZenteBex.VB6Winsock

Partial Public Module modGlobal

    Public Function GetExclusiveMode(Optional lsn As String = "", Optional wait As Short = 9, Optional recursive As Boolean = True) As Boolean
        ' Get Exclusive mode for a given Lock.
        ' Returns True if successful.
        ' Relies on global ExclusiveLsn
        If ExclusiveLsn = "" OrElse (lsn <> "" AndAlso lsn <> ExclusiveLsn) Then
            Dim getemode As Boolean = False
            ' Each failed attempt sends "M0" with zero wait before asking the user. A Yes reply
            ' sends "P" and loops back to another "M1" request; No, or recursive=False, leaves the
            ' loop and returns False.
            While getemode = False
                getemode = SendModeRequest("M1", lsn, wait, False)
                If getemode Then Return True
                SendModeRequest("M0", lsn, 0, False)
                If recursive AndAlso ModalYesNo("Failed to obtain 'Exclusive Mode'. Try Again?") = DialogResult.Yes Then
                    SendTCPmsg("P", "", Nothing, 15)
                Else
                    Exit While
                End If
            End While
        Else
            XLog("GetExclusiveMode() called while already in ExclusiveMode.", "", "DEBUG")
            Return True
        End If
        XLog("GetExclusiveMode() failed.", "", "DEBUG")
        Return False
    End Function

    Public Function SetTxtCsvFilePathName(cdlg As VB6CommonDialogPP, [default] As String) As String
        Try
            cdlg.Flags = 2
            ' The filter is chosen from the last three characters of the default name,
            ' upper-cased; for example "report.csv" gives "CSV".
            Select Case UCase(Right$([default], 3))
                Case "TXT" : cdlg.Filter = "Text (*.txt)|*.txt"
                Case "CSV" : cdlg.Filter = "Comma-separated value (*.csv)|*.csv"
                Case Else : cdlg.Filter = "All Files (*.*)|*.*"
            End Select
            cdlg.InitDir = GetDataPath()
            cdlg.FileName = [default]
            cdlg.CancelError = True
            cdlg.ShowSave()
            Return cdlg.FileName
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
        Return ""
    End Function

    Public Sub ClearTreeView(tv As VB6TreeView)
        ' The tree is hidden while its nodes are cleared and shown again afterwards, so it is not
        ' visibly redrawn during the clear.
        tv.Visible = False : tv.Nodes.Clear() : tv.Visible = True
    End Sub

    Public Function LockIsStdLatch(lsn As String) As Boolean
        'returns false if IndiLatch or MULTILATCH'
        If _lvu.LockIsIndiLatch(lsn) Then Return False
        ' A lock is standard only when neither the IndiLatch nor the Multilatch check matches.
        If _lvu.LockIsMultilatch(lsn) Then Return False
        Return True
    End Function

    Public Sub SetDefaultLanTimesValues(Optional ByVal type As Byte = 1)
        ' Bit 1 of type picks the set, so the default 1 gives the 12/5/3/3 values and 2 or 3 gives
        ' the 24/0/0/24 values.
        If type And 2 Then
            SRhh = 24 : RRmm = 0 : RCnum = 0 : FRhh = 24
        Else
            SRhh = 12 : RRmm = 5 : RCnum = 3 : FRhh = 3
        End If
    End Sub

    ' Strips 'm' suffix and checks db
    Public Function HasBootloader(str As String) As Boolean
        Dim sPattern As String = str
        If sPattern.Chars(sPattern.Length - 1) = "m" Then sPattern = sPattern.Substring(0, sPattern.Length - 1)
        ' The lookup name is the input without a trailing "m" plus "b"; for example "X12m" and
        ' "X12" both query Hardware='X12b'.
        Return GetSqlScalar("SELECT COUNT(Hardware) FROM lsFirmware WHERE Hardware='" & EscapeSqlText(sPattern) & "b'") > 0
    End Function

    Public Sub LoadCmbCredDescr(cmb As VB6ComboBox)
        ' This Options array is consistent with the lock 'Credential Descriptor' bitfield
        Dim options(5) As String : options(0) = "Pushbutton" : options(1) = "Proxcard" : options(2) = "Magstripe" : options(3) = "Barcode" : options(4) = "CAC"
        cmb.Clear()
        cmb.AddItem("", 0)
        ' Index 0 holds a blank entry, so combo index i+1 maps to options(i); "Pushbutton" is at 1
        ' and "CAC" at 5.
        For i As Short = 0 To 4 : cmb.AddItem(options(i), i + 1) : Next i
    End Sub

    Public Function SetPrinter(Optional name As String = "") As Boolean
        SetPrinter = False

        If name <> "" Then
            sSelectedPrinter = name
        Else
            ' This one will set sSelectedPrinter, irrespective of type in either case.
            ' Load printer select form. SCD only pass a report printer. Store in vfrmPrinters.sSelectedPrinter
            frmPrinters.Show(1)
            DoEvents6()
        End If

        If sSelectedPrinter <> "" Then
            Dim prt As VB6PrinterPP
            ' The first printer whose DeviceName matches exactly becomes Printer6 and takes
            ' iCopies. If nothing matches, the function returns False and Printer6 is left
            ' unchanged.
            For Each prt In Printers6
                If prt.DeviceName = sSelectedPrinter Then
                    Printer6 = prt
                    Printer6.Copies = iCopies
                    SetPrinter = True
                    Exit Function
                End If
            Next prt
        End If

    End Function

    Public Function GetStringWithinParens(str As String) As String
        Dim iErrCodeStartTxt As Integer : Dim iErrCodeEndTxt As Integer
        iErrCodeStartTxt = InStr(1, str, "(")
        iErrCodeEndTxt = InStr(1, str, ")")
        ' InStr returns 0 when a character is missing, so the product is non-zero only when both
        ' parentheses exist. For example "Err (42)" gives 5 and 8, and Mid$ then returns "42".
        If iErrCodeStartTxt * iErrCodeEndTxt Then
            Return Mid$(str, iErrCodeStartTxt + 1, iErrCodeEndTxt - iErrCodeStartTxt - 1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' opts is late-bound; any element that is not a VB6OptionButton throws, which is swallowed, so
    ''' the result is -1. It is also -1 when no option is set.
    ''' </summary>
    Public Function GetSelectedOptionIndex(ByVal opts) As Short
        Try
            For Each opt As VB6OptionButton In opts
                If opt.Value Then
                    Return opt.Index
                End If
            Next
        Catch ex As Exception
        End Try
        Return -1
    End Function

    Public Function DbKeyUpsert(key As String, [default] As String) As String
        Dim result As String = SettingsHelper.DbGet(key, [default])
        ' A stored value equal to the default cannot be told apart from a missing key, so the
        ' default is written back in both cases. This guarantees the key exists afterwards.
        If result = [default] _
        Then SettingsHelper.DbSet(key, [default])
        Return result
    End Function

    Private Function EscapeSqlText(value As String) As String
        If value Is Nothing Then Return value
        ' Doubling single quotes lets the value sit inside a quoted SQL literal; "it's" becomes
        ' "it''s".
        Return value.Replace("'", "''")
    End Function

#Region "Audit Trail and Temp (for non Phase 1 Global Locks)"

    Private Function GetMakeSessionId(lsn As String) As String
        Dim sql As String = String.Format("SELECT SessionID FROM EntryLogHistory WHERE LockSN='{0}' AND Archived=0", EscapeSqlText(lsn))
        Try
            ' Only a non-archived EntryLogHistory row counts. When none exists, a new row is
            ' created with a fresh GUID and the current time, and its SessionID is returned.
            Using rst As ADORecordset = db.ExecuteQuery(sql)
                If rst.EOF Then
                    Dim lname As String = GetLockName(lsn, False)
                    If lname = "" Then Return "" ' Doubt we'll ever hit this, but just in case

                    Dim sessionId As String = lvupdate.modUpdate.GetGuid()
                    sql = String.Format("INSERT INTO EntryLogHistory (SessionID,DateTimeRead,Archived,LockSN,Lockname) VALUES ('{0}', '{1}', 0, '{2}','{3}')", sessionId, SqlDb.DateToStringForDb(DateTime.Now), EscapeSqlText(lsn), EscapeSqlText(lname))
                    db.ExecuteSqlNonQuery(sql)
                    Return sessionId
                Else
                    Return CStr(rst.Fields("SessionID").Value)
                End If
            End Using
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
        Return ""
    End Function

    Public Sub ShowLanTimes(form As Object, jc As jCollection)
        ' Each field is left-padded with ZeroZero and cut to two characters. The global-based
        ' value passed to ii is in seconds; for example SRhh=12 passes 43200. HH(2) is not set
        ' here, and MM(2) shows the retry count instead of minutes.
        form.txtLanTimeHH(0).Text = Right$(ZeroZero & GetTxtHHfromSecs(jc.qi("LanTimes").qi("SuccessRepeat").ii(SRhh * 3600)), 2)
        form.txtLanTimeHH(1).Text = Right$(ZeroZero & GetTxtHHfromSecs(jc.qi("LanTimes").qi("RetryRepeat").ii(RRmm * 60)), 2)
        form.txtLanTimeHH(3).Text = Right$(ZeroZero & GetTxtHHfromSecs(jc.qi("LanTimes").qi("FailureRepeat").ii(FRhh * 3600)), 2)
        form.txtLanTimeMM(0).Text = Right$(ZeroZero & GetTxtMMfromSecs(jc.qi("LanTimes").qi("SuccessRepeat").ii(SRhh * 3600)), 2)
        form.txtLanTimeMM(1).Text = Right$(ZeroZero & GetTxtMMfromSecs(jc.qi("LanTimes").qi("RetryRepeat").ii(RRmm * 60)), 2)
        form.txtLanTimeMM(2).Text = CStr(CShort(jc.qi("LanTimes").qi("RetryCount").ii(RCnum)))
        form.txtLanTimeMM(3).Text = Right$(ZeroZero & GetTxtMMfromSecs(jc.qi("LanTimes").qi("FailureRepeat").ii(FRhh * 3600)), 2)
    End Sub

    ' Return String in current date format
    Public Function ShowDate(ByVal [date] As DateTime, Optional time As Boolean = False, Optional secs As Boolean = False) As String
        Dim temp As String = DISPLAY_DATEFORMAT
        If time Then
            temp &= " " & DISPLAY_TIMEFORMAT
            ' Without seconds, ":ss" is removed from the time format, so an "HH:mm:ss" format
            ' becomes "HH:mm".
            If secs = False Then temp = temp.Replace(":ss", "")
        End If
        Return [date].ToString(temp)
    End Function

    Public Sub InsertLogReviewed(str As String, lsn As String, Optional sessionId As String = "", Optional table As String = "EntryLog")
        Dim sql As String = ""
        Try
            If lsn = "" Then Exit Sub
            Dim desc As String : Dim id As String
            ' TEMPR rows get a session from GetMakeSessionId, which may create one. All other
            ' kinds use the caller's sessionId, and an empty id writes nothing.
            If str = "TEMPR" Then
                id = GetMakeSessionId(lsn) : desc = "Temperature data"
            Else
                id = sessionId : desc = "Audit trail"
            End If
            If id = "" Then Exit Sub

            Dim status As String = encodeString(desc & " viewed " & ShowDate(DateTime.Now, True))
            ' The stored status is str, then "revd", then the encoded text. For "TEMPR" that
            ' prefix is 5+4=9 characters, which DecryptLogReviewed skips.
            status = str & "revd" & status
            Dim irecID As Integer
            If UCase(table) <> "ENTRYLOG" Then
                Try
                    ' For any table other than EntryLog, RecordID is set explicitly as one more
                    ' than the highest RecordID in EntryLogArchive. If that query throws, it falls
                    ' back to 1.
                    sql = "SELECT MAX(RecordID) AS maxRecID FROM EntryLogArchive"
                    irecID = GetSqlScalar(sql)
                    irecID += 1
                Catch ex As Exception
                    irecID = 1
                End Try
                sql = String.Format("INSERT INTO {0} (RecordID,SessionID,LockSN,UserName,TypeOfAccess,AccessCodeUsed,Status,StatusCode,DateOfEntry,TimeOfEntry) VALUES({1},'{2}','{3}','{4}','N/A','N/A','{5}','07','{6}','{6}')", table, irecID, EscapeSqlText(id), EscapeSqlText(lsn), EscapeSqlText(OperatorName), EscapeSqlText(status), SqlDb.DateToStringForDb(DateTime.Now))
            Else
                sql = String.Format("INSERT INTO {0} (SessionID,LockSN,UserName,TypeOfAccess,AccessCodeUsed,Status,StatusCode,DateOfEntry,TimeOfEntry) VALUES('{1}','{2}','{3}','N/A','N/A','{4}','07','{5}','{5}')", table, EscapeSqlText(id), EscapeSqlText(lsn), EscapeSqlText(OperatorName), EscapeSqlText(status), SqlDb.DateToStringForDb(DateTime.Now))
            End If

            ' DateOfEntry and TimeOfEntry both receive the same timestamp string. Failures are
            ' logged, not shown.
            db.ExecuteSqlNonQuery(sql)

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub
#End Region 'Audit Trail

#Region "Encode/Decode"

    Public Function EncryptCredType(ByRef cred As String, type As String) As String
        Return _lvc.EncryptCredType(cred, type)
    End Function

    Public Function GetCredTypeFromPin(pin As String) As String
        Return _lvc.GetCredType(pin)
    End Function

    Public Function encodeString(str As String) As String
        Return _lvc.encrypt_password(str)
    End Function

    Public Function decodeString(str As String) As String
        Return _lvc.decrypt_password(str)
    End Function

    Public Function DecryptLogReviewed(str As String) As String
        ' 'setRevDyyyymmdd..........aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa'
        Return decodeString(Mid$(str, 10))
    End Function
#End Region

#Region "InitSetFields"

    Public Sub InitLanFields(frm As Object)
        ' Fra Communication
        frm.txtLanTimeHH(0).Text = Format6(CStr(SRhh), ZeroZero)
        frm.txtLanTimeMM(0).Text = ZeroZero
        frm.txtLanTimeHH(1).Text = ZeroZero
        frm.txtLanTimeMM(1).Text = Format6(CStr(RRmm), ZeroZero)
        frm.txtLanTimeHH(2).Text = ZeroZero
        frm.txtLanTimeMM(2).Text = CStr(RCnum)
        frm.txtLanTimeHH(3).Text = Format6(CStr(FRhh), ZeroZero)
        frm.txtLanTimeMM(3).Text = ZeroZero
    End Sub
#End Region

#Region "TXT and Time Conversion"

    Public Function ConvertStrToSqlSafeHexAscii(str As String) As String
        Dim str2 As String = ""
        Dim c1 As Short
        For i As Short = 1 To Len6(str)
            c1 = Asc(Mid$(str, i, 1))
            ' Characters that fail AscIsSQLsafe are replaced with the fixed code 42 before hex
            ' conversion. Every character yields two hex digits; for example "A" (65) gives "41".
            If Not AscIsSQLsafe(c1) Then c1 = 42
            str2 &= Right$("0" & Hex(c1), 2)
        Next
        Return str2
    End Function

    Public Function GetSecsFromHhMm(hh As String, mm As String, Optional abbrev As Short = 2) As Integer
        ' Helper function for fraGalletec
        Try
            Dim hhh As Integer = CInt(Val(hh)) : Dim mmm As Integer = CInt(Val(mm))
            ' abbrev 1 adds 12 to hours below 12, and abbrev 0 maps 12 to 0; the default 2 leaves
            ' hours unchanged. For example, hh "3", mm "15" with abbrev 1 gives 15*3600+900 =
            ' 54900.
            If abbrev = 1 And hhh < 12 Then
                hhh += 12
            ElseIf abbrev = 0 And hhh = 12 Then
                hhh = 0
            End If
            Return 3600 * hhh + 60 * mmm
        Catch ex As Exception
        End Try
        ' A conversion failure returns one hour (3600) instead of propagating.
        Return 3600
    End Function

    Public Function GetTxtHHfromSecs(secs As Integer) As String
        ' Seconds are first rounded to whole minutes by CInt, which rounds halves to even. For
        ' example 5430 gives 90.5, which rounds to 90, so HH is "1" and GetTxtMMfromSecs gives
        ' "30".
        Return CStr(CInt(secs / 60) \ 60)
    End Function

    Public Function GetTxtMMfromSecs(secs As Integer) As String
        Return Right$(ZeroZero & CStr(CInt(secs / 60) Mod 60), 2)
    End Function
#End Region 'conversions

    Public Sub UnionToJcObjectSN(jc1 As jCollection, lsn As String)
        ' Take in another jCollection and union the jcObject.
        ' Update the jcObject IDE global lock field.
        Try
            ' The stored jcObject for the lock is read fresh from the database and unioned with
            ' jc1. The result replaces the stored value, so unsaved local changes to it are not
            ' included.
            Dim jc2 As New jCollection : jc2 = _lvu.GetJcObjectFromLocks(lsn) ' NOTE that we get from db here, regardless of any changes locally.
            jc2 = _lvu.jcUnion(jc1, jc2)
            db.ExecuteSqlNonQuery(String.Format("UPDATE Locks SET jcObject='{0}' WHERE LockSN='{1}'", EscapeSqlText(jc2.dumpString()), EscapeSqlText(lsn)))
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Public Sub SetUpdateTime(lsn As String)
        ' Only the RecordType=1 row for the lock is stamped, using the database's own time
        ' function.
        db.ExecuteSqlNonQuery(String.Format("UPDATE lsLocks SET UpdateTime = {0} WHERE LockSN = '{1}' AND RecordType = 1", SqlDb.TIMEFUNCTION, EscapeSqlText(lsn)))
    End Sub

    Public Function LockCheckedIn(lsn As String) As Boolean
        Try
            ' A lock counts as checked in when an lsLocks row with RecordType=1 exists for it.
            ' Query errors are logged, and the function returns False.
            Return GetSqlScalar("SELECT COUNT(LockSN) FROM lsLocks WHERE RecordType=1 AND LockSN='" & EscapeSqlText(lsn) & "'") > 0
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    Public Sub FixHhMm(box1 As VB6TextBox, box2 As VB6TextBox)
        ' Minutes above 59 carry one hour into box1, for example 1:90 becomes 2:30. At 99 hours
        ' there is no room to carry, so the minutes are clamped to 59.
        If Val(box2.Text) <= 59 Then Exit Sub
        If Val(box1.Text) = 99 Then box2.Text = "59" : Exit Sub
        box1.Text = CStr(Val(box1.Text) + 1)
        box2.Text = Right$(ZeroZero & CStr(Val(box2.Text) - 60), 2)
    End Sub

    Public Function ValidateFraGalletec(frm As Object) As Boolean
        ' Buffer value overflows. This handles '90 min' and '99 min'.
        FixHhMm(frm.txtTSALhrs, frm.txtTSALmins)

        ' And binds tighter than Or here. Hours above 12 always fail; hours below 1 fail only when
        ' the minutes are non-zero.
        If (Val(frm.txtTSALhrs.Text) > 12) Or (Val(frm.txtTSALhrs.Text) < 1) And (Val(frm.txtTSALmins.Text) <> 0) Then
            ModalMsgError("The Time-Specific Auto-lock hour must be between 1 and 12.")
            SelectText(frm.txtTSALhrs)
            Return False
        End If

        If Val(frm.txtRelockWarn.Text) > 900 Then
            ModalMsgError("The Relock Alarm Warning time cannot exceed 900 seconds.")
            SelectText(frm.txtRelockWarn)
            Return False
        End If
        Return True
    End Function

End Module
