' Edits the weekly day/time restriction that LockUserForm holds as pending, using its
' PendingGroupID and PendingDTRID as the shared state in both directions. On load it fills the
' group tree from GroupDef and either checks the node of the pending group or reads the pending
' DayTimeRestrictions row to choose an option and fill the day controls. On OK, when no group is
' pending, it either sets the pending restriction ID to 0 or inserts a new row of fourteen from/to
' values and stores that row's ID back on LockUserForm.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports ZenteBex.VB6Winsock
Imports DorteTia.VB6Library
Imports System.Data.Entity
Imports EntityFramework.Utilities
Imports DorteTia.LightODBC
Imports System.Data.Entity.Core.Objects
Imports System.Data.EntityClient
Imports LvCommonAppdata

Partial Friend Class frmDayTime
    Inherits DorteTia.VB6Library.VB6Form


    ''' <summary>
    ''' Turns the seven day rows into fourteen quoted values in Sunday-to-Saturday order, from
    ''' before to, matching the column list of the INSERT. When a group is pending nothing is saved
    ''' and the form just closes.
    ''' </summary>
    Private Sub cmdOK_Click() Handles cmdOK.Click
        Const cSub = "cmdOK_Click"
        Dim dtrid As Object

        Try
            Dim sql As String = ""
            Dim str As New StringBuilder6
            str = ""

            ' Controls stay disabled during the save. The Finally block turns them back on,
            ' including after a failed validation, where the early exit leaves the form open.
            EnableMe(False)

            If ValidateMe() = False Then
                Exit Sub
            End If

            ' With a group pending, no restriction row is written and PendingDTRID keeps its
            ' current value.
            If LockUserForm.PendingGroupID = 0 Then
                If optNoRes.Value Then
                    ' The No Restrictions option is recorded as ID 0 instead of as a stored row.
                    LockUserForm.PendingDTRID = 0
                Else
                    ' And binds tighter than Or, so this reads (day ticked And its N box ticked)
                    ' Or (day ticked And from equals to And not both at MaskTime). Example: Sunday
                    ' ticked, N unticked, 09:00 to 09:00 gives No Restrictions. The same with both
                    ' boxes at MaskTime fails here and falls through to No Access.
                    If chkSun.Checked And chkSunN.Checked Or (chkSun.Checked And txtSunF.Text = txtSunT.Text) And (txtSunF.Text <> MaskTime Or txtSunT.Text <> MaskTime) Then
                        str = str & "," & Quote("No Restrictions") & "," & Quote("No Restrictions")

                    ElseIf Not chkSun.Checked Or txtSunF.Text = MaskTime Or txtSunT.Text = MaskTime Then
                        str = str & "," & Quote("No Access") & "," & Quote("No Access")
                    Else
                        ' Otherwise the two times are stored exactly as typed in the boxes.
                        str = str & "," & Quote(txtSunF.Text) & "," & Quote(txtSunT.Text)
                    End If

                    ' The other six days repeat the Sunday rules, and the order of these blocks
                    ' sets the order of the values in the INSERT.
                    If chkMon.Checked And chkMonN.Checked Or (chkMon.Checked And txtMonF.Text = txtMonT.Text) And (txtMonF.Text <> MaskTime Or txtMonT.Text <> MaskTime) Then
                        str = str & "," & Quote("No Restrictions") & "," & Quote("No Restrictions")

                    ElseIf Not chkMon.Checked Or txtMonF.Text = MaskTime Or txtMonT.Text = MaskTime Then
                        str = str & "," & Quote("No Access") & "," & Quote("No Access")
                    Else
                        str = str & "," & Quote(txtMonF.Text) & "," & Quote(txtMonT.Text)
                    End If

                    If chkTue.Checked And chkTueN.Checked Or (chkTue.Checked And txtTueF.Text = txtTueT.Text) And (txtTueF.Text <> MaskTime Or txtTueT.Text <> MaskTime) Then
                        str = str & "," & Quote("No Restrictions") & "," & Quote("No Restrictions")
                    ElseIf Not chkTue.Checked Or txtTueF.Text = MaskTime Or txtTueT.Text = MaskTime Then
                        str = str & "," & Quote("No Access") & "," & Quote("No Access")
                    Else
                        str = str & "," & Quote(txtTueF.Text) & "," & Quote(txtTueT.Text)
                    End If

                    If chkWed.Checked And chkWedN.Checked Or (chkWed.Checked And txtWedF.Text = txtWedT.Text) And (txtWedF.Text <> MaskTime Or txtWedT.Text <> MaskTime) Then
                        str = str & "," & Quote("No Restrictions") & "," & Quote("No Restrictions")
                    ElseIf Not chkWed.Checked Or txtWedF.Text = MaskTime Or txtWedT.Text = MaskTime Then
                        str = str & "," & Quote("No Access") & "," & Quote("No Access")
                    Else
                        str = str & "," & Quote(txtWedF.Text) & "," & Quote(txtWedT.Text)
                    End If

                    If chkThu.Checked And chkThuN.Checked Or (chkThu.Checked And txtThuF.Text = txtThuT.Text) And (txtThuF.Text <> MaskTime Or txtThuT.Text <> MaskTime) Then
                        str = str & "," & Quote("No Restrictions") & "," & Quote("No Restrictions")
                    ElseIf Not chkThu.Checked Or txtThuF.Text = MaskTime Or txtThuT.Text = MaskTime Then
                        str = str & "," & Quote("No Access") & "," & Quote("No Access")
                    Else
                        str = str & "," & Quote(txtThuF.Text) & "," & Quote(txtThuT.Text)
                    End If

                    If chkFri.Checked And chkFriN.Checked Or (chkFri.Checked And txtFriF.Text = txtFriT.Text) And (txtFriF.Text <> MaskTime Or txtFriT.Text <> MaskTime) Then
                        str = str & "," & Quote("No Restrictions") & "," & Quote("No Restrictions")
                    ElseIf Not chkFri.Checked Or txtFriF.Text = MaskTime Or txtFriT.Text = MaskTime Then
                        str = str & "," & Quote("No Access") & "," & Quote("No Access")
                    Else
                        str = str & "," & Quote(txtFriF.Text) & "," & Quote(txtFriT.Text)
                    End If

                    If chkSat.Checked And chkSatN.Checked Or (chkSat.Checked And txtSatF.Text = txtSatT.Text) And (txtSatF.Text <> MaskTime Or txtSatT.Text <> MaskTime) Then
                        str = str & "," & Quote("No Restrictions") & "," & Quote("No Restrictions")
                    ElseIf Not chkSat.Checked Or txtSatF.Text = MaskTime Or txtSatT.Text = MaskTime Then
                        str = str & "," & Quote("No Access") & "," & Quote("No Access")
                    Else
                        str = str & "," & Quote(txtSatF.Text) & "," & Quote(txtSatT.Text)
                    End If

                    ' Each day adds a leading comma, so this drops the first one and leaves 14
                    ' values for the 14 columns.
                    str = Mid(str, 2)
                    sql = "INSERT INTO DayTimeRestrictions" & " (SunF,SunT,MonF,MonT,TueF,TueT,WedF,WedT,ThuF,ThuT,FriF,FriT,SatF,SatT) VALUES(" & str & ")"
                    ExecuteSqlNonQuery(db, sql)

                    ' The new row's ID is read back as the largest DTRID in the table after the
                    ' insert.
                    sql = "SELECT MAX(DTRID) FROM DayTimeRestrictions"
                    dtrid = GetSqlScalar(sql)
                    LockUserForm.PendingDTRID = dtrid
                End If

            End If

            ' The form only closes when nothing threw. On an error the exception is logged and the
            ' form stays open with its controls enabled again.
            Me.Close()

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            EnableMe(True)
        End Try

    End Sub

    ''' <summary>
    ''' Restores the dialog from LockUserForm's pending IDs. A group whose ID matches takes
    ''' priority; otherwise the stored restriction row decides which option is set.
    ''' </summary>
    Private Sub frmDayTime_Load() Handles MyBase.Load
        Const cSub = "frmDayTime_Load"
        Dim groupMatched As Boolean
        Dim matchedGroupName As String = ""

        Try
            ' Copies of the pending IDs are kept on the form, but the rest of this method reads
            ' them directly from LockUserForm.
            Me._pendingDTRID = LockUserForm.PendingDTRID
            Me._pendingGroupId = LockUserForm.PendingGroupID
            lstGroups.Nodes.Clear()

            Using rs = ExecuteQuery(db, "SELECT GroupID, GroupName FROM GroupDef")

                If rs.EOF Then
                    haveGroups = False
                Else
                    haveGroups = True
                    Do While Not rs.EOF
                        lstGroups.Nodes.Add(Nothing, MSComctlLib.TreeRelationshipConstants.tvwNext, Nothing, rs.Fields("Groupname").Value)
                        ' groupMatched is set only when some group's ID equals PendingGroupID, so 0 never
                        ' matches unless a group has that ID.
                        If rs.Fields("GroupID").Value = LockUserForm.PendingGroupID Then
                            groupMatched = True
                            Me.optGroup.Value = True
                            matchedGroupName = rs.Fields("Groupname").Value

                        End If
                        rs.MoveNext()
                    Loop
                End If
            End Using

            If groupMatched Then

                ' Nodes were added by name only, so the matched group is found again by its text.
                ' If names are duplicated, the first node with that name is checked.
                For Each gr As VB6Node In Me.lstGroups.Nodes

                    If gr.Text = matchedGroupName Then
                        gr.Checked = True
                        Exit For
                    End If

                Next
            Else
                ' If no row has the pending DTRID, the dialog opens on the No Restrictions option.
                Using rs = ExecuteQuery(db, "SELECT * FROM DayTimeRestrictions WHERE DTRID = " & LockUserForm.PendingDTRID)
                    If rs.EOF Then
                        optNoRes.Value = True
                    Else
                        With rs
                            ' All fourteen No Access is what cmdOK_Click writes when every day is
                            ' unticked or left at MaskTime. It reopens as restricted with the day
                            ' frame enabled, but ShowRestrictSettings is not called, so the day
                            ' controls are not filled from the row.
                            If .Fields("SunT").Value.Equals("No Access") AndAlso .Fields("SunF").Value.Equals("No Access") AndAlso
                               .Fields("MonT").Value.Equals("No Access") AndAlso .Fields("MonF").Value.Equals("No Access") AndAlso
                               .Fields("TueT").Value.Equals("No Access") AndAlso .Fields("TueF").Value.Equals("No Access") AndAlso
                               .Fields("WedT").Value.Equals("No Access") AndAlso .Fields("WedF").Value.Equals("No Access") AndAlso
                               .Fields("ThuT").Value.Equals("No Access") AndAlso .Fields("ThuF").Value.Equals("No Access") AndAlso
                               .Fields("FriT").Value.Equals("No Access") AndAlso .Fields("FriF").Value.Equals("No Access") AndAlso
                               .Fields("SatT").Value.Equals("No Access") AndAlso .Fields("SatF").Value.Equals("No Access") Then

                                optRes.Value = True
                                EnableMyFrame(Me, fraIndRest, True, False)

                            ' All fourteen No Restrictions, written when every day is ticked with
                            ' its N box or with equal times, maps back to the No Restrictions
                            ' option with the day frame disabled.
                            ElseIf .Fields("SunT").Value.Equals("No Restrictions") AndAlso .Fields("SunF").Value.Equals("No Restrictions") AndAlso
                                   .Fields("MonT").Value.Equals("No Restrictions") AndAlso .Fields("MonF").Value.Equals("No Restrictions") AndAlso
                                   .Fields("TueT").Value.Equals("No Restrictions") AndAlso .Fields("TueF").Value.Equals("No Restrictions") AndAlso
                                   .Fields("WedT").Value.Equals("No Restrictions") AndAlso .Fields("WedF").Value.Equals("No Restrictions") AndAlso
                                   .Fields("ThuT").Value.Equals("No Restrictions") AndAlso .Fields("ThuF").Value.Equals("No Restrictions") AndAlso
                                   .Fields("FriT").Value.Equals("No Restrictions") AndAlso .Fields("FriF").Value.Equals("No Restrictions") AndAlso
                                   .Fields("SatT").Value.Equals("No Restrictions") AndAlso .Fields("SatF").Value.Equals("No Restrictions") Then

                                optNoRes.Value = True
                                EnableMyFrame(Me, fraIndRest, False, False)

                            Else

                                optRes.Value = True
                                EnableMyFrame(Me, fraIndRest, True, False)
                                ' Any mix of times and markers is passed to ShowRestrictSettings,
                                ' with the recordset still open and on this row.
                                ShowRestrictSettings(rs)

                            End If
                        End With
                    End If
                End Using
            End If

            ' The form is enabled only after loading succeeds. If an exception is caught, it is
            ' logged and this call is skipped.
            EnableMe(True)

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub


    Private bActivated As Boolean
    ''' <summary>
    ''' Sets the caption once, adding the user name from LockUserForm's text box when that box is
    ''' not empty.
    ''' </summary>
    Private Sub Form_Activate() Handles Me.Activate
        Const cSub = "Form_Activate"

        Try
            ' bActivated makes the caption run only on the first Activate.
            If bActivated Then Exit Sub
            bActivated = True

            If LockUserForm.txtUserName.Text <> "" Then
                Me.Caption = "Day/Time Restrictions for " & LockUserForm.txtUserName.Text
            Else
                Me.Caption = "Day/Time Restrictions"
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub
End Class
