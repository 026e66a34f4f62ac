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
    Private Shared Sub SeedLock(Optional sn As String = LockSN, Optional name As String = LockName)
        Sql("DELETE FROM AccessRights WHERE LockSN = @p0; DELETE FROM AccessRightsGroup WHERE LockSN = @p0; DELETE FROM Latch WHERE LockSN = @p0; DELETE FROM Locks WHERE LockSN = @p0", sn)
        Sql("INSERT INTO Locks (LockSN, LockName, LockLocation, LockType, Voltage, AudioVolume, TiltSensitivity, Reader_KBD, Reader_MAG, Reader_PRX, Reader_BAR, Reader_XBA, JCObject) VALUES (@p0, @p1, '', 'U', '9', '5', '0', 1, 0, 0, 0, 0, '19{LockOpenTime=%5}18{PassageMode=%0}15{NoPinReq=%0}')", sn, name)
        Sql("INSERT INTO Latch (LockSN, LatchNum, LType, LName, Active) VALUES (@p0, 1, 1, 'Latch 1', 1); INSERT INTO Latch (LockSN, LatchNum, LType, LName, Active) VALUES (@p0, 2, 0, 'Latch 2', 0)", sn)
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

    ''' <summary>The mouse button released over a control, as a click ends.</summary>
    Private Shared Sub MouseUp(c As Control)
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})
    End Sub

    ''' <summary>A mouse click on a check box: it toggles and raises Click, as the user's click does
    ''' (under Mono setting Checked raises no Click).</summary>
    Private Shared Sub ClickBox(c As CheckBox)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>A time picked from a day's list (its Click copies it into the day's time box).</summary>
    Private Shared Sub Pick(c As ComboBox, time As String)
        c.SelectedIndex = c.FindStringExact(time)
    End Sub

    ''' <summary>User Editor: a click on the user, which alone is then selected.</summary>
    Private Shared Sub ClickUser(f As eLock2_frmLockUser, name As String)
        f.SSTab1.Tab = 0
        Application.DoEvents()
        For i = 0 To f.lstUserEdit.ListCount - 1
            f.lstUserEdit.Selected(i) = f.lstUserEdit.List(CShort(i)) = name
        Next
    End Sub

    ''' <summary>Lock Editor: the seeded lock selected, and Edit clicked when editing.</summary>
    Private Shared Sub SelectLock(f As eLock2_frmLockUser, edit As Boolean, Optional name As String = LockName)
        f.SSTab1.Tab = 1
        Application.DoEvents()
        f.lstLocks.Text = name
        If edit Then f.cmdEditLock.PerformClick()
    End Sub

    <Fact>
    Public Sub LatchConfigurationSavedWithTheLockShowsAgain()
        SeedLock()
        Dim shown As String = Nothing, refused As Boolean, editor As Form = Nothing
        Dim closed = InEditor(Sub(f)
                                  ' Edit the lock, its latch configuration (open time 12 s), then OK.
                                  editor = f
                                  SelectLock(f, True)
                                  f.cmdLatchConfig.PerformClick()
                                  Assert.True(f.Visible, "the editor comes back")
                                  f.cmdLockOK.PerformClick()
                                  ' Opened again (read-only), it shows what was saved.
                                  SelectLock(f, False)
                                  f.cmdLatchConfig.PerformClick()
                              End Sub,
                              Windows(Of frmLatch32Config)(
                                  Sub(l)
                                      ' The window manager moves the focus from the editor to it.
                                      Deactivate(editor)
                                      ' An open time beyond 64800 s is refused when the box is left.
                                      l.txtOpenTime.Text = "70000"
                                      refused = Not l.ValidateChildren()
                                      l.txtOpenTime.Text = "12"
                                      l.cmdSave.PerformClick()
                                  End Sub,
                                  Sub(l)
                                      shown = l.txtOpenTime.Text
                                      l.cmdCancel.PerformClick()
                                  End Sub))

        Assert.DoesNotContain(closed, Function(t) t.Contains("You must save or cancel editing of the current record."))
        Assert.True(refused)
        Assert.Contains(closed, Function(t) t.Contains("Lock open time must be a value between 0 and 64800 seconds"))
        Assert.Contains("{LockOpenTime=%12}", CStr(Sql("SELECT JCObject FROM Locks WHERE LockSN = @p0", LockSN)))
        Assert.Equal("12", shown)
    End Sub

    ''' <summary>The seeded lock's JCObject as the program reads it.</summary>
    Private Shared Function Jco(Optional sn As String = LockSN) As ZenteBex.JColDLL.jCollection
        Dim j As New ZenteBex.JColDLL.jCollection
        j.importString(CStr(Sql("SELECT JCObject FROM Locks WHERE LockSN = @p0", sn)))
        Return j
    End Function

    ''' <summary>Edits the seeded lock: opens a window with its button, then OK saves the lock;
    ''' selects the lock again and opens the window read-only.</summary>
    Private Shared Function EditAndReopen(button As Func(Of eLock2_frmLockUser, Button), onModal As Func(Of Form, Boolean)) As List(Of String)
        Return InEditor(Sub(f)
                            SelectLock(f, True)
                            button(f).PerformClick()
                            f.cmdLockOK.PerformClick()
                            SelectLock(f, False)
                            button(f).PerformClick()
                        End Sub, onModal)
    End Function

    <Fact>
    Public Sub BadCredentialLockoutSavedWithTheLockShowsAgain()
        SeedLock()
        Dim shown As String = Nothing
        Dim closed = EditAndReopen(Function(f) f.cmdBadCred,
                                   Windows(Of frmBadCred)(
                                       Sub(b)
                                           Activate(b)
                                           b.txtLockout2.Text = "0"
                                           b.cmdOK.PerformClick()
                                           b.txtLockout1.Text = "4" : b.txtLockout2.Text = "6" : b.txtLockout3.Text = "7"
                                           b.cmdOK.PerformClick()
                                       End Sub,
                                       Sub(b)
                                           Activate(b)
                                           shown = String.Join("|", b.optLockoutOn.Value, b.txtLockout1.Text, b.txtLockout2.Text, b.txtLockout3.Text, b.cmdOK.Visible)
                                           b.cmdExit.PerformClick()
                                       End Sub))

        Assert.Contains(closed, Function(t) t.Contains("Lock Out is set ON but a Lock Out value is set to zero"))
        Dim p = Jco().qi("BadPinPenalties")
        Assert.Equal({4, 360, 420}, {p.qi("Count").ii(0), p.qi("BaseTime").ii(0), p.qi("Penalty").ii(0)})
        Assert.Equal("True|4|6|7|False", shown)
    End Sub

    <Fact>
    Public Sub DoorSwitchAlarmSavedWithTheLockShowsAgain()
        SeedLock()
        Dim shown As String = Nothing
        Dim closed = EditAndReopen(Function(f) f.cmdDoorSwitch,
                                   Windows(Of frmDoorSwitch)(
                                       Sub(d)
                                           Activate(d)
                                           d.chkAuxSwitch.Checked = True
                                           d.chkBreakin.Checked = True
                                           d.chkAjar.Checked = True
                                           d.cmbDoorVolume.ListIndex = 3
                                           d.cmdOK.PerformClick()
                                           d.txtAjar.Text = "90"
                                           d.cmdOK.PerformClick()
                                       End Sub,
                                       Sub(d)
                                           Activate(d)
                                           shown = String.Join("|", d.chkAuxSwitch.Checked, d.chkBreakin.Checked, d.chkAjar.Checked, d.txtAjar.Text, d.cmbDoorVolume.ListIndex, d.cmdOK.Visible)
                                           d.cmdExit.PerformClick()
                                       End Sub))

        Assert.Contains(closed, Function(t) t.Contains("You have activated the Door Ajar alarm but did not enter a valid Ajar period."))
        Dim a = Jco().qi("DoorAlarm")
        Assert.Equal({1, 1, 90, 3}, {a.qi("AuxSwitch").ii(0), a.qi("BreakIn").ii(0), a.qi("Ajar").ii(0), a.qi("DoorVolume").ii(0)})
        Assert.Equal("True|True|True|90|3|False", shown)
    End Sub

    <Fact>
    Public Sub DoorSwitchExitStillAsksAfterOkRefusedTheAjarPeriod()
        SeedLock()
        Dim closed = InEditor(Sub(f)
                                  SelectLock(f, True)
                                  f.cmdDoorSwitch.PerformClick()
                                  f.cmdLockOK.PerformClick()
                              End Sub,
                              Windows(Of frmDoorSwitch)(
                                  Sub(d)
                                      Activate(d)
                                      ClickBox(d.chkAuxSwitch)
                                      ClickBox(d.chkAjar)
                                      d.cmdOK.PerformClick()
                                      ' The error box closed, the dialog is active again.
                                      Activate(d)
                                      d.cmdExit.PerformClick()
                                  End Sub))

        Assert.Contains(closed, Function(t) t.Contains("did not enter a valid Ajar period"))
        Assert.Contains(closed, Function(t) t.Contains("You have made changes; do you want to lose these changes?"))
    End Sub

    ''' <summary>A cabinet with a display whose network is on (its serial number's state byte 02).</summary>
    Private Const NetSN As String = "7730270200000004", NetName As String = "H-lockuser L4"

    ''' <summary>The cabinet seeded as the editor stores it, its network on with its LAN times.</summary>
    Private Shared Sub SeedNetLock()
        SeedLock(NetSN, NetName)
        Dim j = Jco(NetSN)
        j.AddList("LanTimes", New ZenteBex.JColDLL.jCollection)
        j.qi("LanTimes").qi("SuccessRepeat").i = 3600
        j.qi("LanTimes").qi("RetryRepeat").i = 300
        j.qi("LanTimes").qi("RetryCount").i = 3
        j.qi("LanTimes").qi("FailureRepeat").i = 7200
        j.qi("NetworkLock").i = 1
        j.qi("LockOpenTime").i = 60
        Sql("UPDATE Locks SET JCObject = @p0 WHERE LockSN = @p1", j.dumpString(), NetSN)
    End Sub

    <Fact>
    Public Sub NetworkTimesSavedWithTheLockShowAgain()
        SeedNetLock()
        Dim shown As String = Nothing
        Dim closed = InEditor(Sub(f)
                                  SelectLock(f, True, NetName)
                                  f.cmdLanTimes.PerformClick()
                                  f.cmdLockOK.PerformClick()
                                  SelectLock(f, False, NetName)
                                  f.cmdLanTimes.PerformClick()
                              End Sub,
                              Windows(Of frmLanTimes)(
                                  Sub(l)
                                      Activate(l)
                                      l.txtLanTimeHH(0).Text = "00" : l.txtLanTimeMM(0).Text = "00"
                                      l.cmdOK.PerformClick()
                                      l.txtLanTimeHH(0).Text = "02" : l.txtLanTimeMM(0).Text = "30"
                                      l.cmdOK.PerformClick()
                                  End Sub,
                                  Sub(l)
                                      Activate(l)
                                      shown = String.Join("|", l.txtLanTimeHH(0).Text, l.txtLanTimeMM(0).Text, l.cmdOK.Visible)
                                      l.cmdExit.PerformClick()
                                  End Sub))

        Assert.Contains(closed, Function(t) t.Contains("Update Interval cannot be 00:00."))
        Assert.Equal(9000, Jco(NetSN).qi("LanTimes").qi("SuccessRepeat").ii(0))
        Assert.Equal("02|30|False", shown)
    End Sub

    <Fact>
    Public Sub NetworkTimesTypedStayWhenTheWindowIsActivatedAgain()
        SeedNetLock()
        InEditor(Sub(f)
                     SelectLock(f, True, NetName)
                     f.cmdLanTimes.PerformClick()
                     f.cmdLockOK.PerformClick()
                 End Sub,
                 Windows(Of frmLanTimes)(
                     Sub(l)
                         Activate(l)
                         l.txtLanTimeHH(0).Text = "02" : l.txtLanTimeMM(0).Text = "30"
                         ' The operator looks at another window and comes back.
                         Deactivate(l) : Activate(l)
                         l.cmdOK.PerformClick()
                     End Sub))

        Assert.Equal(9000, Jco(NetSN).qi("LanTimes").qi("SuccessRepeat").ii(0))
    End Sub

    <Fact>
    Public Sub AdvancedLockOptionSavedShowsAgain()
        SeedNetLock()
        Dim shown As String = Nothing
        InEditor(Sub(f)
                     SelectLock(f, True, NetName)
                     f.btnAdv.PerformClick()
                     SelectLock(f, False, NetName)
                     f.btnAdv.PerformClick()
                 End Sub,
                 Windows(Of ZenteBex.LockView.View.Forms.LockOptionsForm)(
                     Sub(o)
                         ' Advanced: "Show 'Menu Screen' to all users", then OK.
                         Dim menu = AllControls(o).OfType(Of DevExpress.XtraEditors.CheckEdit)().Single()
                         menu.Checked = True
                         AllControls(o).OfType(Of Button)().Single(Function(b) b.DialogResult = DialogResult.OK).PerformClick()
                     End Sub,
                     Sub(o)
                         Dim menu = AllControls(o).OfType(Of DevExpress.XtraEditors.CheckEdit)().Single()
                         shown = String.Join("|", menu.Checked, menu.Enabled)
                         o.Close()
                     End Sub))

        Assert.Equal(1, Jco(NetSN).qi("TempList").qi("SelectFC").ii(0))
        Assert.Equal("True|False", shown)
    End Sub

    <Fact>
    Public Sub LockAlertsSavedShowAgain()
        SeedLock()
        Dim shown As String = Nothing
        Dim closed = InEditor(Sub(f)
                                  SelectLock(f, False)
                                  f.cmdAlertSetup.PerformClick()
                                  f.cmdAlertSetup.PerformClick()
                              End Sub,
                              Windows(Of frmLockAlertConfig)(
                                  Sub(a)
                                      Activate(a)
                                      ' The lock's own settings (a click on them): a low battery alert.
                                      a.optGlobal(1).Value = True
                                      MouseUp(a.optGlobal(1))
                                      a.chkLowBat.Checked = True
                                      ' Close with changes asks first; the answer closes nothing.
                                      a.cmdClose.PerformClick()
                                      a.cmdSave.PerformClick()
                                  End Sub,
                                  Sub(a)
                                      Activate(a)
                                      shown = String.Join("|", a.optGlobal(1).Value, a.chkLowBat.Checked)
                                      a.cmdClose.PerformClick()
                                  End Sub))

        Assert.Contains(closed, Function(t) t.Contains("If you continue you will lose changes you have made."))
        Dim al = Jco().qi("Alerts")
        Assert.Equal({0, 3}, {al.qi("Global").ii(1), al.qi("BattAlert").ii(0)})
        Assert.Equal("True|True", shown)
    End Sub

    <Fact>
    Public Sub LockAlertsEditedStayWhenTheWindowIsActivatedAgain()
        SeedLock()
        InEditor(Sub(f)
                     SelectLock(f, False)
                     f.cmdAlertSetup.PerformClick()
                 End Sub,
                 Windows(Of frmLockAlertConfig)(
                     Sub(a)
                         Activate(a)
                         a.optGlobal(1).Value = True
                         MouseUp(a.optGlobal(1))
                         a.chkLowBat.Checked = True
                         Deactivate(a) : Activate(a)
                         a.cmdSave.PerformClick()
                     End Sub))

        Dim al = Jco().qi("Alerts")
        Assert.Equal({0, 3}, {al.qi("Global").ii(1), al.qi("BattAlert").ii(0)})
    End Sub

    <Fact>
    Public Sub LockAlertsStoredBatteryLevelIsKeptWhenSavedAgain()
        SeedLock()
        ' The lock's own alerts hold a low battery alert at the first level (stored 1).
        Dim j = Jco()
        j.qi("Alerts").qi("Global").i = 0
        j.qi("Alerts").qi("BattAlert").i = 1
        Sql("UPDATE Locks SET JCObject = @p0 WHERE LockSN = @p1", j.dumpString(), LockSN)
        Dim shown As Integer = -1
        InEditor(Sub(f)
                     SelectLock(f, False)
                     f.cmdAlertSetup.PerformClick()
                 End Sub,
                 Windows(Of frmLockAlertConfig)(
                     Sub(a)
                         Activate(a)
                         shown = a.cmbBatteryState.ListIndex
                         ' Another alert is changed and saved; the battery level stays.
                         a.chkBreakin.Checked = Not a.chkBreakin.Checked
                         a.cmdSave.PerformClick()
                     End Sub))

        Assert.Equal(0, shown)
        Assert.Equal(1, Jco().qi("Alerts").qi("BattAlert").ii(0))
    End Sub

    <Fact>
    Public Sub PersonalMessagesOfAUserAndOfALockAreStoredAndListed()
        Const sn = "7730610000000005", name = "H-lockuser L5"
        SeedLock(sn, name)
        Dim uid = SeedUser(Tag & "-u7", "737001")
        Sql("DELETE FROM Reminders WHERE ReminderID IN (SELECT ReminderID FROM LockUserReminders WHERE UserID = @p0 OR LockSN = @p1); DELETE FROM LockUserReminders WHERE UserID = @p0 OR LockSN = @p1", uid, sn)
        Dim shown As New List(Of String)
        Dim write = Sub(m As frmPersonalMessages, text As String)
                        m.cmdAdd.PerformClick()
                        m.cmdSave.PerformClick()
                        m.txtFullMsg.Text = text
                        m.cmdSave.PerformClick()
                        m.cmdClose.PerformClick()
                    End Sub
        Dim list = Sub(m As frmPersonalMessages)
                       shown.Add(String.Join(",", Enumerable.Range(0, m.lstMsgs.ListCount).Select(Function(i) m.lstMsgs.List(CShort(i)))))
                       m.cmdClose.PerformClick()
                   End Sub
        ' User messages are offered on a DortaTro system (Config.ini's LOCKSTYLE, read as frmMain opens).
        clsSysParamUtil.SetIni("LOCKSTYLE", "DortaTro")
        Try
            Dim closed = InEditor(Sub(f)
                                      ClickUser(f, Tag & "-u7")
                                      f.cmdMsgUser.PerformClick()
                                      f.cmdMsgUser.PerformClick()
                                      SelectLock(f, False, name)
                                      f.cmdMsgLock.PerformClick()
                                      f.cmdMsgLock.PerformClick()
                                  End Sub,
                                  Windows(Of frmPersonalMessages)(Sub(m) write(m, "H21 USER MSG"), list, Sub(m) write(m, "H21 LOCK MSG"), list))

            Assert.Contains(closed, Function(t) t.Contains("You cannot save an empty message."))
            Assert.Equal("H21 USER MSG", CStr(Sql("SELECT R.RemText FROM Reminders R INNER JOIN LockUserReminders L ON L.ReminderID = R.ReminderID WHERE L.UserID = @p0", uid)))
            Assert.Equal("H21 LOCK MSG", CStr(Sql("SELECT R.RemText FROM Reminders R INNER JOIN LockUserReminders L ON L.ReminderID = R.ReminderID WHERE L.LockSN = @p0", sn)))
            Assert.Equal(2, shown.Count)
            Assert.Contains("H21 USER MSG", shown(0))
            Assert.Contains("H21 LOCK MSG", shown(1))
        Finally
            clsSysParamUtil.SetIni("LOCKSTYLE", "eLock4")
        End Try
    End Sub

    <Fact>
    Public Sub DayTimeRestrictionsSavedWithTheUserShowAgain()
        Dim name = Tag & "-u6"
        Dim uid = SeedUser(name, "736001")
        Dim shown As String = Nothing
        Dim closed = InEditor(Sub(f)
                                  ClickUser(f, name)
                                  f.cmdEditUser.PerformClick()
                                  f.cmdDayTime.PerformClick()
                                  f.cmdUserEditOK.PerformClick()
                                  ' Opened again (it opens while the user is edited), it shows what was saved.
                                  ClickUser(f, name)
                                  f.cmdEditUser.PerformClick()
                                  f.cmdDayTime.PerformClick()
                                  f.cmdUserEditCancel.PerformClick()
                              End Sub,
                              Windows(Of frmDayTime)(
                                  Sub(d)
                                      ' Restricted: Monday only, first without times (refused), then 8 to 5.
                                      d.optRes.Value = True
                                      For Each c In {d.chkSun, d.chkTue, d.chkWed, d.chkThu, d.chkFri, d.chkSat}
                                          c.Checked = False
                                      Next
                                      d.chkMon.Checked = True
                                      d.cmdOK.PerformClick()
                                      d.txtMonF.Text = "08:00 AM" : d.txtMonT.Text = "05:00 PM"
                                      d.cmdOK.PerformClick()
                                  End Sub,
                                  Sub(d)
                                      shown = String.Join("|", d.optRes.Value, d.chkMon.Checked, d.txtMonF.Text, d.txtMonT.Text, d.chkTue.Checked)
                                      d.cmdClose.PerformClick()
                                  End Sub))

        Assert.Contains(closed, Function(t) t.Contains("Monday is checked to have access, but no times have been selected."))
        Assert.Equal("08:00 AM|05:00 PM|No Access", Sql("SELECT CONCAT(D.MonF, '|', D.MonT, '|', D.TueF) FROM DayTimeRestrictions D INNER JOIN UserDef U ON U.DTRID = D.DTRID WHERE U.UserID = @p0", uid))
        Assert.Equal("True|True|08:00 AM|05:00 PM|False", shown)
    End Sub

    <Fact>
    Public Sub ADayCheckedWithoutTimesIsRefusedAndTheWindowStaysOpen()
        Dim name = Tag & "-u7"
        Dim uid = SeedUser(name, "736002")
        Dim stayedOpen As Boolean, shown As String = Nothing
        Dim closed = InEditor(Sub(f)
                                  ClickUser(f, name)
                                  f.cmdEditUser.PerformClick()
                                  f.cmdDayTime.PerformClick()
                                  f.cmdUserEditOK.PerformClick()
                                  ClickUser(f, name)
                                  f.cmdEditUser.PerformClick()
                                  f.cmdDayTime.PerformClick()
                                  f.cmdUserEditCancel.PerformClick()
                              End Sub,
                              Windows(Of frmDayTime)(
                                  Sub(d)
                                      ' Individual, Tuesday checked and no times: OK is refused.
                                      d.optRes.Value = True
                                      ClickBox(d.chkTue)
                                      d.cmdOK.PerformClick()
                                      stayedOpen = d.Visible
                                      ' Tuesday in the morning and Thursday in the afternoon are saved.
                                      Pick(d.cmbTueF, "08:00 AM") : Pick(d.cmbTueT, "11:30 AM")
                                      ClickBox(d.chkThu)
                                      Pick(d.cmbThuF, "01:00 PM") : Pick(d.cmbThuT, "05:30 PM")
                                      d.cmdOK.PerformClick()
                                  End Sub,
                                  Sub(d)
                                      shown = String.Join("|", d.optRes.Value, d.chkTue.Checked, d.txtTueF.Text, d.txtTueT.Text, d.chkThu.Checked, d.txtThuF.Text, d.txtThuT.Text, d.chkMon.Checked)
                                      d.cmdClose.PerformClick()
                                  End Sub))

        Assert.Contains(closed, Function(t) t.Contains("Tuesday is checked to have access, but no times have been selected."))
        Assert.True(stayedOpen, "the window stays open")
        Assert.Equal("08:00 AM|11:30 AM|01:00 PM|05:30 PM|No Access", Sql("SELECT CONCAT(D.TueF, '|', D.TueT, '|', D.ThuF, '|', D.ThuT, '|', D.MonF) FROM DayTimeRestrictions D INNER JOIN UserDef U ON U.DTRID = D.DTRID WHERE U.UserID = @p0", uid))
        Assert.Equal("True|True|08:00 AM|11:30 AM|True|01:00 PM|05:30 PM|False", shown)
    End Sub
End Class
