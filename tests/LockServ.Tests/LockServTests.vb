''' <summary>
''' One LockServ TCP server (clsTcpServer) on a free port of 127.0.0.1 for all the tests, with
''' the start form's shared state, as LockServ.exe sets them going.
''' </summary>
Public Class ServerFixture
    Public ReadOnly Port As Integer

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        If frmStart.theFrmStart Is Nothing Then
            Dim t As New Thread(Sub()
                                    Dim f As New frmStart()
                                End Sub)
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
            t.Join()
        End If
        Dim server As New clsTcpServer
        server.runServer(Port)
        Dim th As New Thread(Sub()
                                 While True
                                     server.pollServer()
                                 End While
                             End Sub)
        th.IsBackground = True
        th.Start()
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

    ''' <summary>The DSN setting points at the SQL Server stand-in of this machine (stubs/SqlServer, port 14330, database LockView).</summary>
    Private Shared Sub PointAtTestDatabase()
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\LockServTests")
            k.SetValue("Server", "127.0.0.1,14330")
            k.SetValue("Database", "LockView")
            k.SetValue("LastUser", "lockview")
        End Using
        ZenteBex.lvSysParamUtil.clsSysParamUtil.SetIni("DSN", "LockServTests")
        ZenteBex.lvSysParamUtil.clsSysParamUtil.SetIni("LockServTests", "lockview")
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
        PointAtTestDatabase()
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
        PointAtTestDatabase()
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
End Class
