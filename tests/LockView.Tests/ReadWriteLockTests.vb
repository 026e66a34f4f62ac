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
        Dim listed As Boolean(), settings As String(), audit As New List(Of String), after As String = ""
        WithClassicLocks(&H31, 1,   ' a 150 cabinet lock
            Sub(locks)
                Dim lk = locks(0), sn = LockSerial(lk)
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
                Dim name = CStr(Sql("SELECT LockName FROM Locks WHERE LockSN = @p0", sn))
                ' Connected (bold, icon 2); the lock's opening time and volume; its session in the audit trail, with all three events the lock played; the opening time after Update Now.
                Assert.Equal({"True", "True", "5sec        5", "7", "True", "3 of 3", "12s        12"},
                             {listed(0).ToString, listed(1).ToString, settings(0), settings(1), audit.Any(Function(s) s.StartsWith(name)).ToString,
                              CInt(Sql("SELECT COUNT(*) FROM EntryLog WHERE LockSN = @p0 AND Status IN ('Connection made.', 'Display unit reset', 'Access Denied- 2nd PIN mismatch.')", sn)) &
                              " of " & CInt(Sql("SELECT COUNT(*) FROM EntryLog WHERE LockSN = @p0", sn)), after})
            End Sub)
    End Sub

    ''' <summary>Runs LockView's message loop until done holds or the seconds have passed.</summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean), seconds As Integer)
        Dim until = Now.AddSeconds(seconds)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(200)
        End While
    End Sub
End Class
