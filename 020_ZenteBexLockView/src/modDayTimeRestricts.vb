' Converts per-day access windows between 12-hour text and a compact stored code, and keeps a
' day/time restriction form's controls in step. GetRestrictions reads one user row and joins the
' dual PIN, the day/time string from MakeDayTimeString, a hex access mask, PIN type, PIN and super
' level into one string. ShowDbRestrictSettings fills the form's seven indexed day rows from a
' recordset. The click handlers keep all-day, set-time, time boxes and labels consistent, with
' ShowTimes and SetDayAfter handling visibility and the next-day label. The form is late bound, so
' each control array named here must exist on whatever form is passed.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Constants
Imports DorteTia.VBPowerPack

Module modDayTimeRestricts

    ' returns the start time as hhmm (24 hour) followed by the length of the
    ' access period in minutes, padded to four digits
    Function MakeAccessString(ByVal sFrom As String, ByVal sTo As String) As String
        ' Both times must be exactly eight characters, such as "09:30 AM": the hour comes from
        ' characters 1-2 and the minutes from 4-5. Any other length shows a warning and returns
        ' eight zeros.
        If Not Len6(sFrom) = 8 Or Not Len6(sTo) = 8 Then
            MsgBox6("Unable to Parse " & sFrom & " " & sTo, MsgBoxStyle.Exclamation, "Bad restriction")
            MakeAccessString = "00000000"
        Else
            Dim iMinutes As Short
            Dim iFromHour As Short = CShort(Left(sFrom, 2))
            Dim iFromMin As Short = CShort(Mid(sFrom, 4, 2))
            Dim iToHour As Short = CShort(Left(sTo, 2))
            Dim iToMin As Short = CShort(Mid(sTo, 4, 2))
            ' Converts to 24-hour time. PM adds 12 except at 12 PM, and 12 AM becomes hour 0.
            If InStr(1, sFrom, "PM") > 0 And Not iFromHour = 12 Then
                iFromHour = iFromHour + 12
            ElseIf InStr(1, sFrom, "AM") > 0 And iFromHour = 12 Then
                iFromHour = 0
            End If
            If InStr(1, sTo, "PM") > 0 And Not iToHour = 12 Then
                iToHour = iToHour + 12
            ElseIf InStr(1, sTo, "AM") > 0 And iToHour = 12 Then
                iToHour = 0
            End If
            ' And binds tighter than Or. An end earlier than the start means the window crosses
            ' midnight, so 24 hours are added to the end. Example: "10:00 PM" to "02:30 AM" gives
            ' from 22 and to 26, so 60*4+30-0 = 270 minutes and the result is "22000270". Equal
            ' times give 0 minutes.
            If iFromHour > iToHour Or iFromHour = iToHour And iToMin < iFromMin Then
                iToHour = iToHour + 24
            End If
            iMinutes = 60 * (iToHour - iFromHour) + iToMin - iFromMin
            ' sFrom is reused here to hold the normalised hhmm start.
            sFrom = PadString(CStr(iFromHour), 2, "0", 0) & PadString(CStr(iFromMin), 2, "0", 0)
            MakeAccessString = sFrom & PadString(CStr(iMinutes), 4, "0", 0)
        End If
    End Function

    'new function added 20040301, will read user restrictions
    'revised 20070824 to return new access string scheme
    Function GetRestrictions(ByVal username As String) As String
        Dim rs As New DorteTia.LightODBC.ADORecordset
        Try
            Dim MyAccess As Short = 0
            Dim strPIN As String = ""
            Dim strDualPIN As String = ""
            Dim strDayTime As String = ""
            ' Single quotes are doubled so the username stays inside the SQL string literal.
            rs = db.ExecuteQuery(String.Format("SELECT * FROM UserDef WHERE Username = '{0}'", Replace(username, "'", "''")))
            If Not rs.EOF Then
                ' SuperLevel supplies the low bits, and 16 and 32 are ORed in for PIN-based and
                ' passage mode. Example: SuperLevel 3 with both flags gives mask 51 (0x33) before
                ' Hex2 formats it.
                MyAccess = MyAccess Or CShort(rs.Fields("SuperLevel").Value)
                If rs.Fields("PINbased").Value Then
                    MyAccess = MyAccess Or 16 '0x10
                    ' DualPIN only enters the result for PIN-based users.
                    strDualPIN = rs.Fields("DualPIN").Value
                Else
                    strDualPIN = ""
                End If
                If rs.Fields("PassageMode").Value Then
                    MyAccess = MyAccess Or 32 '0x20
                End If
                strPIN = Hex2(MyAccess)
                strDayTime = MakeDayTimeString(username)
                ' Field order in the result is fixed: dual PIN, day/time, mask, PIN type, PIN,
                ' then the raw super level.
                Return strDualPIN & strDayTime & strPIN & rs.Fields("PINType").Value & rs.Fields("PIN").Value & rs.Fields("Superlevel").Value
            End If
        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex.Message)
        Finally
            rs.Close()
        End Try
        Return ""
    End Function

    ' accepts an open recordset from the calling procedure
    Sub ShowDbRestrictSettings(ByVal rs As DorteTia.LightODBC.ADORecordset, ByVal form As Object)
        Dim j As Short
        Dim sOrig As String
        Dim sRecFrom As String
        Dim sRecTo As String
        Dim bNoAccess As Boolean
        sRecFrom = ""
        sRecTo = ""
        bNoAccess = False

        ' With no row, the form shows "no restrictions" and the day controls are left untouched.
        If rs.EOF Then
            form.optNoRes.Value = True
            Exit Sub
        End If

        With rs
            ' Each day index 0-6 is mapped by GetDOW to a column prefix, with "F" and "T" suffixes
            ' for the from and to columns.
            For j = 0 To 6
                sOrig = GetDOW(j)
                sRecFrom = sOrig & "F"
                sRecTo = sOrig & "T"
                If .Fields(sRecFrom).Value = "No Restrictions" Then
                    form.chkAllDay(j).Checked = True
                ElseIf .Fields(sRecFrom).Value = "No Access" Then
                    ' Any day that is not unrestricted sets bNoAccess, so a single limited day
                    ' selects the restricted option.
                    bNoAccess = True
                    form.chkSetTime(j).Checked = False
                Else
                    bNoAccess = True
                    form.chkAllDay(j).Checked = False
                    form.chkSetTime(j).Checked = True
                    form.txtFromTime(j).text = .Fields(sRecFrom).Value
                    form.txtToTime(j).text = .Fields(sRecTo).Value
                End If
            Next j
        End With
        ' When the row has a group name and wizards are open, the radio options are left as they
        ' are.
        If Not (rs.Fields("Groupname").Value <> "" And bWizardsOpen) Then
            If bNoAccess Then
                form.optRes.Value = True
            Else
                form.optNoRes.Value = True
            End If
        End If
    End Sub

    Sub ResetFraAvail(ByVal inFrm As Object)
        Dim i As Short

        ' Resets every day to all-day and hides its next-day label.
        For i = 0 To 6
            inFrm.chkAllDay(i).Checked = True
            inFrm.lblDayAfter(i).Visible = False
        Next i
    End Sub

    Sub cmbFromTime_Clicked(ByVal Index As Short, ByVal inFrm As Object)
        On Error Resume Next
        ' Combo entries "12:00 noon" and "12:00 mid" become "12:00 PM" and "12:00 AM", keeping the
        ' eight-character form that MakeAccessString parses. On Error Resume Next ignores
        ' failures, such as SetFocus on a hidden box.
        If inFrm.cmbFromTime(Index).text = "12:00 noon" Then
            inFrm.txtFromTime(Index).text = "12:00 PM"
        ElseIf inFrm.cmbFromTime(Index).text = "12:00 mid" Then
            inFrm.txtFromTime(Index).text = "12:00 AM"
        Else
            inFrm.txtFromTime(Index).text = inFrm.cmbFromTime(Index).text
        End If
        inFrm.txtFromTime(Index).SetFocus()
    End Sub

    Sub cmbToTime_Clicked(ByVal Index As Short, ByVal inFrm As Object)
        On Error Resume Next
        If inFrm.cmbToTime(Index).text = "12:00 noon" Then
            inFrm.txtToTime(Index).text = "12:00 PM"
        ElseIf inFrm.cmbToTime(Index).text = "12:00 mid" Then
            inFrm.txtToTime(Index).text = "12:00 AM"
        Else
            inFrm.txtToTime(Index).text = inFrm.cmbToTime(Index).text
        End If
        inFrm.txtToTime(Index).SetFocus()
    End Sub

    Sub chkAllDay_Clicked(ByVal Index As Short, ByVal inFrm As Object)
        ' Ticking all-day also ticks set-time, hides the time entry and shows the "No Restriction"
        ' label.
        If inFrm.chkAllDay(Index).Checked = True Then
            inFrm.chkSetTime(Index).Checked = True
            inFrm.lblNotAvail(Index).Caption = "No Restriction"
            ShowTimes(Index, inFrm, False)
        Else
            ShowTimes(Index, inFrm)
        End If
    End Sub

    Sub ShowTimes(ByVal iIdx As Short, ByVal inFrm As Object, Optional ByVal bShow As Boolean = True)
        inFrm.cmbFromTime(iIdx).Visible = bShow
        inFrm.cmbToTime(iIdx).Visible = bShow
        inFrm.txtFromTime(iIdx).Visible = bShow
        inFrm.txtToTime(iIdx).Visible = bShow
        inFrm.lblNotAvail(iIdx).Visible = Not bShow
        ' Showing the times also refreshes the next-day label from the current from and to values.
        If bShow = True Then
            SetDayAfter(iIdx, inFrm)
        Else
            inFrm.lblDayAfter(iIdx).Visible = False
        End If
    End Sub

    Sub SetDayAfter(ByVal Index As Short, ByVal inFrm As Object)
        Dim textfromfield, txttofield, lbldayafter As Object
        textfromfield = inFrm.txtFromTime(Index)
        txttofield = inFrm.txtToTime(Index)
        lbldayafter = inFrm.lblDayAfter(Index)
        ' Arguments go in the order to, from, then label.
        frmDayTime.SafeDateDiff(txttofield, textfromfield, lbldayafter)
    End Sub

    Sub cmdChkAllDay_Clicked(ByVal inFrm As Object)
        Dim i As Short
        Dim iCheck As Short
        ' Day index 3 is the reference. If it is checked, every day is cleared to 0, otherwise
        ' every day is set to 1. Values are only assigned where they differ.
        If inFrm.chkAllDay(3).Checked = True Then
            iCheck = 0
        Else
            iCheck = 1
        End If
        For i = 0 To 6
            If inFrm.chkAllDay(i).Value <> iCheck Then
                inFrm.chkAllDay(i).Value = iCheck
            End If
        Next i
    End Sub

    Sub cmdChkAllTimes_Clicked(ByVal inFrm As Object)
        Dim i As Short
        Dim iCheck As Short
        ' Same toggle as the all-day button, applied to the set-time boxes.
        If inFrm.chkSetTime(3).Checked = True Then
            iCheck = 0
        Else
            iCheck = 1
        End If
        For i = 0 To 6
            If inFrm.chkSetTime(i).Value <> iCheck Then
                inFrm.chkSetTime(i).Value = iCheck
            End If
        Next i
    End Sub

    Sub chkSetTime_Clicked(ByVal Index As Short, ByVal inFrm As Object)
        Dim i As Short
        i = Index
        ' Ticked shows the times, and ShowTimes already calls SetDayAfter, so the next call
        ' repeats it. Unticked clears all-day, labels the day "No Access" and hides the times.
        If inFrm.chkSetTime(i).Checked = True Then
            ShowTimes(i, inFrm)
            SetDayAfter(i, inFrm)
        Else
            inFrm.chkAllDay(i).Checked = False
            inFrm.lblNotAvail(i).Caption = "No Access"
            inFrm.lblDayAfter(i).Visible = False
            ShowTimes(i, inFrm, False)
        End If
    End Sub
End Module
