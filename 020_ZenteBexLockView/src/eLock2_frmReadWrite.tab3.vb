' Fills a settings-comparison tab from two sources and handles its archive and close buttons. The
' lock side is read from the lsLocks row with RecordType 1 (the LockWas object and PollTime) by
' GetLockSettings. The database side is read from the Locks row (JCObject plus the Reader_,
' LockType, AudioVolume and Voltage columns) by GetDbSettings. GetSettings calls the lock side,
' then the database side, then ColorizeParameters. Both sides share _selectedLsn, the _lockType
' bit flags and _product, and both use GetLblLanTimes, GetLatchLabelFromJC, SecToMinString and
' FillMetroLockAndLatchTypes, so the two columns are formatted by the same rules.
Imports IxlaLix.Extension
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VB6Library.VB6NumericMethods
Imports DorteTia.LightODBC
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers

Partial Friend Class eLock2_frmReadWrite
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Pads with five zeros, then keeps the rightmost _slotNumDigits characters. With 3 digits,
    ''' slot 7 becomes "00007" and then "007", and slot 1234 becomes "234", so leading digits are
    ''' cut when the number is longer than the width.
    ''' </summary>
    Public Function GetSlotText(ByVal SlotNumber As Integer) As String
        GetSlotText = Strings.Right("00000" & SlotNumber, _slotNumDigits)
    End Function
    ''' <summary>
    ''' Picks a unit by range. 0 gives "Inf.". From 600 up, minutes are rounded to the nearest whole
    ''' (630 gives 11 and "11m"). From 60 to 599, whole minutes get "min" (120 gives "2min") and
    ''' others get tenths (90 gives Int(15.5)/10 = 1.5, so "1.5m"). From 10 to 59 the result is
    ''' "45s", and below 10 it is "5sec". Callers handle negatives before calling.
    ''' </summary>
    Private Function SecToMinString(ByVal sec As Integer) As String
        Dim S As String

        S = ""
        If sec = 0 Then
            S = "Inf."
        ElseIf sec >= 600 Then
            S = CStr(Int(sec / 60 + 0.5)) & "m"
        ElseIf sec >= 60 Then
            If sec Mod 60 = 0 Then
                S = CStr(Int(sec / 60)) & "min"
            Else
                ' CStr follows the current culture, so the decimal separator of values such as 1.5
                ' can vary.
                S = CStr(Int(sec / 6 + 0.5) / 10) & "m"
            End If

        Else
            If sec >= 10 Then
                S = CStr(sec) & "s"
            Else
                S = CStr(sec) & "sec"
            End If
        End If
        ' The caption carries the short form, eight spaces and then the raw seconds, for example
        ' "1.5m        90".
        Return S & "        " & sec
    End Function
    Private Sub chkAutoArchive_Click() Handles chkAutoArchive.Click

        ' Only unchecking saves the interval. Checking the box does nothing in this handler.
        If Not chkAutoArchive.Checked Then
            SaveAutoArchiveInterval()
        End If

    End Sub

    Private Sub cmdArchiveNow_Click() Handles cmdArchiveNow.Click

        ' Clickable controls are disabled before the interval is saved, the connected lock is
        ' updated, AANow is set to "Y" and logs are processed. The form is refreshed last, after
        ' all of these steps.
        EnableClickableControls(False, True)
        SaveAutoArchiveInterval()
        UpdateConnectedLock(True, 12)
        SettingsHelper.DbSet("AANow", "Y")
        DoProcessLogs(True)
        RefreshForm()

    End Sub
    Public Sub cmdClose_Click() Handles cmdClose.Click

        ' Controls are disabled before Unload6 so that no clicks are handled while the form
        ' closes.
        EnableClickableControls(False, False)
        Unload6(Me)

    End Sub
    ''' <summary>
    ''' Blanks the captions of both the lock-side and database-side labels. Labels outside this
    ''' list, such as lblFb, lblLV, lblSwitchYN and lblMAC, keep their earlier text.
    ''' </summary>
    Private Sub ClearTab3()
        Dim labelList As List(Of VB6Label)

        labelList = New List(Of VB6Label) From {
            lblLockSN, lblLatch, lblLowBatt, lblPwrSave, lblLT, lblDLatch, lblDLowBatt, lblDPwrSave, lblSystemDate, lblDVolume,
            lblDTilt, lblDCAC, lblDAlarm, lblDCT, lblDLT, lblDNP, lblDPM, lblDLV, lblDLK, lblDLANTimes, lblSwAlarm, lblDSwAlarm, lblDTiltAlarmTime, lblDLockOnShake,
            lblDOT, lblFwDate, lblVersion, lblLCAC, lblCT, lblLVolume, lblLTilt, lblOT, lblPM,
            lblNP, lblLockDate, lblLK, lblLAlarm, lblLLANTimes, lblLTiltAlarmTime, lblLLockOnShake
        }

        For Each lbl In labelList
            lbl.Caption = ""
        Next

    End Sub
    ''' <summary>
    ''' Fills the lock-side labels. If no matching row exists, a subset of them is set to Qq. Any
    ''' exception is reported through ModalMsgError, and labels not yet reached keep their earlier
    ''' captions.
    ''' </summary>
    Public Sub GetLockSettings()
        Dim jc As jCollection, rs As ADORecordset
        Dim s As String, statusString As String, fwString As String, select1 As String

        Try

            jc = New jCollection
            rs = New ADORecordset
            s = ""
            statusString = ""
            ' Single quotes in the serial are doubled so that they stay inside the SQL string
            ' literal.
            select1 = String.Format("SELECT LockWas, PollTime FROM lsLocks WHERE RecordType = 1 AND LockSN= '{0}'", Replace(_selectedLsn, "'", "''"))
            ' The ADO constants 3 and 1 open a static, read-only recordset.
            rs.Open(select1, db, 3, 1)


            ' The background is reset before the EOF check, so a red or blue colour left from a
            ' previously viewed lock does not carry over.
            lblFwType.BackColor = Color.Transparent

            If rs.EOF Then
                Dim list As List(Of VB6Label)
                list = New List(Of VB6Label) From {lblFwDate, lblVersion, lblCT, lblLVolume, lblLTilt, lblOT, lblPM, lblNP, lblLCAC, lblLockDate, lblLK, lblLAlarm, lblLLANTimes, lblLTiltAlarmTime, lblLLockOnShake,
                    lblSwitchYN, lblSwAlarm, lblLatch, lblLowBatt, lblPwrSave, lblLT, lblLV, lblFb
                    }
                For Each lbl In list
                    lbl.Caption = Qq
                Next
                rs.Close()
                Exit Sub

            End If

            ' Both values are copied out so the recordset can be closed before the slower parsing
            ' and label work.
            Dim pollTime As Object = rs.Fields("PollTime").Value
            Dim lockWas As Object = rs.Fields("LockWas").Value
            rs.Close()
            lblLockDate.Caption = ShowDate(CDate(pollTime), True, True)
            jc.importString(CType(lockWas, String)) 'get LockWas(ly) from jco 

            ' The ROM version is formatted per serial, and GetDetailsFromFwHeader then splits it
            ' into the date, version and type shown below.
            fwString = FormatFwVersionMfrPerSsn(jc.qi("VerInfo").qi("RomVersion").sst("NA (NA)"), _selectedLsn)
            Dim fw As FwHelper.FwLine
            fw = FwHelper.GetDetailsFromFwHeader(fwString)
            lblFwDate.Text = fw.FwDate
            lblVersion.Text = fw.FwVersion
            lblFwType.Text = fw.FwType
            ' Only the types o156 and o150 get a colour and a suffix. Any other type keeps the
            ' transparent background set earlier.
            If fw.FwType = "o156" Then
                lblFwType.BackColor = Color.Red
                lblFwType.Text = $"{lblFwType.Text} (KL26)"
            ElseIf fw.FwType = "o150" Then
                lblFwType.BackColor = Color.Blue
                lblFwType.Text = $"{lblFwType.Text} (KL27)"
            End If

            ' For lock types with the &H2 or &H10 bit (labelled ARM and CAB/NID below), a firmware
            ' string ending in "m" adds " HUB" to the version.
            If (_lockType And (&H2 Or &H10)) <> 0 Then
                If Strings.Right(fwString, 1) = "m" Then
                    lblVersion.Caption &= " HUB"
                End If
            End If

            ' PUSH is the default. The first match in the order MAG, BAR, PRX wins, so a value
            ' containing both MAG and PRX shows MAG. The database side checks PRX first.
            lblCT.Caption = "PUSH"

            If jc.qi("CardAccessType").Contains("MAG") Then
                lblCT.Caption = "MAG"
            ElseIf jc.qi("CardAccessType").Contains("BAR") Then
                lblCT.Caption = "BAR"
            ElseIf jc.qi("CardAccessType").Contains("PRX") Then
                lblCT.Caption = "PROX"
            End If

            ' The &H4 branch (labelled SNP) fills its own set of labels. lblLV, lblLowBatt,
            ' lblLatch and lblSwAlarm are not touched on this path.
            If (_lockType And &H4) <> 0 Then
                lblLT.Caption = "SNP"
                lblLVolume.Caption = CStr(ScaleFromHundred("AudVol", CType(jc.qi("audvolume").ii(0), Short)))
                lblLTilt.Caption = CStr(ScaleFromHundred("TiltSens", CType(jc.qi("TiltSens").ii(0), Short)))
                lblLTiltAlarmTime.Caption = CStr(jc.qi("TiltAlarmTime").ii(60))
                lblLLockOnShake.Caption = If(jc.qi("LockOnShake").ii(0) > 0, Yes, No)
                lblLAlarm.Caption = If(jc.qi("DrawerAlarm").ii(0) = 1, Yes, No)
                lblLCAC.Caption = If(jc.qi("CardAccessType").Contains("XBA"), Yes, No)
            Else
                ' A set _product takes priority over the bit-based names below.
                If _product IsNot Nothing Then
                    FillMetroLockAndLatchTypes(lblLT, lblLatch, jc)
                Else
                    ' This matches exact values only. A combination such as &H12 falls to Case
                    ' Else and shows Qq, even though the bit test above matched it.
                    Select Case _lockType
                        Case &H2
                            lblLT.Caption = "ARM"
                        Case &H10
                            If IsNarc(_selectedLsn) Then
                                lblLT.Caption = "NID"
                            Else
                                lblLT.Caption = "CAB"
                            End If
                        Case &H20
                            lblLT.Caption = "150"
                        Case &H1
                            lblLT.Caption = "EL4"
                        Case &H8
                            lblLT.Caption = "OEM"
                        Case Else
                            lblLT.Caption = Qq
                    End Select
                    lblLatch.Text = GetLatchLabelFromJC(jc)
                End If
                lblLVolume.Caption = CStr(jc.qi("audvolume").ii(5))
                lblLV.Caption = CStr(jc.qi("Voltage").ii(12))
                lblLowBatt.Caption = If(jc.qi("LowBattProt").ii(0) = 1, Yes, No)
                ' Types with the &H8 or &H20 bit show Na for power save instead of reading
                ' PwrSave.
                If (_lockType And (&H8 Or &H20)) <> 0 Then
                    lblPwrSave.Caption = Na
                Else
                    lblPwrSave.Caption = If(jc.qi("PwrSave").ii(0) = 1, Yes, No)
                End If

                ' The status has the form break-in/ajar/volume. For example, BreakIn 1, Ajar read
                ' as 30 and DoorVolume 2 give "Y/30/2". With no aux switch the status is just Na.
                If jc.qi("DoorAlarm").qi("AuxSwitch").ii(0) = 0 Then
                    lblSwitchYN.Caption = No
                    statusString = Na
                Else
                    lblSwitchYN.Caption = Yes
                    If jc.qi("DoorAlarm").qi("BreakIn").ii(0) = 0 Then
                        statusString = "N/"
                    Else
                        statusString = "Y/"
                    End If
                    If jc.qi("DoorAlarm").qi("Ajar").ii(0) = 0 Then
                        statusString &= "N/"
                    Else
                        statusString &= jc.qi("DoorAlarm").qi("Ajar").i & "/"
                    End If
                    statusString &= jc.qi("DoorAlarm").qi("DoorVolume").ii(0)
                End If
                lblSwAlarm.Caption = statusString
            End If

            ' Negative open times show INF here. Zero reaches SecToMinString and shows "Inf.".
            If jc.qi("LockOpenTime").ii(0) < 0 Then
                lblOT.Caption = "INF"
            Else
                lblOT.Caption = SecToMinString(jc.qi("LockOpenTime").ii(0))
            End If
            ' The caption is bold for any value below 5970, which includes the negative INF case.
            lblOT.FontBold = jc.qi("LockOpenTime").ii(0) < 5970
            lblPM.Caption = If(jc.qi("PassageMode").ii(0) = 1, Yes, No)
            lblNP.Caption = If(jc.qi("NoPinReq").ii(0) = 1, Yes, No)
            lblLLANTimes.Caption = GetLblLanTimes(jc)

            Dim keyPenCount As Short
            Dim keyPenBaseTm As Short
            Dim keyPenPenalty As Short
            ' BaseTime and Penalty are divided by 60, and CShort rounds the result to the nearest
            ' whole number, with ties going to the even value. For example, 90 gives 2 and 150
            ' also gives 2.
            keyPenCount = CShort(jc.qi("BadKeyPenalties").qi("Count").ii(0))
            keyPenBaseTm = CShort(jc.qi("BadKeyPenalties").qi("BaseTime").ii(0) / 60)
            keyPenPenalty = CShort(jc.qi("BadKeyPenalties").qi("Penalty").ii(0) / 60)

            ' The product is positive only when all three parts are non-zero (or exactly two are
            ' negative). For example, 3, 300 and 600 give "3/5/10". A zero in any part shows
            ' Never.
            If keyPenCount * keyPenBaseTm * keyPenPenalty > 0 Then
                lblLK.Caption = keyPenCount & "/" & keyPenBaseTm & "/" & keyPenPenalty
            Else
                lblLK.Caption = Never
            End If

            Dim fb As Byte
            fb = GetFeatureByte(_selectedLsn)
            ' Shows the feature byte through NumericToBinaryString with a width of 8, followed by
            ' its decimal value in parentheses.
            lblFb.Caption = $"{fb.ToString.NumericToBinaryString(8)}" & $" ({fb})"

            Exit Sub
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a four-part caption of the form success/retry/count/failure. The repeat values are
    ''' divided by 60, and the count is shown as is.
    ''' </summary>
    Private Function GetLblLanTimes(ByVal jc As JColDLL.jCollection) As String
        Dim s As String

        If (_lockType And &H4) <> 0 Then
            ' The SNP path passes the literals -60, 300, 3 and 10800. A value of -60 gives -1
            ' here.
            s = CShort(jc.qi("LanTimes").qi("SuccessRepeat").ii(-60) / 60) & "/" _
                & CShort(jc.qi("LanTimes").qi("RetryRepeat").ii(300) / 60) & "/" _
                & CShort(jc.qi("LanTimes").qi("RetryCount").ii(3)) & "/" _
                & CShort(jc.qi("LanTimes").qi("FailureRepeat").ii(10800) / 60)
            ' Any "-" in the joined text, for example from a negative SuccessRepeat, replaces the
            ' whole caption with Disabled.
            If InStr(1, s, "-") <> 0 Then s = Disabled
        Else
            ' On other lock types, a NetworkLock value of 0 gives Disabled without reading
            ' LanTimes. Otherwise the SRhh, RRmm, RCnum and FRhh values are passed, with hours and
            ' minutes converted to seconds first.
            If jc.qi("NetworkLock").ii(0) = 0 Then
                s = Disabled
            Else
                s = CShort(jc.qi("LanTimes").qi("SuccessRepeat").ii(SRhh * 60 * 60) / 60) & "/" _
                    & CShort(jc.qi("LanTimes").qi("RetryRepeat").ii(RRmm * 60) / 60) & "/" _
                    & CShort(jc.qi("LanTimes").qi("RetryCount").ii(RCnum)) & "/" _
                    & CShort(jc.qi("LanTimes").qi("FailureRepeat").ii(FRhh * 60 * 60) / 60)
            End If
        End If
        Return s
    End Function

    Public Sub GetSettings()

        ' The name and serial are set first. Lock-side values, then database values, are filled
        ' next, and ColorizeParameters is called last, after both columns are populated.
        lblLockNameTab3.Caption = _lockname
        lblLockSN.Caption = _selectedLsn

        GetLockSettings()
        GetDbSettings()
        ColorizeParameters()


    End Sub
    ''' <summary>
    ''' Blanks both labels first, so they stay empty when _product is Nothing. The latch text comes
    ''' from jc only when the product's latch type is "[DYNAMIC]".
    ''' </summary>
    Private Sub FillMetroLockAndLatchTypes(ByRef labelType As VB6Label, ByRef labelLatch As VB6Label, jc As jCollection)

        labelType.Text = ""
        labelLatch.Text = ""

        If _product IsNot Nothing Then

            labelType.Text = _product.NameLabel

            If _product.NameLatchType = "[DYNAMIC]" Then
                labelLatch.Text = GetLatchLabelFromJC(jc)
            Else
                labelLatch.Text = _product.NameLatchType
            End If

        End If

    End Sub
    ''' <summary>
    ''' Fills the D-prefixed database-side labels from the Locks row. A missing row throws, and the
    ''' error is shown by ModalMsgError. The Finally block releases the jCollection and closes the
    ''' recordset on every path, including the Exit Sub.
    ''' </summary>
    Public Sub GetDbSettings()

        Dim ar As New clsUpdate
        Dim rs As New ADORecordset
        Dim jc As New jCollection
        Dim keyPenCount As Short
        Dim keyPenBaseTm As Short
        Dim keyPenPenalty As Short
        Dim statusString As String


        Try


            ' The time function is selected as ServTime, so lblSystemDate shows the database
            ' server's clock rather than the local one.
            rs.Open("SELECT *, " + SqlDb.TIMEFUNCTION + " AS ServTime FROM Locks WHERE LockSN = '" & Replace(_selectedLsn, "'", "''") & "'",
                    db, 3, 1)


            If rs.EOF Then Throw New Exception("No record for lock SN " & _selectedLsn)

            lblSystemDate.Caption = ShowDate(CDate(rs.Fields("ServTime").Value), True, True)

            jc.importString(CType(rs.Fields("JCObject").Value, String)) 'get JCObject from db record

            keyPenCount = CShort(jc.qi("BadKeyPenalties").qi("Count").ii(0))
            keyPenBaseTm = CShort(jc.qi("BadKeyPenalties").qi("BaseTime").ii(0) / 60)
            keyPenPenalty = CShort(jc.qi("BadKeyPenalties").qi("Penalty").ii(0) / 60)

            If keyPenCount * keyPenBaseTm * keyPenPenalty > 0 Then
                lblDLK.Caption = keyPenCount & "/" & keyPenBaseTm & "/" & keyPenPenalty
            Else
                lblDLK.Caption = Never
            End If

            lblDPM.Caption = If(jc.qi("PassageMode").ii(0) = 1, Yes, No)
            lblDNP.Caption = If(jc.qi("NoPinReq").ii(0) = 1, Yes, No)

            ' LockOpenTime is read here with 60, where the lock side passes 0. The INF, formatting
            ' and bold rules are otherwise the same.
            If jc.qi("LockOpenTime").ii(60) < 0 Then
                lblDOT.Caption = "INF"
            Else
                lblDOT.Caption = SecToMinString(jc.qi("LockOpenTime").ii(60))
            End If
            lblDOT.FontBold = jc.qi("LockOpenTime").ii(60) < 5970

            lblDLANTimes.Caption = GetLblLanTimes(jc)
            lblMAC.Text = jc.qi("MAC").sst(Na)

            'reader stuff
            If CType(rs.Fields("Reader_PRX").Value, Boolean) Then
                lblDCT.Caption = "PROX"
            ElseIf CType(rs.Fields("Reader_MAG").Value, Boolean) Then
                lblDCT.Caption = "MAG"
            ElseIf CType(rs.Fields("Reader_BAR").Value, Boolean) Then
                lblDCT.Caption = "BAR"
            ElseIf CType(rs.Fields("Reader_KBD").Value, Boolean) Then
                lblDCT.Caption = "PUSH"
            Else
                lblDCT.Caption = Qq
            End If

            lblDCAC.Caption = If(CType(rs.Fields("Reader_XBA").Value, Boolean), Yes, No)

            ' Qq is set first, so a null LockType or a letter not listed below leaves Qq.
            lblDLT.Caption = Qq
            If _product IsNot Nothing Then
                ' The latch information here comes from ar.GetLatchFuncParams for the serial, not
                ' from the JCObject parsed above.
                FillMetroLockAndLatchTypes(lblDLT, lblDLatch, ar.GetLatchFuncParams(_selectedLsn))
            Else
                If Not IsNull6(rs.Fields("LockType").Value) Then
                    If rs.Fields("LockType").Value = "S" Then lblDLT.Caption = "SNP"
                    If rs.Fields("LockType").Value = "U" Then lblDLT.Caption = "EL4"
                    If rs.Fields("LockType").Value = "B" Then lblDLT.Caption = "150"
                    If rs.Fields("LockType").Value = "A" Then lblDLT.Caption = "ARM"
                    If rs.Fields("LockType").Value = "O" Then lblDLT.Caption = "OEM"
                    If rs.Fields("LockType").Value = "C" Then
                        If IsNarc(_selectedLsn) Then
                            lblDLT.Caption = "NID"
                        Else
                            lblDLT.Caption = "CAB"
                        End If
                    End If
                End If

                lblDLatch.Text = GetLatchLabelFromJC(ar.GetLatchFuncParams(_selectedLsn))
            End If

            ' Only the first character of AudioVolume is kept, so 5 shows "5" but 12 shows "1".
            ' TiltSensitivity below is handled the same way.
            lblDVolume.Caption = Strings.Left(CStr(rs.Fields("AudioVolume").Value), 1)

            If (_lockType And &H4) <> 0 Then   'snp
                ' The shared volume label is relabelled to match the lock type being shown.
                lblAudioVolume.Caption = "Audio Volume:"
                lblDTilt.Caption = Strings.Left(CStr(rs.Fields("TiltSensitivity").Value), 1)
                lblDAlarm.Caption = If(CType(rs.Fields("DrawerAlarm").Value, Boolean), Yes, No)
                lblDTiltAlarmTime.Caption = CStr(jc.qi("TiltAlarmTime").ii(60))
                lblDLockOnShake.Caption = If(jc.qi("LockOnShake").ii(0) > 0, Yes, No)
            Else
                lblAudioVolume.Caption = "Keypress Vol:"
                lblDLV.Caption = CStr(rs.Fields("Voltage").Value)
                lblDLowBatt.Caption = If(jc.qi("LowBattProt").ii(0) = 1, Yes, No)

                ' This mirrors the lock side: types with the &H8 or &H20 bit show Na for power
                ' save.
                If (_lockType And (8 Or &H20)) <> 0 Then
                    lblDPwrSave.Caption = Na
                Else
                    lblDPwrSave.Caption = If(jc.qi("PwrSave").ii(0) = 1, Yes, No)
                End If

                ' This uses the same break-in/ajar/volume format as the lock side, so the two
                ' columns can be compared field by field.
                If jc.qi("DoorAlarm").qi("AuxSwitch").ii(0) = 0 Then
                    lblDSwitchYN.Caption = No
                    statusString = Na
                Else
                    lblDSwitchYN.Caption = Yes
                    If jc.qi("DoorAlarm").qi("BreakIn").ii(0) = 0 Then
                        statusString = "N/"
                    Else
                        statusString = "Y/"
                    End If
                    If jc.qi("DoorAlarm").qi("Ajar").ii(0) = 0 Then
                        statusString &= "N/"
                    Else
                        statusString &= jc.qi("DoorAlarm").qi("Ajar").i & "/"
                    End If
                    statusString &= jc.qi("DoorAlarm").qi("DoorVolume").ii(0)
                End If
                lblDSwAlarm.Caption = statusString
            End If

            Exit Sub
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            ar = Nothing
            jc.ZAP()
            jc = Nothing
            rs.Close()
            rs = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Multilatch takes priority. An OpenMode of 0 gives "Hub32-32", 2 gives "Hub32-M+1", and any
    ''' other value is appended, so 5 gives "Hub32-5". Without Multilatch, the result joins the
    ''' Latch1 abbreviation, the Latch2 abbreviation and the latch-2 mode abbreviation with "/".
    ''' </summary>
    Private Function GetLatchLabelFromJC(jc As jCollection) As String

        Dim abbrev As String
        Dim openMode As Integer

        abbrev = ""

        If jc.qi("LatchFunc").Contains("Multilatch") Then

            openMode = jc.qi("LatchFunc").qi("Multilatch").qi("OpenMode").ii(0)
            If openMode = 0 Then
                abbrev = "Hub32-32"
            ElseIf openMode = 2 Then
                abbrev = "Hub32-M+1"
            Else
                abbrev = "Hub32-" & openMode
            End If
        Else
            abbrev = GetLatchAbbrev(CShort(jc.qi("LatchFunc").qi("Latch1").ii(1)))
            abbrev &= "/" & GetLatchAbbrev(CShort(jc.qi("LatchFunc").qi("Latch2").ii(0)))
            abbrev &= "/" & GetLmodeAbbrev(CShort(jc.qi("LatchFunc").qi("latch2Mode").ii(0)))
        End If

        Return abbrev

    End Function
    ''' <summary>
    ''' Resets the text colour of the compared labels on both sides to black. Labels such as
    ''' lblSystemDate, lblFb and lblMAC are not in the list.
    ''' </summary>
    Private Sub SetToBlack()

        Dim labelList As List(Of VB6Label)

        labelList = New List(Of VB6Label) From {
            lblCT, lblDAlarm, lblDCAC, lblDCT, lblDLANTimes, lblDLatch, lblDLK, lblDLockOnShake,
            lblDLowBatt, lblDLT, lblDLV, lblDNP, lblDOT, lblDPM, lblDPwrSave, lblDSwAlarm,
            lblDSwitchYN, lblDTilt, lblDTiltAlarmTime, lblDVolume, lblLAlarm, lblLatch, lblLCAC, lblLK, lblLLANTimes,
            lblLLockOnShake, lblLowBatt, lblLT, lblLTilt, lblLTiltAlarmTime, lblLV, lblLVolume,
            lblOT, lblPM, lblPwrSave, lblSwAlarm, lblSwitchYN
        }

        For Each lbl In labelList
            lbl.ForeColor = Color.Black
        Next
    End Sub
End Class
