' Drives the temperature section of a lock configuration form. It builds a 7-row by 2-column grid
' of permission checkboxes, fills the form from a "TempList" node of a jCollection or from fixed
' presets, validates the entries, and writes them back as a new TempList. Each row's pair of boxes
' encodes a permit code of 0, 1 or 9 through GetPermits and SetPermits, and chkSU_Clicked keeps
' each pair consistent and mirrors the code into txtSL, which the save step reads. Limits are
' stored as hundredths of a kelvin and shown in Celsius or Fahrenheit. LoadTempCheckBoxes must run
' before the other form routines, because they index chkSU up to 13.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.JColDLL

Module modTemperature

#Region "MANAGE FORM OBJECTS"

    ''' <summary>
    ''' Element 0 of chkSU is the template, and the others are cloned from it. Indices 1 to 6 stack
    ''' 362 units apart below it, and 7 to 13 form a second column 570 units to the right. Example:
    ''' index 9 copies the Top of index 2, which is chkSU(0).Top + 724.
    ''' </summary>
    Public Sub LoadTempCheckBoxes(ByVal form As Object)
        'Load the checkboxes.
        If Not form.chkSU.Count > 1 Then
            Dim i As Int16
            For i = 1 To 6
                'Load the first column of checkboxes.
                form.chkSU.Load(i)
                form.chkSU(i).Top = form.chkSU(i - 1).Top + 362
                form.chkSU(i).Visible = True
            Next
            For i = 7 To 13
                'Load the second column of checkboxes, beside the first.
                form.chkSU.Load(i)
                form.chkSU(i).Top = form.chkSU(i - 7).Top
                form.chkSU(i).Left = form.chkSU(0).Left + 570
                form.chkSU(i).Visible = True
            Next
            PresetTempOptions(form)
        End If

    End Sub

    ''' <summary>
    ''' Every second-column box ends up checked. Rows 2, 5 and 6 also check the first-column box,
    ''' giving code 1, and the other rows give code 9.
    ''' </summary>
    Public Sub PresetTempOptions(ByVal form As Object)

        'Preset the temperature checkboxes.
        '0-Reset Min/Max, 1-Set Limits, 2-Mute, 3-Set Volume
        '4-Set Alarm On/Off, 5-Select F/C, 6-Open In Alarm
        For i As Int16 = 0 To 6
            form.chkSU(i + 7).Checked = True
            If i = 2 Or i = 5 Or i = 6 Then
                form.chkSU(i).Checked = True
            Else
                form.chkSU(i).Checked = False
            End If

            ' Only the second-column boxes of rows 4 and 6 (indices 11 and 13) stay enabled. The
            ' others stay locked checked, so those rows can toggle only between codes 1 and 9.
            If i <> 4 And i <> 6 Then
                form.chkSU(i + 7).Enabled = False
            End If
        Next

        form.chkAlarm.Checked = False
        ' The defaults are Fahrenheit, 35 to 46, and logging periods of 12:00 in range and 0:05
        ' out of range.
        form.optF.Value = True
        form.txtMin.Text = "35"
        form.txtMax.Text = "46"
        form.txtAlDelay.Text = "5"
        form.txtAlTime.Text = "5"
        form.txtLogfInMM.Text = "00"
        form.txtLogfOutMM.Text = "05"
        form.txtLogfInHH.Text = "12"
        form.txtLogfOutHH.Text = "0"
        form.cmbAlVolume.ListIndex = 2

    End Sub

    ''' <summary>
    ''' Falls back to the presets when there is no collection or it has no TempList. When a TempList
    ''' is present, fields without a matching leaf keep whatever the form already shows.
    ''' </summary>
    Public Sub ShowTempLockParams(ByVal form As VB6Form, ByVal jc As jCollection)

        If jc IsNot Nothing Then
            If jc.Contains("TempList") = True Then
                FillFrmTempOptionsFromLockObj(form, jc)
            Else
                PresetTempOptions(form)
            End If
        Else
            PresetTempOptions(form)
        End If

    End Sub

    ''' <summary>
    ''' idx is a chkSU index from 0 to 13. Unchecking a second-column box clears its row entirely
    ''' (code 0), and checking a first-column box forces code 1.
    ''' </summary>
    Public Sub chkSU_Clicked(ByVal form As Object, ByVal idx As Int16)
        'Unchecking a checkbox in the second column also unchecks its partner in the first column.
        If idx > 6 And form.chkSU(idx).Checked = False Then
            form.chkSU(idx - 7).Checked = False
        'Checking a checkbox in the first column also checks its partner in the second column.
        ElseIf idx < 7 And form.chkSU(idx).Checked = True Then
            form.chkSU(idx + 7).Checked = True
        End If
        'Convert idx to the row index for the remainder of the function. Range: 0 through 6
        Dim j As Int16
        If idx > 6 Then
            j = idx - 7
        Else
            j = idx
        End If
        'Store the permits for this row.
        form.txtSL(j).Text = CStr(GetPermits(form, j))
        ' Row 6 controls row 4. Example: index 13 checked and index 6 unchecked gives 9, which
        ' clears and disables box 4 and enables box 11.
        If j = 6 Then
            Select Case GetPermits(form, 6)
                Case 9    'All users
                    form.chkSU(4).Checked = False
                    form.chkSU(4).Enabled = False
                    form.chkSU(11).Enabled = True
                Case 1    'Select user
                    form.chkSU(4).Enabled = True
                    form.chkSU(11).Enabled = True
                Case Else    'No permits
                    form.chkSU(4).Checked = False
                    form.chkSU(11).Checked = False
                    form.chkSU(4).Enabled = False
                    form.chkSU(11).Enabled = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure shows a message, selects the offending
    ''' box and returns False. Val reads only a leading number, so non-numeric text counts as 0 and
    ''' fails the alarm-time check. The low-below-high check runs before the per-unit range checks.
    ''' Any exception is logged and treated as invalid.
    ''' </summary>
    Public Function ValidateTemp(ByVal form As Object) As Boolean

        Try
            If Val(form.txtAlTime.Text) < 1 Or Val(form.txtAlTime.Text) > 99 Then
                FormHelper.ModalMsgError("Alarm time must be a value between 1 and 99 minutes.")
                SelectText(form.txtAlTime)
                ValidateTemp = False
                Exit Function
            End If

            If Val(form.txtAlDelay.Text) < 0 Or Val(form.txtAlDelay.Text) > 99 Then
                FormHelper.ModalMsgError("Alarm delay must be a value between 0 and 99 minutes.")
                SelectText(form.txtAlDelay)
                ValidateTemp = False
                Exit Function
            End If

            If GetSecsFromHhMm(form.txtLogfInHH.Text, form.txtLogfInMM.Text, 2) < 60 Then
                FormHelper.ModalMsgError("Logging frequency must be at least one minute.")
                SelectText(form.txtLogfInMM)
                ValidateTemp = False
                Exit Function
            End If

            If GetSecsFromHhMm(form.txtLogfOutHH.Text, form.txtLogfOutMM.Text, 2) < 60 Then
                FormHelper.ModalMsgError("Logging frequency must be at least one minute.")
                SelectText(form.txtLogfOutMM)
                ValidateTemp = False
                Exit Function
            End If

            If Val(form.txtMin.Text) >= Val(form.txtMax.Text) Then
                FormHelper.ModalMsgError("Low limit must be less than high limit.")
                SelectText(form.txtMin)
                ValidateTemp = False
                Exit Function
            End If

            ' A larger out-of-range period is allowed only if the user answers Yes; otherwise
            ' validation stops here.
            If GetSecsFromHhMm(form.txtLogfOutHH.Text, form.txtLogfOutMM.Text, 2) > GetSecsFromHhMm(form.txtLogfInHH.Text, form.txtLogfInMM.Text, 2) Then
                If FormHelper.ModalYesNo("Did you really intend the out-of-range logging period to be greater than the in-range logging period?") = DialogResult.No Then
                    SelectText(form.txtLogfInHH)
                    ValidateTemp = False
                    Exit Function
                End If
            End If

            ' The Fahrenheit bounds are the Celsius bounds converted: -100 C × 9/5 + 32 = -148,
            ' and 100 C gives 212.
            If form.optF.Value = True Then
                If Val(form.txtMin.Text) > 212 Or Val(form.txtMin.Text) < -148 Then
                    FormHelper.ModalMsgError("Low limit must be between -148 and +212 Fahrenheit.")
                    SelectText(form.txtMin)
                    ValidateTemp = False
                    Exit Function
                End If
                If Val(form.txtMax.Text) > 212 Or Val(form.txtMax.Text) < -148 Then
                    FormHelper.ModalMsgError("High limit must be between -148 and +212 Fahrenheit.")
                    SelectText(form.txtMax)
                    ValidateTemp = False
                    Exit Function
                End If
            Else
                If Val(form.txtMin.Text) > 100 Or Val(form.txtMin.Text) < -100 Then
                    FormHelper.ModalMsgError("Low limit must be between -100 and +100 Celsius.")
                    SelectText(form.txtMin)
                    ValidateTemp = False
                    Exit Function
                End If
                If Val(form.txtMax.Text) > 100 Or Val(form.txtMax.Text) < -100 Then
                    FormHelper.ModalMsgError("High limit must be between -100 and +100 Celsius.")
                    SelectText(form.txtMax)
                    ValidateTemp = False
                    Exit Function
                End If
            End If

            ValidateTemp = True

        Catch ex As Exception
            LogThisIDE(ex)
            ValidateTemp = False
        End Try
    End Function

#End Region

#Region "CONVERT BETWEEN VARIOUS TEMPERATURE REPRESENTATIONS"

    ''' <summary>
    ''' Any from value other than "K" or "F" is handled as Celsius, and each branch tests a single
    ''' target letter, so any other target takes the remaining formula. Example: from "F" to "K",
    ''' 212 becomes (212 − 32) × 5/9 + 273.15 = 373.15.
    ''' </summary>
    Public Function ConvertTempFromTo(ByVal temp As Single, ByVal from As String, ByVal [to] As String) As Single
        'Convert the temperature between Kelvin, Fahrenheit and Celsius.
        If from = "K" Then
            If [to] = "C" Then
                ConvertTempFromTo = temp - 273.15
            Else
                ConvertTempFromTo = ((temp - 273.15) / 5 * 9) + 32
            End If
        Else
            If from = "F" Then
                If [to] = "C" Then
                    ConvertTempFromTo = (temp - 32) * 5 / 9
                Else
                    ConvertTempFromTo = ((temp - 32) * 5 / 9) + 273.15
                End If
            Else
                If [to] = "F" Then
                    ConvertTempFromTo = (temp / 5 * 9) + 32
                Else
                    ConvertTempFromTo = temp + 273.15
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The text holds hundredths of a kelvin as two hex bytes, low byte first. Example: "D46A"
    ''' gives 0x6A × 256 + 0xD4 = 27348, which is 273.48 K, or 0.33 C.
    ''' </summary>
    Public Function HexKtoFloatC(ByVal sK As String) As Single
        Dim s1 As String = Left(sK, 2)    'LSB
        Dim s2 As String = Right(sK, 2)    'MSB
        'Construct the Kelvin value from 2 hex bytes in order of increasing significance.
        HexKtoFloatC = ((Val("&H" + s1 + "&") + (Val("&H" + s2 + "&") * 256)) / 100) - 273.15
        'Return the temperature in Celsius.
    End Function

    ''' <summary>
    ''' Decodes to Celsius first and then converts, so both hex readers share the same byte order
    ''' and scale.
    ''' </summary>
    Public Function HexKtoFloatF(ByVal sK As String) As Single
        Dim Ctemp As Single
        Ctemp = HexKtoFloatC(sK)
        HexKtoFloatF = ConvertTempFromTo(Ctemp, "C", "F")
        'Return the temperature in Fahrenheit.
    End Function

#End Region

#Region "FILL AND SAVE JCOLLECTIONS"

    ''' <summary>
    ''' Units defaults to Celsius before the leaves are read, so a TempList with no Units leaf shows
    ''' Celsius. Min and max are always filled as Celsius from hundredths of a kelvin, for example
    ''' MinK 27815 shows 5.
    ''' </summary>
    Public Sub FillFrmTempOptionsFromLockObj(ByVal form As Object, ByVal jc1 As jCollection)
        Try
            'Get Units (optC/optF).
            'Change them if they are different than the default settings in the form itself.
            form.optC.Value = True
            form.txtMin.Text = CStr(CSng(jc1.qi("TempList").qi("MinK").ii(0) / 100 - 273.15))
            form.txtMax.Text = CStr(CSng(jc1.qi("TempList").qi("MaxK").ii(65300) / 100 - 273.15))

            For Each jc1a As jCollection In jc1.qi("TempList").NodesAndLeaves
                ' "Units" is compared with exact case, while the other leaf names go through UCase
                ' and so match in any case.
                If jc1a.name = "Units" Then
                    If jc1a.sst("C") = "C" Then
                        form.optC.Value = True
                    Else
                        form.optF.Value = True
                    End If
                Else
                    Select Case UCase(jc1a.name)
                        Case "RESETMINMAX"
                            SetPermits(form, 0, CShort(jc1a.ii(9)))
                        Case "SETLIMITS"
                            SetPermits(form, 1, CShort(jc1a.ii(9)))
                        Case "MUTE"
                            SetPermits(form, 2, CShort(jc1a.ii(1)))
                        Case "SETVOL"
                            SetPermits(form, 3, CShort(jc1a.ii(9)))
                        Case "SETALARMONOFF"
                            SetPermits(form, 4, CShort(jc1a.ii(9)))
                        Case "SELECTFC"
                            SetPermits(form, 5, CShort(jc1a.ii(1)))
                        Case "OPENINALARM"
                            SetPermits(form, 6, CShort(jc1a.ii(1)))
                        Case "ALARMENABLED"
                            If jc1a.ii(0) = 1 Then
                                form.chkAlarm.Checked = True
                            Else
                                form.chkAlarm.Checked = False
                            End If
                        Case "ALARMVOLUME"
                            ' Stored volumes above 3 are clamped to the last list entry, index 3.
                            If jc1a.ii(2) > 3 Then
                                form.cmbAlVolume.ListIndex = 3
                            Else
                                form.cmbAlVolume.ListIndex = jc1a.ii(2)
                            End If
                        Case "ALARMDELAY"
                            ' Alarm delay and alarm time are stored in seconds and shown in
                            ' minutes, so 300 displays as "5".
                            form.txtAlDelay.Text = CStr(jc1a.ii(60) / 60)
                        Case "ALARMTIME"
                            form.txtAlTime.Text = CStr(jc1a.ii(60) / 60)
                        Case "LOGFREQIN"
                            ' Each logging period is stored as total seconds and split into
                            ' separate hour and minute text boxes.
                            form.txtLogfInHH.Text = GetTxtHHfromSecs(jc1a.ii(43200))
                            form.txtLogfInMM.Text = GetTxtMMfromSecs(jc1a.ii(43200))
                        Case "LOGFREQOUT"
                            form.txtLogfOutHH.Text = GetTxtHHfromSecs(jc1a.ii(300))
                            form.txtLogfOutMM.Text = GetTxtMMfromSecs(jc1a.ii(300))
                    End Select
                End If
            Next
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Decodes a code into the row's two boxes; txtSL is left untouched here. Codes 0 and 1 each
    ''' set only one box, so the result depends on the other box. A 1 reads back as 1 only if the
    ''' second-column box is already checked, as the presets leave it. Any value other than 0 or 1
    ''' is treated as 9.
    ''' </summary>
    Public Sub SetPermits(ByVal form As Object, ByVal row As Int16, ByVal val As Int16)
        If val = 0 Then
            'Neither user type is selected
            form.chkSU(row + 7).Checked = False
        Else
            If val = 1 Then
                'Only select user type is selected
                form.chkSU(row).Checked = True
            Else
                'Both user types are selected
                form.chkSU(row + 7).Checked = True
                form.chkSU(row).Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the code from the row's two boxes: 0 when the second-column box is clear, 1 when both
    ''' boxes are checked, and 9 when only the second-column box is checked.
    ''' </summary>
    Public Function GetPermits(ByVal form As Object, ByVal row As Int16) As Int16
        If form.chkSU(row + 7).Checked = False Then
            'There are no permits for this function.
            GetPermits = 0
        Else
            'There are some permits for this function.
            If form.chkSU(row).Checked = True Then
                'The permits are for a select user.
                GetPermits = 1
            Else
                'The permits are for all users including No User.
                GetPermits = 9
            End If
        End If
    End Function

    ''' <summary>
    ''' Permit codes come from txtSL, which chkSU_Clicked updates, not from the checkboxes
    ''' themselves. The text fields are parsed with CInt and CSng and there is no Try, so a parse
    ''' failure propagates to the caller.
    ''' </summary>
    Public Sub SaveFrmTempConfigToLockObject(ByVal form As Object, ByVal jc As jCollection)
        Dim jc1 As New jCollection

        jc1.AddInt("ResetMinMax", CInt(form.txtSL(0).Text))    '0
        jc1.AddInt("SetLimits", CInt(form.txtSL(1).Text))    '1
        jc1.AddInt("Mute", CInt(form.txtSL(2).Text))    '2
        jc1.AddInt("SetVol", CInt(form.txtSL(3).Text))    '3
        jc1.AddInt("SetAlarmOnOff", CInt(form.txtSL(4).Text))    '4
        jc1.AddInt("SelectFC", CInt(form.txtSL(5).Text))    '5
        jc1.AddInt("OpenInAlarm", CInt(form.txtSL(6).Text))    '6

        If form.optF.Value Then
            ' Fahrenheit limits go through Celsius to hundredths of a kelvin. Example: 35 F is
            ' 1.667 C, which gives 166.67 + 27315 and rounds to 27482. A Celsius 5 gives 27815.
            jc1.AddInt("MinK", CInt(ConvertTempFromTo(CSng(form.txtMin.Text), "F", "C") * 100 + 27315))
            jc1.AddInt("MaxK", CInt(ConvertTempFromTo(CSng(form.txtMax.Text), "F", "C") * 100 + 27315))
            jc1.AddString("Units", "F")
        Else
            jc1.AddInt("MinK", CInt(CSng(form.txtMin.Text) * 100) + 27315)
            jc1.AddInt("MaxK", CInt(CSng(form.txtMax.Text) * 100) + 27315)
            jc1.AddString("Units", "C")
        End If

        If form.chkAlarm.Checked = False Then
            jc1.AddInt("AlarmEnabled", 0)
        Else
            jc1.AddInt("AlarmEnabled", 1)
        End If

        jc1.AddInt("AlarmVolume", CInt(form.cmbAlVolume.ListIndex))
        ' Minutes become seconds, the inverse of the division by 60 used when loading.
        jc1.AddInt("AlarmDelay", CInt(CSng(form.txtAlDelay.Text) * 60))
        jc1.AddInt("AlarmTime", CInt(CSng(form.txtAlTime.Text) * 60))
        jc1.AddInt("LogFreqIn", GetSecsFromHhMm(form.txtLogfInHH.Text, form.txtLogfInMM.Text, 2))
        jc1.AddInt("LogFreqOut", GetSecsFromHhMm(form.txtLogfOutHH.Text, form.txtLogfOutMM.Text, 2))

        ' Any previous TempList is removed before the new one is added under the same name.
        jc.removeName("TempList")
        jc.AddList("TempList", jc1.clone)
        jc1.ZAP()
        jc1 = Nothing

    End Sub

#End Region

End Module
