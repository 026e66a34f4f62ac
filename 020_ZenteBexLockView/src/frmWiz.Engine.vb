''' <summary>
''' The code wizard's page engine: shows a panel of Panels by name from its FrameName, Header,
''' Footer, ControlQty and ControlDefinition, moves on to the next one, and answers the event
''' buttons cmdEvent 0 Exit, 1 Back, 2 Next, 3 Save.
''' </summary>
Partial Friend Class frmWiz

    ''' <summary>The ordinary user's access level (9 is a supervisor); latch2Mode 1 to 3 as
    ''' LoadCmbLatch2Mode lists them; MCL and SecureMode: latch types past 021's connectors (1 to 6).</summary>
    Private Const CredLevel As Short = 1, PINandFIREopen As Short = 1, PINorFIREopen As Short = 2, Independent As Short = 3, MCL As Short = 7, SecureMode As Short = 8

    ''' <summary>
    ''' iFromIdx is the panel left by Next; 99 (a new start) and 100 (Back) keep the shown panel's
    ''' way back. A RedirectPrevIdx of 100 on the panel left keeps it too, any other nonzero one
    ''' becomes the way back instead of the panel left.
    ''' </summary>
    Private Sub ShowPanel(ByVal sName As String, ByVal iFromIdx As Short)
        Dim i, j, k As Short, sDef() As String
        For i = 0 To UBound(Panels)
            If Panels(i).FrameName <> "" Then Array.ForEach(Controls.Find(Panels(i).FrameName, True), Sub(c) c.Visible = False)
        Next
        i = Array.FindIndex(Panels, Function(p) p.PanelName = sName)
        If iFromIdx < 99 AndAlso Panels(iFromIdx).RedirectPrevIdx <> 100 Then Panels(i).PrevIdx = If(Panels(iFromIdx).RedirectPrevIdx <> 0, Panels(iFromIdx).RedirectPrevIdx, iFromIdx)
        iCurrPanelIdx = i
        sCurrPanelName = sName
        With Panels(i)
            Array.ForEach(Controls.Find(.FrameName, True), Sub(c) c.Visible = True)
            rtbHead.Text = .Header
            rtbFoot.Text = .Footer
            Select Case .FrameName
                Case "fraOpt"   ' "caption,1 when chosen"
                    For j = 0 To opt.UBound
                        sDef = Split(.ControlDefinition(j) & ",", ",")
                        opt(j).Visible = j < .ControlQty
                        opt(j).Caption = sDef(0)
                        opt(j).Value = j < .ControlQty AndAlso Val(sDef(1)) = 1
                        If opt(j).Value Then opt_Click(j)
                    Next
                Case "fraTxt"   ' "label,hint,length,key types"
                    ReDim ValidKeyType(txt.UBound)
                    For j = 0 To txt.UBound
                        sDef = Split(.ControlDefinition(j) & ",,,", ",")
                        txt(j).Visible = j < .ControlQty : lblLt(j).Visible = j < .ControlQty : lblRt(j).Visible = j < .ControlQty
                        lblLt(j).Caption = sDef(0) : lblRt(j).Caption = sDef(1)
                        txt(j).MaxLength = Val(sDef(2)) : ValidKeyType(j) = Val(sDef(3)) : txt(j).Text = ""
                    Next
                Case "fraCmd"   ' "caption,description,1 when enabled"
                    For j = 0 To cmd.UBound
                        sDef = Split(.ControlDefinition(j) & ",,", ",")
                        cmd(j).Visible = j < .ControlQty : lblCmd(j).Visible = j < .ControlQty
                        cmd(j).Caption = sDef(0) : lblCmd(j).Caption = Trim(sDef(1)) : cmd(j).Enabled = Val(sDef(2)) = 1
                    Next
                Case "fraCmb"   ' "label,item,item,..."
                    For j = 0 To cmb.UBound
                        sDef = Split(.ControlDefinition(j), ",")
                        lblCmb(j).Caption = sDef(0)
                        cmb(j).Clear()
                        For k = 1 To UBound(sDef) : cmb(j).AddItem(sDef(k)) : Next
                    Next
                Case "fraLst"   ' button captions; ControlDefinition(3): U users, L locks
                    For j = 0 To cmdFraLst.UBound
                        cmdFraLst(j).Visible = j < .ControlQty
                        cmdFraLst(j).Caption = .ControlDefinition(j)
                    Next
                    FillList(.ControlDefinition(3))
                Case "fraSummary"
                    If WizType = "User" Then ShowSummaryUser() Else ShowSummaryLock()
            End Select
            ShowEventButtons(.Events, If(.FrameName = "fraYN", "Yes", ""))
        End With
        PopulatePanel()
    End Sub

    ''' <summary>Checks and keeps what the panel holds, then shows the panel of its NextIdx; 99
    ''' and the "connect USB" panel let the connected lock decide (GetNextPanelUSB).</summary>
    Public Sub NextPanel()
        If Not ValidatedPanel() Then Exit Sub
        SavePanel()
        Dim iNext As Short = Panels(iCurrPanelIdx).NextIdx
        If iNext = 99 OrElse sCurrPanelName = "PleaseConnectUSB" Then iNext = GetNextPanelUSB()
        ShowPanel(Panels(iNext).PanelName, iCurrPanelIdx)
    End Sub

    Private Sub cmdEvent_Click(ByRef Index As Short)
        Select Case Index
            Case 0 : Unload6(Me)
            Case 1 : PreviousPanel()
            Case 2 : NextPanel()
            Case 3
                If WizType = "Lock" Then SaveLock(jcIs, jcLvDbIs, jcWas.qi("TempLock").ii(0)) Else SaveUser(sThisLUname, jcIs, jcLvDbIs, WizMode = "Edit", sGroupNameIs)
                NextPanel()
        End Select
    End Sub

    Private Sub EnableCmdEvent(bEnable As Boolean)
        For i As Short = 0 To 3
            cmdEvent(i).Enabled = bEnable
        Next
    End Sub

    ''' <summary>The list of fraLst: "U" the users that are not deleted, else the locks, by name.</summary>
    Public Sub FillList(ByVal sType As String)
        lst.Clear()
        Using rs = ADOExtension.ExecuteQuery(db, If(sType = "U", "SELECT UserName FROM UserDef WHERE Deleted=0 ORDER BY UserName", "SELECT LockName FROM Locks ORDER BY LockName"))
            Do Until rs.EOF
                lst.AddItem(rs.Fields(0).Value)
                rs.MoveNext()
            Loop
        End Using
    End Sub

End Class
