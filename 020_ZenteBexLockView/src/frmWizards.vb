' Lets the user pick one of three wizards (User, Lock, Connect) by clicking shapes, then opens
' frmWiz modally with the chosen name in its Tag. Loading sets the shared wizard flags, defaults
' the choice to User, cancels any pending edit, and unloads the lock-user, read-write and operator
' forms. Cancel confirms the exit and sets bWizMainUnload, so Form_Unload skips the two refresh
' calls that follow any other close.
Option Strict Off
Option Explicit On
Friend Class frmWizards
    Inherits DorteTia.VB6Library.VB6Form
    Dim sSelectedWiz As String = ""

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        If bNotifyUnsync Then
            ShowNotSyncList(False)
        End If
        ' Any answer other than DialogResult.No goes ahead with the exit.
        If Helpers.FormHelper.ModalYesNo("Are you sure you want to exit LockView?") <> DialogResult.No Then
            bWizardsOpen = False
            IsWizardMode = False
            ' Marks this as a full exit, so Form_Unload skips RefreshFrmLuTab and RefreshFrmRwTab.
            bWizMainUnload = True
            Me.Hide()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdExpert_Click() Handles cmdExpert.Click
        IsWizardMode = False
        Me.Close()
    End Sub

    Public Sub cmdNext_Click() Handles cmdNext.Click
        ' The name is handed to frmWiz through Tag, and Show(1, ...) opens it modally.
        frmWiz.Tag = sSelectedWiz
        frmWiz.Show(1, Nothing)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        'maybe able to remove this one line;
        'since i can setup everything in prop window.
        Me.Top = 1220
        Me.Left = 2120

        bWizardsOpen = True
        bWizMainUnload = False
        ' Defaults the choice so Next works without any shape being clicked first.
        sSelectedWiz = "User"
        MainImage.SendToBack()
        lblConnectClick.Visible = False
        lblLockClick.Visible = False
        lblUserClick.Visible = False
        shpConnect.BringToFront()
        shpLocks.BringToFront()
        shpUsers.BringToFront()

        If IsLockUserOpen Then
            ' Cancels at most one pending edit, user edit first, before the form is unloaded.
            If eLock2_frmLockUser.cmdUserEditCancel.Enabled Then
                eLock2_frmLockUser.cmdUserEditCancel_Click()
            ElseIf eLock2_frmLockUser.cmdLockCancel.Enabled Then
                eLock2_frmLockUser.cmdLockCancel_Click()
            End If
            Unload6(eLock2_frmLockUser)
        End If
        If IsReadWriteOpen Then
            Unload6(eLock2_frmReadWrite)
        End If
        If IsOperatorOpen Then Unload6(frmInterfaceUser)

        Dim i As Short
        ' Waits until all three open flags clear, or for at most 30 × 100 ms = 3 seconds,
        ' whichever comes first.
        Do Until Not (IsReadWriteOpen Or IsLockUserOpen Or IsOperatorOpen) Or i >= 30
            System.Threading.Thread.Sleep(100)
            i += 1
        Loop
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        bWizardsOpen = False
        ' The refresh calls run only when the form closes without Cancel, for example after
        ' Expert.
        If bWizMainUnload = False Then
            RefreshFrmLuTab("")
            RefreshFrmRwTab("")
        End If
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Sends a close made with Close() through Unload6.
        Unload6(Me)
    End Sub

#Region "Shape Designs"
    Private Sub shpConnect_Click() Handles shpConnect.Click
        Call ShowShapeConnect()
        sSelectedWiz = "Connect"
    End Sub
    Private Sub shpConnect_MouseEnter(sender As Object, e As EventArgs) Handles shpConnect.MouseEnter
        Me.shpConnect.Cursor = Cursors.Hand
    End Sub
    ''' <summary>
    ''' Highlights the chosen shape in light green and grays the other two; each ShowShape routine
    ''' follows this pattern.
    ''' </summary>
    Private Sub ShowShapeConnect()
        shpConnect.Visible = True
        shpUsers.BorderColor = Color.Gray
        shpLocks.BorderColor = Color.Gray
        shpConnect.BorderColor = Color.FromArgb(128, 255, 128)
    End Sub

    ''' <summary>
    ''' In WinForms, Click fires before DoubleClick, so sSelectedWiz is already "Connect" when Next
    ''' runs.
    ''' </summary>
    Private Sub shpConnect_DblClick() Handles shpConnect.DoubleClick
        Call cmdNext_Click()
    End Sub

    Private Sub shpLocks_Click() Handles shpLocks.Click
        Call ShowShapeLock()
        sSelectedWiz = "Lock"
    End Sub
    Private Sub shpLocks_MouseEnter(sender As Object, e As EventArgs) Handles shpLocks.MouseEnter
        Me.shpLocks.Cursor = Cursors.Hand
    End Sub
    Private Sub ShowShapeLock()
        shpLocks.Visible = True
        shpUsers.BorderColor = Color.Gray
        shpLocks.BorderColor = Color.FromArgb(128, 255, 128)
        shpConnect.BorderColor = Color.Gray
    End Sub

    Private Sub shpLocks_DblClick() Handles shpLocks.DoubleClick
        Call cmdNext_Click()
    End Sub

    Private Sub shpUsers_Click() Handles shpUsers.Click
        ShowShapeUser()
        sSelectedWiz = "User"
    End Sub
    Private Sub shpUsers_MouseEnter(sender As Object, e As EventArgs) Handles shpUsers.MouseEnter
        Me.shpUsers.Cursor = Cursors.Hand
    End Sub
    Private Sub ShowShapeUser()

        shpUsers.Visible = True
        shpUsers.BorderColor = Color.FromArgb(128, 255, 128)
        shpLocks.BorderColor = Color.Gray
        shpConnect.BorderColor = Color.Gray

    End Sub

    Private Sub shpUsers_DblClick() Handles shpUsers.DoubleClick
        Call cmdNext_Click()
    End Sub

#End Region


End Class
