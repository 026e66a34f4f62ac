' Shows and edits day-and-time restrictions. Checking a group in lstGroups loads that group's row
' from DayTimeRestrictions and displays it day by day through ShowRestrictSettings. Three option
' buttons switch between group, individual and no-restriction modes. ClearFraIndRest is the shared
' reset that the group paths run before new values appear; the individual path skips it. Choices
' are recorded in LockUserForm.PendingGroupID and PendingDTRID for other code to read. The
' fourteen From and To text boxes refuse typing, set their selection on focus and call
' SafeDateDiff when focus leaves.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library

Partial Friend Class frmDayTime
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Reads only the current row of rsRestricts. For each day, the From column (SunF, MonF, and so
    ''' on) picks one of three displays. "No Restrictions" ticks both the day box and its N box and
    ''' shows the label. "No Access" shows the label with that caption but leaves the day box as it
    ''' was. Any other value, including a misspelt marker, is treated as active hours. The To column
    ''' (SunT, MonT, and so on) is read only in that third case.
    ''' </summary>
    Private Sub ShowRestrictSettings(ByVal rsRestricts As ADORecordset)

        ' The next-day labels that the LostFocus handlers pass to SafeDateDiff start hidden each
        ' time a row is shown.
        lblSUN.Visible = False
        lblMON.Visible = False
        lblTUE.Visible = False
        lblWED.Visible = False
        lblTHU.Visible = False
        lblFRI.Visible = False
        lblSAT.Visible = False

        With rsRestricts

            'if field contains "No Restrictions" or "No Access" hide the time fields

            'Sunday
            If .Fields("SunF").Value = "No Restrictions" Then
                chkSun.Checked = True
                chkSunN.Checked = True
                cmbSunF.Visible = False
                cmbSunT.Visible = False
                txtSunF.Visible = False
                txtSunT.Visible = False
                lblSunNo.Visible = True
                lblSunNo.Caption = "No Restrictions"
            ' chkSun is not set here. Because lstGroups_AfterCheck runs ClearFraIndRest first, a
            ' "No Access" day shows with its box unticked.
            ElseIf .Fields("SunF").Value = "No Access" Then
                cmbSunF.Visible = False
                cmbSunT.Visible = False
                txtSunF.Visible = False
                txtSunT.Visible = False
                lblSunNo.Visible = True
                lblSunNo.Caption = "No Access"
            Else
                'SUN - Active Hours
                chkSun.Checked = True
                ' Field values are assigned to Text as they are, so the time format shown is
                ' whatever the table stores.
                txtSunF.Text = .Fields("SunF").Value
                txtSunT.Text = .Fields("SunT").Value
                cmbSunF.Visible = True
                cmbSunT.Visible = True
                txtSunF.Visible = True
                txtSunT.Visible = True
                lblSunNo.Visible = False
            End If

            'Monday
            If .Fields("MonF").Value = "No Restrictions" Then
                chkMon.Checked = True
                chkMonN.Checked = True
                cmbMonF.Visible = False
                cmbMonT.Visible = False
                txtMonF.Visible = False
                txtMonT.Visible = False
                lblMonNo.Visible = True
                lblMonNo.Caption = "No Restrictions"
            ElseIf .Fields("MonF").Value = "No Access" Then
                cmbMonF.Visible = False
                cmbMonT.Visible = False
                txtMonF.Visible = False
                txtMonT.Visible = False
                lblMonNo.Visible = True
                lblMonNo.Caption = "No Access"
            Else
                'Mon - Active Hours
                chkMon.Checked = True
                txtMonF.Text = .Fields("MonF").Value
                txtMonT.Text = .Fields("MonT").Value
                cmbMonF.Visible = True
                cmbMonT.Visible = True
                txtMonF.Visible = True
                txtMonT.Visible = True
                lblMonNo.Visible = False
            End If

            'Tuesday
            If .Fields("TueF").Value = "No Restrictions" Then
                chkTue.Checked = True
                chkTueN.Checked = True
                cmbTueF.Visible = False
                cmbTueT.Visible = False
                txtTueF.Visible = False
                txtTueT.Visible = False
                lblTueNo.Visible = True
                lblTueNo.Caption = "No Restrictions"
            ElseIf .Fields("TueF").Value = "No Access" Then
                cmbTueF.Visible = False
                cmbTueT.Visible = False
                txtTueF.Visible = False
                txtTueT.Visible = False
                lblTueNo.Visible = True
                lblTueNo.Caption = "No Access"
            Else
                'Tue - Active Hours
                chkTue.Checked = True
                txtTueF.Text = .Fields("TueF").Value
                txtTueT.Text = .Fields("TueT").Value
                cmbTueF.Visible = True
                cmbTueT.Visible = True
                txtTueF.Visible = True
                txtTueT.Visible = True
                lblTueNo.Visible = False
            End If


            'Wednesday
            If .Fields("WedF").Value = "No Restrictions" Then
                chkWed.Checked = True
                chkWedN.Checked = True
                cmbWedF.Visible = False
                cmbWedT.Visible = False
                txtWedF.Visible = False
                txtWedT.Visible = False
                lblWedNo.Visible = True
                lblWedNo.Caption = "No Restrictions"
            ElseIf .Fields("WedF").Value = "No Access" Then
                cmbWedF.Visible = False
                cmbWedT.Visible = False
                txtWedF.Visible = False
                txtWedT.Visible = False
                lblWedNo.Visible = True
                lblWedNo.Caption = "No Access"
            Else
                'Wed - Active Hours
                chkWed.Checked = True
                txtWedF.Text = .Fields("WedF").Value
                txtWedT.Text = .Fields("WedT").Value
                cmbWedF.Visible = True
                cmbWedT.Visible = True
                txtWedF.Visible = True
                txtWedT.Visible = True
                lblWedNo.Visible = False
            End If

            'Thursday
            If .Fields("ThuF").Value = "No Restrictions" Then
                chkThu.Checked = True
                chkThuN.Checked = True
                cmbThuF.Visible = False
                cmbThuT.Visible = False
                txtThuF.Visible = False
                txtThuT.Visible = False
                lblThuNo.Visible = True
                lblThuNo.Caption = "No Restrictions"
            ElseIf .Fields("ThuF").Value = "No Access" Then
                cmbThuF.Visible = False
                cmbThuT.Visible = False
                txtThuF.Visible = False
                txtThuT.Visible = False
                lblThuNo.Visible = True
                lblThuNo.Caption = "No Access"
            Else
                'Thu - Active Hours
                chkThu.Checked = True
                txtThuF.Text = .Fields("ThuF").Value
                txtThuT.Text = .Fields("ThuT").Value
                cmbThuF.Visible = True
                cmbThuT.Visible = True
                txtThuF.Visible = True
                txtThuT.Visible = True
                lblThuNo.Visible = False
            End If

            'Friday
            If .Fields("FriF").Value = "No Restrictions" Then
                chkFri.Checked = True
                chkFriN.Checked = True
                cmbFriF.Visible = False
                cmbFriT.Visible = False
                txtFriF.Visible = False
                txtFriT.Visible = False
                lblFriNo.Visible = True
                lblFriNo.Caption = "No Restrictions"
            ElseIf .Fields("FriF").Value = "No Access" Then
                cmbFriF.Visible = False
                cmbFriT.Visible = False
                txtFriF.Visible = False
                txtFriT.Visible = False
                lblFriNo.Visible = True
                lblFriNo.Caption = "No Access"
            Else
                'Fri - Active Hours
                chkFri.Checked = True
                txtFriF.Text = .Fields("FriF").Value
                txtFriT.Text = .Fields("FriT").Value
                cmbFriF.Visible = True
                cmbFriT.Visible = True
                txtFriF.Visible = True
                txtFriT.Visible = True
                lblFriNo.Visible = False
            End If

            'Saturday
            If .Fields("SatF").Value = "No Restrictions" Then
                chkSat.Checked = True
                chkSatN.Checked = True
                cmbSatF.Visible = False
                cmbSatT.Visible = False
                txtSatF.Visible = False
                txtSatT.Visible = False
                lblSatNo.Visible = True
                lblSatNo.Caption = "No Restrictions"
            ElseIf .Fields("SatF").Value = "No Access" Then
                cmbSatF.Visible = False
                cmbSatT.Visible = False
                txtSatF.Visible = False
                txtSatT.Visible = False
                lblSatNo.Visible = True
                lblSatNo.Caption = "No Access"
            Else
                'Sat - Active Hours
                chkSat.Checked = True
                txtSatF.Text = .Fields("SatF").Value
                txtSatT.Text = .Fields("SatT").Value
                cmbSatF.Visible = True
                cmbSatT.Visible = True
                txtSatF.Visible = True
                txtSatT.Visible = True
                lblSatNo.Visible = False
            End If
        End With
    End Sub

    Private Sub Form_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub

    ''' <summary>
    ''' Makes lstGroups behave as a single-choice list and shows the chosen group's hours. Work
    ''' happens only when a node becomes checked. Any uncheck that reaches this handler, including
    ''' those caused here, in the Catch or by the option buttons, skips the If and does nothing.
    ''' </summary>
    Private Sub lstGroups_AfterCheck(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles lstGroups.AfterCheck

        Try
            If e.Node.Checked = True Then

                'only one can be checked at a time
                Dim ndCurrentNode As VB6Node

                For Each ndCurrentNode In lstGroups.Nodes
                    ' Nodes are compared by Text, so another checked node with the same text as
                    ' e.Node stays checked. The group id is also looked up by that text.
                    If ndCurrentNode.Checked = True And ndCurrentNode.Text <> e.Node.Text Then
                        'UN CHECK IT
                        ndCurrentNode.Checked = False
                    End If
                Next

                'CLEAR THE SCREEN
                ClearFraIndRest()

                'SHOW THE SETTINGS
                Dim gID As Integer = GetGroupIDFromName(e.Node.Text)

                ' The group is recorded as pending before its row is found. The Catch puts it back
                ' to 0 if loading fails.
                LockUserForm.PendingGroupID = gID

                Dim strSQL As String

                ' gID is an Integer, so only its numeric text goes into the query. The join
                ' selects the restriction row whose DTRID matches the DTRID held by the group's
                ' GroupDef row.
                strSQL = String.Format("SELECT DTR.* FROM DayTimeRestrictions AS DTR, GroupDef AS G WHERE G.DTRID = DTR.DTRID AND GroupID = {0}", gID)

                ' ShowRestrictSettings runs before DTRID is read, and Using disposes the recordset
                ' even when either step throws.
                Using rs = db.ExecuteQuery(strSQL)
                    ShowRestrictSettings(rs)
                    LockUserForm.PendingDTRID = rs.Fields("DTRID").Value
                End Using

                ' A third argument of False, unlike the True passed by optRes, leaves a group's
                ' hours visible but not editable in fraIndRest.
                EnableMyFrame(Me, fraIndRest, False, False)

            End If

        Catch ex As Exception
            ' If the query returns no row or a field cannot be read, the exception is logged, the
            ' node is unchecked again, no group is left pending and the user is told.
            LogThisIDE(ex)
            LockUserForm.PendingGroupID = 0
            e.Node.Checked = False
            Helpers.FormHelper.ModalMsgError("The hours for this group could not be loaded.")
        End Try

    End Sub

    ''' <summary>
    ''' Turns a click on a node into checking it. Setting Checked leads to AfterCheck loading the
    ''' group, and the selection change is cancelled, so the selected node never moves through this
    ''' event.
    ''' </summary>
    Private Sub lstGroups_BeforeSelect(sender As System.Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles lstGroups.BeforeSelect

        e.Node.Checked = True
        e.Cancel = True

    End Sub

    ''' <summary>
    ''' Group mode clears and locks the day display and enables fraGroups so a group can be checked.
    ''' Groups that were already checked stay checked, and PendingGroupID is left as it is.
    ''' </summary>
    Private Sub optGroup_Click() Handles optGroup.Click
        ClearFraIndRest()
        EnableMyFrame(Me, fraIndRest, False, False)
        fraGroups.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns every day to the blank state that ShowRestrictSettings later overwrites: time boxes
    ''' and combos hidden, lblXxxNo labels shown, next-day labels hidden, day boxes unticked and
    ''' time text emptied. The N boxes such as chkSunN are not changed here.
    ''' </summary>
    Private Sub ClearFraIndRest()
        'HIDE ALL MAIN INDREST
        txtSunF.Visible = False
        txtSunT.Visible = False
        cmbSunF.Visible = False
        cmbSunT.Visible = False
        txtMonF.Visible = False
        txtMonT.Visible = False
        cmbMonF.Visible = False
        cmbMonT.Visible = False
        txtTueF.Visible = False
        txtTueT.Visible = False
        cmbTueF.Visible = False
        cmbTueT.Visible = False
        txtWedF.Visible = False
        txtWedT.Visible = False
        cmbWedF.Visible = False
        cmbWedT.Visible = False
        txtThuF.Visible = False
        txtThuT.Visible = False
        cmbThuF.Visible = False
        cmbThuT.Visible = False
        txtFriF.Visible = False
        txtFriT.Visible = False
        cmbFriF.Visible = False
        cmbFriT.Visible = False
        txtSatF.Visible = False
        txtSatT.Visible = False
        cmbSatF.Visible = False
        cmbSatT.Visible = False

        'SHOW NO RESTRICTION LABELS
        lblSunNo.Visible = True
        lblMonNo.Visible = True
        lblTueNo.Visible = True
        lblWedNo.Visible = True
        lblThuNo.Visible = True
        lblFriNo.Visible = True
        lblSatNo.Visible = True

        lblSUN.Visible = False
        lblMON.Visible = False
        lblTUE.Visible = False
        lblWED.Visible = False
        lblTHU.Visible = False
        lblFRI.Visible = False
        lblSAT.Visible = False
        'UNCHECK THE DAY BOXES
        chkSun.Checked = False
        chkMon.Checked = False
        chkTue.Checked = False
        chkWed.Checked = False
        chkThu.Checked = False
        chkFri.Checked = False
        chkSat.Checked = False

        'blank the active time fields
        txtSunF.Clear()
        txtSunT.Clear()
        txtMonF.Clear()
        txtMonT.Clear()
        txtTueF.Clear()
        txtTueT.Clear()
        txtWedF.Clear()
        txtWedT.Clear()
        txtThuF.Clear()
        txtThuT.Clear()
        txtFriF.Clear()
        txtFriT.Clear()
        txtSatF.Clear()
        txtSatT.Clear()
    End Sub

    ''' <summary>
    ''' No-restriction mode clears the days, unchecks every group, drops the pending group and
    ''' disables both frames, so nothing is left to choose.
    ''' </summary>
    Private Sub optNoRes_Click() Handles optNoRes.Click
        'CLEAR THE SCREEN
        ClearFraIndRest()

        'NOW UNCHECK ANY CHECKED GROUPS
        Dim P As Short

        ' Nodes is indexed from 1 here. Any AfterCheck raised by these unchecks finds the node
        ' unchecked and does nothing.
        For P = 1 To lstGroups.Nodes.Count
            lstGroups.Nodes(P).Checked = False
        Next

        LockUserForm.PendingGroupID = 0

        EnableMyFrame(Me, fraIndRest, False, False)
        fraGroups.Enabled = False
    End Sub

    ''' <summary>
    ''' Individual mode unchecks the groups and drops the pending group, as optNoRes does. It then
    ''' enables fraIndRest but does not call ClearFraIndRest. Whatever days are on screen, such as
    ''' those of a group just viewed, stay and become editable.
    ''' </summary>
    Private Sub optRes_Click() Handles optRes.Click
        'NOW UNCHECK ANY CHECKED GROUPS
        Dim P As Short

        For P = 1 To lstGroups.Nodes.Count
            lstGroups.Nodes(P).Checked = False
        Next

        LockUserForm.PendingGroupID = 0

        EnableMyFrame(Me, fraIndRest, True, False)
        fraGroups.Enabled = False
    End Sub

    ''' <summary>
    ''' Leaving either Friday box runs the same check, passing the To box first, the From box second
    ''' and the next day's label, lblSAT. Every day follows this pattern.
    ''' </summary>
    Private Sub txtFriF_LostFocus() Handles txtFriF.LostFocus
        SafeDateDiff(txtFriT, txtFriF, lblSAT)
    End Sub

    ''' <summary>
    ''' Setting KeyAscii to 0 swallows every typed key, so text in these boxes changes only through
    ''' code such as ShowRestrictSettings.
    ''' </summary>
    Private Sub txtFriF_KeyPress(ByRef KeyAscii As Short) Handles txtFriF.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtFriT_LostFocus() Handles txtFriT.LostFocus
        SafeDateDiff(txtFriT, txtFriF, lblSAT)
    End Sub

    Private Sub txtFriT_KeyPress(ByRef KeyAscii As Short) Handles txtFriT.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtMonF_LostFocus() Handles txtMonF.LostFocus
        SafeDateDiff(txtMonT, txtMonF, lblTUE)
    End Sub

    Private Sub txtMonF_KeyPress(ByRef KeyAscii As Short) Handles txtMonF.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtMonT_LostFocus() Handles txtMonT.LostFocus
        SafeDateDiff(txtMonT, txtMonF, lblTUE)
    End Sub

    Private Sub txtMonT_KeyPress(ByRef KeyAscii As Short) Handles txtMonT.KeyPress
        KeyAscii = 0
    End Sub

    ''' <summary>
    ''' Saturday's label argument wraps around to lblSUN, the first day of the week.
    ''' </summary>
    Private Sub txtSatF_LostFocus() Handles txtSatF.LostFocus
        SafeDateDiff(txtSatT, txtSatF, lblSUN)
    End Sub

    Private Sub txtSatF_KeyPress(ByRef KeyAscii As Short) Handles txtSatF.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtSatT_LostFocus() Handles txtSatT.LostFocus
        SafeDateDiff(txtSatT, txtSatF, lblSUN)
    End Sub

    Private Sub txtSatT_KeyPress(ByRef KeyAscii As Short) Handles txtSatT.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtSunF_LostFocus() Handles txtSunF.LostFocus
        SafeDateDiff(txtSunT, txtSunF, lblMON)
    End Sub

    ''' <summary>
    ''' Puts the selection at the first character with a length of Len6 of the current text, so each
    ''' focus starts from the same selection however the user arrived.
    ''' </summary>
    Private Sub txtSunF_GotFocus() Handles txtSunF.GotFocus
        txtSunF.SelStart = 0
        txtSunF.SelLength = Len6(txtSunF.Text)
    End Sub

    Private Sub txtSunF_KeyPress(ByRef KeyAscii As Short) Handles txtSunF.KeyPress
        KeyAscii = 0
    End Sub

    ''' <summary>
    ''' Both Sunday boxes pass identical arguments, so the check runs whichever box was last left.
    ''' </summary>
    Private Sub txtSunT_LostFocus() Handles txtSunT.LostFocus
        SafeDateDiff(txtSunT, txtSunF, lblMON)
    End Sub

    Private Sub txtSunT_GotFocus() Handles txtSunT.GotFocus
        txtSunT.SelStart = 0
        txtSunT.SelLength = Len6(txtSunT.Text)
    End Sub

    Private Sub txtMonF_GotFocus() Handles txtMonF.GotFocus
        txtMonF.SelStart = 0
        txtMonF.SelLength = Len6(txtMonF.Text)
    End Sub

    Private Sub txtMonT_GotFocus() Handles txtMonT.GotFocus
        txtMonT.SelStart = 0
        txtMonT.SelLength = Len6(txtMonT.Text)
    End Sub

    ''' <summary>
    ''' Like the other thirteen KeyPress handlers, this discards the key, so Sunday's To box accepts
    ''' no typing.
    ''' </summary>
    Private Sub txtSunT_KeyPress(ByRef KeyAscii As Short) Handles txtSunT.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtThuF_LostFocus() Handles txtThuF.LostFocus
        SafeDateDiff(txtThuT, txtThuF, lblFRI)
    End Sub

    Private Sub txtThuF_KeyPress(ByRef KeyAscii As Short) Handles txtThuF.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtThuT_LostFocus() Handles txtThuT.LostFocus
        SafeDateDiff(txtThuT, txtThuF, lblFRI)
    End Sub

    Private Sub txtThuT_KeyPress(ByRef KeyAscii As Short) Handles txtThuT.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtTueF_LostFocus() Handles txtTueF.LostFocus
        SafeDateDiff(txtTueT, txtTueF, lblWED)
    End Sub

    Private Sub txtTueF_GotFocus() Handles txtTueF.GotFocus
        txtTueF.SelStart = 0
        txtTueF.SelLength = Len6(txtTueF.Text)
    End Sub

    Private Sub txtTueF_KeyPress(ByRef KeyAscii As Short) Handles txtTueF.KeyPress
        KeyAscii = 0
    End Sub

    ''' <summary>
    ''' Tuesday's pair checks against lblWED, the label of the day after it.
    ''' </summary>
    Private Sub txtTueT_LostFocus() Handles txtTueT.LostFocus
        SafeDateDiff(txtTueT, txtTueF, lblWED)
    End Sub

    Private Sub txtTueT_GotFocus() Handles txtTueT.GotFocus
        txtTueT.SelStart = 0
        txtTueT.SelLength = Len6(txtTueT.Text)
    End Sub

    Private Sub txtTueT_KeyPress(ByRef KeyAscii As Short) Handles txtTueT.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtWedF_LostFocus() Handles txtWedF.LostFocus
        SafeDateDiff(txtWedT, txtWedF, lblTHU)
    End Sub

    Private Sub txtWedF_GotFocus() Handles txtWedF.GotFocus
        txtWedF.SelStart = 0
        txtWedF.SelLength = Len6(txtWedF.Text)
    End Sub

    Private Sub txtWedF_KeyPress(ByRef KeyAscii As Short) Handles txtWedF.KeyPress
        KeyAscii = 0
    End Sub

    Private Sub txtWedT_LostFocus() Handles txtWedT.LostFocus
        SafeDateDiff(txtWedT, txtWedF, lblTHU)
    End Sub

    Private Sub txtWedT_GotFocus() Handles txtWedT.GotFocus
        txtWedT.SelStart = 0
        txtWedT.SelLength = Len6(txtWedT.Text)
    End Sub

    Private Sub txtThuF_GotFocus() Handles txtThuF.GotFocus
        txtThuF.SelStart = 0
        txtThuF.SelLength = Len6(txtThuF.Text)
    End Sub

    Private Sub txtThuT_GotFocus() Handles txtThuT.GotFocus
        txtThuT.SelStart = 0
        txtThuT.SelLength = Len6(txtThuT.Text)
    End Sub

    Private Sub txtFriF_GotFocus() Handles txtFriF.GotFocus
        txtFriF.SelStart = 0
        txtFriF.SelLength = Len6(txtFriF.Text)
    End Sub

    Private Sub txtFriT_GotFocus() Handles txtFriT.GotFocus
        txtFriT.SelStart = 0
        txtFriT.SelLength = Len6(txtFriT.Text)
    End Sub

    Private Sub txtSatF_GotFocus() Handles txtSatF.GotFocus
        txtSatF.SelStart = 0
        txtSatF.SelLength = Len6(txtSatF.Text)
    End Sub

    ''' <summary>
    ''' This is the last of fourteen GotFocus handlers, one for each From and To box, and all of
    ''' them set the selection the same way.
    ''' </summary>
    Private Sub txtSatT_GotFocus() Handles txtSatT.GotFocus
        txtSatT.SelStart = 0
        txtSatT.SelLength = Len6(txtSatT.Text)
    End Sub
End Class
