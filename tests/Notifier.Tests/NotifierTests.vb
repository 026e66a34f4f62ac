''' <summary>The Notifier's jobs, one test each, through modMain's own routines against the SQL Server stand-in.</summary>
Public Class NotifierTests : Implements IClassFixture(Of NotifierDb)
    Private Const Lsn As String = "0000A1B2C3D4E5F6"
    Private ReadOnly db As NotifierDb
    Private ReadOnly crypt As New ZenteBex.lvCred.clsCrypt()

    Public Sub New(fixture As NotifierDb)
        db = fixture
        For Each t In {"Notifications", "NotificationsArchive", "NotifiedRecipDevice", "RecipDevice", "Recipients", "LockRecip",
                       "LockStatus", "LockStatusArchive", "EntryLog", "EntryLogHistory", "ServiceProviders", "ReportDef",
                       "ReportDestination", "Destination", "ReportLock", "ReportNarc", "Locks"}
            NotifierDb.Exec("DELETE FROM " & t)
        Next
        NotifierDb.Exec("DELETE FROM DbKeys WHERE DbKeyName IN ('NotifierPing', 'NBDUE', 'LSBDUE', 'NXDUE', 'EFI_Init', 'EFI_ImportFolder', 'EFI_LogFolder', 'DoingEFI', 'LastLSB')")
        ' The responder that 020 frmMsgServiceConfig adds when the Notifier settings first open.
        NotifierDb.Exec("INSERT INTO Recipients (RecipName, Notes, NotifyOf, Deleted) Values('LockView App','This *responder* can display popups in LockView if alerts occur while the application is open', 'OYTABX(05)UM', 1)")
        Dim jc As New ZenteBex.JColDLL.jCollection
        jc.qi("Alerts").qi("Global").i = 0
        jc.qi("Alerts").qi("BreakIn").i = 1
        For lvl = 1 To 3
            jc.qi("Alerts").qi("AlertRepeats").qi("TimesLevel" & lvl).i = If(lvl = 1, 2, 0)
            jc.qi("Alerts").qi("AlertRepeats").qi("MinsLevel" & lvl).i = 5
        Next
        NotifierDb.Exec("INSERT INTO Locks (LockSN, LockName, JCObject, DrawerAlarm, Reader_KBD, Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA, LatchConfig) VALUES (?, 'Front Cabinet', ?, 0, 0, 0, 0, 0, 0, 0)", Lsn, jc.dumpString())
    End Sub

    ''' <summary>A LockStatus row for the lock; returns its StatusID.</summary>
    Private Shared Function AddStatus(status As String, flags As String) As Integer
        NotifierDb.Exec("INSERT INTO LockStatus (LockSN, InsertDate, OverdueTime, AjarPeriod, Breakin, CurrTemp, MinTemp, MaxTemp, BatteryState, MoreData, Status, Flags) VALUES (?, GETDATE(), DATEADD(yy, 1, GETDATE()), 0, 0, 29815, 0, 0, 0, '', ?, ?)", Lsn, status, flags)
        Return CInt(NotifierDb.Scalar("SELECT MAX(StatusID) FROM LockStatus"))
    End Function

    ''' <summary>A responder available all week for alert type B, with one device.</summary>
    Private Shared Sub AddResponder(deviceType As String, deviceNumber As String)
        NotifierDb.Exec("INSERT INTO Recipients (RecipName, Availability, AvailableNow, Notes, Deleted, [Global], NotifyLevel, NotifyOf) VALUES ('Ann', ?, 0, '', 0, 1, 1, 'B')",
                        "xx" & String.Concat(Enumerable.Repeat("00001440xx", 6)) & "00001440")
        NotifierDb.Exec("INSERT INTO RecipDevice (RecipID, DeviceType, DeviceNumber, DeviceActive) VALUES (?, ?, ?, 1)",
                        CInt(NotifierDb.Scalar("SELECT MAX(RecipID) FROM Recipients")), deviceType, deviceNumber)
    End Sub

    ''' <summary>An open break-in alert, due since ten minutes ago.</summary>
    Private Shared Sub AddDueAlert(status As String)
        NotifierDb.Exec("INSERT INTO Notifications (StatusID, FirstSent, Subject, Body, RepeatTime, Status, AlertMore) VALUES (?, GETDATE(), 'LockView Alert: Unauthorized Entry', 'Lock: Front Cabinet reported unauthorized entry', DATEADD(mi, -10, GETDATE()), ?, 'B')",
                        AddStatus("OK", ""), status)
    End Sub

    Private Sub AddSmtpProvider(port As Integer)
        Dim jc As New ZenteBex.JColDLL.jCollection
        jc.qi("SmtpHost").st = "127.0.0.1"
        jc.qi("SmtpPort").st = CStr(port)
        jc.qi("Timeout").i = 5
        jc.qi("FromAddress").st = "notifier@example.com"
        jc.qi("fromName").st = "LockView Notifier"
        jc.qi("EncryptType").st = "NONE"
        jc.qi("AuthMethod").st = "AUTODETECT"
        NotifierDb.Exec("INSERT INTO ServiceProviders (ProviderName, ProviderType, LoginName, LoginPW, MiscObj, URL) VALUES ('SMTP Server', 'SMTP', '', ?, ?, '')",
                        crypt.encrypt_password(""), jc.dumpString())
    End Sub

    Private Shared Function Text(sql As String, ParamArray args() As Object) As String
        Return Convert.ToString(NotifierDb.Scalar(sql, args))
    End Function

    <Fact>
    Public Sub StartedNotifierWritesItsHeartbeat()
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Notifier.exe") & """") With {.UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Try
                Dim deadline = Date.Now.AddSeconds(60)
                Do Until CInt(NotifierDb.Scalar("SELECT COUNT(*) FROM DbKeys WHERE DbKeyName='NotifierPing'")) > 0 OrElse Date.Now > deadline OrElse p.HasExited
                    Thread.Sleep(1000)
                Loop
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        Assert.True(CDate(NotifierDb.Scalar("SELECT DbKeyDate FROM DbKeys WHERE DbKeyName='NotifierPing'")) > Date.Now.AddMinutes(-2))
    End Sub

    <Fact>
    Public Sub BreakInReportedByALockBecomesANotification()
        Dim sid = AddStatus("NEW", "fj")
        Assert.True(modMain.DoYourThing())
        Dim subjects = Text("SELECT Subject FROM Notifications WHERE StatusID=?", sid) & Text("SELECT Subject FROM NotificationsArchive WHERE StatusID=?", sid)
        Assert.Equal("LockView Alert: Unauthorized Entry", subjects)
        Assert.Equal("Alerts: Breakin", Text("SELECT Status FROM LockStatus WHERE StatusID=?", sid))
        Assert.Equal(1, CInt(NotifierDb.Scalar("SELECT COUNT(*) FROM EntryLog WHERE LockSN=? AND Status='LockView Alert: Unauthorized Entry SENT'", Lsn)))
    End Sub

    <Fact>
    Public Sub DueAlertIsMailedToTheResponderThroughSmtp()
        Using smtp As New SmtpSink
            AddSmtpProvider(smtp.Port)
            AddResponder("Email", "ann@example.com")
            AddDueAlert("REPEATL1T2M5L2T0M0L3T0M0")
            Assert.True(modMain.DoYourThing())
            Dim mail As String = Nothing
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Contains("Subject: LockView Alert: Unauthorized Entry", mail)
            Assert.Contains("ann@example.com", mail)
        End Using
        Assert.Equal("100", Text("SELECT Msg_Response_STATUS FROM NotifiedRecipDevice WHERE DeviceNumber='ann@example.com'"))
        Assert.Equal("REPEATL1T1M5L2T0M0L3T0M0", Text("SELECT Status FROM Notifications"))
    End Sub

    <Fact>
    Public Sub DueAlertIsPostedToTheSmsServiceAsXml()
        Using sms As New HttpSink("<TELEMESSAGE><RESPONSE><MESSAGE_ID>M7</MESSAGE_ID><MESSAGE_KEY>K7</MESSAGE_KEY><RESPONSE_STATUS>100</RESPONSE_STATUS><RESPONSE_STATUS_DESC>OK</RESPONSE_STATUS_DESC></RESPONSE></TELEMESSAGE>")
            NotifierDb.Exec("INSERT INTO ServiceProviders (ProviderName, ProviderType, LoginName, LoginPW, MiscObj, URL) VALUES ('TeleMessage', 'SMS', 'acct', ?, '', ?)",
                            crypt.encrypt_password("secret"), sms.Url)
            AddResponder("SMS", "5551234")
            AddDueAlert("REPEATL1T1M5L2T0M0L3T0M0")
            Assert.True(modMain.DoYourThing())
            Dim post As String = Nothing
            Assert.True(sms.Bodies.TryTake(post, 10000))
            Dim xml = XDocument.Parse(post)
            Assert.Equal("SMS", xml.Descendants("DEVICE_TYPE").Single().Attribute("DEVICE_TYPE").Value)
            Assert.Equal("5551234", xml.Descendants("DEVICE_VALUE").Single().Value)
            Assert.Equal("secret", xml.Descendants("PASSWORD").Single().Value)
            Assert.Equal("LockView Alert: Unauthorized Entry", xml.Descendants("SUBJECT").Single().Value)
        End Using
        Assert.Equal("M7", Text("SELECT Message_ID FROM NotifiedRecipDevice WHERE DeviceNumber='5551234'"))
        Assert.Equal("100", Text("SELECT Msg_Response_STATUS FROM NotifiedRecipDevice WHERE DeviceNumber='5551234'"))
    End Sub

    <Fact>
    Public Sub ClearedBreakInSendsTheTerminatedMessageByMailAndSms()
        Using smtp As New SmtpSink, sms As New HttpSink("<TELEMESSAGE><RESPONSE><MESSAGE_ID>M8</MESSAGE_ID><MESSAGE_KEY>K8</MESSAGE_KEY><RESPONSE_STATUS>100</RESPONSE_STATUS><RESPONSE_STATUS_DESC>OK</RESPONSE_STATUS_DESC></RESPONSE></TELEMESSAGE>")
            AddSmtpProvider(smtp.Port)
            NotifierDb.Exec("INSERT INTO ServiceProviders (ProviderName, ProviderType, LoginName, LoginPW, MiscObj, URL) VALUES ('TeleMessage', 'SMS', 'acct', ?, '', ?)",
                            crypt.encrypt_password("secret"), sms.Url)
            AddResponder("Email", "ann@example.com")
            NotifierDb.Exec("INSERT INTO RecipDevice (RecipID, DeviceType, DeviceNumber, DeviceActive) VALUES (?, 'SMS', '5551234', 1)", CInt(NotifierDb.Scalar("SELECT MAX(RecipID) FROM Recipients")))
            AddStatus("NEW", "fj")
            Assert.True(modMain.DoYourThing())
            AddStatus("NEW", "")
            Assert.True(modMain.DoYourThing())
            Dim mails As New List(Of String), posts As New List(Of String), item As String = Nothing
            While smtp.Messages.TryTake(item, 5000)
                mails.Add(item)
            End While
            While sms.Bodies.TryTake(item, 1000)
                posts.Add(item)
            End While
            Assert.Equal({"LockView Alert: Unauthorized Entry", "Unauthorized Entry Alert TERMINATED"},
                         mails.Select(Function(m) m.Split(ChrW(10)).Single(Function(l) l.StartsWith("Subject: ")).Substring(9).TrimEnd(ChrW(13))))
            Assert.Equal({"LockView Alert: Unauthorized Entry", "Unauthorized Entry Alert TERMINATED"},
                         posts.Select(Function(p) XDocument.Parse(p).Descendants("SUBJECT").Single().Value))
        End Using
        Assert.Equal("SQUELCH", Text("SELECT Status FROM NotificationsArchive"))
    End Sub

    <Fact>
    Public Sub ResponderWithoutAnAddressIsRecordedAsFailed()
        Using smtp As New SmtpSink
            AddSmtpProvider(smtp.Port)
            AddResponder("Email", "")
            AddDueAlert("REPEATL1T2M5L2T0M0L3T0M0")
            Assert.True(modMain.DoYourThing())
            Assert.False(smtp.Messages.TryTake(Nothing, 2000))
        End Using
        Assert.Equal("0", Text("SELECT Msg_Response_STATUS FROM NotifiedRecipDevice"))
        Assert.Contains("no recipients", Text("SELECT Msg_Response_DESC FROM NotifiedRecipDevice"))
    End Sub

    <Fact>
    Public Sub UnreachableSmtpServerIsRecordedAndTheAlertRetried()
        Dim closed As New TcpListener(IPAddress.Loopback, 0)
        closed.Start()
        Dim port = CType(closed.LocalEndpoint, IPEndPoint).Port
        closed.Stop()
        AddSmtpProvider(port)
        AddResponder("Email", "ann@example.com")
        AddDueAlert("REPEATL1T2M0L2T0M0L3T0M0")
        Assert.True(modMain.DoYourThing())
        Thread.Sleep(1500)
        Assert.True(modMain.DoYourThing())
        Assert.Equal(2, CInt(NotifierDb.Scalar("SELECT COUNT(*) FROM NotifiedRecipDevice WHERE Msg_Response_STATUS='0'")))
        Assert.NotEqual("", Text("SELECT MAX(Msg_Response_DESC) FROM NotifiedRecipDevice"))
    End Sub

    ''' <summary>An audit report 'Nightly' of the lock, due since five minutes ago, for the email destination boss@example.com; returns its RepID.</summary>
    Private Shared Function AddDueReport() As Integer
        NotifierDb.Exec("INSERT INTO EntryLogHistory (SessionID, DateTimeRead, Archived, LockSN, LockName) VALUES ('S1', GETDATE(), 0, ?, 'Front Cabinet')", Lsn)
        NotifierDb.Exec("INSERT INTO EntryLog (SessionID, LockSN, UserName, TypeofAccess, AccessCodeUsed, Status, StatusCode, ExtraData, DateOfEntry, TimeOfEntry) VALUES ('S1', ?, 'jdoe', 'PIN', 'N/A', 'Opened', '00', '', GETDATE(), GETDATE())", Lsn)
        NotifierDb.Exec("INSERT INTO ReportDef (RepTitle, RepTypesFormats, RepFreq, IncludeAll, TargetDay, TargetTime, RepDue, Notes) VALUES ('Nightly', '1', 0, 1, 0, 3, DATEADD(mi, -5, GETDATE()), '')")
        Dim repId = CInt(NotifierDb.Scalar("SELECT MAX(RepID) FROM ReportDef"))
        NotifierDb.Exec("INSERT INTO Destination (DestName, DestType, DestAddress) VALUES ('Boss', 'E', 'boss@example.com')")
        NotifierDb.Exec("INSERT INTO ReportDestination (RepID, DestID) VALUES (?, ?)", repId, CInt(NotifierDb.Scalar("SELECT MAX(DestID) FROM Destination")))
        NotifierDb.Exec("INSERT INTO ReportLock (RepID, LockSN, NextStartTimeAudit, NextStartTimeTemp) VALUES (?, ?, DATEADD(d, -1, GETDATE()), DATEADD(d, -1, GETDATE()))", repId, Lsn)
        Return repId
    End Function

    ''' <summary>The text of the mail's attachment.</summary>
    Private Shared Function AttachedText(mail As String) As String
        Dim lines = mail.Substring(mail.IndexOf("content-disposition: attachment", StringComparison.OrdinalIgnoreCase)).Split(ChrW(10)).Select(Function(l) l.TrimEnd(ChrW(13)))
        Return Encoding.UTF8.GetString(Convert.FromBase64String(String.Concat(lines.SkipWhile(Function(l) l <> "").Skip(1).TakeWhile(Function(l) l <> ""))))
    End Function

    <Fact>
    Public Sub DueReportIsMailedAsACsvAttachment()
        Dim repId = AddDueReport()
        Using smtp As New SmtpSink
            AddSmtpProvider(smtp.Port)
            modReportGen.SendReports()
            Dim mail As String = Nothing
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Contains("Subject: eReport Nightly", mail)
            Assert.Contains(Lsn.Substring(8) & "_" & Date.Now.ToString("yyMMdd") & "_A" & repId & ".csv", mail)
            Assert.Contains("Front Cabinet,jdoe,PIN,Opened,", AttachedText(mail))
        End Using
        Assert.True(CDate(NotifierDb.Scalar("SELECT RepDue FROM ReportDef")) > Date.Now)
    End Sub

    <Fact>
    Public Sub DueReportWithOnlyAnSmsProviderIsPostedToTheSmsService()
        Dim repId = AddDueReport()
        Using sms As New HttpSink("<TELEMESSAGE><RESPONSE><MESSAGE_ID>M9</MESSAGE_ID><MESSAGE_KEY>K9</MESSAGE_KEY><RESPONSE_STATUS>100</RESPONSE_STATUS><RESPONSE_STATUS_DESC>OK</RESPONSE_STATUS_DESC></RESPONSE></TELEMESSAGE>")
            NotifierDb.Exec("INSERT INTO ServiceProviders (ProviderName, ProviderType, LoginName, LoginPW, MiscObj, URL) VALUES ('TeleMessage', 'SMS', 'acct', ?, '', ?)",
                            crypt.encrypt_password("secret"), sms.Url)
            modReportGen.SendReports()
            Dim post As String = Nothing
            Assert.True(sms.Bodies.TryTake(post, 10000))
            Dim xml = XDocument.Parse(post)
            Assert.Equal("eReport Nightly", xml.Descendants("SUBJECT").Single().Value)
            Assert.Equal("boss@example.com", xml.Descendants("DEVICE_VALUE").Single().Value)
            Assert.Equal(Lsn.Substring(8) & "_" & Date.Now.ToString("yyMMdd") & "_A" & repId & ".csv", xml.Descendants("FILE_NAME").Single().Value)
            Assert.Contains("Front Cabinet,jdoe,PIN,Opened,", xml.Descendants("FILE_DATA_RAW").Single().Value)
        End Using
    End Sub

    <Fact>
    Public Sub NarcReportStartsItsNextRunAfterItsNewestEvent()
        Dim repId = AddDueReport()
        Dim eventTime As New Date(2024, 1, 5, 10, 5, 30)
        NotifierDb.Exec("UPDATE ReportDef SET RepTypesFormats='5', IncludeAll=0")
        NotifierDb.Exec("INSERT INTO ReportNarc (RepID, ExpirationNotice, NextStartTimeUnusualUse, NextStartTimeUnaccountedFor) VALUES (?, 30, ?, ?)", repId, eventTime.Date, eventTime.Date)
        NotifierDb.Exec("INSERT INTO LockStatusArchive (StatusID, LockSN, InsertDate, OverdueTime, AjarPeriod, Breakin, BatteryState, MoreData, Status, Flags) VALUES (1, ?, ?, ?, 0, 0, 0, 'T12 x: seal', '', 'Missing')", Lsn, eventTime, eventTime)
        Using smtp As New SmtpSink
            AddSmtpProvider(smtp.Port)
            Assert.True(modMain.DoYourThing())
            Dim mail As String = Nothing
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.EndsWith("T12 ,Jan  5 2024 10:05AM,Missing, seal,Front Cabinet" & Environment.NewLine, AttachedText(mail))
        End Using
        Assert.True(CDate(NotifierDb.Scalar("SELECT NextStartTimeUnaccountedFor FROM ReportNarc")) > eventTime)
    End Sub

    <Fact>
    Public Sub TemperatureCsvReportListsTheTemperatureDataViews()
        AddDueReport()
        Dim jc As New ZenteBex.JColDLL.jCollection
        jc.qi("TempLock").i = 1
        NotifierDb.Exec("UPDATE Locks SET JCObject=?, AudioVolume=50, TiltSensitivity=50, Voltage=0", jc.dumpString())
        NotifierDb.Exec("UPDATE ReportDef SET RepTypesFormats='3', IncludeAll=0")
        NotifierDb.Exec("INSERT INTO EntryLog (SessionID, LockSN, UserName, TypeofAccess, AccessCodeUsed, Status, StatusCode, DateOfEntry, TimeOfEntry) VALUES ('S1', ?, 'jdoe', 'N/A', 'N/A', ?, '07', GETDATE(), GETDATE())",
                        Lsn, "TEMPRrevd" & crypt.encrypt_password("Temperature data viewed"))
        Using smtp As New SmtpSink
            AddSmtpProvider(smtp.Port)
            Assert.True(modMain.DoYourThing())
            Dim mail As String = Nothing
            Assert.True(smtp.Messages.TryTake(mail, 10000))
            Assert.Contains(",jdoe,Temperature data viewed,", AttachedText(mail))
        End Using
    End Sub

    <Fact>
    Public Sub EmployeeCsvInTheImportFolderBecomesUsers()
        Dim import = Path.Combine(db.Folder, "import")
        Directory.CreateDirectory(import)
        modMain.SetDbKeyValue("EFI_ImportFolder", import)
        modMain.SetDbKeyValue("EFI_LogFolder", db.Folder)
        NotifierDb.Exec("DELETE FROM UserGroup")
        NotifierDb.Exec("DELETE FROM UserDef")
        File.WriteAllLines(Path.Combine(import, "staff.csv"), {
            "User Name,Full Name,Company,CREDENTIAL**,Credential Type,Facility Code,Card Number,Card Format,Supervisor,Passage,2nd PIN",
            "jdoe,John Doe,Acme,123456,PIN,,,,N,N,",
            "asmith,Ann Smith,Acme,654321,PIN,,,,Y,N,"})
        modEFI.DoEFI()
        Assert.Equal(2, CInt(NotifierDb.Scalar("SELECT COUNT(*) FROM UserDef WHERE ModifyUser='EF Import' AND Deleted=0")))
        Assert.Equal(crypt.EncryptCredType("654321", "EA"), Text("SELECT PIN FROM UserDef WHERE Username='asmith'"))
        Assert.Equal(9, CInt(NotifierDb.Scalar("SELECT SuperLevel FROM UserDef WHERE Username='asmith'")))
        Assert.Empty(Directory.GetFiles(import))
        Assert.Single(Directory.GetFiles(Path.Combine(import, "ImportArchive")))
    End Sub

    <Fact>
    Public Sub FileThatIsNotAnImportFileIsSetAsideWithAnAlert()
        Dim import = Path.Combine(db.Folder, "import")
        Directory.CreateDirectory(import)
        modMain.SetDbKeyValue("EFI_ImportFolder", import)
        File.WriteAllLines(Path.Combine(import, "notes.csv"), {"Name,PIN", "jdoe,123456"})
        modEFI.DoEFI()
        Assert.Single(Directory.GetFiles(Path.Combine(import, "ImportError")))
        Assert.Contains("file format is incorrect", Text("SELECT Body FROM Notifications WHERE StatusID=?", modMain.SPECIAL_ID.EFI))
        Assert.Equal("False", modMain.GetDbKeyValue("DoingEFI"))
    End Sub

    <Fact>
    Public Sub LogPassTurnsLockLogsIntoEntryLogRows()
        Const logLsn As String = "LVU0310000000009" ' a 150 Series lock
        Dim pin = crypt.EncryptCredType("1111", "EA")
        Dim logFile = Path.Combine(Path.GetDirectoryName(GetIniFilePath()), "lvUpdate.log")
        Dim logStart = If(File.Exists(logFile), New FileInfo(logFile).Length, 0)
        NotifierDb.Exec("DELETE FROM lsLog")
        NotifierDb.Exec("DELETE FROM lsLocks WHERE LockSN = ? OR RecordType = 79", logLsn)
        NotifierDb.Exec("DELETE FROM UserDef WHERE UserName = 'ann'")
        NotifierDb.Exec("INSERT INTO lsLocks (RecordType, LockSN, LockWas, WasTime, PollTime, UpdateTime) VALUES (1, ?, '*', GETDATE(), GETDATE(), GETDATE())", logLsn)
        NotifierDb.Exec("INSERT INTO Locks (LockSN, JCObject, LockName, LockType, DrawerAlarm, LatchConfig, AudioVolume, TiltSensitivity, Voltage, Reader_KBD, Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA) VALUES (?, '*', 'Back Door', 'U', 0, 0, 50, 50, 0, 1, 0, 0, 0, 0)", logLsn)
        NotifierDb.Exec("INSERT INTO UserDef (DTRID, UserName, PIN, PINType, FullName, Company, PassageMode, SuperLevel, PINbased, DualPIN, CreateDateTime, CreateUser, Deleted) " &
                        "VALUES (0, 'ann', ?, 'EA', 'Ann', 'Acme', 0, 1, 1, '', GETDATE(), 'test', 0)", pin)
        NotifierDb.Exec("INSERT INTO lsLog (lockSN, changeSeed, eventID, eventWhen, eventWhat, eventActor, eventTarget, eventMore, Ready) VALUES (?, 7, 1, DATEADD(mi, -9, GETDATE()), '0A', '', '', '', 1)", logLsn)
        NotifierDb.Exec("INSERT INTO lsLog (lockSN, changeSeed, eventID, eventWhen, eventWhat, eventActor, eventTarget, eventMore, Ready) VALUES (?, 7, 2, DATEADD(mi, -8, GETDATE()), '90', ?, '', '', 1)", logLsn, pin)
        ' Two ticks in a row: the second tick's work runs while the first tick's log thread is at work.
        Assert.True(modMain.DoYourThing())
        Assert.True(modMain.DoYourThing())
        Dim deadline = Date.Now.AddSeconds(60)
        Do Until CInt(NotifierDb.Scalar("SELECT COUNT(*) FROM lsLog")) + CInt(NotifierDb.Scalar("SELECT COUNT(*) FROM lsLocks WHERE RecordType = 79")) = 0 OrElse Date.Now > deadline
            Thread.Sleep(500)
        Loop
        Thread.Sleep(1000)
        Assert.Equal("Connection made.", Text("SELECT Status FROM EntryLog WHERE LockSN = ? AND Status LIKE 'Connection%'", logLsn))
        Assert.Equal("ann", Text("SELECT UserName FROM EntryLog WHERE LockSN = ? AND Status = 'Access granted.'", logLsn))
        Dim logged As String
        Using s As New FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), r As New StreamReader(s)
            s.Seek(logStart, SeekOrigin.Begin)
            logged = r.ReadToEnd()
        End Using
        Assert.DoesNotContain("No database selected", logged)
        Assert.DoesNotContain("Unable to connect", logged)
        Assert.DoesNotContain("Unsupported database", logged)
    End Sub

    <Fact>
    Public Sub DueLockServiceBounceGoesThroughTheServiceHost()
        Dim host = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LockService")
        Dim mark = Path.Combine(db.Folder, "restarted")
        Directory.CreateDirectory(host)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "XYNTService.exe"), Path.Combine(host, "XYNTService.exe"), True)
        File.WriteAllLines(Path.Combine(host, "XYNTService.ini"), {"[Settings]", "ProcCount=1", "[Process0]", "CommandLine=/usr/bin/touch " & mark})
        modMain.SetDbKeyDate("LSBDUE", Date.Now.AddMinutes(-1))
        Assert.True(modMain.DoYourThing())
        Dim deadline = Date.Now.AddSeconds(20)
        Do Until File.Exists(mark) OrElse Date.Now > deadline
            Thread.Sleep(500)
        Loop
        Assert.True(File.Exists(mark))
        Assert.True(CDate(NotifierDb.Scalar("SELECT DbKeyDate FROM DbKeys WHERE DbKeyName='LSBDUE'")) > Date.Now)
        Assert.Equal(1, CInt(NotifierDb.Scalar("SELECT COUNT(*) FROM DbKeys WHERE DbKeyName='LastLSB'")))
    End Sub

    <Theory>
    <InlineData("REPEATL1T2M5L2T1M10L3T1M30", 1, "REPEATL1T1M5L2T1M10L3T1M30")>
    <InlineData("REPEATL1T1M5L2T1M10L3T1M30", 1, "REPEATL1T0M5L2T1M10L3T1M30")>
    <InlineData("REPEATL1T0M5L2T0M10L3T1M30", 3, "COMPLETE")>
    Public Sub RepeatLevelCountsDownAndCompletesAfterLevelThree(status As String, level As Integer, expected As String)
        Assert.Equal(expected, modMain.SetRepeatLevelTimes(status, CShort(level)))
    End Sub

    <Fact>
    Public Sub ExhaustedLevelPassesToTheNext()
        Assert.Equal("REPEATL1T0M5L2T0M10L3T1M30", modMain.SetRepeatLevelTimes("REPEATL1T0M5L2T1M10L3T1M30", 2, "0"))
        Assert.Equal(2, modMain.GetCurrentNotifyLevel("REPEATL1T0M5L2T1M10L3T1M30"))
        Assert.Equal(0, modMain.GetCurrentNotifyLevel("SQUELCH"))
        Assert.Equal(10, modMain.GetLevelRepeatVal("REPEATL1T2M5L2T1M10L3T1M30", 2, "M"))
    End Sub
End Class
