''' <summary>
''' Read/Write Lock with a lock: LockServ (019) runs with a classic lock (ClassicLock, from
''' LockServ.Tests) on a pseudo-terminal behind its FTDI relay 005, and LockView, behind its licence
''' check, connects to that LockServ as it starts (LsNoConnect and LsDisabled off).
''' </summary>
Public Class ReadWriteLockTests
    Shared Sub New()
        LockViewSession.Prepare()
        Constant.LsDisabled = False
        Constant.LsNoConnect = False
    End Sub

    ''' <summary>
    ''' The Read/Write Lock window lists the lock as connected, shows the settings and the audit
    ''' trail that LockServ read from it, and Update Now takes a changed opening time to the lock.
    ''' </summary>
    <Fact>
    Public Sub ReadWriteLockRoundTripWithAClassicLock()
        Dim snb As Byte() = Guid.NewGuid.ToByteArray.Take(8).ToArray
        snb(2) = &H31 ' a 150 cabinet lock
        snb(6) = &H20 : snb(7) = &H0 ' a serial that ends in four decimal digits, as LockView reads a new lock's (ShowLockAction)
        Dim sn As String = String.Concat(snb.Select(Function(b) b.ToString("X2")))
        Dim dir As String = Path.Combine(Path.GetTempPath(), "rwlock" & sn)
        Directory.CreateDirectory(dir)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim port As String = If(CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'TcpPort'")), "4308")
        Dim socat = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0}/lock pty,raw,echo=0,link={0}/dev", dir)) With {.UseShellExecute = False})
        Dim lockServ As Process = Nothing
        Dim listed As Boolean(), settings As String(), audit As New List(Of String), after As String = ""
        Try
            Dim until = Now.AddSeconds(5)
            While Not (File.Exists(dir & "/lock") AndAlso File.Exists(dir & "/dev")) AndAlso Now < until
                Threading.Thread.Sleep(50)
            End While
            Using lk As New ClassicLock(dir & "/lock", snb)
                ' LockServ as started by hand (README), its relays seeing the lock's pseudo-terminal.
                Dim psi As New ProcessStartInfo("mono", String.Format("LockServ.exe -P{0}", port)) With {.UseShellExecute = False, .WorkingDirectory = bin}
                psi.EnvironmentVariables("LD_PRELOAD") = Path.Combine(bin, "libptytiocm.so")
                psi.EnvironmentVariables("FTD2XX_DEVICES") = "1C411004:" & dir & "/dev:FT7A:Classic lock"
                lockServ = Process.Start(psi)
                until = Now.AddSeconds(30)
                While Now < until AndAlso Not Listening(CInt(port))
                    Threading.Thread.Sleep(200)
                End While
                LockViewSession.WithModalsClosed(
                    Sub()
                        Dim m = LogIn()
                        ' LockView's "#USB" has LockServ start the relay; the sync takes the lock in and reads its log.
                        WaitFor(Function() CInt(Sql("SELECT COUNT(*) FROM EntryLogHistory WHERE LockSN = @p0", sn)) > 0, 240)
                        m.mnuReadWriteLock.PerformClick()
                        Dim rw = Application.OpenForms.OfType(Of eLock2_frmReadWrite)().Single()
                        Dim item = Enumerable.Range(1, rw.lvLocks.ListItems.Count).Select(Function(i) rw.lvLocks.ListItems(i)).Single(Function(x) x.SubItems(1) = sn)
                        listed = {item.Bold, item.SmallIcon = 2}
                        rw.SSTab1.Tab = 3                                         ' Lock Settings
                        settings = {rw.lblOT.Caption, rw.lblLVolume.Caption}
                        rw.SSTab1.Tab = 2                                         ' Audit Trail
                        For i As Short = 0 To rw.lstEntryLog.ListCount - 1
                            audit.Add(rw.lstEntryLog.List(i))
                        Next
                        ' The operator's change of the lock's opening time (as the lock editor stores it), sent by Update Now.
                        Dim jc As New ZenteBex.JColDLL.jCollection
                        jc.importString(CStr(Sql("SELECT JCObject FROM Locks WHERE LockSN = @p0", sn)))
                        jc.qi("LockOpenTime").i = 12
                        Sql("UPDATE Locks SET JCObject = @p0 WHERE LockSN = @p1", jc.dumpString, sn)
                        SetUpdateTime(sn)
                        rw.SSTab1.Tab = 0
                        rw.cmdUpdateNow.PerformClick()
                        WaitFor(Function() BitConverter.ToUInt16(lk.Pages(2), 26) = 12, 60)
                        rw.SSTab1.Tab = 3
                        after = rw.lblOT.Caption
                        m.Close()
                    End Sub)
            End Using
            Dim name = CStr(Sql("SELECT LockName FROM Locks WHERE LockSN = @p0", sn))
            ' Connected (bold, icon 2); the lock's opening time and volume; its session in the audit trail, with all three events the lock played; the opening time after Update Now.
            Assert.Equal({"True", "True", "5sec        5", "7", "True", "3 of 3", "12s        12"},
                         {listed(0).ToString, listed(1).ToString, settings(0), settings(1), audit.Any(Function(s) s.StartsWith(name)).ToString,
                          CInt(Sql("SELECT COUNT(*) FROM EntryLog WHERE LockSN = @p0 AND Status IN ('Connection made.', 'Display unit reset', 'Access Denied- 2nd PIN mismatch.')", sn)) &
                          " of " & CInt(Sql("SELECT COUNT(*) FROM EntryLog WHERE LockSN = @p0", sn)), after})
        Finally
            If lockServ IsNot Nothing AndAlso Not lockServ.WaitForExit(5000) Then lockServ.Kill()
            If Not socat.HasExited Then socat.Kill()
            For Each table In {"EntryLog", "EntryLogHistory", "lsLog", "lsLockLogInfo", "lsLockBin", "lsPasscodes", "LockStatus", "AccessRights", "Latch", "Locks", "lsLocks"}
                Sql("DELETE FROM " & table & " WHERE LockSN = @p0", sn)
            Next
            Directory.Delete(dir, True)
        End Try
    End Sub

    Private Shared Function Listening(port As Integer) As Boolean
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As Net.Sockets.SocketException
            Return False
        End Try
    End Function

    ''' <summary>Runs LockView's message loop until done holds or the seconds have passed.</summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean), seconds As Integer)
        Dim until = Now.AddSeconds(seconds)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(200)
        End While
    End Sub
End Class
