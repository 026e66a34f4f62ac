' Edits a user's day and time access restrictions for the lock-user form passed to the
' constructor. EnableMe switches the option buttons, frames and command buttons together.
' ValidateMe checks the chosen mode: in restricted mode each checked day needs times, and in group
' mode one group must be checked and the user must confirm with Yes. Closing copies the pending
' group and DTR IDs back onto that lock-user form.
Imports ZenteBex.LockView.Helpers


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmDayTime
    Inherits Global.DorteTia.VB6Library.VB6Form

    Public Property LockUserForm As eLock2_frmLockUser
    Private _pendingGroupId As Integer
    Private _pendingDTRID As Integer

    Private Sub cmdClose_Click() Handles cmdClose.Click
        ' The pending IDs are written back before Close, so the owning form holds them once this
        ' form is gone.
        LockUserForm.PendingDTRID = _pendingDTRID
        LockUserForm.PendingGroupID = _pendingGroupId
        Me.Close()
    End Sub

    Private Sub EnableMe(Optional ByVal enable As Boolean = True)
        optNoRes.Enabled = enable
        optRes.Enabled = enable
        ' optGroup stays disabled whenever haveGroups is False or the owner's chkFCUser is
        ' checked, whatever enable is; EnableMe(True) with no groups still leaves it off.
        optGroup.Enabled = If(Not haveGroups OrElse LockUserForm.chkFCUser.Checked, False, enable)
        fraGroups.Enabled = enable
        fraIndRest.Enabled = enable
        cmdOK.Enabled = enable
        cmdClose.Enabled = enable
    End Sub

    Private haveGroups As Boolean
    ''' <summary>
    ''' LockUserForm is used by cmdClose, EnableMe and ValidateMe, so passing Nothing makes those
    ''' members throw.
    ''' </summary>
    Public Sub New(ByVal frmLU As eLock2_frmLockUser)
        InitializeComponent()
        LockUserForm = frmLU
    End Sub

    Private Function ValidateMe() As Boolean
        Dim wrk = ""
        Dim Msg = ""
        Dim GroupSelect = ""
        If optRes.Value Then
            ' A day fails when it is checked, its N box is not checked, and either time box still
            ' equals MaskTime; only the first failing day from Sunday to Saturday is named.
            If ((chkSun.Checked And (Not chkSunN.Checked)) And ((txtSunF.Text = MaskTime) Or (txtSunT.Text = MaskTime))) Then
                wrk = "Sunday"
            ElseIf ((chkMon.Checked And (Not chkMonN.Checked)) And ((txtMonF.Text = MaskTime) Or (txtMonT.Text = MaskTime))) Then
                wrk = "Monday"
            ElseIf ((chkTue.Checked And (Not chkTueN.Checked)) And ((txtTueF.Text = MaskTime) Or (txtTueT.Text = MaskTime))) Then
                wrk = "Tuesday"
            ElseIf ((chkWed.Checked And (Not chkWedN.Checked)) And ((txtWedF.Text = MaskTime) Or (txtWedT.Text = MaskTime))) Then
                wrk = "Wednesday"
            ElseIf ((chkThu.Checked And (Not chkThuN.Checked)) And ((txtThuF.Text = MaskTime) Or (txtThuT.Text = MaskTime))) Then
                wrk = "Thursday"
            ElseIf ((chkFri.Checked And (Not chkFriN.Checked)) And ((txtFriF.Text = MaskTime) Or (txtFriT.Text = MaskTime))) Then
                wrk = "Friday"
            ElseIf ((chkSat.Checked And (Not chkSatN.Checked)) And ((txtSatF.Text = MaskTime) Or (txtSatT.Text = MaskTime))) Then
                wrk = "Saturday"
            End If
            If wrk <> "" Then
                Msg = wrk & " is checked to have access, but no times have been selected." & vbCr & "Please fix this before saving."
            End If
        ElseIf optGroup.Value Then
            ' Nodes are indexed from 1 to Count; if several are checked, the last checked node's
            ' text is kept.
            For i As Short = 1 To lstGroups.Nodes.Count
                If lstGroups.Nodes(i).Checked Then
                    GroupSelect = lstGroups.Nodes(i).Text
                End If
            Next i
            If GroupSelect = "" Then
                Msg = "You must check one group from the list!"
            ElseIf FormHelper.ModalYesNo(String.Format("If you proceed, {0} will only have " &
                    "access to locks to which group {1} has access, and only at the times defined by this " & "group." & vbCrLf & vbCrLf & "Do you want to proceed?", LockUserForm.txtUserName.Text, GroupSelect)) <> DialogResult.Yes Then
                Msg = "Changes have not been stored."
            End If

        End If

        ' An empty Msg means valid, including when neither optRes nor optGroup is selected.
        If Msg = "" Then
            ValidateMe = True
        Else
            ValidateMe = False
            FormHelper.ModalMsgError(Msg)
        End If
    End Function

    ''' <summary>
    ''' For example, ab becomes 'ab'.
    ''' </summary>
    Private Function Quote(ByVal value As String) As String
        Return ( _
            "'" & value & "'")
    End Function

    Private components As System.ComponentModel.IContainer
    Public WithEvents optGroup As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraGroups As DorteTia.VB6Library.VB6Frame
    Public WithEvents lstGroups As DorteTia.VB6Library.VB6TreeView
    Public WithEvents optRes As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraIndRest As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtThuT As DorteTia.VB6Library.VB6MaskEdBox
End Class
