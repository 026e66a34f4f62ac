' Builds scheduled report files from the database and delivers each one to the destinations
' attached to its report definition. SendReports picks overdue ReportDef rows and hands each to
' SendLockReports and SendNarcReports, which walk the digits of RepTypesFormats and call the
' matching Create…File writer. A writer that succeeds returns the path of a file in a per-report
' temporary folder, and TransmitFile then emails it through SMTP or an XML gateway POST, or copies
' it into a network folder. After each file, the stored start times move past the reported data,
' and once all files are done SetReportDueDate schedules the next run. The module field sMyNewLine
' is shared state: the dispatchers must set it before calling any writer, because every writer
' appends it to its lines.
#Region "Imports statements"
Imports System.IO
Imports ZenteBex.JColDLL
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports Chilkat
Imports System.Xml
Imports System.Net
Imports System.Text
Imports System.Data.Odbc
#End Region

Module modReportGen
    ''' <summary>
    ''' Text output is written as RTF markup into a .txt file, which is renamed to .rtf once closed;
    ''' CSV output is written as plain comma-separated lines.
    ''' </summary>
    Private Enum DOCTYPE
        Text
        CSV
    End Enum
    ''' <summary>
    ''' InitReport only gives file names to the three narc kinds; Audit and Temperature fall through
    ''' to "Undefined" there, and the lock report writers build their own file names instead.
    ''' </summary>
    Private Enum REPORTTYPE
        Audit
        Temperature
        UnaccountedFor
        UnusualUse
        Expiration
    End Enum
    ''' <summary>
    ''' Chooses which expiration band MakeNarcExpirationSQL queries; Null matches none of its cases
    ''' and yields an empty SQL string.
    ''' </summary>
    Private Enum REPORTSECTION
        Null
        Expired
        ExpireSoon
        ExpireLater
    End Enum
    ''' <summary>
    ''' Line terminator that every writer appends after WriteLine: "\line" for RTF output, where
    ''' plain line breaks are not rendered, or vbNewLine for CSV, which leaves a blank line after
    ''' header lines. The dispatchers set it just before each writer call.
    ''' </summary>
    Private sMyNewLine As String = ""

    ''' <summary>
    ''' Delivery check for one destination. The first character of sPreDest is the destination type
    ''' and the rest is the address. It writes a small sample CSV to the logging folder, sends it
    ''' through TransmitFile and deletes it. A failed send is only logged, and in that case the
    ''' sample file is left in place.
    ''' </summary>
    Private Sub SendDestTest(sPreDest As String)
        On Error GoTo ErrHandler
        Dim fso As New VB6FileSystemObject
        Dim tStream As VB6TextStream
        Dim sStreamPath As String = ""
        Dim sDestAddr As String = Mid$(sPreDest, 2)
        Dim sDestType As String = Left$(sPreDest, 1)
        Dim sDestDesc As String = ""
        Dim sFileName As String = ""

        ' Network-folder tests get a timestamped name so that repeated tests do not overwrite each
        ' other in the shared folder; email tests can reuse one fixed name because the file is
        ' deleted after sending.
        If sDestType = "N" Then
            sDestDesc = "network folder: "
            sFileName = "DestTest_" & Date.Now.ToString("yyMMddHHmmss") & ".csv"
        Else
            sDestDesc = "email address: "
            sFileName = "DestTest.csv"
        End If
        sStreamPath = Path.Combine(clsAppLogging.GetLoggingPath(), sFileName)

        ' create the sample file for testing delivery
        tStream = fso.CreateTextFile(sStreamPath, True)
        ' Tracks whether the stream still needs closing, so the error handler closes it only when
        ' the failure came before the Close call.
        Dim bStreamOpen As Boolean = True
        With tStream
            .WriteLine("This is a sample file for testing delivery to the " & sDestDesc & sDestAddr)
            .WriteLine("")      ' blank line
            .WriteLine("Col Header 1,Col Header 2,Col Header 3,Col Header 4,Col Header 5")
            .WriteLine("Row 1,22,333,4444,55555")
            .WriteLine("Row 2,66,777,8888,99999")
            .Close()
        End With
        bStreamOpen = False
        tStream = Nothing

        ' TransmitFile reports failure by returning False rather than raising, so that result is
        ' turned into error 4440 to reach the handler and skip the delete.
        If Not TransmitFile(sStreamPath, sDestType, sDestAddr, "Dest Under Test", "Sample CSV") Then Err.Raise(4440, , "TransmitFile = False")
        fso.DeleteFile(fso.GetFile(sStreamPath).Path)       'clean up
        fso = Nothing
        Exit Sub
ErrHandler:
        LogThisIDE("SendDestTest Error: " & Err.Number & ":" & Err.Description)
        Err.Clear()
        If bStreamOpen Then tStream.Close()
        tStream = Nothing
        fso = Nothing
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Sends one finished file to one destination and returns True only when delivery completed.
    ''' Type "E" is email, and any other type is treated as a folder path for a file copy. Every
    ''' failure is logged together with the source path and returns False, so callers keep the file
    ''' for later retrieval.
    ''' </summary>
    Private Function TransmitFile(sSrcFilePath As String, sDestType As String, sDestAddr As String, sDestName As String, sRepTitle As String) As Boolean
        Dim rsSMS As New ADORecordset
        Dim fso As New VB6FileSystemObject
        Dim sReportBody As String = ""
        Dim sReportSub As String = ""
        On Error GoTo ErrHandler
        TransmitFile = False
        Dim bUseSMTP As Boolean = False

        If sDestType = "E" Then
            ' Provider rows whose name ends in "OFF" are excluded, so a provider can be disabled
            ' by renaming it. If no rows remain, error 4445 is raised before any send is
            ' attempted.
            rsSMS = db.ExecuteQuery("SELECT * FROM ServiceProviders WHERE ProviderName NOT LIKE '%OFF'")
            If rsSMS.EOF Then
                Err.Raise(4445, , "Cannot email eReport; no Service Provider was found.")
            Else
                ' An SMTP provider is preferred, and the SMS gateway is used only when no SMTP row
                ' is found. The recordset is passed on positioned at the matched row, whose login
                ' fields the senders read. A failed search leaves the recordset at its end, so it is
                ' rewound before the second search.
                rsSMS.Find("ProviderType='SMTP'")
                If Not rsSMS.EOF Then
                    bUseSMTP = True
                Else
                    rsSMS.MoveFirst()
                    rsSMS.Find("ProviderType='SMS'")
                    If rsSMS.EOF Then Err.Raise(4445, , "Cannot email eReport; no Service Provider was found.")
                End If
            End If

            ' The same fixed body text goes out with every emailed report; only the subject
            ' carries the report title.
            sReportBody = "The attached eReport was generated automatically by the LockView Notifier System." & vbCrLf & vbCrLf & "   *** DO NOT REPLY TO THIS EMAIL ***"
            sReportSub = "eReport " & sRepTitle
            If bUseSMTP Then
                If Not SendFileViaSMTP(sDestName, sDestAddr, sReportSub, sReportBody, sSrcFilePath, rsSMS) Then Exit Function
            Else
                If Not SendFileViaSmsService(sDestAddr, sReportSub, sReportBody, sSrcFilePath, rsSMS) Then Exit Function
            End If
        Else
            ' The trailing backslash makes the destination a folder, so the file keeps its own
            ' name there, and True lets it overwrite an earlier copy with the same name.
            fso.CopyFile(sSrcFilePath, sDestAddr & "\", True) '   path to xfer files, ensure overwrite
        End If
        TransmitFile = True
        fso = Nothing
        Exit Function
ErrHandler:
        Dim iErrNum As Int32 = Err.Number
        LogThisIDE("TransmitFile Error: " & iErrNum & ":" & Err.Description & vbNewLine & "   *** eReport file can be found here: " & sSrcFilePath)
        LogThisIDE("  Debug Info: Source File\Path: " & sSrcFilePath & " - Destination Address: " & sDestAddr)
        ' VB errors 70 (permission denied) and 76 (path not found) on a folder copy get extra
        ' hints in the log. Email failures never take this branch.
        If (sDestType <> "E") And ((iErrNum = 70) Or (iErrNum = 76)) Then
            LogThisIDE("    Possible causes: Destination Folder is Read-Only or 'user' denied access")
            LogThisIDE("    Possible remedies: Alter Destination Folder access rights settings; " & vbNewLine &
                       "        With LockView, configure Notifier to impersonate a user owning access rights")
        End If
        Err.Clear()
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Emails the file through an HTTP XML gateway. It builds one XML request that carries the
    ''' login, subject, body text, recipient address and the whole file text, then POSTs it to the
    ''' provider row's url field. It returns True only when the reply parses as XML and
    ''' ResponseError reports no error; every other outcome is logged and returns False.
    ''' </summary>
    Private Function SendFileViaSmsService(sEmailAddr As String, sSubject As String, sBody As String, sFilePath As String, rsSMS As ADORecordset) As Boolean
        Dim xmlDoc As New XmlDocument
        Dim sOut As String = ""
        Dim sResponseXML As String = ""
        On Error GoTo ErrHandler
        SendFileViaSmsService = False
        Dim sFileData As String = ""
        ' Keeps only the part after the last backslash, so "C:\logs\Rep-240101\A1.csv" is sent as
        ' "A1.csv"; a path without a backslash is used whole.
        Dim sFilename As String = sFilePath.Substring(sFilePath.LastIndexOf("\") + 1)
        Dim sTextData As String = GetStringFromTextFile(sFilePath)

        ' The file is read as text and wrapped in CDATA, so its commas, quotes and line breaks
        ' reach the gateway unparsed, as one attachment with message index 1.
        sFileData = "<FILE_MESSAGE><MESSAGE_INDEX>1</MESSAGE_INDEX><FILE_NAME>" & sFilename &
                    "</FILE_NAME><MIME_TYPE>application/octet-stream</MIME_TYPE><FILE_DATA><FILE_DATA_RAW><![CDATA[" &
                    sTextData & "]]></FILE_DATA_RAW></FILE_DATA></FILE_MESSAGE>"

        ' The login name and the decodeString result of LoginPW come from the row that
        ' TransmitFile left the recordset positioned on, so that row must still be current here.
        sOut = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
               "<TELEMESSAGE><TELEMESSAGE_CONTENT><MESSAGE>" &
               "<MESSAGE_INFORMATION>" &
               "<SUBJECT>" & sSubject & "</SUBJECT>" &
               "</MESSAGE_INFORMATION>" &
               "<USER_FROM><CIML><NAML><LOGIN_DETAILS><USER_NAME>" & rsSMS.Fields("LoginName").Value & "</USER_NAME>" &
               "<PASSWORD>" & decodeString(CStr(rsSMS.Fields("LoginPW").Value)) & "</PASSWORD>" &
               "</LOGIN_DETAILS></NAML></CIML></USER_FROM>" &
               "<MESSAGE_CONTENT>" &
               "<TEXT_MESSAGE><MESSAGE_INDEX>0</MESSAGE_INDEX>" &
               "<TEXT>" & sBody & "</TEXT>" &
               "</TEXT_MESSAGE>" & sFileData & "</MESSAGE_CONTENT>" &
               "<USER_TO><CIML>" &
               "<DEVICE_INFORMATION><DEVICE_TYPE DEVICE_TYPE=" & """" & "EmailAddress" & """" & " />" &
               "<DEVICE_VALUE>" & sEmailAddr & "</DEVICE_VALUE></DEVICE_INFORMATION>" &
               "</CIML></USER_TO></MESSAGE>" &
               "</TELEMESSAGE_CONTENT><VERSION>1.34</VERSION></TELEMESSAGE>"

        'Create the WebRequest object and set the necessary properties
        Dim request As HttpWebRequest = WebRequest.Create(rsSMS.Fields("url").Value)
        ' A text/xml POST whose body is the whole envelope; closing the writer finishes the
        ' request body before GetResponse is called.
        request.Method = "POST"
        request.ContentType = "text/xml"

        'Write out the XML string to the RequestStream 
        Dim requestWriter As New StreamWriter(request.GetRequestStream())
        requestWriter.Write(sOut)
        requestWriter.Close()

        'Get the response and read the output
        Dim response As HttpWebResponse = request.GetResponse()
        Dim responseReader As New StreamReader(response.GetResponseStream())
        sResponseXML = responseReader.ReadToEnd()
        responseReader.Close()

        'Cleanup objects and exit
        response.Close()

        ' A reply that will not load as XML raises 4447 into the handler. A reply that loads but
        ' that ResponseError flags skips the success assignment, so both cases return False.
        If Not LoadXMLDoc(xmlDoc, sResponseXML) Then
            Err.Raise(4447, , "Improper loadXML Response")
        Else
            If ResponseError(xmlDoc) Then
                GoTo CleanExit
            End If
        End If

        SendFileViaSmsService = True
CleanExit:
        xmlDoc = Nothing
        Exit Function
ErrHandler:
        LogThisIDE("SendFileViaSmsService Error: " & Err.Number & ":" & Err.Description)
        GoTo CleanExit
    End Function

    ''' <summary>
    ''' Emails the file as an attachment through the Chilkat MailMan component. The server settings
    ''' come from the serialized collection in the provider row's MiscObj field, while the login
    ''' comes from LoginName and LoginPW. Any failure while setting up, attaching or sending is
    ''' logged and returns False.
    ''' </summary>
    Private Function SendFileViaSMTP(sEmailName As String, sEmailAddr As String, sSubject As String, sBody As String, sFilePath As String, rsSMTP As ADORecordset) As Boolean
        Dim jcMisc As New jCollection
        Dim sEncryptType As String = ""         ' SSL, TLS, NONE, or blank
        Dim sAuthMethod As String = ""          ' AUTODETECT, LOGIN, PLAIN, or CRAM-MD5
        On Error GoTo ErrHandler
        SendFileViaSMTP = False
        Dim oEmail As Email

        ' MiscObj holds SmtpHost, SmtpPort, Timeout, EncryptType, AuthMethod, FromAddress and
        ' fromName; a missing or non-numeric SmtpPort fails the CInt and goes to the handler.
        jcMisc.importString(CStr(rsSMTP.Fields("MiscObj").Value))
        sEncryptType = UCase(jcMisc.qi("EncryptType").st)
        sAuthMethod = UCase(jcMisc.qi("AuthMethod").st)
        Dim mySmtp As New Chilkat.MailMan

        mySmtp.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
        mySmtp.SmtpHost = jcMisc.qi("SmtpHost").st
        mySmtp.SmtpPort = CInt(jcMisc.qi("SmtpPort").st)    '25 or 465 or 587
        mySmtp.ConnectTimeout = jcMisc.qi("Timeout").i   '30
        mySmtp.SmtpUsername = CStr(rsSMTP.Fields("LoginName").Value)
        mySmtp.SmtpPassword = decodeString(CStr(rsSMTP.Fields("LoginPW").Value))

        'Set mymailman properties for SSL or TLS, if necessary
        If sEncryptType = "SSL" Then
            mySmtp.SmtpSsl = True
        ElseIf sEncryptType = "TLS" Then    ' Not secure because server will accept a non-TLS connection too
            mySmtp.StartTLS = True          ' but is necessary with GMail as of 5/30/14
        End If
        ' The auth method is only set when a login name is present; AUTODETECT, or an empty login,
        ' leaves the component to choose.
        If rsSMTP.Fields("LoginName").Value <> "" Then       ' only need a verified AuthMethod setting if login required
            If Not sAuthMethod = "AUTODETECT" Then
                mySmtp.SmtpAuthMethod = sAuthMethod
            End If
        End If

        oEmail = New Chilkat.Email
        oEmail.Subject = sSubject
        oEmail.Body = sBody
        oEmail.AddTo(sEmailName, sEmailAddr)
        oEmail.FromAddress = jcMisc.qi("FromAddress").st
        oEmail.FromName = jcMisc.qi("fromName").st
        ' FromAddress and fromName are read before the collection is cleared, so any further
        ' settings must be read above this line.
        jcMisc.ZAP()
        jcMisc = Nothing

        ' Add an attachment
        If oEmail.AddFileAttachment2(sFilePath, "application/octet-stream") = 0 Then
            Err.Raise(4446, , "AddFileAttachment " & oEmail.LastErrorText)
        End If

        ' Send the message.
        If mySmtp.SendEmail(oEmail) = 0 Then
            Err.Raise(4446, , "SendEmail " & mySmtp.LastErrorText)
        End If

        SendFileViaSMTP = True
CleanExit:
        oEmail = Nothing
        mySmtp = Nothing
        Exit Function
ErrHandler:
        LogThisIDE("SendFileViaSMTP Error: " & Err.Number & ":" & Err.Description)
        oEmail = Nothing
        mySmtp = Nothing
        Err.Clear()
        GoTo CleanExit
    End Function

    ''' <summary>
    ''' Builds a .NET format string from the display date format, optionally followed by the time
    ''' format. When seconds are not wanted, any ":ss" in the combined format is removed, so a time
    ''' part with ":ss" at its end loses the seconds while the hours and minutes stay.
    ''' </summary>
    Public Function ShowDate(datIn As Date, Optional bShowTime As Boolean = False, Optional bShowSecs As Boolean = False) As String
        Dim outDateStr As String = ""
        outDateStr = DISPLAY_DATEFORMAT
        If bShowTime Then
            outDateStr &= " " & DISPLAY_TIMEFORMAT
            If Not bShowSecs Then outDateStr = outDateStr.Replace(":ss", "")
        End If
        Return datIn.ToString(outDateStr)
    End Function
    ''' <summary>
    ''' Writes the next RepDue for the named definition, computed from the database server's clock.
    ''' RepFreq 0 repeats every day, 1 repeats weekly on TargetDay, and any other value repeats
    ''' monthly on TargetDay. The result is the chosen day at TargetTime o'clock. A missing
    ''' definition changes nothing, and errors are only logged.
    ''' </summary>
    Private Sub SetReportDueDate(sTitle As String)
        On Error GoTo ErrHandler
        Dim rsSRDD As New ADORecordset
        Dim datFuture As Date
        Dim iDayDiff As Short
        Dim iWeekdayDiff As Short
        Dim iCurHour As Short
        Dim iCurWkDay As Short
        ' GETDATE() is read in the same query, so the schedule follows the server clock rather
        ' than the machine running this module.
        rsSRDD = db.ExecuteQuery("SELECT *, GETDATE() AS ServerNow FROM ReportDef WHERE RepTitle='" & Replace(sTitle, "'", "''") & "'")
        If Not rsSRDD.EOF Then
            ' DateValue drops the time, so datServerNow is midnight of the server's day, and the
            ' target hour is added to it at the end.
            Dim datServerNow As Date = DateValue(rsSRDD.Fields("ServerNow").Value)
            Dim iTargetTime As Short = rsSRDD.Fields("TargetTime").Value
            iCurHour = Hour(rsSRDD.Fields("ServerNow").Value)
            Dim bCurTimePastTarget As Boolean
            ' The run counts as past the target from the start of the target hour. With TargetTime
            ' 8, a run at 08:05 or at 09:15 is past, while one at 07:59 is not.
            If iCurHour >= iTargetTime Then
                bCurTimePastTarget = True
            Else
                bCurTimePastTarget = False
            End If
            Dim iFreq As Short = rsSRDD.Fields("RepFreq").Value
            ' Example: TargetTime 8 and server time 09:15 give tomorrow at 08:00, while server
            ' time 06:30 gives today at 08:00.
            If iFreq = 0 Then                           'Date is always "tomorrow" upon an entity's creation
                If bCurTimePastTarget Then
                    datFuture = DateAdd("d", 1, datServerNow)
                Else
                    datFuture = datServerNow
                End If
            ElseIf iFreq = 1 Then                       ' weekly target 
                ' Weekday counts Sunday as 1, and TargetDay is stored one lower. Example: on a
                ' Wednesday (4) with TargetDay 1, the target weekday is 2 and the difference is 2.
                iCurWkDay = Weekday(datServerNow)
                iWeekdayDiff = iCurWkDay - (rsSRDD.Fields("TargetDay").Value + 1)      ' +1 b/c of user-unfriendly difference btw Weekday values here & targdayOfWeek ComboBox
                If iWeekdayDiff = 0 Then                    'today is the targ wkday, so set for a week from yest'y
                    If bCurTimePastTarget Then
                        datFuture = DateAdd("d", 7, datServerNow)
                    Else
                        datFuture = datServerNow
                    End If
                ElseIf iWeekdayDiff > 0 Then
                    ' A current weekday later in the week than the target moves forward to next
                    ' week's target. In the example above, 7 - 2 = 5 days after Wednesday lands on
                    ' Monday.
                    iWeekdayDiff = 7 - iWeekdayDiff     'curWkDay is after targ wkday so target the wkday in previous svn days
                    datFuture = DateAdd("d", iWeekdayDiff, datServerNow)
                Else
                    ' A current weekday earlier than the target moves forward by the gap: on a
                    ' Monday (2) with target 4, that is 2 days, landing on Wednesday.
                    iWeekdayDiff = -1 * iWeekdayDiff    ' curWkDay is before targ wkday so target the wkday in x days
                    datFuture = DateAdd("d", iWeekdayDiff, datServerNow)
                End If
            Else     ' monthly target
                ' The monthly case covers every RepFreq other than 0 and 1.
                Dim iCurMthDay As Short = DateAndTime.Day(datServerNow)
                Dim iTargMthDay As Short = rsSRDD.Fields("TargetDay").Value + 1 ' +1 b/c of user-unfriendly difference btw Mthday values here & targdayOfMth ComboBox
                ' Example: target day 5 (TargetDay 4) with today the 20th gives -15, and target
                ' day 25 with today the 20th gives +5.
                iDayDiff = iTargMthDay - iCurMthDay
                If iDayDiff = 0 Then                   ' set for a month from yest'y
                    If bCurTimePastTarget Then
                        datFuture = DateAdd("m", 1, datServerNow)
                    Else
                        datFuture = datServerNow
                    End If
                ElseIf iDayDiff < 0 Then               ' targ Mthday has passed in curr month so target it in next month
                    ' Steps back to the target day in this month and then adds one month. From the
                    ' 20th with target 5, that is the 5th of next month.
                    datFuture = DateAdd("m", 1, DateAdd("d", iDayDiff, datServerNow))
                Else
                    ' Day 0 of the next month is the last day of this month. Example: on February
                    ' 10 of a non-leap year with target 31, the last day is 28, the step becomes
                    ' 18 days, and the due date is February 28.
                    Dim iLastMthDay As Short = DateAndTime.Day(DateSerial(Year(datServerNow), Month(datServerNow) + 1, 0)) ' curr mth still has the targ day
                    If iTargMthDay > iLastMthDay Then           ' targ Mthday hasn't occurred, but this month has less days than targ Mthday
                        iDayDiff = iLastMthDay - iCurMthDay    ' so earlier in next month
                    End If
                    datFuture = DateAdd("d", iDayDiff, datServerNow)
                End If
            End If
            datFuture = DateAdd("h", iTargetTime, datFuture)
            ' The date is formatted through DateToStringForDb, and the title is quoted with single
            ' quotes doubled, the same way as in the lookup above.
            db.ExecuteSqlNonQuery("UPDATE ReportDef SET RepDue='" & SQLdbHandler.DateToStringForDb(datFuture) & "' WHERE RepTitle='" & Replace(sTitle, "'", "''") & "'")
        End If
        rsSRDD.Close()
        rsSRDD = Nothing
        Exit Sub
ErrHandler:
        LogThisIDE("SetReportDueDate Error: " & Err.Number & ":" & Err.Description)
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Reports whether the lock should get temperature reports: both the TempLock and
    ''' HardTempEnable values from the lock proxy collection must equal 1. The collection is cleared
    ''' before returning.
    ''' </summary>
    Private Function IsTempLock(rgLSN As String) As Boolean
        Dim jc As New jCollection
        jc = GetLockObjectProxy(rgLSN, "Is")
        If (jc.qi("TempLock").ii(0) = 1) AndAlso (jc.qi("HardTempEnable").ii(1) = 1) Then
            IsTempLock = True
        Else
            IsTempLock = False
        End If
        jc.ZAP()
        jc = Nothing
    End Function

    ''' <summary>
    ''' Entry point for one notifier pass. Every ReportDef whose RepDue is before the server's
    ''' current time is processed in turn. An exception anywhere ends the whole pass, is logged and
    ''' increments iFailCount, and definitions later in the recordset wait for the next pass.
    ''' </summary>
    Public Sub SendReports()
        Try
            Dim sSQL As String = "SELECT * FROM ReportDef WHERE GETDATE() > RepDue"
            Using rsRepDef As ADORecordset = db.ExecuteQuery(sSQL)
                Dim fso As New VB6FileSystemObject
                Dim sSourcePath As String = ""
                Do While Not rsRepDef.EOF
                    ' RepTypesFormats "99" marks a one-off destination test, whose Notes field
                    ' holds the type-prefixed destination that SendDestTest expects.
                    If rsRepDef.Fields("RepTypesFormats").Value = "99" Then      'This is a test ReportDef, for a particular destination
                        ' The test definition is deleted before the send is attempted, so a
                        ' failing destination is tried only once and does not repeat on every
                        ' pass.
                        db.ExecuteSqlNonQuery("DELETE FROM ReportDef WHERE Notes='" & Replace(CStr(rsRepDef.Fields("Notes").Value), "'", "''") & "' AND RepTypesFormats='99'")
                        SendDestTest(CStr(rsRepDef.Fields("Notes").Value))
                    Else
                        ' Each real report gets its own dated subfolder under the logging path,
                        ' ending in a backslash because the writers append file names directly to
                        ' it.
                        sSourcePath = Path.Combine(clsAppLogging.GetLoggingPath(), rsRepDef.Fields("RepTitle").Value & "-" & Date.Now.ToString("yyMMdd") & "\")
                        ' If the subfolder cannot be made, files go straight into the logging
                        ' folder; the trailing backslash is still needed by the writers.
                        If Not MakeDirPath(sSourcePath) Then
                            sSourcePath = clsAppLogging.GetLoggingPath() & "\"
                        End If

                        ' The destinations are loaded once per definition and passed to both
                        ' senders, which rewind the recordset before each file.
                        sSQL = "SELECT * FROM Destination WHERE DestID IN" &
                               "(SELECT DestID FROM ReportDestination WHERE RepID=" & rsRepDef.Fields("RepID").Value & ")"
                        Using rsDest As ADORecordset = db.ExecuteQuery(sSQL)
                            If Not rsDest.EOF Then
                                ' Lock reports handle digits 0 to 3 of RepTypesFormats and narc
                                ' reports handle digits 4 to 9, so calling both covers every
                                ' digit. A definition with no destinations produces no files at
                                ' all.
                                SendLockReports(rsRepDef, rsDest, sSourcePath)
                                SendNarcReports(rsRepDef, rsDest, sSourcePath)
                            End If
                        End Using
                        ' Files that were delivered everywhere have already been deleted, so an
                        ' empty folder means nothing is left to retrieve; a folder still holding
                        ' files is kept.
                        Try       'clean up this temp Report folder if no reports were created 
                            If fso.GetFolder(sSourcePath).Files.Count = 0 Then fso.DeleteFolder(fso.GetFolder(sSourcePath).Path)
                        Catch ex As Exception
                            LogThisIDE("NOTE: Issue deleting eReport TEMPORARY folder: " & sSourcePath & " in SendReports: " & ex.Message)
                        End Try
                        ' The due date moves forward even when some deliveries failed, so failed
                        ' files are not resent on the next pass.
                        SetReportDueDate(CStr(rsRepDef.Fields("RepTitle").Value))
                    End If
                    rsRepDef.MoveNext()
                Loop
                fso = Nothing
            End Using
        Catch ex As Exception
            LogThisIDE("SendReports Error: " & ex.ToString)
            iFailCount += 1
        End Try
    End Sub

    ''' <summary>
    ''' Produces and sends the lock-based reports for one definition. For each lock attached through
    ''' ReportLock, every digit of RepTypesFormats from 0 to 3 selects a writer, and the file it
    ''' returns is sent to every destination. The lock's next start time is saved before sending, so
    ''' data already reported is never reported again.
    ''' </summary>
    Private Sub SendLockReports(rsRep As ADORecordset, ByRef rsDest As ADORecordset, sSourcePath As String)
        Dim sql As String = "SELECT RL.NextStartTimeAudit, RL.NextStartTimeTemp, Locks.LockSN, Locks.LockName FROM ReportLock as RL, Locks" &
                            " WHERE Locks.LockSN = RL.LockSN AND RL.RepID=" & rsRep.Fields("RepID").Value
        Using rsLocks As ADORecordset = db.ExecuteQuery(sql)
            Dim sRepScheme As String = ""       ' Report ByteScheme
            Dim sRepType As Short               ' Report Type (0-3)
            Dim sRepFile As String = ""
            Dim dStart As Date
            Dim dPrevEnd As Date
            Dim bSendOK As Boolean              ' allows LockReports, both Audit & Temp, to signify whether to delete each's src Data file
            Dim iterQ As Short                  ' transmittal iteration
            Dim bIncludeAll As Boolean
            Dim fso As New VB6FileSystemObject
            ' Each character is one report type, as in "13" meaning an audit CSV and a temperature
            ' CSV; a non-digit character fails CShort and ends the whole pass in SendReports.
            sRepScheme = CStr(rsRep.Fields("RepTypesFormats").Value)
            If rsRep.Fields("IncludeAll").Value Then bIncludeAll = True Else bIncludeAll = False
            Do While Not rsLocks.EOF
                For iterQ = 1 To Len(sRepScheme)
                    sRepType = CShort(Mid$(sRepScheme, iterQ, 1))
                    ' AndAlso binds tighter than OrElse, so audit types 0 and 1 always run while
                    ' temperature types 2 and 3 run only for temp locks. Digits 4 to 9 fail both
                    ' tests and are left to SendNarcReports.
                    If sRepType < 2 OrElse sRepType < 4 AndAlso IsTempLock(CStr(rsLocks.Fields("LockSN").Value)) Then
                        sRepFile = ""
                        Select Case sRepType
                            Case 0
                                dStart = CDate(rsLocks.Fields("NextStartTimeAudit").Value)
                                dPrevEnd = dStart
                                ' Set before each writer because the module-level terminator is
                                ' read by every line the writer and its helpers write.
                                sMyNewLine = "\line"
                                sRepFile = CreateAuditTextFile(rsLocks.Fields("LockSN").Value, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                            Case 1
                                dStart = CDate(rsLocks.Fields("NextStartTimeAudit").Value)
                                dPrevEnd = dStart
                                sMyNewLine = vbNewLine
                                sRepFile = CreateAuditCsvFile(rsLocks.Fields("LockSN").Value, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                            Case 2
                                dStart = CDate(rsLocks.Fields("NextStartTimeTemp").Value)
                                dPrevEnd = dStart
                                sMyNewLine = "\line"
                                sRepFile = CreateTempTextFile(rsLocks.Fields("LockSN").Value, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                            Case 3
                                dStart = CDate(rsLocks.Fields("NextStartTimeTemp").Value)
                                dPrevEnd = dStart
                                sMyNewLine = vbNewLine
                                sRepFile = CreateTempCsvFile(rsLocks.Fields("LockSN").Value, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                        End Select       ' the 4 big writes
                        ' An empty path means the writer failed. In that case the start time is
                        ' not advanced, so the same data is tried again on the next run.
                        If sRepFile <> "" Then           ' no file to send if sRepFile = "" 
                            ' The writer returned the time of the newest row it read; one second
                            ' later becomes the next exclusive lower bound. When there were no
                            ' rows, dPrevEnd is still dStart, so the stored start simply moves
                            ' forward one second.
                            dPrevEnd = dPrevEnd.AddSeconds(1)     ' so all prior data is skipped on next transmittal
                            If sRepType < 2 Then
                                ' Audit and temperature keep separate start times per report and
                                ' lock, so each kind resumes independently.
                                db.ExecuteSqlNonQuery(String.Format("UPDATE ReportLock SET NextStartTimeAudit='{0}' WHERE RepID={1} AND LockSN = '{2}'", SQLdbHandler.DateToStringForDb(dPrevEnd), rsRep.Fields("RepID").Value, Replace(CStr(rsLocks.Fields("LockSN").Value), "'", "''")))
                            Else
                                db.ExecuteSqlNonQuery(String.Format("UPDATE ReportLock SET NextStartTimeTemp='{0}' WHERE RepID={1} AND LockSN = '{2}'", SQLdbHandler.DateToStringForDb(dPrevEnd), rsRep.Fields("RepID").Value, Replace(CStr(rsLocks.Fields("LockSN").Value), "'", "''")))
                            End If
                            bSendOK = True
                            ' rsDest is shared across locks and report types and is left at EOF by
                            ' the previous file's loop, so it must be rewound.
                            rsDest.MoveFirst()
                            Do While Not rsDest.EOF
                                If Not TransmitFile(sRepFile, CStr(rsDest.Fields("DestType").Value), CStr(rsDest.Fields("DestAddress").Value), CStr(rsDest.Fields("DestName").Value), CStr(rsRep.Fields("RepTitle").Value)) Then
                                    bSendOK = False
                                End If
                                rsDest.MoveNext()
                            Loop
                            ' The file is deleted only when every destination accepted it;
                            ' otherwise it stays in the report folder, which TransmitFile has
                            ' already named in the log.
                            If bSendOK Then
                                Try
                                    fso.DeleteFile(fso.GetFile(sRepFile).Path)       'clean up
                                Catch ex As Exception
                                    LogThisIDE("Issue trying to delete eReport file after transmittal: " & ex.Message)
                                End Try
                            End If
                        End If
                    End If
                Next
                rsLocks.MoveNext()
            Loop
            fso = Nothing
        End Using
    End Sub

    ''' <summary>
    ''' Creates every missing folder along a path and returns True when the walk completes. A
    ''' trailing backslash is added first, so "C:\a\b" and "C:\a\b\" behave the same. Any
    ''' file-system error returns False, because the result was initialized to False before the
    ''' handler was armed.
    ''' </summary>
    Private Function MakeDirPath(inDirname As String) As Boolean
        Dim fso As New VB6FileSystemObject
        Dim iStrPos As Integer
        Dim OutFldr As String = ""          ' path under construction
        Dim strDirPath As String = ""       ' complete path input String
        Dim bNoMoreSlashes As Boolean = False    ' do folder names remain in path?
        MakeDirPath = False
        On Error GoTo ErrHandler
        strDirPath = inDirname
        If Right$(strDirPath, 1) <> "\" Then strDirPath &= "\"   ' make sure there's a trailing slash
        ' For a UNC path the search starts after "\\", so the first prefix tried is the server and
        ' share, as in "\\srv\share\". For a drive path the search starts at the fourth character.
        If Left$(strDirPath, 2) = "\\" Then     ' it's a UNC path, so point to the 2nd backslash 
            iStrPos = InStr(3, strDirPath, "\")
        ElseIf Mid$(strDirPath, 2, 2) = ":\" Then      ' mapped resource, so point to the final backslash after mapped name
            iStrPos = InStr(4, strDirPath, "\")
        Else
            iStrPos = 0      ' this should never happen
        End If

        ' Each backslash found after iStrPos ends a prefix, and any prefix that does not exist is
        ' created. The loop stops at the trailing backslash, when iStrPos equals the length.
        Do
            iStrPos = InStr(iStrPos + 1, strDirPath, "\")
            If iStrPos = 0 Then
                bNoMoreSlashes = True
                Exit Do
            End If
            OutFldr = Left$(strDirPath, iStrPos)
            If Not fso.FolderExists(OutFldr) Then fso.CreateFolder(OutFldr)     ' creates this Folder if it's not there
        Loop While iStrPos < Len(strDirPath)
        ' bNoMoreSlashes is set only when no backslash remains past the start point. For example,
        ' "\\srv\" alone returns False.
        If Not bNoMoreSlashes Then MakeDirPath = True
        fso = Nothing
        Exit Function
ErrHandler:
        Err.Clear()
    End Function
    ' Expiration Reports (narcs only)
    ' Unusual uses and unaccounted fors (narcs only) - includes security events and lock-related Events
    Private Sub AppendColumnCaptionsToNarcCsvReport(ByRef tStream As VB6TextStream, ndt As DataTable)
        ' Writes one comma-joined header line from the column captions. Values are not quoted, so
        ' a caption containing a comma shifts the following columns.
        Dim arrValues(ndt.Columns.Count - 1) As String
        Dim idx As Integer = 0
        For Each column As DataColumn In ndt.Columns
            arrValues(idx) = column.Caption
            idx += 1
        Next
        tStream.WriteLine(String.Join(",", arrValues))
    End Sub
    ''' <summary>
    ''' One comma-joined line per row, with values converted by ToString. The array is reused, and
    ''' every slot is overwritten for each row.
    ''' </summary>
    Private Sub AppendRecordsToNarcCsvReport(tStream As VB6TextStream, ndt As DataTable)
        Dim arrValues(ndt.Columns.Count - 1) As String
        For Each row As DataRow In ndt.Rows
            For i As Integer = 0 To ndt.Columns.Count - 1
                arrValues(i) = row.Item(i).ToString
            Next
            tStream.WriteLine(String.Join(",", arrValues))
        Next
    End Sub
    ''' <summary>
    ''' Creates the narc report file, overwriting any file of the same name, and returns its path
    ''' for later conversion or sending. sPath must end with a backslash. Example: UnusualUse as CSV
    ''' for report 12 gives "&lt;sPath&gt;Narcs_UnusualUse_&lt;yyMMdd&gt;_12.csv".
    ''' </summary>
    Private Function InitReport(ByRef textStream As VB6TextStream, reptype As REPORTTYPE, doctype As DOCTYPE, sRepID As String, sPath As String) As String
        Dim sReportName As String = ""
        Dim sExt As String = ""

        If doctype = DOCTYPE.Text Then
            sExt = "txt"
        Else
            sExt = "csv"
        End If

        If reptype = REPORTTYPE.UnaccountedFor Then
            sReportName = "Narcs_UnaccountedFor"
        ElseIf reptype = REPORTTYPE.UnusualUse Then
            sReportName = "Narcs_UnusualUse"
        ElseIf reptype = REPORTTYPE.Expiration Then
            sReportName = "Narcs_Expiring"
        Else
            sReportName = "Undefined"
        End If

        Dim sReportStreamPath As String = String.Format("{0}{1}_{2}_{3}.{4}", sPath, sReportName, Date.Now.ToString("yyMMdd"), sRepID, sExt)
        Dim fso As New VB6FileSystemObject
        textStream = fso.CreateTextFile(sReportStreamPath, True)  ' Overwrite
        fso = Nothing
        ' Text reports open the RTF group here, which AppendRtfClosingChar must close before the
        ' file is renamed to .rtf.
        If doctype = DOCTYPE.Text Then PrependWithRtfHeader(textStream)

        Return sReportStreamPath
    End Function
    ''' <summary>
    ''' Writes an Unaccounted For or Unusual Use event report and returns its path: an .rtf path for
    ''' text or the .csv path for CSV. Through datEnd it returns the InsertDate of the newest row it
    ''' wrote. Any failure is logged and returns "", which makes the caller skip sending and keep
    ''' its stored start time.
    ''' </summary>
    Private Function CreateNarcEventFile(reptype As REPORTTYPE, doctype As DOCTYPE, sRepID As String, sPath As String, datStart As Date, ByRef datEnd As Date, sTitle As String, bIncludeAll As Boolean)
        Dim myTextStream As New VB6TextStream
        Dim sReportStreamPath As String = ""
        ' Used both as the SQL TOP limit and as the truncation test; a result of exactly 60000
        ' rows is reported as truncated.
        Dim iReportLength As Integer = 60000     ' constrains length of report 
        Try
            sReportStreamPath = InitReport(myTextStream, reptype, doctype, sRepID, sPath)
            AppendTitleToNarcReport(reptype, myTextStream, sTitle)

            ' Rows come back oldest first, so when the limit cuts the list the oldest rows are
            ' kept, and the next report resumes just after the last one kept.
            Dim dt As DataTable = GetDataTable(MakeNarcEventReportSQL(reptype, bIncludeAll, datStart, iReportLength))
            Dim ColWidths() As Short = {22, 20, 9, 76, 15}

            If dt.Rows.Count = 0 Then
                myTextStream.WriteLine("*** No data to report ***" & sMyNewLine)
            Else
                If dt.Rows.Count = iReportLength Then
                    myTextStream.WriteLine("*** Report truncated; limited to " & iReportLength & " lines in length ***" & sMyNewLine)
                Else
                    If bIncludeAll Then
                        myTextStream.WriteLine("Report contains all available data." & sMyNewLine & sMyNewLine)
                    Else
                        myTextStream.WriteLine("Contains data reported since: " & ShowDate(datStart, True) & sMyNewLine & sMyNewLine)
                    End If
                End If
                ' Because the rows are in ascending InsertDate order, the last row is the newest
                ' one written. Its full timestamp, not the minute-only Event Date text, becomes
                ' the next start.
                datEnd = dt.Rows(dt.Rows.Count - 1)("InsertDate")    ' datEnd is returned following the last record & is used to determine the next report date
                dt.Columns.Remove("InsertDate")     ' it keeps the seconds that Event Date drops; no column of the report
                WriteDataTableToReport(dt, myTextStream, doctype, ColWidths)
            End If
            ' The stream must be closed before ConvertTxtToRtf renames the file. The Finally block
            ' then disposes the already-closed stream on every path.
            If doctype = DOCTYPE.Text Then
                AppendRtfClosingChar(myTextStream)
                myTextStream.Close()
                Return ConvertTxtToRtf(sReportStreamPath)
            Else
                myTextStream.Close()
                Return sReportStreamPath
            End If
        Catch ex As Exception
            LogThisIDE("CreateNarcEventFile error creating " & sReportStreamPath & ": " & vbNewLine & ex.ToString)
            Return ""
        Finally
            myTextStream.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Writes the three-band drug expiration report and returns its path, or "" after logging a
    ''' failure. This report has no start time: it always describes the current state, with the
    ''' bands split around today and a cutoff date.
    ''' </summary>
    Private Function CreateNarcExpirationFile(doctype As DOCTYPE, reportID As String, srcPath As String, title As String, daysNotice As Short, freq As Short) As String

        Dim myTextStream As New VB6TextStream
        Dim sReportStreamPath As String = ""
        Try
            ' generate the file
            sReportStreamPath = InitReport(myTextStream, REPORTTYPE.Expiration, doctype, reportID, srcPath)

            ' Example: RepFreq 1 and ExpirationNotice 30 give a cutoff 31 days from today. Because
            ' RepFreq is added as a number of days, a monthly definition (RepFreq 2 or more) adds
            ' only that many days.
            Dim targetDate As Date = DateAdd("d", freq + daysNotice, Date.Today)        ' set target date - expired and "expires soon"
            AppendTitleToNarcReport(REPORTTYPE.Expiration, myTextStream, title)
            Dim ds As DataTable
            Dim totRecsWritten As Integer = 0

            Dim ColWidths() As Short = {14, 22, 12, 76}

            ' Already expired
            ds = GetDataTable(MakeNarcExpirationSQL(REPORTSECTION.Expired, Date.Today))
            ' Captions are written only with the Expired band; the later bands pass False and add
            ' their rows beneath, so when Expired is empty the file has no caption line.
            totRecsWritten += ds.Rows.Count
            WriteDataTableToReport(ds, myTextStream, doctype, ColWidths)
            ' expiring soon
            ds = GetDataTable(MakeNarcExpirationSQL(REPORTSECTION.ExpireSoon, targetDate))            ' exp date cutoff is ~the end of next cycle
            totRecsWritten += ds.Rows.Count
            WriteDataTableToReport(ds, myTextStream, doctype, ColWidths, False)
            ' expiring later
            ds = GetDataTable(MakeNarcExpirationSQL(REPORTSECTION.ExpireLater, targetDate))
            totRecsWritten += ds.Rows.Count
            WriteDataTableToReport(ds, myTextStream, doctype, ColWidths, False)
            ' write something to the file in the case of no records selected
            If totRecsWritten = 0 Then
                ' The "no data" line appears only when all three bands were empty; otherwise an
                ' empty band just adds nothing.
                myTextStream.WriteLine("*** No data to report ***" & sMyNewLine)
            End If

            If doctype = DOCTYPE.Text Then
                AppendRtfClosingChar(myTextStream)
                myTextStream.Close()
                Return ConvertTxtToRtf(sReportStreamPath)
            Else
                myTextStream.Close()
                Return sReportStreamPath
            End If

        Catch ex As Exception
            LogThisIDE("CreateNarcExpirationFile error creating " & sReportStreamPath & ": " & vbNewLine & ex.ToString)
            Return ""
        Finally
            myTextStream.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Routes a table to the text writers, which pad columns to the given widths, or to the CSV
    ''' writers. An empty table writes nothing, not even captions.
    ''' </summary>
    Private Sub WriteDataTableToReport(ndt As DataTable, myTextStream As VB6TextStream, doctype As DOCTYPE, colWidth() As Short, Optional bWriteColCaptions As Boolean = True)
        If ndt.Rows.Count > 0 Then
            If doctype = DOCTYPE.Text Then
                If bWriteColCaptions Then AppendColumnCaptionsToNarcTxtReport(myTextStream, ndt, colWidth)
                AppendRecordsToNarcTxtReport(myTextStream, ndt, colWidth)
            Else
                If bWriteColCaptions Then AppendColumnCaptionsToNarcCsvReport(myTextStream, ndt)
                AppendRecordsToNarcCsvReport(myTextStream, ndt)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs a query over a fresh ODBC connection and returns the filled table, which remains usable
    ''' after the connection is disposed. On failure it logs the SQL and rethrows, so the caller's
    ''' Catch decides the result.
    ''' </summary>
    Private Function GetDataTable(sSQL As String) As DataTable
        Try
            Using conn As Odbc.OdbcConnection = New Odbc.OdbcConnection(SQLdbHandler.GetOdbcConnString())
                Dim ds As DataSet = New DataSet
                Dim da As OdbcDataAdapter = New OdbcDataAdapter(sSQL, conn)
                da.Fill(ds, "theTable")
                Return ds.Tables("theTable")
            End Using
        Catch ex As Exception
            LogThisIDE("GetDataTable FAILED on SQL ----> " & vbNewLine & "---> " & sSQL)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The width of one padded text line: a leading "|" plus each width and its closing "|". For
    ''' {22,20,9,76,15}: 1 + 142 + 5 = 148.
    ''' </summary>
    Private Function GetReportWidth(colWidth() As Short) As Integer
        Dim iColCnt As Integer = 1
        For Each iWidth As Short In colWidth
            iColCnt = iColCnt + iWidth + 1
        Next
        Return iColCnt
    End Function
    ''' <summary>
    ''' Throws when there are fewer widths than columns, so a query that adds a column must also
    ''' extend the caller's width array. Captions are centered and followed by a dashed rule of the
    ''' full line width.
    ''' </summary>
    Private Sub AppendColumnCaptionsToNarcTxtReport(ByRef tStream As VB6TextStream, ndt As DataTable, colWidth() As Short)
        If (colWidth.Count() < ndt.Columns.Count) Then Throw New IndexOutOfRangeException("Insufficient Count for column width array!")

        Dim iReportWidth As Integer = GetReportWidth(colWidth)
        Dim sResult As New System.Text.StringBuilder("|", iReportWidth)
        For i As Integer = 0 To ndt.Columns.Count - 1
            sResult.Append(PadString(ndt.Columns(i).Caption, colWidth(i), " ", 2))
            sResult.Append("|")
        Next

        tStream.WriteLine(sResult.ToString() & sMyNewLine)
        ' Padding an empty string with "-" yields a rule exactly as wide as the padded caption
        ' line above it.
        tStream.WriteLine(PadString("", CShort(iReportWidth), "-", 0) & sMyNewLine)                    ' "-----... Line
    End Sub
    ''' <summary>
    ''' Writes one "|"-separated line per row. Each value is left-aligned and cut or padded to its
    ''' column width, so the columns line up in the monospaced RTF font.
    ''' </summary>
    Private Sub AppendRecordsToNarcTxtReport(tStream As VB6TextStream, ndt As DataTable, colWidth() As Short)
        Dim sResult As New System.Text.StringBuilder(GetReportWidth(colWidth))
        For Each row As DataRow In ndt.Rows
            sResult.Clear()
            sResult.Append("|")
            For i As Integer = 0 To ndt.Columns.Count - 1
                sResult.Append(PadString(row.Item(i).ToString, colWidth(i), " ", 1))
                sResult.Append("|")
            Next

            tStream.WriteLine(sResult.ToString() & sMyNewLine)
        Next
    End Sub
    ''' <summary>
    ''' Builds the SQL for one expiration band of active drugs with a known expiration date. The
    ''' bands are before today, today through the cutoff inclusive, and after the cutoff, so every
    ''' such drug appears in exactly one band. The Last Report column joins the DrugLogs row with
    ''' the highest ID for the tag; the outer join keeps drugs that have no log row.
    ''' </summary>
    Private Function MakeNarcExpirationSQL(section As REPORTSECTION, cutoffDate As Date) As String
        Dim result As String = ""

        Select Case section
            Case REPORTSECTION.Expired
                ' This band compares against today and ignores cutoffDate.
                result = String.Format("SELECT 'EXPIRED' AS [Note], D.TagNumber as [Tag Number], ExpirationDate AS [Expiration Date], 
                    LockName+' * '+CurrentState AS [Last Report] FROM Drugs AS D
                LEFT OUTER JOIN (SELECT ID, TagNumber, LockName FROM DrugLogs) AS DL 
	                ON DL.TagNumber = D.TagNumber
	                AND DL.ID = (SELECT TOP 1 ID FROM DrugLogs
			                    WHERE DrugLogs.TagNumber = D.TagNumber 
			                    ORDER BY ID DESC)
                WHERE Active = 1 AND ExpirationDate IS NOT NULL AND ExpirationDate < '{0}'
                ORDER BY ExpirationDate", SQLdbHandler.DateToStringForDb(Date.Today))
            Case REPORTSECTION.ExpireSoon
                result = String.Format("SELECT 'Expires Soon' AS [Note], D.TagNumber as [Tag Number], ExpirationDate AS [Expiration Date], 
                    LockName+' * '+CurrentState AS [Last Report] FROM Drugs AS D
                LEFT OUTER JOIN (SELECT ID, TagNumber, LockName FROM DrugLogs) AS DL 
	                ON DL.TagNumber = D.TagNumber
	                AND DL.ID = (SELECT TOP 1 ID FROM DrugLogs
			                    WHERE DrugLogs.TagNumber = D.TagNumber 
			                    ORDER BY ID DESC)
                WHERE Active = 1 AND ExpirationDate IS NOT NULL AND ExpirationDate >= '{0}' AND ExpirationDate <= '{1}' ORDER BY ExpirationDate",
                                SQLdbHandler.DateToStringForDb(Date.Today), SQLdbHandler.DateToStringForDb(cutoffDate))
            Case REPORTSECTION.ExpireLater
                result = String.Format("SELECT 'ok' AS [Note], D.TagNumber as [Tag Number], ExpirationDate AS [Expiration Date], 
                    LockName+' * '+CurrentState AS [Last Report] FROM Drugs AS D
                LEFT OUTER JOIN (SELECT ID, TagNumber, LockName FROM DrugLogs) AS DL 
	                ON DL.TagNumber = D.TagNumber
	                AND DL.ID = (SELECT TOP 1 ID FROM DrugLogs
			                    WHERE DrugLogs.TagNumber = D.TagNumber 
			                    ORDER BY ID DESC)
                WHERE Active = 1 AND ExpirationDate IS NOT NULL AND ExpirationDate > '{0}'
                ORDER BY ExpirationDate", SQLdbHandler.DateToStringForDb(cutoffDate))
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Builds the event query over LockStatusArchive joined to Locks by serial number. The rows are
    ''' not restricted to the locks attached to the report. Tag Number is MoreData up to and
    ''' including its first space, Detail is the text after its first colon, and the raw InsertDate
    ''' column is kept last for the caller.
    ''' </summary>
    Private Function MakeNarcEventReportSQL(reptype As REPORTTYPE, bIncludeAll As Boolean, datStart As Date, iMaxRowCnt As Integer) As String
        Dim sColumns As String = "SUBSTRING(MoreData, 1, CHARINDEX(' ', MoreData, 1)) AS [Tag Number],CONVERT(VARCHAR, InsertDate, 0) AS [Event Date]," &
                                 "Flags AS [Reason],RIGHT(MoreData, LEN(MoreData) - CHARINDEX(':', MoreData, 1)) AS [Detail],LockName AS [Lock Name],InsertDate"
        Dim sFlags As String
        If reptype = REPORTTYPE.UnaccountedFor Then             ' see LockObj.cs::SendNarcEvent for the flags used here 
            sFlags = String.Format("LSA.LockSN = L.LockSN AND (Flags = '{0}' OR Flags = '{1}')", "Missing", "Tampered")
        Else
            sFlags = String.Format("LSA.LockSN = L.LockSN AND (Flags = '{0}' OR Flags = '{1}' OR Flags = '{2}')", "Broken", "Expired", "Lost")
        End If
        ' With IncludeAll the start time is ignored and all matching history is read, within the
        ' row limit.
        If Not bIncludeAll Then sFlags &= " AND InsertDate > '" & SQLdbHandler.DateToStringForDb(datStart) & "'"
        ' Ascending InsertDate order makes TOP keep the oldest events and makes the last row the
        ' newest, which CreateNarcEventFile relies on.
        Return String.Format("SELECT TOP {0} {1} FROM LockStatusArchive AS LSA, Locks AS L WHERE {2} ORDER BY InsertDate", iMaxRowCnt, sColumns, sFlags)
    End Function

    ''' <summary>
    ''' Produces and sends the narc reports for one definition, but only when it has a ReportNarc
    ''' row. Digits 4 to 9 of RepTypesFormats select the writer: 4 and 5 are Unaccounted For, 6 and
    ''' 7 Unusual Use, 8 and 9 Expiration, with even digits giving text and odd digits giving CSV.
    ''' </summary>
    Private Sub SendNarcReports(rsRep As ADORecordset, ByRef rsDest As ADORecordset, sSourcePath As String)
        Dim sql As String = "SELECT ExpirationNotice, NextStartTimeUnusualUse, NextStartTimeUnaccountedFor" &
                           " FROM ReportNarc WHERE RepID=" & rsRep.Fields("RepID").Value
        Using rsNarcs As ADORecordset = db.ExecuteQuery(sql)
            If Not rsNarcs.EOF Then
                Dim sRepScheme As String = ""  ' Report ByteScheme
                Dim sRepType As Short       ' Report Type (4-9)
                Dim sRepFile As String = ""
                Dim dStart As Date
                Dim dPrevEnd As Date
                Dim bSendOK As Boolean
                Dim iterQ As Short          ' transmittal iteration
                Dim bIncludeAll As Boolean
                Dim fso As New VB6FileSystemObject
                sRepScheme = CStr(rsRep.Fields("RepTypesFormats").Value)
                If rsRep.Fields("IncludeAll").Value Then bIncludeAll = True Else bIncludeAll = False
                For iterQ = 1 To sRepScheme.Length
                    sRepType = CShort(Mid$(sRepScheme, iterQ, 1))
                    ' Digits 0 to 3 belong to SendLockReports and are skipped here.
                    If sRepType > 3 Then
                        sRepFile = ""
                        Select Case sRepType
                            Case 4
                                dStart = CDate(rsNarcs.Fields("NextStartTimeUnaccountedFor").Value)
                                dPrevEnd = dStart
                                sMyNewLine = "\line"
                                sRepFile = CreateNarcEventFile(REPORTTYPE.UnaccountedFor, DOCTYPE.Text, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                            Case 5
                                dStart = CDate(rsNarcs.Fields("NextStartTimeUnaccountedFor").Value)
                                dPrevEnd = dStart
                                sMyNewLine = vbNewLine
                                sRepFile = CreateNarcEventFile(REPORTTYPE.UnaccountedFor, DOCTYPE.CSV, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                            Case 6
                                dStart = CDate(rsNarcs.Fields("NextStartTimeUnusualUse").Value)
                                dPrevEnd = dStart
                                sMyNewLine = "\line"
                                sRepFile = CreateNarcEventFile(REPORTTYPE.UnusualUse, DOCTYPE.Text, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                            Case 7
                                dStart = CDate(rsNarcs.Fields("NextStartTimeUnusualUse").Value)
                                dPrevEnd = dStart
                                sMyNewLine = vbNewLine
                                sRepFile = CreateNarcEventFile(REPORTTYPE.UnusualUse, DOCTYPE.CSV, rsRep.Fields("RepID").Value, sSourcePath, dStart, dPrevEnd, rsRep.Fields("RepTitle").Value, bIncludeAll)
                            ' The expiration writers have no start or end time, so dStart and
                            ' dPrevEnd are not set for these cases.
                            Case 8
                                sMyNewLine = "\line"
                                sRepFile = CreateNarcExpirationFile(DOCTYPE.Text, rsRep.Fields("RepID").Value, sSourcePath, rsRep.Fields("RepTitle").Value, CShort(rsNarcs.Fields("ExpirationNotice").Value), CShort(rsRep.Fields("RepFreq").Value))
                            Case 9
                                sMyNewLine = vbNewLine
                                sRepFile = CreateNarcExpirationFile(DOCTYPE.CSV, rsRep.Fields("RepID").Value, sSourcePath, rsRep.Fields("RepTitle").Value, CShort(rsNarcs.Fields("ExpirationNotice").Value), CShort(rsRep.Fields("RepFreq").Value))
                        End Select
                        If sRepFile <> "" Then
                            dPrevEnd = dPrevEnd.AddSeconds(1)     ' so all prior data is skipped on next report
                            ' Only the event report types store a new start time; expiration
                            ' reports save nothing and are regenerated in full on every run.
                            If sRepType = 4 OrElse sRepType = 5 Then
                                db.ExecuteSqlNonQuery(String.Format("UPDATE ReportNarc SET NextStartTimeUnaccountedFor='{0}' WHERE RepID={1}", SQLdbHandler.DateToStringForDb(dPrevEnd), rsRep.Fields("RepID").Value))
                            ElseIf sRepType = 6 OrElse sRepType = 7 Then
                                db.ExecuteSqlNonQuery(String.Format("UPDATE ReportNarc SET NextStartTimeUnusualUse='{0}' WHERE RepID={1}", SQLdbHandler.DateToStringForDb(dPrevEnd), rsRep.Fields("RepID").Value))
                            End If
                            bSendOK = True
                            rsDest.MoveFirst()
                            Do While Not rsDest.EOF
                                If Not TransmitFile(sRepFile, CStr(rsDest.Fields("DestType").Value), CStr(rsDest.Fields("DestAddress").Value), CStr(rsDest.Fields("DestName").Value), CStr(rsRep.Fields("RepTitle").Value)) Then
                                    bSendOK = False
                                End If
                                rsDest.MoveNext()
                            Loop
                            If bSendOK Then
                                Try
                                    fso.DeleteFile(fso.GetFile(sRepFile).Path)       'clean up
                                Catch ex As Exception
                                    LogThisIDE("Issue trying to delete eReport file after transmittal: " & ex.Message)
                                End Try
                            End If
                        End If
                    End If
                Next
                fso = Nothing
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Writes the title line for the narc report kinds. Audit and Temperature have no case here and
    ''' get no title line.
    ''' </summary>
    Private Sub AppendTitleToNarcReport(reptype As REPORTTYPE, ByRef myTextStream As VB6TextStream, sTitle As String)
        If reptype = REPORTTYPE.UnaccountedFor Then
            myTextStream.WriteLine("  ** Narcs - Unaccounted For **     eReport Title: " & sTitle & "    Created: " & ShowDate(Now(), True) & sMyNewLine)
        ElseIf reptype = REPORTTYPE.UnusualUse Then
            myTextStream.WriteLine("  ** Narcs - Unusual Use **     eReport Title: " & sTitle & "    Created: " & ShowDate(Now(), True) & sMyNewLine)
        ElseIf reptype = REPORTTYPE.Expiration Then
            myTextStream.WriteLine("  ** Narcs - Expiration **     eReport Title: " & sTitle & "    Created: " & ShowDate(Now(), True) & sMyNewLine)
        End If
    End Sub
    ''' <summary>
    ''' Writes the lock name, serial number, report title and creation time, then states the covered
    ''' period. Both lines end with sMyNewLine, which must already be set for the report format.
    ''' </summary>
    Private Sub CreateLockReportHeader(myTextStream As VB6TextStream, sLname As String, SerNum As String, sTitle As String, datStart As Date, bIncludeAll As Boolean)
        myTextStream.WriteLine("Lock: " & sLname & "    Serial Number: " & SerNum & "    eReport: " & sTitle & "    Created: " & ShowDate(Now(), True) & sMyNewLine)
        If bIncludeAll Then
            myTextStream.WriteLine("Report contains all reported data." & sMyNewLine & sMyNewLine)
        Else
            myTextStream.WriteLine("Contains data reported since: " & ShowDate(datStart, True) & sMyNewLine & sMyNewLine)
        End If
    End Sub
    Private Sub PrependWithRtfHeader(MyTS As VB6TextStream)
        ' Monospaced Courier New keeps the padded columns aligned. Paper 15840 x 12240 twips is 11
        ' x 8.5 inches landscape, margins of 720 twips are half an inch, and \fs16 sets 8-point
        ' text.
        MyTS.WriteLine("{\rtf\ansi\deff0{\fonttbl{\f0 Courier New;}}\pard\plain\landscape\paperw15840\paperh12240\margl720\margr720\margt720\margb720\fs16" & vbNewLine)
    End Sub
    ''' <summary>
    ''' Closes the group opened by "{\rtf" in PrependWithRtfHeader.
    ''' </summary>
    Private Sub AppendRtfClosingChar(MyTS As VB6TextStream)
        MyTS.WriteLine("}")
    End Sub
    ''' <summary>
    ''' Delegates to clsUpdate; the writers test bit value 4 of the result to recognize
    ''' multi-cabinet locks.
    ''' </summary>
    Public Function GetByteLockTypeFromSN(LSN As String) As Byte
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        Return upd.GetByteLockTypeFromSN(LSN)
    End Function

    ''' <summary>
    ''' Writes the audit table for one lock as RTF and returns the .rtf path, or "" after logging an
    ''' error. Through datEnd it returns the DateOfEntry of the first row, which is the newest
    ''' because GetSqlAudit sorts by RecordID descending. The file name uses the last 8 characters
    ''' of the serial number, so "ABC1234567890" gives "34567890_&lt;yyMMdd&gt;_A&lt;RepID&gt;.txt".
    ''' </summary>
    Public Function CreateAuditTextFile(SerNum As String, sRepID As String, sPath As String, datStart As Date, ByRef datEnd As Date, sTitle As String, bIncludeAll As Boolean) As String
        On Error GoTo ErrHandler
        Dim fso As New VB6FileSystemObject
        Dim tStream As VB6TextStream
        Dim sStreamPath As String = ""
        Dim sLockName As String = ""
        Dim sLname As String = ""
        Dim sUser As String = ""
        Dim sXacs As String = ""
        Dim sXnotes As String = ""
        Dim sTime As String = ""
        Dim outStatus As String = ""
        Dim sExtra As String = ""
        Dim rsGetEventData As New ADORecordset
        Dim iLname As Short = 20
        Dim iUser As Short = 20
        Dim iXacs As Short = 11
        Dim iXnotes As Short = 40
        Dim iExtra As Short = 20
        Dim iTime As Short = 22
        Dim bYesNo As Boolean
        Dim upd As New ZenteBex.lvupdate.clsUpdate

        ' Multi-cabinet locks drop the Event Notes column, and its 20 characters are added to
        ' Status, which becomes 60 wide.
        If GetByteLockTypeFromSN(SerNum) And 4 Then     ' is multicab
            bYesNo = True
            iXnotes = iXnotes + iExtra        ' append Yes No status column on to Status for multicab reports
        End If

        Dim bTooLong As Boolean
        Dim indx2 As Integer
        ' Truncation counting starts only when RecordCount exceeds this limit. After 600001 rows
        ' the loop writes a truncation notice and stops.
        Dim iMaxLength As Integer = 600000
        ' Create file stream 
        sStreamPath = Right$(SerNum, 8) & "_" & Date.Now.ToString("yyMMdd") & "_A" & sRepID & ".txt"
        sStreamPath = sPath & sStreamPath
        sLockName = upd.GetLockNameFromSN(SerNum)

        tStream = fso.CreateTextFile(sStreamPath, True)

        'Output Title information -- this becomes the reports prologue
        PrependWithRtfHeader(tStream)
        CreateLockReportHeader(tStream, sLockName, SerNum, sTitle, datStart, bIncludeAll)
        rsGetEventData = db.ExecuteQuery(GetSqlAudit(SerNum, bIncludeAll, datStart))
        ' grab data
        If Not rsGetEventData.EOF Then
            If rsGetEventData.RecordCount > iMaxLength Then
                bTooLong = True
                indx2 = 0
            End If
            datEnd = rsGetEventData.Fields("DateOfEntry").Value

            sLname = "|" & PadString("Lock Name", iLname, " ", 1) & "|"
            sUser = PadString("User Name", iUser, " ", 1) & "|"
            sXacs = PadString("Access Type", iXacs, " ", 1) & "|"
            sXnotes = PadString("Status", iXnotes, " ", 1) & "|"
            If bYesNo Then
                sExtra = ""
            Else
                sExtra = PadString("Event Notes", iExtra, " ", 1) & "|"
            End If
            sTime = PadString("Time of Event", iTime, " ", 1) & "|"
            tStream.WriteLine(sLname & sUser & sXacs & sXnotes & sExtra & sTime & sMyNewLine)
            ' The dashed rule always includes an Event Notes segment, so on multi-cabinet reports
            ' it is one column longer than the header line.
            tStream.WriteLine("|" & PadString("", iLname, "-", 1) & "|" & PadString("", iUser, "-", 1) & "|" & PadString("", iXacs, "-", 1) & "|" & PadString("", iXnotes, "-", 1) & "|" & PadString("", iExtra, "-", 1) & "|" & PadString("", iTime, "-", 1) & "|" & sMyNewLine)

            Do                          ' Create table body
                sLname = "|" & PadString(sLockName, iLname, " ", 1) & "|"
                sUser = PadString(rsGetEventData.Fields("UserName").Value, iUser, " ", 1) & "|"
                sXacs = PadString(rsGetEventData.Fields("TypeOfAccess").Value, iXacs, " ", 1) & "|"
                ' A status whose characters 6 to 9 are "revd", as in "TEMPRrevd…", has everything
                ' from character 10 onward passed through decodeString; other statuses are shown
                ' as stored.
                If Mid$(rsGetEventData.Fields("Status").Value, 6, 4) = "revd" Then
                    outStatus = decodeString(Mid$(rsGetEventData.Fields("Status").Value, 10))
                Else
                    outStatus = rsGetEventData.Fields("Status").Value
                End If
                sXnotes = PadString(outStatus, iXnotes, " ", 1) & "|"
                If bYesNo Then
                    sExtra = ""
                Else
                    outStatus = ""
                    If Not IsNull6(rsGetEventData.Fields("ExtraData").Value) Then
                        ' The stored marker "XYESX" is shown as "TBD", a non-empty value is shown
                        ' as is, and a null or empty value leaves the cell blank.
                        If rsGetEventData.Fields("ExtraData").Value = "XYESX" Then
                            outStatus = "TBD"        ' "TBD" for RxU, else actual multicab line Readings 
                        Else
                            If Len(rsGetEventData.Fields("ExtraData").Value) > 0 Then
                                outStatus = rsGetEventData.Fields("ExtraData").Value
                            End If
                        End If
                    End If
                    sExtra = PadString(outStatus, iExtra, " ", 1) & "|"

                End If
                sTime = PadString(ShowDate(rsGetEventData.Fields("DateOfEntry").Value, True, True), iTime, " ", 1) & "|"
                tStream.WriteLine(sLname & sUser & sXacs & sXnotes & sExtra & sTime & sMyNewLine)
                If bTooLong Then
                    indx2 += 1
                    If indx2 > iMaxLength Then
                        tStream.WriteLine("*** Report truncated to avoid exceeding max length ***" & sMyNewLine)
                        Exit Do
                    End If
                End If

                rsGetEventData.MoveNext()
                If rsGetEventData.EOF Then Exit Do
            Loop
        Else
            tStream.WriteLine("*** No data to report ***" & sMyNewLine)
        End If
        AppendRtfClosingChar(tStream)                   ' write RTF closing characters
        tStream.Close()
        tStream = Nothing
        rsGetEventData.Close()
        rsGetEventData = Nothing
        fso = Nothing
        upd = Nothing
        ' The stream must be closed first because the file is renamed rather than copied.
        CreateAuditTextFile = ConvertTxtToRtf(sStreamPath)  'return new RTF path delimited destination file name (use to send to email addresses)
        Exit Function
ErrHandler:
        LogThisIDE("CreateAuditTextFile error creating " & sStreamPath & ": " & Err.Number & ":" & Err.Description)       'adding path to this error message so the audit file may be found
        Err.Clear()
        ' Cleanup runs with errors ignored, since the stream may never have been opened when the
        ' failure happened.
        On Error Resume Next
        tStream.Close()
        tStream = Nothing
        fso = Nothing
        upd = Nothing
        CreateAuditTextFile = ""
    End Function
    ''' <summary>
    ''' Renames a closed .txt file to .rtf, deleting any existing .rtf of that name first, and
    ''' returns the new path. Every ".txt" in the path is replaced, not only the extension.
    ''' </summary>
    Private Function ConvertTxtToRtf(srcFilePath As String) As String
        ConvertTxtToRtf = Replace(srcFilePath, ".txt", ".rtf")
        If File.Exists(ConvertTxtToRtf) Then File.Delete(ConvertTxtToRtf)
        File.Move(srcFilePath, ConvertTxtToRtf)
    End Function

    ''' <summary>
    ''' The CSV form of the audit report. It has the same row selection, status decoding,
    ''' multi-cabinet column rule, truncation limit and datEnd result as CreateAuditTextFile, but no
    ''' padding or RTF markup, and it returns the .csv path unchanged.
    ''' </summary>
    Private Function CreateAuditCsvFile(SerNum As String, sRepID As String, sPath As String, datStart As Date, ByRef datEnd As Date, sTitle As String, bIncludeAll As Boolean) As String
        On Error GoTo ErrHandler
        Dim fso As New VB6FileSystemObject
        Dim tStream As VB6TextStream
        Dim sStreamPath As String = ""
        Dim sLockName As String = ""
        Dim sLname As String = ""
        Dim sUser As String = ""
        Dim sXacs As String = ""
        Dim sXnotes As String = ""
        Dim sTime As String = ""
        Dim outStatus As String = ""
        Dim sExtra As String = ""
        Dim rsGetEventData As New ADORecordset
        Dim bIsMulti As Boolean
        Dim iMaxLength As Integer
        Dim upd As New ZenteBex.lvupdate.clsUpdate

        If GetByteLockTypeFromSN(SerNum) And 4 Then     ' is multicab
            bIsMulti = True
        End If
        iMaxLength = 600000
        ' Create file stream 
        sStreamPath = Right$(SerNum, 8) & "_" & Date.Now.ToString("yyMMdd") & "_A" & sRepID & ".csv"
        sStreamPath = sPath & sStreamPath
        sLockName = upd.GetLockNameFromSN(SerNum)

        tStream = fso.CreateTextFile(sStreamPath, True)

        'Output Title information -- this becomes the reports prologue
        CreateLockReportHeader(tStream, sLockName, SerNum, sTitle, datStart, bIncludeAll)
        ' grab data
        Dim bTooLong As Boolean
        Dim indx2 As Integer
        rsGetEventData = db.ExecuteQuery(GetSqlAudit(SerNum, bIncludeAll, datStart))

        If Not rsGetEventData.EOF Then
            ' RecordCount is compared before the loop, so the counter only runs for result sets
            ' larger than the limit.
            If rsGetEventData.RecordCount > iMaxLength Then
                bTooLong = True
                indx2 = 0
            End If
            datEnd = rsGetEventData.Fields("DateOfEntry").Value

            sLname = "Lock Name,"
            sUser = "User Name" & ","
            sXacs = "Access Type" & ","
            sXnotes = "Status,"
            If bIsMulti Then
                sExtra = ""
            Else
                sExtra = "Event Notes,"
            End If
            sTime = "Time of Event"
            ' The header has no trailing sMyNewLine, unlike the prologue lines, so no blank line
            ' separates it from the data.
            tStream.WriteLine(sLname & sUser & sXacs & sXnotes & sExtra & sTime)

            Do              ' Create table body
                sLname = sLockName & ","
                sUser = rsGetEventData.Fields("UserName").Value & ","
                sXacs = rsGetEventData.Fields("TypeOfAccess").Value & ","

                If Mid$(rsGetEventData.Fields("Status").Value, 6, 4) = "revd" Then
                    outStatus = decodeString(Mid$(rsGetEventData.Fields("Status").Value, 10))
                Else
                    outStatus = rsGetEventData.Fields("Status").Value
                End If
                sXnotes = outStatus & ","
                If bIsMulti Then
                    sExtra = ""
                Else
                    outStatus = ""
                    If Not IsNull6(rsGetEventData.Fields("ExtraData").Value) Then
                        If rsGetEventData.Fields("ExtraData").Value = "XYESX" Then
                            outStatus = "TBD"
                        Else
                            If Len(rsGetEventData.Fields("ExtraData").Value) > 0 Then
                                outStatus = rsGetEventData.Fields("ExtraData").Value
                            End If
                        End If
                    End If
                    sExtra = outStatus & ","
                End If
                sTime = ShowDate(rsGetEventData.Fields("DateOfEntry").Value, True, True)
                tStream.WriteLine(sLname & sUser & sXacs & sXnotes & sExtra & sTime)
                If bTooLong Then
                    indx2 += 1
                    If indx2 > iMaxLength Then
                        tStream.WriteLine("*** Report truncated to avoid exceeding max length ***")
                        Exit Do
                    End If
                End If

                rsGetEventData.MoveNext()
                If rsGetEventData.EOF Then Exit Do
            Loop
        Else
            tStream.WriteLine("*** No data to report ***")
        End If
        tStream.Close()
        tStream = Nothing
        fso = Nothing
        rsGetEventData.Close()
        rsGetEventData = Nothing
        upd = Nothing
        CreateAuditCsvFile = sStreamPath
        Exit Function
ErrHandler:
        LogThisIDE("CreateAuditCsvFile Error: " & Err.Number & ":" & Err.Description)
        Err.Clear()
        On Error Resume Next
        tStream.Close()
        tStream = Nothing
        fso = Nothing
        upd = Nothing
        CreateAuditCsvFile = ""
    End Function

    ''' <summary>
    ''' Writes a temperature CSV for one lock in two sections: temperature-related log entries, then
    ''' the logged readings with limits and alarm state. Both sections share one row counter capped
    ''' near iMaxRows. datEnd ends as the later of the newest entry time and the newest LastRdgTime.
    ''' </summary>
    Private Function CreateTempCsvFile(SerNum As String, sRepID As String, sPath As String, datStart As Date, ByRef datEnd As Date, sTitle As String, bIncludeAll As Boolean) As String
        'this function collects records/fields in a manner appropriate for .csv file
        On Error GoTo ErrHandler
        Dim iMaxRows As Integer = 64000     ' represents ~16000 temp readings - limits length of file
        Dim cEventTime As String = ""
        Dim sExtra As String = ""           ' extraData - event notes
        Dim rsGetEventData As New ADORecordset
        Dim fso As New VB6FileSystemObject
        Dim tStream As VB6TextStream
        Dim outStatus As String = ""
        Dim iCreateIterator As Integer
        Dim sStreamPath As String = ""
        Dim ssql2 As String = ""
        Dim indx1 As Integer
        Dim sHiLim As String = ""
        Dim sLoLim As String = ""
        Dim sAlarm As String = ""
        Dim sTReadings As String = ""
        Dim datFRT As Date
        Dim indx8 As Integer
        Dim sName As String = ""
        Dim sTempUnit As String = ""
        Dim sTemp(,) As String


        ' Create file stream 
        sStreamPath = Right$(SerNum, 8) & "_" & Date.Now.ToString("yyMMdd") & "_T" & sRepID & ".csv"
        sStreamPath = sPath & sStreamPath       ' full path including filename
        sTempUnit = GetTempUnitFromSN(SerNum)
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        sName = upd.GetLockNameFromSN(SerNum)

        tStream = fso.CreateTextFile(sStreamPath, True)
        CreateLockReportHeader(tStream, sName, SerNum, sTitle, datStart, bIncludeAll)

        Dim bTooLong As Boolean

        ' Both queries keep StatusCode '07' entries whose status is a received temperature
        ' message, starts with "new" or contains "temper", newest first by RecordID.
        If bIncludeAll Then
            ssql2 = "SELECT Status, Username, ExtraData, DateOfEntry FROM EntryLog WHERE LockSN = '" & Replace(SerNum, "'", "''") &
                    "' AND StatusCode = '07' AND (Status LIKE 'TEMPRrevd%' OR Status LIKE 'new%' OR Status LIKE '%temper%') ORDER BY RecordID DESC"
        Else
            ssql2 = "SELECT Status, Username, ExtraData, DateOfEntry FROM EntryLog WHERE LockSN = '" & Replace(SerNum, "'", "''") &
                    "' AND StatusCode = '07' AND (Status LIKE 'TEMPRrevd%' OR Status LIKE 'new%' OR Status LIKE '%temper%') AND DateOfEntry > '" & SQLdbHandler.DateToStringForDb(datStart) & "' ORDER BY RecordID DESC"
        End If

        rsGetEventData = db.ExecuteQuery(ssql2)
        If Not rsGetEventData.EOF Then
            ' The first row is the newest entry because of the descending order; the reading
            ' section below can only raise this value.
            datEnd = rsGetEventData.Fields("DateOfEntry").Value
            tStream.WriteLine("Time of Entry,User Name,Event Detail,Event Notes")
            ' The loop also stops once bTooLong is set. That same flag prevents the reading
            ' section from starting when this section already used up the limit.
            While Not rsGetEventData.EOF And Not bTooLong
                cEventTime = ShowDate(rsGetEventData.Fields("DateOfEntry").Value, True)
                sName = rsGetEventData.Fields("UserName").Value
                If Mid$(rsGetEventData.Fields("Status").Value, 6, 4) = "revd" Then
                    outStatus = decodeString(Mid$(rsGetEventData.Fields("Status").Value, 10))
                Else
                    outStatus = rsGetEventData.Fields("Status").Value
                End If
                If IsNull6(rsGetEventData.Fields("ExtraData").Value) Then
                    sExtra = ""
                ElseIf rsGetEventData.Fields("ExtraData").Value = "XYESX" Then
                    sExtra = "TBD"
                Else
                    sExtra = rsGetEventData.Fields("ExtraData").Value
                End If

                tStream.WriteLine(cEventTime & "," & sName & "," & outStatus & "," & sExtra)
                rsGetEventData.MoveNext()
                indx1 += 1
                If indx1 > iMaxRows Then bTooLong = True
            End While
            tStream.WriteLine("")
        Else
            tStream.WriteLine("No data to report in this section")
        End If
        rsGetEventData.Close()

        ' Without IncludeAll, TempLog rows are selected by LastRdgTime, so a row that began before
        ' datStart is still returned and its older readings are trimmed below.
        If bIncludeAll Then      ' write all temp data to file 
            ssql2 = "SELECT * FROM TempLog WHERE LockSN='" & Replace(SerNum, "'", "''") & "' ORDER BY LastRdgTime DESC"
        Else        ' write data only since last report datetime 
            ssql2 = "SELECT * FROM TempLog WHERE LockSN='" & Replace(SerNum, "'", "''") & "' AND LastRdgTime > '" & datStart & "' ORDER BY LastRdgTime DESC"
        End If

        rsGetEventData = db.ExecuteQuery(ssql2)
        If Not rsGetEventData.EOF Then
            ' A newer reading than the newest log entry moves datEnd forward; if the log section
            ' was empty, datEnd still holds the caller's start value at this point.
            If rsGetEventData.Fields("LastRdgTime").Value > datEnd Then datEnd = rsGetEventData.Fields("LastRdgTime").Value
            tStream.WriteLine("Time of Reading,Temperature (" & sTempUnit & "),High Limit,Low Limit,Alarming")
            Do While Not rsGetEventData.EOF And Not bTooLong
                datFRT = rsGetEventData.Fields("FirstRdgTime").Value
                sTReadings = rsGetEventData.Fields("Readings").Value
                ' Drops readings taken before datStart, advancing FirstRdgTime to the first
                ' reading that is kept.
                If Not bIncludeAll Then TrimRecValsToRange(datFRT, sTReadings, rsGetEventData.Fields("RdgPeriod").Value, datStart)
                upd.FillArrayTemp(sTemp, sTempUnit, datFRT, sTReadings, rsGetEventData.Fields("RdgPeriod").Value)

                If rsGetEventData.Fields("TempAlarm").Value = True Then sAlarm = "YES" Else sAlarm = "No"
                sHiLim = upd.FormatToTenths(ConvertTempFromTo(rsGetEventData.Fields("HighLimitK").Value, "K", sTempUnit))
                sLoLim = upd.FormatToTenths(ConvertTempFromTo(rsGetEventData.Fields("LowLimitK").Value, "K", sTempUnit))
                iCreateIterator = UBound(sTemp)

                ' Rows are written from the highest array index down to 0, so the readings within
                ' each TempLog row run from the end of the array back to its start.
                For indx8 = iCreateIterator To 0 Step -1
                    tStream.WriteLine(sTemp(indx8, 0) & "," & sTemp(indx8, 1) & "," & sHiLim & "," & sLoLim & "," & sAlarm)
                Next
                rsGetEventData.MoveNext()
                ' The counter grows by the array's upper bound, so each row of readings counts as
                ' one fewer than the number of readings written.
                indx1 += iCreateIterator
                If indx1 > iMaxRows Then bTooLong = True
            Loop
        Else
            tStream.WriteLine("No data to report in this section")
        End If
        If bTooLong Then tStream.WriteLine("*** Report truncated to avoid exceeding max length ***")
        tStream.Close()
        tStream = Nothing
        fso = Nothing
        rsGetEventData.Close()
        rsGetEventData = Nothing
        upd = Nothing
        CreateTempCsvFile = sStreamPath        ' path is returned for send process
        Exit Function
ErrHandler:
        CreateTempCsvFile = ""
        LogThisIDE("CreateTempCsvFile Error: " & Err.Number & ":" & Err.Description)
        Err.Clear()
        On Error Resume Next
        tStream.Close()
        tStream = Nothing
        fso = Nothing
        upd = Nothing
        CreateTempCsvFile = ""
    End Function

    ''' <summary>
    ''' Writes the temperature report for one lock as RTF: a two-column table (time and text) that
    ''' merges the temperature log entries with the individual readings into one newest-first
    ''' sequence. It returns the .rtf path, or "" after logging an error. Through datEnd it returns
    ''' the time of the newest item from either source.
    ''' </summary>
    Private Function CreateTempTextFile(SerNum As String, sRepID As String, sPath As String, datStart As Date, ByRef datEnd As Date, sTitle As String, bIncludeAll As Boolean) As String
        On Error GoTo ErrHandler
        Dim rsGetEventData As New ADORecordset
        Dim rsED As New ADORecordset    ' for EventData
        Dim fso As New VB6FileSystemObject
        Dim tStream As VB6TextStream
        Dim sCol0 As String = ""
        Dim sCol1 As String = ""
        Dim sTempUnit As String = ""
        Dim iCol0 As Short = 20
        Dim iCol1 As Short = 90
        Dim iMaxRows As Integer = 600000     ' limits length of file
        Dim indx1 As Integer                ' row counter for txt file
        Dim sHiLim As String = ""
        Dim sLoLim As String = ""
        Dim sAlarm As String = ""
        ' The same file name as the CSV form except for the extension; the file becomes .rtf on
        ' conversion.
        Dim sStreamPath As String = Right$(SerNum, 8) & "_" & Date.Now.ToString("yyMMdd") & "_T" & sRepID & ".txt"
        sStreamPath = sPath & sStreamPath
        Dim sName As String = ""
        Dim ssql2 As String = ""
        Dim ssql As String = ""
        Dim indx5 As Integer
        Dim dtLastTempEnd As Date
        Dim dtLastED As Date
        Dim bTooLong As Boolean
        Dim sTemp(,) As String
        Dim upd As New ZenteBex.lvupdate.clsUpdate

        sTempUnit = GetTempUnitFromSN(SerNum)
        sName = upd.GetLockNameFromSN(SerNum)

        tStream = fso.CreateTextFile(sStreamPath, True)
        PrependWithRtfHeader(tStream)
        CreateLockReportHeader(tStream, sName, SerNum, sTitle, datStart, bIncludeAll)

        ' Both queries run newest first, which the merge below depends on.
        If bIncludeAll Then        ' write all recorded temp data since eReport def was created
            ssql = $"SELECT Status, ExtraData, DateOfEntry FROM EntryLog WHERE LockSN='{Replace(SerNum, "'", "''")}' AND StatusCode='07'" &
                   " AND (Status LIKE 'TEMPRrevd%' OR Status LIKE 'new%' OR Status LIKE '%temper%') ORDER BY DateOfEntry DESC, RecordID DESC"
            ssql2 = $"SELECT * FROM TempLog WHERE LockSN='{Replace(SerNum, "'", "''")}' ORDER BY LastRdgTime DESC"
        Else        ' only data recorded since last report
            ssql = $"SELECT Status, ExtraData, DateOfEntry FROM EntryLog WHERE LockSN ='{Replace(SerNum, "'", "''")}' AND StatusCode='07'" &
                   $" AND (Status LIKE 'TEMPRrevd%' OR Status LIKE 'new%' OR Status LIKE '%temper%') AND DateOfEntry>'{SQLdbHandler.DateToStringForDb(datStart)}' ORDER BY DateOfEntry DESC, RecordID DESC"
            ssql2 = $"SELECT * FROM TempLog WHERE LockSN='{Replace(SerNum, "'", "''")}' AND LastRdgTime > '{CStr(datStart)}' ORDER BY LastRdgTime DESC"
        End If
        rsED = db.ExecuteQuery(ssql)
        rsGetEventData = db.ExecuteQuery(ssql2)

        If Not rsGetEventData.EOF Then
            ' Loads the newest TempLog row: the readings array, the limits and the alarm text. It
            ' sets indx5 to the top of the array and dtLastTempEnd to the time of that newest
            ' reading.
            Call GetTlValuesFromRec(sTemp, sTempUnit, rsGetEventData, sAlarm, sHiLim, sLoLim, indx5, dtLastTempEnd, datStart, bIncludeAll)
        End If

        If Not rsED.EOF Then dtLastED = rsED.Fields("DateOfEntry").Value

        ' A lock with neither log entries nor readings for the period gets only the "no data"
        ' line.
        If Not (rsED.EOF And rsGetEventData.EOF) Then     ' both EOF should never occur b/c of entity creation event
            sCol0 = "|" & PadString("Event Time", iCol0, " ", 2) & "|"
            sCol1 = PadString("Event Data", iCol1, " ", 2) & "|"
            tStream.WriteLine(sCol0 & sCol1 & sMyNewLine)
            sCol0 = "|" & PadString("", iCol0, "-", 1) & "|"
            sCol1 = PadString("", iCol1, "-", 1) & "|"
            tStream.WriteLine(sCol0 & sCol1 & sMyNewLine)

            ' A source with no rows leaves its date at the Date default, so the other source's
            ' newest time wins. With neither, the block is skipped and datEnd is untouched.
            If dtLastTempEnd > dtLastED Then        ' greater time determines this report's last data's time
                datEnd = dtLastTempEnd
            Else
                datEnd = dtLastED
            End If
            ' A descending merge. Readings are written while they are at least as new as the
            ' pending log entry, or once the log is exhausted. Then log entries are written while
            ' they are at least as new as the pending reading. On equal times the reading is
            ' written first.
            Do While Not (rsGetEventData.EOF And rsED.EOF) And Not bTooLong
                ' print temp data for newer or equal time, or if eventlogdata is completed
                Do While Not rsGetEventData.EOF And (dtLastTempEnd >= dtLastED Or rsED.EOF) And Not bTooLong
                    ' A reading value containing "*" is written as it stands, without the unit,
                    ' limits or alarm text.
                    sCol0 = Format6(sTemp(indx5, 0), "mm/dd/yyyy h:mmam/pm")
                    If InStr(sTemp(indx5, 1), "*") > 0 Then
                        sCol1 = sTemp(indx5, 1)
                    Else
                        sCol1 = "Temp Rdg: " & sTemp(indx5, 1) & sTempUnit
                        sCol1 = sCol1 & ", Limits: " & sLoLim & " to " & sHiLim & sAlarm
                    End If
                    sCol0 = "|" & PadString(sCol0, iCol0, " ", 1) & "|"
                    sCol1 = PadString(sCol1, iCol1, " ", 1) & "|"
                    tStream.WriteLine(sCol0 & sCol1 & sMyNewLine)
                    ' The walk goes down the array; after index 0, the next TempLog row is loaded
                    ' and resets indx5 and dtLastTempEnd.
                    indx5 -= 1
                    If indx5 < 0 Then
                        rsGetEventData.MoveNext()
                        If Not rsGetEventData.EOF Then
                            Call GetTlValuesFromRec(sTemp, sTempUnit, rsGetEventData, sAlarm, sHiLim, sLoLim, indx5, dtLastTempEnd, datStart, bIncludeAll)
                        End If
                    Else
                        ' The time of the next reading to print, compared against dtLastED to
                        ' decide when to switch to log entries.
                        dtLastTempEnd = CDate6(sTemp(indx5, 0))         ' tracks when the alternating sequence should change
                    End If
                    indx1 += 1
                    If indx1 > iMaxRows Then bTooLong = True
                Loop

                ' The same status decoding and "XYESX" handling as the audit reports, with the
                ' note appended to the status text after "; Note: ".
                Do While Not rsED.EOF And (dtLastED >= dtLastTempEnd Or rsGetEventData.EOF) And Not bTooLong
                    sCol0 = ShowDate(rsED.Fields("DateOfEntry").Value, True)
                    If Mid$(rsED.Fields("Status").Value, 6, 4) = "revd" Then
                        sCol1 = decodeString(Mid$(rsED.Fields("Status").Value, 10))
                    Else
                        sCol1 = rsED.Fields("Status").Value
                    End If
                    If Not IsNull6(rsED.Fields("ExtraData").Value) Then
                        If rsED.Fields("ExtraData").Value = "XYESX" Then
                            sCol1 = sCol1 & "; Note: TBD"
                        ElseIf Len(rsED.Fields("ExtraData").Value) > 0 Then
                            sCol1 = sCol1 & "; Note: " & rsED.Fields("ExtraData").Value
                        End If
                    End If

                    sCol0 = "|" & PadString(sCol0, iCol0, " ", 1) & "|"
                    sCol1 = PadString(sCol1, iCol1, " ", 1) & "|"
                    tStream.WriteLine(sCol0 & sCol1 & sMyNewLine)
                    rsED.MoveNext()
                    ' After the last log entry, dtLastED keeps its old value, and rsED.EOF lets
                    ' the reading loop run to completion.
                    If Not rsED.EOF Then dtLastED = rsED.Fields("DateOfEntry").Value

                    indx1 += 1
                    If indx1 > iMaxRows Then bTooLong = True

                Loop
            Loop
        Else
            tStream.WriteLine("*** No data to report ***" & sMyNewLine)
        End If
        If bTooLong Then tStream.WriteLine("*** Report truncated to avoid exceeding max length ***" & sMyNewLine)

        AppendRtfClosingChar(tStream)                   ' write RTF closing characters
        tStream.Close()
        tStream = Nothing
        fso = Nothing
        rsED.Close()
        rsED = Nothing
        rsGetEventData.Close()
        rsGetEventData = Nothing
        upd = Nothing
        CreateTempTextFile = ConvertTxtToRtf(sStreamPath)
        Exit Function
ErrHandler:
        LogThisIDE("CreateTempTextFile Error: " & Err.Number & ":" & Err.Description)
        Err.Clear()
        On Error Resume Next
        tStream.Close()
        tStream = Nothing
        fso = Nothing
        upd = Nothing
        CreateTempTextFile = ""
    End Function

    ''' <summary>
    ''' Drops readings taken before datStart from one TempLog row. The readings string holds
    ''' 4-character entries spaced iPeriod minutes apart, starting at datFRT. Example: FRT 10:00,
    ''' start 10:25 and period 10 give a difference of 25, which rounds up to 3 entries. That
    ''' removes 12 characters and moves FRT to 10:30.
    ''' </summary>
    Private Sub TrimRecValsToRange(ByRef datFRT As Date, ByRef sReadings As String, iPeriod As Short, datStart As Date)
        Dim indx As Integer
        Dim iDiff As Integer
        On Error GoTo ErrHandler

        ' A row that starts at or after datStart is already wholly in range and is left unchanged.
        If datFRT >= datStart Then   ' go no further
            Exit Sub
        Else
            iDiff = DateDiff("n", datFRT, datStart)     ' difference in minutes between log FRT & report's datStart
            indx = iDiff \ iPeriod
            ' Whole-minute ceiling: an exact multiple, such as a 20-minute difference with period
            ' 10, drops only 2 entries, and the new FRT then equals datStart.
            If iDiff / iPeriod > iDiff \ iPeriod Then indx += 1 ' +1 if logged reading's FRT is before report starts building with a new reading
            sReadings = Mid$(sReadings, indx * 4 + 1)            ' trimmed reading values string to start with first in-range reading
            datFRT = DateAdd("n", indx * iPeriod, datFRT)
        End If
        Exit Sub
' A zero iPeriod raises division by zero before either ByRef value is changed, so the row is
' reported untrimmed.
ErrHandler:
        LogThisIDE("Error in TrimRecValsToRange: " & Err.Number & " " & Err.Description)
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Loads the current TempLog row into the caller's state. It fills the readings array, trimmed
    ''' to datStart unless bIncludeAll is set. It also formats the limits with the unit appended,
    ''' sets the alarm suffix, points iTLidx at the top of the array, and sets datTL to the time
    ''' stored there.
    ''' </summary>
    Private Sub GetTlValuesFromRec(ByRef aryTemp(,) As String, sTempUnit As String, rsTL As ADORecordset, ByRef sAlarming As String, ByRef sHiLim As String, ByRef sLoLim As String, ByRef iTLidx As Integer, ByRef datTL As Date, datStart As Date, bIncludeAll As Boolean)
        Dim datFRT As Date = rsTL.Fields("FirstRdgTime").Value
        Dim sReadings As String = rsTL.Fields("Readings").Value
        If Not bIncludeAll Then Call TrimRecValsToRange(datFRT, sReadings, rsTL.Fields("RdgPeriod").Value, datStart)
        Dim upd As New ZenteBex.lvupdate.clsUpdate
        upd.FillArrayTemp(aryTemp, sTempUnit, datFRT, sReadings, rsTL.Fields("RdgPeriod").Value)

        If rsTL.Fields("TempAlarm").Value = True Then
            sAlarming = " -ALARMING"
        Else
            sAlarming = ""
        End If
        ' The limits are stored in kelvin and converted to the lock's unit before being shown to
        ' tenths.
        sHiLim = upd.FormatToTenths(ConvertTempFromTo(rsTL.Fields("HighLimitK").Value, "K", sTempUnit)) & sTempUnit
        sLoLim = upd.FormatToTenths(ConvertTempFromTo(rsTL.Fields("LowLimitK").Value, "K", sTempUnit)) & sTempUnit
        ' The top index holds the newest reading, which matches the newest-first merge in
        ' CreateTempTextFile.
        iTLidx = UBound(aryTemp)
        datTL = CDate6(aryTemp(iTLidx, 0))
    End Sub
    ''' <summary>
    ''' Reads a 4-character hex value with the low byte first, as hundredths of a kelvin, and
    ''' returns degrees Celsius. Example: "1C72" gives 28 + 114 × 256 = 29212, which is 292.12 K, or
    ''' 18.97 °C.
    ''' </summary>
    Public Function HexKtoFloatC(sK As String) As Single
        Dim sLow As String
        Dim sHi As String
        sLow = Left$(sK, 2)
        sHi = Right$(sK, 2)
        HexKtoFloatC = (Val("&H" & sLow & "&") + Val("&H" & sHi & "&") * 256) / 100 - 273.15
    End Function
    ''' <summary>
    ''' The same decoding as HexKtoFloatC, followed by a Celsius-to-Fahrenheit conversion.
    ''' </summary>
    Public Function HexKtoFloatF(sK As String) As Single
        HexKtoFloatF = ConvertTempFromTo(HexKtoFloatC(sK), "C", "F")
    End Function

    ''' <summary>
    ''' Fits a string to exactly iNumChar characters. A Nothing string counts as empty, and a longer
    ''' string is cut to its leading characters. Mode 0 pads on the left (right-aligned), mode 1
    ''' pads on the right (left-aligned), and any other value centers the string. Only the first
    ''' character of sPadChar is used.
    ''' </summary>
    Public Function PadString(sPadString As String, iNumChar As Short, sPadChar As String, sPadEnd0L1R2C As Short) As String
        Dim lenToPad As Integer
        sPadString = If(sPadString, String.Empty)
        If sPadString.Length >= iNumChar Then Return Left$(sPadString, iNumChar)
        If sPadEnd0L1R2C = 0 Then
            Return sPadString.PadLeft(iNumChar, CChar(sPadChar))
        ElseIf sPadEnd0L1R2C = 1 Then
            Return sPadString.PadRight(iNumChar, CChar(sPadChar))
        Else                    ' center the string in the available space
            ' The arithmetic is done in Double and rounded to even when assigned. Example: "abc"
            ' in 10 gives 3.5 + 3 = 6.5, which rounds to 6, so the result is 3 spaces, "abc", then
            ' 4 spaces.
            lenToPad = (iNumChar - sPadString.Length) / 2 + sPadString.Length
            Return sPadString.PadLeft(lenToPad, CChar(sPadChar)).PadRight(iNumChar, CChar(sPadChar))
        End If
    End Function
    ''' <summary>
    ''' Builds the audit query for one lock: unarchived entries joined to their session's lock
    ''' serial, excluding StatusCode '1C', with the highest RecordID first. The writers rely on that
    ''' order to take the first row as the newest.
    ''' </summary>
    Private Function GetSqlAudit(rgLSN As String, bIncludeAll As Boolean, datStart As Date) As String
        If bIncludeAll Then
            Return $"SELECT EL.*, ELH.SessionID FROM EntryLogHistory as ELH, EntryLog as EL" &
                    " WHERE Archived=0 AND ELH.LockSN='" & Replace(rgLSN, "'", "''") & "' AND EL.SessionID=ELH.SessionID AND StatusCode <> '1C' ORDER BY EL.RecordID DESC"
        End If
        ' datStart is compared as an exclusive lower bound. Together with the one second added
        ' before it is saved, this keeps already reported entries out of the next report.
        Return $"SELECT EL.*, ELH.SessionID FROM EntryLogHistory as ELH, EntryLog as EL" &
                $" WHERE Archived=0 AND ELH.LockSN='{Replace(rgLSN, "'", "''")}' AND EL.SessionID=ELH.SessionID" &
                $" AND DateOfEntry > '{CStr(datStart)}' AND StatusCode <> '1C' ORDER BY EL.RecordID DESC"
    End Function
End Module
