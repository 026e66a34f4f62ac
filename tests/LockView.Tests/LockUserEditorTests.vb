''' <summary>
''' The Lock/User Editor (Window > Lock / User Editor) as an operator drives it without a connected
''' lock: users, locks, groups and access rights kept in the database. Rows carry the tag H-lockuser
''' (lock serial numbers 77300000000000nn) and only those are deleted.
''' </summary>
Public Class LockUserEditorTests
    Private Const Tag As String = "H-lockuser"
    Private Const LockSN As String = "7730000000000002"
    Private Const LockName As String = "H-lockuser L2"

    Shared Sub New()
        LockViewSession.Prepare()
    End Sub

    ''' <summary>Removes a user of these tests with its group membership and access rights.</summary>
    Private Shared Sub DropUser(name As String)
        Sql("DELETE FROM AccessRights WHERE UserID IN (SELECT UserID FROM UserDef WHERE UserName = @p0)", name)
        Sql("DELETE FROM UserGroup WHERE UserID IN (SELECT UserID FROM UserDef WHERE UserName = @p0)", name)
        Sql("DELETE FROM UserDef WHERE UserName = @p0", name)
    End Sub

    ''' <summary>A pushbutton user as the editor stores one (UserDef, and group 0 in UserGroup).</summary>
    Private Shared Function SeedUser(name As String, pin As String) As Integer
        DropUser(name)
        Sql("INSERT INTO UserDef (UserName, FullName, Company, PIN, PINType, SuperLevel, PassageMode, PINbased, DualPIN, CreateUser, ModifyUser, ModifyDateTime) VALUES (@p0, '', '', @p1, 'EA', 1, 0, 0, '', @p2, @p2, GETDATE())", name, EncryptCredType(pin, "EA"), OperatorUser)
        Dim uid = CInt(Sql("SELECT UserID FROM UserDef WHERE UserName = @p0", name))
        Sql("INSERT INTO UserGroup (UserID, GroupID) VALUES (@p0, 0)", uid)
        Return uid
    End Function

    ''' <summary>A keypad lock as the editor's Add Lock stores one: its Locks row and two latches, latch 1 active.</summary>
    Private Shared Sub SeedLock()
        Sql("DELETE FROM AccessRights WHERE LockSN = @p0; DELETE FROM AccessRightsGroup WHERE LockSN = @p0; DELETE FROM Latch WHERE LockSN = @p0; DELETE FROM Locks WHERE LockSN = @p0", LockSN)
        Sql("INSERT INTO Locks (LockSN, LockName, LockLocation, LockType, Voltage, AudioVolume, Reader_KBD, Reader_MAG, Reader_PRX, Reader_BAR, Reader_XBA, JCObject) VALUES (@p0, @p1, '', 'U', '9', '5', 1, 0, 0, 0, 0, '19{LockOpenTime=%5}18{PassageMode=%0}15{NoPinReq=%0}')", LockSN, LockName)
        Sql("INSERT INTO Latch (LockSN, LatchNum, LType, LName, Active) VALUES (@p0, 1, 1, 'Latch 1', 1); INSERT INTO Latch (LockSN, LatchNum, LType, LName, Active) VALUES (@p0, 2, 0, 'Latch 2', 0)", LockSN)
    End Sub

    ''' <summary>Logs in, opens the editor from frmMain's menu, runs the work in it, closes both.
    ''' Returns the texts of the modal windows and message boxes closed on the way.</summary>
    Private Shared Function InEditor(work As Action(Of eLock2_frmLockUser), Optional onModal As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Return LockViewSession.WithModalsClosed(Sub()
                                                    Dim m = LogIn()
                                                    m.mnuLockUserEditor.PerformClick()
                                                    Dim f = Application.OpenForms.OfType(Of eLock2_frmLockUser)().Single()
                                                    Application.DoEvents()
                                                    work(f)
                                                    f.Close()
                                                    Assert.True(f.IsDisposed, "the editor closes")
                                                    m.Close()
                                                End Sub, onModal)
    End Function

    ''' <summary>A mouse click on a tree node: the node is selected and NodeClick raised.</summary>
    Private Shared Sub ClickNode(tv As DorteTia.VB6Library.VB6TreeView, key As String)
        Dim node = tv.Nodes(key)
        tv.SelectedNode = node.Object
        DorteTia.VB6Library.Events.VB6TreeNodeEventDispatcher.Raise(tv, "NodeClick", node)
    End Sub

    Private Shared Function Keys(tv As DorteTia.VB6Library.VB6TreeView) As String()
        Return tv.Nodes.Cast(Of DorteTia.VB6Library.VB6Node)().Select(Function(n) n.Key).ToArray()
    End Function

    <Fact>
    Public Sub OperatorAddsAPushbuttonUser()
        Dim name = Tag & "-u1"
        DropUser(name)
        Dim listed As Boolean
        InEditor(Sub(f)
                     f.cmdAddUser.PerformClick()
                     f.txtUserName.Text = name
                     f.txtFullName.Text = "Pat Tester"
                     f.txtPIN.Text = "48213"
                     f.txtPINRetype.Text = "48213"
                     f.cmdUserEditOK.PerformClick()
                     listed = f.lstUserEdit.Items.Cast(Of Object)().Any(Function(i) i.ToString() = name)
                 End Sub)

        ' Stored with its PIN encrypted as a pushbutton credential, by the operator, in group 0.
        Assert.Equal("Pat Tester|EA|" & EncryptCredType("48213", "EA") & "|" & OperatorUser,
                     Sql("SELECT CONCAT(FullName, '|', PINType, '|', PIN, '|', CreateUser) FROM UserDef WHERE UserName = @p0 AND Deleted = 0", name))
        Assert.Equal(0, CInt(Sql("SELECT GroupID FROM UserGroup WHERE UserID = (SELECT UserID FROM UserDef WHERE UserName = @p0)", name)))
        Assert.True(listed)
    End Sub

    <Fact>
    Public Sub OperatorAddsALock()
        Const sn = "7730000000000001"
        Sql("DELETE FROM Latch WHERE LockSN = @p0; DELETE FROM Locks WHERE LockSN = @p0", sn)
        Dim listed As Boolean
        InEditor(Sub(f)
                     ' Lock Editor: Add, the serial number (accepted when the box is left), the name, OK.
                     f.SSTab1.Tab = 1
                     f.cmdAddLock.PerformClick()
                     f.txtLockSN.Text = sn
                     GetType(eLock2_frmLockUser).GetMethod("txtLockSN_Validated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {f.txtLockSN, EventArgs.Empty})
                     f.txtLockName.Text = Tag & " L1"
                     f.cmdLockOK.PerformClick()
                     listed = f.lstLocks.Items.Cast(Of Object)().Any(Function(i) i.ToString() = Tag & " L1")
                 End Sub)

        ' A keypad lock: its row, and its latches with latch 1 active.
        Assert.Equal("U|1|0", Sql("SELECT CONCAT(LockType, '|', Reader_KBD, '|', Reader_PRX) FROM Locks WHERE LockSN = @p0 AND LockName = @p1", sn, Tag & " L1"))
        Assert.Equal(1, CInt(Sql("SELECT LatchNum FROM Latch WHERE LockSN = @p0 AND Active = 1", sn)))
        Assert.True(listed)
    End Sub

    <Fact>
    Public Sub OperatorGivesAUserALock()
        SeedLock()
        Dim uid = SeedUser(Tag & "-u3", "730123")
        Dim granted As String() = Nothing
        InEditor(Sub(f)
                     f.SSTab1.Tab = 2
                     Application.DoEvents()
                     ClickNode(f.tvLeft, "U" & Tag & "-u3")
                     ClickNode(f.tvNoAccess, "L" & LockName)
                     f.cmdAdd.PerformClick()
                     granted = Keys(f.tvAccess)
                 End Sub)

        ' The lock's active latch, pending until the lock takes it (not completed, no slot yet).
        Assert.Equal({"L" & LockName}, granted)
        Assert.Equal("1|0|0|99999", Sql("SELECT CONCAT(L.LatchNum, '|', AR.Completed, '|', AR.Deleted, '|', AR.SlotNum) FROM AccessRights AR INNER JOIN Latch L ON L.LatchID = AR.LatchID WHERE AR.UserID = @p0 AND AR.LockSN = @p1", uid, LockSN))
    End Sub

    <Fact>
    Public Sub OperatorGroupsAUserAndGivesTheGroupALock()
        Dim group = Tag & "-g1"
        SeedLock()
        Dim uid = SeedUser(Tag & "-u4", "730456")
        Sql("DELETE FROM AccessRightsGroup WHERE GroupID IN (SELECT GroupID FROM GroupDef WHERE GroupName = @p0)", group)
        Sql("DELETE FROM UserGroup WHERE GroupID IN (SELECT GroupID FROM GroupDef WHERE GroupName = @p0)", group)
        Sql("DELETE FROM DayTimeRestrictions WHERE DTRID IN (SELECT DTRID FROM GroupDef WHERE GroupName = @p0)", group)
        Sql("DELETE FROM GroupDef WHERE GroupName = @p0", group)
        Dim assigned As Boolean
        InEditor(Sub(f)
                     ' Group Editor: a new group without day/time restrictions.
                     f.SSTab1.Tab = 3
                     f.cmdAddGroup.PerformClick()
                     f.txtGroupname.Text = group
                     f.cmdGroupOK.PerformClick()
                     ' Assign: the user joins the group in its window.
                     f.cmdAssign.PerformClick()
                     ' Access Rights: the group gets the lock.
                     f.SSTab1.Tab = 2
                     Application.DoEvents()
                     ClickNode(f.tvLeft, "G" & group)
                     ClickNode(f.tvNoAccess, "L" & LockName)
                     f.cmdAdd.PerformClick()
                 End Sub,
                 Function(w)
                     Dim a = TryCast(w, frmGroupAssign)
                     If a Is Nothing Then Return False
                     If Not assigned Then
                         ' Xvfb has no window manager to make the window active, as showing it on a desktop does.
                         Activate(a)
                         a.lstGroups.Text = group
                         ' A click on the user: it alone is selected (the list selects its first row on filling).
                         For Each i In a.lvNoAccess.ListItems.Cast(Of DorteTia.VB6Library.VB6ListItem)()
                             i.Selected = (i.Text = Tag & "-u4")
                         Next
                         a.cmdAdd.PerformClick()
                         assigned = True
                         a.cmdClose.PerformClick()
                     End If
                     Return True
                 End Function)

        Dim gid = CInt(Sql("SELECT GroupID FROM GroupDef WHERE GroupName = @p0", group))
        Assert.Equal("No Restrictions", Sql("SELECT D.MonF FROM DayTimeRestrictions D INNER JOIN GroupDef G ON G.DTRID = D.DTRID WHERE G.GroupID = @p0", gid))
        Assert.Equal(uid, CInt(Sql("SELECT MIN(UserID) FROM UserGroup WHERE GroupID = @p0", gid)))
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM UserGroup WHERE GroupID = @p0", gid)))
        ' The group's right to the lock's latch, and its member's right that follows from it.
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM AccessRightsGroup A INNER JOIN Latch L ON L.LatchID = A.LatchID WHERE A.GroupID = @p0 AND A.LockSN = @p1 AND L.LatchNum = 1 AND A.Deleted = 0", gid, LockSN)))
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM AccessRights WHERE UserID = @p0 AND LockSN = @p1 AND Deleted = 0", uid, LockSN)))
    End Sub

    <Fact>
    Public Sub APinAnotherUserHoldsIsRefused()
        Dim name = Tag & "-u2"
        DropUser(name)
        SeedUser(Tag & "-u5", "735791")
        Dim closed = InEditor(Sub(f)
                                  f.cmdAddUser.PerformClick()
                                  f.txtUserName.Text = name
                                  f.txtPIN.Text = "735791"
                                  f.txtPINRetype.Text = "735791"
                                  f.cmdUserEditOK.PerformClick()
                                  ' The editor stays in edit mode for the operator to give another PIN.
                                  Assert.True(f.cmdUserEditOK.Enabled)
                                  Assert.Equal("", f.txtPIN.Text)
                                  f.cmdUserEditCancel.PerformClick()
                              End Sub)

        Assert.Contains(closed, Function(t) t.Contains("Please choose another PIN." & vbCrLf & "This user has not been saved."))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM UserDef WHERE UserName = @p0", name)))
    End Sub
End Class
