''' <summary>
''' LockServ's start form on a thread of its own with its message loop, as LockServ.exe runs it: its
''' Load opens the TCP server (clsTcpServer) on a free port of 127.0.0.1 for all the tests, and the
''' viewers that a sync opens come up on its thread. Its timer stays off: the quit it acts on would
''' end the server that the tests share (ByeFromThisMachineQuitsTheServer reads the flag instead).
''' </summary>
Public Class ServerFixture
    Public ReadOnly Port As Integer

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        LockServTests.PointAtTestDatabase()
        Dim shown As New ManualResetEventSlim
        Dim t As New Thread(Sub()
                                Dim f As New frmStart() With {.tcpPort = Port}
                                f.tmrMain.Enabled = False
                                AddHandler f.Shown, Sub() shown.Set()
                                Application.Run(f)
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Assert.True(shown.Wait(30000), "LockServ's start form did not come up")
    End Sub
End Class

''' <summary>A client of the lock server: reads its lines, sends commands ended by CR.</summary>
Public Class LsClient
    Implements IDisposable
    Public ReadOnly Sock As Socket
    Private ReadOnly received As New StringBuilder

    Public Sub New(port As Integer)
        Sock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Sock.Connect(IPAddress.Loopback, port)
        Sock.ReceiveTimeout = 5000
    End Sub

    Public Sub Send(st As String)
        Sock.Send(Encoding.ASCII.GetBytes(st))
    End Sub

    ''' <summary>Reads until text holding want has come, and returns all of it.</summary>
    Public Function WaitFor(want As String) As String
        Dim buf(1023) As Byte
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        While received.ToString.IndexOf(want, StringComparison.Ordinal) < 0
            If DateTime.Now > until Then Throw New TimeoutException("No """ & want & """ in: " & received.ToString)
            Dim n As Integer = Sock.Receive(buf)
            If n = 0 Then Throw New SocketException(10054)
            received.Append(Encoding.ASCII.GetString(buf, 0, n))
        End While
        Dim all As String = received.ToString
        Dim cut As Integer = all.IndexOf(want, StringComparison.Ordinal) + want.Length
        received.Remove(0, cut)
        Return all.Substring(0, cut)
    End Function

    ''' <summary>The rest of the line that starts with prefix.</summary>
    Public Function LineAfter(prefix As String) As String
        WaitFor(prefix)
        Return WaitFor(vbCrLf).TrimEnd()
    End Function

    Public Sub Login()
        WaitFor("--" & vbCrLf)
        Send("LV" & vbCr)
        WaitFor("OK" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Sock.Close()
    End Sub
End Class

Public Class LockServTests
    Implements IClassFixture(Of ServerFixture)
    Private ReadOnly port As Integer

    Public Sub New(f As ServerFixture)
        port = f.Port
    End Sub

    ''' <summary>A lock link in the slot table under sn, as clsSyncMem makes one for a lock.</summary>
    Private Shared Function AddLockSlot(sn As String) As Socket
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim far As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        far.Connect(CType(l.LocalEndpoint, IPEndPoint))
        Dim near As Socket = l.AcceptSocket()
        l.Stop()
        Dim sm As New clsSyncMem(New clsLockProc, clsRevSockComm.newRevSockComm(near, "TEST-LINK"))
        sm.theLock = sn
        Return far
    End Function

    ''' <summary>
    ''' The DSN LockView5-Main as setup registers it (stubs/SqlServer/setup.sh with unixODBC, the SQL
    ''' Server stand-in on 127.0.0.1,14330, database LockView) and as LockView keeps it: its details in
    ''' the registry, its name and encoded password in Config.ini. 022's update reaches it through ODBC.
    ''' Set once, before LockServ starts, as an install sets it: LockServ's threads read them all along,
    ''' and under Mono a write of Config.ini while one of them reads it fails (a sharing violation).
    ''' </summary>
    Friend Shared Sub PointAtTestDatabase()
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")
            k.SetValue("LockView5-Main", "SQL Server")
        End Using
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\LockView5-Main")
            k.SetValue("Server", "127.0.0.1,14330")
            k.SetValue("Database", "LockView")
            k.SetValue("LastUser", "lockview")
            k.SetValue("Trusted_Connection", "No")
        End Using
        ZenteBex.lvSysParamUtil.clsSysParamUtil.SetIni("DSN", "LockView5-Main")
        ZenteBex.lvSysParamUtil.clsSysParamUtil.SetDatabasePassword("LockView5-Main", New ZenteBex.lvCred.clsCrypt().encrypt_password("lockview"))
    End Sub

    ''' <summary>Runs sql through 019's jsql with @@sn and the values as @@p1, @@p2, ...</summary>
    Private Shared Sub DoSql(sql As String, sn As String, ParamArray vals() As Object)
        Using db As jsql = newJSQL(ConnectString2)
            db.startCommand(sql)
            db.addParam("@@sn", sn)
            For i As Integer = 0 To vals.Length - 1
                db.addParam("@@p" & (i + 1).ToString, vals(i))
            Next
            db.doCmd()
        End Using
    End Sub

    <Fact>
    Public Sub ClientIsGreetedAndLogsIn()
        Dim q As New clsQueue(Of clsServQueueInfo).reader(mainServQueue)
        Using c As New LsClient(port)
            Assert.StartsWith("LS", c.WaitFor(vbCrLf))
            c.Login()
            Dim msgs As New List(Of String)
            Dim until As DateTime = DateTime.Now.AddSeconds(5)
            While Not msgs.Contains("CONNECT") AndAlso DateTime.Now < until
                If q.anyData() Then msgs.Add(q.read().msg) Else Thread.Sleep(20)
            End While
            Assert.Contains(msgs, Function(m) m.StartsWith("HELLO:"))
            Assert.Contains("CONNECT", msgs)
        End Using
    End Sub

    <Fact>
    Public Sub LockGoesToOneClientAtATime()
        Using link As Socket = AddLockSlot("0123456789ABCDEF"), a As New LsClient(port), b As New LsClient(port)
            a.Login()
            b.Login()
            a.Send("T:0123456789ABCDEF" & vbCr)
            Assert.Equal("YOURS", a.LineAfter("T:"))
            b.Send("T:0123456789ABCDEF" & vbCr)
            Assert.Equal("BUSY", b.LineAfter("T:"))
            a.Send("T" & vbCr)
            Assert.Equal("RELEASED", a.LineAfter("T:"))
            b.Send("T:0123456789ABCDEF" & vbCr)
            Assert.Equal("YOURS", b.LineAfter("T:"))
        End Using
    End Sub

    <Fact>
    Public Sub UnknownLockIsGone()
        Using c As New LsClient(port)
            c.Login()
            c.Send("T:FEDCBA9876543210" & vbCr)
            Assert.Equal("GONE", c.LineAfter("T:"))
        End Using
    End Sub

    <Fact>
    Public Sub TimeIsTheServersClock()
        Using c As New LsClient(port)
            c.Login()
            c.Send("#TIME" & vbCr)
            Dim t As DateTime = DateTime.Parse(c.LineAfter("#TIME IS "))
            Assert.InRange((DateTime.Now - t).TotalSeconds, -5, 5)
        End Using
    End Sub

    <Fact>
    Public Sub ByeFromThisMachineQuitsTheServer()
        Using c As New LsClient(port)
            c.Login()
            c.Send("#BYE" & vbCr)
            c.WaitFor("#OK" & vbCrLf)
            Dim until As DateTime = DateTime.Now.AddSeconds(5)
            While Not quitRequested AndAlso DateTime.Now < until
                Thread.Sleep(20)
            End While
            Assert.True(quitRequested)
        End Using
    End Sub

    <Fact>
    Public Sub RelayWithExpectedTokenBecomesALockLink()
        SyncLock frmStart.expectedUsbTokens
            frmStart.expectedUsbTokens("QUJDRA==") = DateTime.Now
        End SyncLock
        Using r As New LsClient(port)
            r.WaitFor("--" & vbCrLf)
            r.Send("USBTOKEN=QUJDRA==" & vbCr & "USB-COM7:relay" & vbCr)
            Dim until As DateTime = DateTime.Now.AddSeconds(5)
            Dim linked As Boolean
            While Not linked AndAlso DateTime.Now < until
                linked = clsLockConnInfo.Connections.Any(Function(ci) ci IsNot Nothing AndAlso ci.theComm IsNot Nothing AndAlso
                    TypeOf ci.theComm.msMainCom Is clsRevSockComm AndAlso CType(ci.theComm.msMainCom, clsRevSockComm).mySockName = "USB-COM7:relay")
                Thread.Sleep(20)
            End While
            Assert.True(linked)
            SyncLock frmStart.expectedUsbTokens
                Assert.False(frmStart.expectedUsbTokens.ContainsKey("QUJDRA=="))
            End SyncLock
        End Using
    End Sub

    <Fact>
    Public Sub RelayWithWrongTokenIsRefused()
        Using r As New LsClient(port)
            r.WaitFor("--" & vbCrLf)
            r.Send("USBTOKEN=V1JPTkc=" & vbCr & "USB-COM8:relay" & vbCr)
            r.WaitFor("Bye")
        End Using
        Assert.DoesNotContain(clsLockConnInfo.Connections, Function(ci) ci IsNot Nothing AndAlso ci.theComm IsNot Nothing AndAlso
            TypeOf ci.theComm.msMainCom Is clsRevSockComm AndAlso CType(ci.theComm.msMainCom, clsRevSockComm).mySockName = "USB-COM8:relay")
    End Sub

    <Fact>
    Public Sub SkipjackMatchesThePublishedTestVector()
        Dim key As Byte() = {&H0, &H99, &H88, &H77, &H66, &H55, &H44, &H33, &H22, &H11}
        Dim block As Byte() = {&H33, &H22, &H11, &H0, &HDD, &HCC, &HBB, &HAA}
        skipjack_encrypt(block, 0, key, 0)
        Assert.Equal("2587CAE27A12D300", BitConverter.ToString(block).Replace("-", ""))
        skipjack_decrypt(block, 0, key, 0)
        Assert.Equal("33221100DDCCBBAA", BitConverter.ToString(block).Replace("-", ""))
    End Sub

    <Fact>
    Public Sub LockImageTextReadsBackAsWritten()
        Dim c As New jCol
        c.qi("Users").qi("DEFAULT").qi("AccessLevel").i = 3
        c.qi("Users").qi("DEFAULT").qi("NameText").st = "a=b|c~"
        Dim text As String = c.dumpString
        Dim back As New jCol
        back.ImportString(text)
        Assert.Equal(3, back.qi("Users").qi("DEFAULT").qi("AccessLevel").i(-1))
        Assert.Equal("a=b|c~", back.qi("Users").qi("DEFAULT").qi("NameText").st)
        Assert.Equal(text, back.dumpString)
        Assert.Null(jCol.jcDiff(c, back, 3))
    End Sub

    ''' <summary>
    ''' A new lock's image stored in lsLockBin, read back by clsNewFlash.loadFromDatabase and shown by
    ''' the flash querier's "M" (page list) and "P" (page dump) queries. The DSN setting points at the
    ''' SQL Server stand-in of this machine (stubs/SqlServer, port 14330, database LockView).
    ''' </summary>
    <Fact>
    Public Sub LockImageFromTheDatabaseShowsInTheQuerier()
        Dim sn As String = "00112233445566" & Guid.NewGuid.ToString("N").Substring(0, 2).ToUpper
        Dim pg As New clsNewFlash.memPage
        pg.setDat(Enumerable.Range(0, 64).Select(Function(i) CByte(i * 3 And 255)).ToArray)
        Using db As jsql = newJSQL(ConnectString2)
            db.startCommand("INSERT INTO lsLockBin (LockSN, subID, Page, ChangeCount, Data) VALUES (@@sn, 0, @@page, 7, @@data)")
            db.addParam("@@sn", sn)
            db.addParam("@@page", &H20005)
            db.addParam("@@data", pg.datSt)
            db.doCmd()
        End Using
        Try
            Dim lk As New clsNewFlash With {.lockSN = HexToArr(sn)}
            Assert.True(lk.loadFromDatabase(0))
            Dim q As New newFlashQuerier With {.theLock = lk}
            Assert.Contains("P020005 00000007", q.queryIt("M"))
            Dim dump As List(Of String) = q.queryIt("P020005").ToList
            Assert.Equal("*0000 " & hexArr(pg.datAsReadonly, 0, 32), dump(0))
            Assert.Equal("*0020 " & hexArr(pg.datAsReadonly, 32, 32), dump(1))
        Finally
            Using db As jsql = newJSQL(ConnectString2)
                db.startCommand("DELETE FROM lsLockBin WHERE LockSN=@@sn")
                db.addParam("@@sn", sn)
                db.doCmd()
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' A classic lock's log zone, as read from the lock, goes into lsLog through jcLock.importMemLogs
    ''' (SqlBulkCopy on the jsql's connection): events the database already has (eventID up to
    ''' lsLockLogInfo's lastLogId) are skipped, later rows are replaced, and lsLockLogInfo is moved on.
    ''' </summary>
    <Fact>
    Public Sub ClassicLockLogsGoIntoTheDatabase()
        Dim snb As Byte() = Guid.NewGuid.ToByteArray.Take(8).ToArray
        Dim sn As String = hexArr(snb)
        Dim lk As New clsMemLock(New UShort() {3, 4, 64, 80, 0, 1, 1, 1, 2, 1, 3, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0}, snb, New Byte(9) {})
        lk.changeSeed = 77
        ' Page 0 of the log: events 5 (time 1000000 s), 7 (+30 s, one more byte) and 9 (+258 s).
        Dim log As Byte() = {0, 0, 0, 0, 6, &H61, &H40, &H42, &HF, 0, 4, &H2, 30, &HAB, 4, &H25, 2, 1}
        Array.Copy(log, lk.pages(3).dat, log.Length)
        lk.pages(3).blockType = &H40
        lk.pages(3).iparam = CUShort(log.Length)
        DoSql("INSERT INTO lsLockLogInfo (lockSN, changeSeed, changeSeedCount, baseLogId, lastLogId) VALUES (@@sn, @@p1, 2, 0, 5)", sn, 77)
        DoSql("INSERT INTO lsLog (lockSN, changeSeed, eventID, eventWhen, eventWhat, eventActor, eventTarget, eventMore) VALUES (@@sn, @@p1, 9, @@p2, 'OLD', '', '', '')", sn, 77, DateTime.Now)
        Try
            jcLock.importMemLogs(lk, Sub()
                                     End Sub)
            Dim rows As New List(Of String)
            Using db As jsql = newJSQL(ConnectString2)
                db.startCommand("SELECT changeSeed, eventID, eventWhen, eventWhat, eventMore FROM lsLog WHERE lockSN=@@sn ORDER BY eventID")
                db.addParam("@@sn", sn)
                Using r As IDataReader = db.doReader()
                    While r.Read()
                        rows.Add(String.Join(" ", r(0), r(1), CDate(r(2)).ToString("s"), r(3), r(4)))
                    End While
                End Using
                Assert.Equal({"77 7 2000-01-12T13:47:10 SV02 AB", "77 9 2000-01-12T13:51:28 SV05 "}, rows)
                db.startCommand("SELECT changeSeed, changeSeedCount, baseLogId, lastLogId FROM lsLockLogInfo WHERE lockSN=@@sn")
                db.addParam("@@sn", sn)
                Using r As IDataReader = db.doReader()
                    Assert.True(r.Read())
                    Assert.Equal("77 2 0 9", String.Join(" ", r(0), r(1), r(2), r(3)))
                    Assert.False(r.Read())
                End Using
            End Using
        Finally
            DoSql("DELETE FROM lsLog WHERE lockSN=@@sn", sn)
            DoSql("DELETE FROM lsLockLogInfo WHERE lockSN=@@sn", sn)
        End Try
    End Sub

    ''' <summary>
    ''' A classic lock whose log holds no events yet, its logs imported twice (two syncs): lsLockLogInfo
    ''' keeps one row for it, the one the first import made.
    ''' </summary>
    <Fact>
    Public Sub LockWithoutLogEventsKeepsOneLogInfoRow()
        Dim snb As Byte() = Guid.NewGuid.ToByteArray.Take(8).ToArray
        Dim sn As String = hexArr(snb)
        Dim lk As New clsMemLock(New UShort() {3, 4, 64, 80, 0, 1, 1, 1, 2, 1, 3, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0}, snb, New Byte(9) {})
        Try
            For sync As Integer = 1 To 2
                jcLock.importMemLogs(lk, Sub()
                                         End Sub)
            Next
            Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM lsLockLogInfo WHERE LockSN=@@sn", sn)))
        Finally
            DoSql("DELETE FROM lsLockLogInfo WHERE lockSN=@@sn", sn)
        End Try
    End Sub

    ''' <summary>
    ''' #SALFUB scans the new locks' stored pages in the database (through the DSN's password as
    ''' LockView stores it) and counts a lock's unsealed pages: first byte not 0, 65025 at offset 2.
    ''' </summary>
    <Fact>
    Public Sub SalfubScansTheStoredLocks()
        Dim sn As String = "00AA1133445566" & Guid.NewGuid.ToString("N").Substring(0, 2).ToUpper
        Try
            For Each page In {&H20000, &H20001, &H20002}
                Dim dat(15) As Byte
                dat(0) = If(page = &H20002, CByte(0), CByte(1))
                putUI(dat, 2, 65025)
                Dim pg As New clsNewFlash.memPage
                pg.setDat(dat)
                DoSql("INSERT INTO lsLockBin (LockSN, subID, Page, ChangeCount, Data) VALUES (@@sn, 0, @@p1, 1, @@p2)", sn, page, pg.datSt)
            Next
            Using c As New LsClient(port)
                c.Login()
                c.Send("#SALFUB" & vbCr)
                Assert.Contains(sn & " result: 2 unsealed; 1 sealed pages (3)", c.WaitFor("#SALFUB: ALL DONE!"))
            End Using
        Finally
            DoSql("DELETE FROM lsLockBin WHERE LockSN=@@sn", sn)
        End Try
    End Sub

    ''' <summary>
    ''' A classic lock's firmware is the newest code that the firmware manager stored for all locks
    ''' of its hardware in lsFirmware; code for one lock or halted code is passed over.
    ''' </summary>
    <Fact>
    Public Sub FirmwareIsTheNewestStoredForAllLocks()
        Dim hw As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim rows = {(#1/1/2020#, "code 2020", ""), (#6/1/2021#, "code 2021", ""), (#1/1/2022#, "code for one lock", "0011223344556677"), (#1/1/2023#, "halted code", "Halted")}
        Try
            For Each r In rows
                DoSql("INSERT INTO lsFirmware (codeID, Hardware, RevString, RevDate, OK, Code, ApplyTo) VALUES (@@p1, @@sn, @@p2, @@p3, 1, @@p4, @@p5)",
                      hw, Guid.NewGuid.ToString, r.Item1.ToString("MMddyy"), r.Item1, r.Item2, r.Item3)
            Next
            Dim revDate As DateTime
            Assert.Equal("code 2021", get_cxf_from_database(hw, "MANUAL", revDate))
            Assert.Equal(#6/1/2021#, revDate)
            Assert.Null(get_cxf_from_database(hw & "x", "MANUAL", revDate))
        Finally
            DoSql("DELETE FROM lsFirmware WHERE Hardware=@@sn", hw)
        End Try
    End Sub

    ''' <summary>
    ''' Plays a classic lock (ClassicLock) of serial snb on a pseudo-terminal behind the FTDI relay 005,
    ''' started as LockServ starts it (a token of expectedUsbTokens), while work runs; the lock's rows go after.
    ''' </summary>
    Private Sub WithPlayedLock(snb As Byte(), work As Action(Of ClassicLock))
        Dim sn As String = hexArr(snb)
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "lock" & sn)
        IO.Directory.CreateDirectory(dir)
        Dim socat As Process = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0}/lock pty,raw,echo=0,link={0}/dev", dir)) With {.UseShellExecute = False})
        Dim relay As Process = Nothing
        Try
            Dim until As DateTime = DateTime.Now.AddSeconds(5)
            While Not (IO.File.Exists(dir & "/lock") AndAlso IO.File.Exists(dir & "/dev")) AndAlso DateTime.Now < until
                Thread.Sleep(50)
            End While
            Using lk As New ClassicLock(dir & "/lock", snb)
                Dim token As String = Convert.ToBase64String(Guid.NewGuid.ToByteArray)
                SyncLock frmStart.expectedUsbTokens
                    frmStart.expectedUsbTokens(token) = DateTime.Now
                End SyncLock
                Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
                Dim psi As New ProcessStartInfo("mono", String.Format("{0} -P{1} -EXT -T{2}", IO.Path.Combine(bin, "usbLockServ.exe"), port, token)) With {.UseShellExecute = False}
                psi.EnvironmentVariables("LD_PRELOAD") = IO.Path.Combine(bin, "libptytiocm.so")
                psi.EnvironmentVariables("FTD2XX_DEVICES") = "1C411004:" & dir & "/dev:FT7A:Classic lock"
                relay = Process.Start(psi)
                work(lk)
            End Using
        Finally
            If relay IsNot Nothing AndAlso Not relay.HasExited Then relay.Kill()
            If Not socat.HasExited Then socat.Kill()
            For Each table In {"lsLog", "lsLockLogInfo", "lsLockBin", "lsPasscodes", "LockStatus", "AccessRights", "Latch", "Locks", "lsLocks"}
                DoSql("DELETE FROM " & table & " WHERE LockSN=@@sn", sn)
            Next
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>Waits until done holds or the seconds have passed, reading LockServ's messages into seen.</summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean), seconds As Integer, msgs As clsQueue(Of String).reader, seen As StringBuilder)
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not done() AndAlso DateTime.Now < until
            Thread.Sleep(500)
            While msgs.anyData()
                seen.AppendLine(msgs.read())
            End While
        End While
    End Sub

    ''' <summary>
    ''' A classic lock (ClassicLock) on a pseudo-terminal behind the FTDI relay 005 is synced: its
    ''' password, memory image, status and logs reach the database, LockView's update takes it in as a
    ''' new lock (Locks) and goes back into it, and the viewer the sync opens ("As read from lock") shows
    ''' what was read.
    ''' </summary>
    <Fact>
    Public Sub ClassicLockBehindTheUsbRelayIsSynced()
        Dim snb As Byte() = Guid.NewGuid.ToByteArray.Take(8).ToArray
        snb(2) = &H31 ' a 150 cabinet lock
        Dim sn As String = hexArr(snb)
        Dim msgs As New clsQueue(Of String).reader(msgQueue)
        Dim seen As New StringBuilder
        WithPlayedLock(snb,
            Sub(lk)
                ' Until the sync's update has gone back into the lock and LockView's update has taken the lock in.
                WaitFor(Function() lk.Revision > 7UI AndAlso CInt(Scalar("SELECT COUNT(*) FROM Locks WHERE LockSN=@@sn", sn)) > 0 AndAlso Scalar("SELECT Data FROM lsLockBin WHERE LockSN=@@sn AND subID=1 AND Page=-1", sn) IsNot Nothing, 240, msgs, seen)
                Dim shown As List(Of String) = ViewerLines("As read from lock")
                Assert.True(shown.Contains("verInfo/romVersion = " & ClassicLock.Version), "Viewer: " & String.Join("|", shown) & vbCrLf & "LockServ: " & seen.ToString)
                Assert.Contains("Time/TimeZone = 1", shown)
                Assert.Contains("AudVolume = 7", shown)
                Dim user As String = jcLock.CredToString(New Byte() {&H12, &H34, &H56, &H78, &H9A, &HBC, &HDE, &HF0}, Enumerable.Repeat(CByte(&HFF), 16).ToArray)
                Assert.Contains("Users/" & user & "/AccessLevel = 2", shown)
                Assert.Contains("Users/" & user & "/CanOpen/L1 = 1", shown)
                Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Locks WHERE LockSN=@@sn", sn)))
                Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM lsPasscodes WHERE LockSN=@@sn", sn)))
                Assert.Equal(ClassicLock.Version, Scalar("SELECT Data FROM lsLockBin WHERE LockSN=@@sn AND subID=1 AND Page=-1", sn))
                Assert.Equal("True 21 18 25 3 ac", Rows("SELECT BreakIn, CurrTemp, MinTemp, MaxTemp, BatteryState, Flags FROM LockStatus WHERE LockSN=@@sn", sn).First)
                Assert.Equal({"4660 5 2000-01-12T13:46:40 SV0A ", "4660 7 2000-01-12T13:47:10 SV02 02", "4660 9 2000-01-12T13:51:28 SV05 "},
                             Rows("SELECT changeSeed, eventID, eventWhen, eventWhat, eventMore FROM lsLog WHERE lockSN=@@sn ORDER BY eventID", sn))
                ' The update went back into the lock: the LAN setup table's head, and the lock's write count moved on.
                Assert.Equal(41, CInt(lk.Pages(64)(512)))
                Assert.True(lk.Revision > 7UI)
            End Sub)
    End Sub

    ''' <summary>
    ''' An answer that comes late (the setting of the lock's clock, 100 s behind, answered after the
    ''' server has sent it again) leaves a second answer that the sync's next read finds: that sync ends
    ''' in an error, reported, and the lock stays linked, so a later sync takes LockView's update into it.
    ''' </summary>
    <Fact>
    Public Sub LateAnswerEndsOnlyThatSync()
        Dim snb As Byte() = Guid.NewGuid.ToByteArray.Take(8).ToArray
        snb(2) = &H31
        Dim msgs As New clsQueue(Of String).reader(msgQueue)
        Dim seen As New StringBuilder
        WithPlayedLock(snb,
            Sub(lk)
                lk.Clock -= 100UI
                lk.Late = &H48
                WaitFor(Function() lk.Revision > 7UI OrElse seen.ToString.Contains("Lock thread ended"), 240, msgs, seen)
                Assert.True(lk.Revision > 7UI, "LockServ: " & seen.ToString)
                Assert.Contains("Sync: DataErr in changecount", seen.ToString)
            End Sub)
    End Sub

    ''' <summary>
    ''' The viewers of a classic lock's syncs are one a title, however many syncs call them, and show
    ''' the newest lock: an opening time changed in the database (the lock's Locks object and update
    ''' time, as LockView's editor stores them) goes into the lock at a sync, and "As read from lock"
    ''' shows it from the next.
    ''' </summary>
    <Fact>
    Public Sub SyncViewersAreOneATitleAndShowTheNewestLock()
        Dim snb As Byte() = Guid.NewGuid.ToByteArray.Take(8).ToArray
        snb(2) = &H31
        Dim sn As String = hexArr(snb)
        Dim msgs As New clsQueue(Of String).reader(msgQueue)
        Dim seen As New StringBuilder
        Dim polls As Func(Of Integer) = Function() seen.ToString.Split({"POLL: " & sn}, StringSplitOptions.None).Length - 1
        WithPlayedLock(snb,
            Sub(lk)
                ' LockView's update has taken the lock in and gone back into it, and that sync has ended.
                WaitFor(Function() lk.Revision > 7UI AndAlso CInt(Scalar("SELECT COUNT(*) FROM Locks WHERE LockSN=@@sn", sn)) > 0, 240, msgs, seen)
                Dim n As Integer = polls()
                WaitFor(Function() polls() > n + 1, 60, msgs, seen)
                ' Stored under the lock's database lock, as LockView's editor stores it (a sync's update of
                ' the database from the lock holds it meanwhile), and stored again, as a user saves again, when
                ' a sync that had found the lock unchanged wrote the lock's old value over it: lvupdate drops
                ' LockServ's database lock before its finishing update takes its own.
                Dim upd As New ZenteBex.lvupdate.clsUpdate
                Dim stored As Func(Of jCol) = Function()
                                                  Dim jc As New jCol
                                                  jc.ImportString(CStr(Scalar("SELECT JCObject FROM Locks WHERE LockSN=@@sn", sn)))
                                                  Return jc
                                              End Function
                Dim shown As Func(Of Boolean) = Function() ViewerLines("As read from lock").Contains("LockOpenTime = 12")
                Dim until As DateTime = DateTime.Now.AddSeconds(120)
                Do
                    WaitFor(Function() upd.GetDbLock(ZenteBex.lvupdate.DBLOwner.LUPD_LOCKVIEW, sn), 30, msgs, seen)
                    Dim jc As jCol = stored()
                    jc.qi("LockOpenTime").i = 12
                    DoSql("UPDATE Locks SET JCObject=@@p1 WHERE LockSN=@@sn", sn, jc.dumpString)
                    DoSql("UPDATE lsLocks SET UpdateTime=GETDATE() WHERE LockSN=@@sn AND RecordType=1", sn)
                    upd.DropDbLock(ZenteBex.lvupdate.DBLOwner.LUPD_LOCKVIEW, sn)
                    WaitFor(Function() shown() OrElse stored().qi("LockOpenTime").i <> 12, CInt(Math.Max(0, (until - DateTime.Now).TotalSeconds)), msgs, seen)
                Loop Until shown() OrElse DateTime.Now > until
            End Sub)
        Assert.True(ViewerLines("As read from lock").Contains("LockOpenTime = 12"), "LockServ: " & seen.ToString)
        Assert.InRange(polls(), 4, Integer.MaxValue)
        Dim titles As New List(Of String)
        frmStart.theFrmStart.Invoke(New MethodInvoker(Sub() titles.AddRange(Application.OpenForms.OfType(Of frmColView)().Select(Function(f) f.Text))))
        Assert.Contains("As read from DB", titles)
        Assert.Equal(titles.Distinct().ToList(), titles)
    End Sub

    Private Shared Function Scalar(sql As String, sn As String) As Object
        Using db As jsql = newJSQL(ConnectString2)
            db.startCommand(sql)
            db.addParam("@@sn", sn)
            Return db.doObjScalar()
        End Using
    End Function

    Private Shared Function Rows(sql As String, sn As String) As List(Of String)
        Dim all As New List(Of String)
        Using db As jsql = newJSQL(ConnectString2)
            db.startCommand(sql)
            db.addParam("@@sn", sn)
            Using r As IDataReader = db.doReader()
                While r.Read()
                    all.Add(String.Join(" ", Enumerable.Range(0, r.FieldCount).Select(Function(i) If(TypeOf r(i) Is DateTime, CDate(r(i)).ToString("s"), r(i).ToString))))
                End While
            End Using
        End Using
        Return all
    End Function

    ''' <summary>The lines of the open viewers (frmColView) of a title, as "path/name = value".</summary>
    Private Shared Function ViewerLines(title As String) As List(Of String)
        Dim lines As New List(Of String)
        frmStart.theFrmStart.Invoke(New MethodInvoker(
            Sub()
                For Each v In Application.OpenForms.OfType(Of frmColView)().Where(Function(f) f.Text = title)
                    addLines(lines, "", v.Controls.OfType(Of TreeView)().First().Nodes)
                Next
            End Sub))
        Return lines
    End Function

    Private Shared Sub addLines(lines As List(Of String), path As String, nodes As TreeNodeCollection)
        For Each n As TreeNode In nodes
            lines.Add(path & n.Text)
            addLines(lines, path & n.Text & "/", n.Nodes)
        Next
    End Sub
End Class
