' Fills the lock dropdown from the product catalog, reacts to checkbox clicks, and loads a saved
' preset into the manufacturer form's controls. Each product's LockIndex is used as its position
' in locks() and as the dropdown index, so DoCmbLockChanged and PopulateForm depend on
' LoadCmbLocks having filled locks() in that order. Choosing a lock resets defaults and visibility
' for that lock type, then checks that the matching bootload file is in the database. Loading a
' preset reads one Presets row and may switch the manufacturing database connection. It then
' overwrites lock, latch, door alarm, LAN, label and print settings held in shared form state such
' as LockToBeProgrammed, Product, LatchIs/LatchToBe and _printMode.
Imports System.ComponentModel
Imports DorteTia.VB6Library
Imports IxlaLix.Manuf.Db
Imports System.Drawing.Printing
Imports IxlaLix.Product
Imports DevExpress.XtraEditors
Imports System.Data.Entity
Imports ZenteBex.LockView.CrossProgramming
Imports System.ServiceProcess
Imports ZenteBex.LockView.Helpers
Imports System.Threading
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports DorteTia.VBLibrary
Imports IxlaLix
Imports IxlaLix.Helper
Imports IxlaLix.Util
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers.FwHelper
Imports ZenteBex.LockView.Helpers.Utilities
Imports Controls = System.Windows.Forms.Control
Imports ControlCollection = System.Windows.Forms.Control.ControlCollection
Imports UnityUtilities = ZenteBex.LockView.Helpers.Utilities.UnityUtilities
Imports DeviceInfos = IxlaLix.Manuf.Db.DeviceInfos
Imports DX = DevExpress.XtraEditors
Imports Type = System.Type

Partial Friend Class frmManufacturer
    Inherits VB6Form


    Private _fwDate As String = ""
    Private _fwVersion As String = ""
    Private _lastMfDbPath As String = "" ' cache manufdb path to see if it changes
    ''' <summary>
    ''' Starts on the Locks view until other code changes it.
    ''' </summary>
    Private _view As ViewState = frmManufacturer.ViewState.Locks
    Friend NetType As String = "" 'full types list
    Friend sGotFocus As String = ""
    Friend RPFW As String = ""


#Region "GUI Refresh Code"

    ''' <summary>
    ''' Debounce timer; the constructor sets its 500 ms interval and binds its Tick to
    ''' debounceTimer_Tick.
    ''' </summary>
    Private _tmr1 As New System.Windows.Forms.Timer
    Private _ex As New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    ''' <summary>
    ''' Maps each label code to a human-readable description of what that code prints; keys are
    ''' case-sensitive, so "a" and "A" or "f" and "F" are different options.
    ''' </summary>
    Private _printOptions As New Dictionary(Of String, String) From {
        {"_", "Add gray line about 1/3 from top"},
        {"a", "Basic barcode w/ ser#"},
        {"A", "BrasaLor logo"},
        {"a+", "Basic barcode full-height w/ ser#"},
        {"B", "25 digit SN barcode 39"},
        {"b", "Serial number near top"},
        {"c", "Full serial # and passcode"},
        {"c+", "Above, plus reset codes, etc"},
        {"d", "Unencrypted barcode below words 'non encrypted'"},
        {"d+", "Unencrypted barcode"},
        {"e", "Encrypted barcode"},
        {"f", "FW ver. only"},
        {"F", "SN, FW ver., FW date, MAC"},
        {"G", "1D barcodes of both SN and SetupCode on a single label"},
        {"m", "sn, setup code, FW version, MAC on sequential lines (Galletec 'c+ like' label)"},
        {"n1", "Large centered: 'Standard'"},
        {"n2", "Large centered: 'Mini'"},
        {"n3", "Large centered: 'CSU'"},
        {"r", "Radio FW version"},
        {"W", "'WWW.SELNERIA.COM' at label bottom"},
        {"X", "Print LockType as large as possible on a single label"},
        {"Z", "'DO NOT DISCARD LABELS' at label top"}
    }
    Private _fwLine As New FwHelper.FwLine

#End Region

    Public Sub New()
        InitializeComponent()
        ' Centering happens after InitializeComponent so the form's designed size is already
        ' known.
        CenterToParent()
        ' Set the timer countdown interval
        _tmr1.Interval = 500

        ' Bind the timer's tick event to a filter method
        AddHandler _tmr1.Tick, AddressOf debounceTimer_Tick
    End Sub

#Region "fw file"

    Private Sub LoadCmbLocks()
        ' fill cmblocks dropdown on manufacturer form
        Dim tempCollection As IEnumerable(Of ILock) = IxlaLix.Helper.ProductHelper.LockProducts
        ' Products with a negative LockIndex are left out of the dropdown entirely.
        Dim lrc = From e In tempCollection Where e.LockIndex > -1 Order By e.LockIndex
        Dim lpc = lrc.ToList()
        ' The array is sized by the count of kept products, so every kept LockIndex must lie from
        ' 0 to Count-1; if there are no products, this gives an empty array.
        ReDim locks(lpc.Count - 1)
        For Each Product In lpc
            ' Each entry is stored at its own LockIndex, not at loop position, so dropdown index N
            ' always maps to the product whose LockIndex is N; the display text is "Name (Ssn)".
            locks(Product.LockIndex) = New LockInfo($"{Product.Name} ({Product.Ssn})", Product.Ssn)
        Next

        With cmbLocks.Properties.Items
            ' BeginUpdate/EndUpdate wrap the bulk add so the combo redraws once rather than per
            ' item.
            .BeginUpdate()
            .AddRange(locks)
            .EndUpdate()
        End With

        ' Runs only after the items exist, so a default selection has something to pick.
        SelectDefaultLock()

    End Sub
    ''' <summary>
    ''' Splits a lockout string of the form "a/b/c" into three shorts; for example "3/5/10" gives
    ''' pa1=3, pa2=5, pa3=10.
    ''' </summary>
    Private Sub parselockoutstring(lstr As String, ByRef pa1 As Short, ByRef pa2 As Short, ByRef pa3 As Short)
        ' parse lockout string
        Dim index As Short
        Dim workstr As String
        workstr = lstr

        ' InStr is 1-based and returns 0 when there is no slash, so a nonzero index means a first
        ' slash was found and the text before it becomes pa1.
        index = CShort(InStr(workstr, "/"))
        If index Then
            pa1 = CShort(Val(Strings.Left(workstr, index - 1)))
            workstr = Mid(workstr, index + 1)
        Else
            pa1 = 0
        End If
        ' The second slash is searched in the remainder only. If it is missing, all three outputs
        ' are zeroed, so "3/5" gives 0/0/0 and "7" gives 0/0/0.
        index = CShort(InStr(workstr, "/"))
        If index <> 0 Then
            pa2 = CShort(Val(Strings.Left(workstr, index - 1)))
            workstr = Mid(workstr, index + 1)
            ' Val reads leading digits only, so trailing text after the third number is ignored.
            pa3 = CShort(Val(workstr))
        Else
            pa1 = 0
            pa2 = 0
            pa3 = 0
        End If
    End Sub

#End Region

#Region "GUI control event handers"

    ''' <summary>
    ''' Editing users is possible only while the Add Users box is ticked.
    ''' </summary>
    Private Sub chkAddUsers_Click() Handles chkAddUsers.Click
        If chkAddUsers.Checked Then
            cmdEditUsers.Enabled = True
        Else
            cmdEditUsers.Enabled = False
        End If
    End Sub
    Private Sub chkAdjustTime_Click() Handles chkAdjustTime.Click
        If chkAdjustTime.Checked Then
            cmbTime.Enabled = True
        Else
            cmbTime.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Only SSN "61" locks store "LAN disabled" as -1 in the success-repeat box; for other locks,
    ''' the checkbox only affects whether the box can be edited.
    ''' </summary>
    Private Sub chkDisableLAN_Click() Handles chkDisableLAN.Click
        If chkDisableLAN.Checked Then
            If LockToBeProgrammed.IsSSNID("61") Then
                txtSuccessRepeat.Text = "-1"    ' LAN connect disabled
                txtSuccessRepeat.Locked = True    '  LAN disabled so can't edit it anymore
            Else
                txtSuccessRepeat.Locked = False
            End If
        Else    'lan enabled so can be edited
            txtSuccessRepeat.Locked = False    'uncheck box = lan enabled
            ' Unticking restores the default success-repeat value of 360, but only for SSN "61"
            ' locks; other types keep whatever text they had.
            If LockToBeProgrammed.IsSSNID("61") Then
                txtSuccessRepeat.Text = "360"    'LAN set back to default
            End If
        End If
    End Sub

    Private Sub chkPrintLabel_Click() Handles chkPrintLabel.Click
        If chkPrintLabel.Checked Then
            cmbLabels.Enabled = True
        Else
            cmbLabels.Enabled = False
        End If
    End Sub


#End Region

#Region "Locks"

    ''' <summary>
    ''' Resets all three serial-number copies to the same value so no stale transient or smart
    ''' serial survives; SetSn("") is used to clear them.
    ''' </summary>
    Public Sub SetSn(ByVal sn As String)
        _snOriginal = sn
        _snTransient = _snOriginal
        _snSmart = _snOriginal
        txtSN.Text = _snOriginal
    End Sub

    Private Sub DoCmbLockChanged()
        ' sets PreviousIndex and others

        LockToBeProgrammed = locks(cmbLocks.SelectedIndex)
        ' The product is found by the same dropdown index that picked locks(), which relies on
        ' LockIndex being the dropdown position; if no product matches, Product is Nothing and the
        ' Product.Type checks below fail.
        Product = ProductHelper.LockProducts.FirstOrDefault(Function(e) e.LockIndex = cmbLocks.SelectedIndex)
        ' LAN defaults are set before InitGlobalObjects and before ShowDefaultLanTimes, which
        ' displays them at the end of this method.
        SetDefaultLanTimesValues(LockToBeProgrammed.byLT)

        InitGlobalObjects()

        lblLCD.Visible = LockToBeProgrammed.HasDisplay()
        cmbPwrSave.Visible = LockToBeProgrammed.HasDisplay()
        cmbNetOnOff.ListIndex = 0
        cmbTempOnOff.ListIndex = 0
        cmbTempOnOff.Visible = False
        ' This early visibility is temporary; the assignment further down decides fraFeatures'
        ' final state from the lock type.
        fraFeatures.Visible = True   ' has options speciftic to 6100 mag locks
        If Product.Type = LockTypes.ltBioLock Then
            fraFeatures.Visible = False
            ' Bio locks of the 150 series have an optional prox reader, so the box is shown
            ' unchecked; other bio locks hide it and force it checked.
            If TypeOf Product Is _150Series OrElse TypeOf Product Is New150Series Then
                chke150Prox.Visible = True ' has Prox reader
                chke150Prox.Checked = False
            Else
                chke150Prox.Visible = False
                chke150Prox.Checked = True ' will always be true in this model
            End If
        Else
            chke150Prox.Checked = False
            chke150Prox.Visible = False
        End If

        ' Dortatro locks get fixed front-panel defaults: PIN required, success repeat of 360,
        ' passage off, open time 60, volume index 3 and tilt index 0.
        If Product.Type = LockTypes.ltDortaTro Then
            chkNoPIN.Checked = False
            txtSuccessRepeat.Text = "360"
            chkLockPassage.Checked = False
            txtOpenTime.Text = "60"
            cmbVolume.ListIndex = 3
            cmbTilt.ListIndex = 0
        Else
            cmbBeepVolume.ListIndex = 5
            ' Non-Dortatro locks use the beep volume and voltage options frame instead.
            ConfigMyVoltageOptionsFrame()
        End If

        chkDisableLAN.Visible = LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro)
        ' Checked for every non-Dortatro, but the box is only visible on Dortatro, where it starts
        ' unchecked.
        chkDisableLAN.Checked = Not LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro) ' with lan disabled is on for non-Snapons


        ' Dortatro and non-Dortatro locks show mutually exclusive frames: LAN times and the
        ' check/combo frames for Dortatro, latch voltage and elock combos for all others.
        fraLANTimes.Visible = LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro)
        fraLatchVolt.Visible = Not LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro)
        fraSnapChk.Visible = LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro)
        fraElockCmb.Visible = Not LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro)
        fraSnapCmb.Visible = LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro)
        ' Final value: features are hidden for both Dortatro and bio locks, which overrides the
        ' earlier assignment.
        fraFeatures.Visible = Not LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro) AndAlso Not LockToBeProgrammed.IsLockType(LockTypes.ltBioLock)
        txtSuccessRepeat.Locked = False
        If LockToBeProgrammed.IsSSNID("41") Then cmbTempOnOff.Visible = True '6100mg
        ShowDefaultLanTimes()
        ConfigPerNarcState()
        ' Runs last so the user sees the bootload warning only after the form already shows the
        ' new lock.
        CheckBootloader()
    End Sub

    ''' <summary>
    ''' Only Elockv, Enterprise and OEM types need a bootload file; for other types, nothing is
    ''' checked.
    ''' </summary>
    Private Sub CheckBootloader()
        Try
            If Product.Type = LockTypes.ltElockv Then
                If Not HasBootloader("AMEF") Then
                    ' The exception message carries the required bootload name into the shared
                    ' error text below; any exception raised inside HasBootloader is shown the
                    ' same way.
                    Throw New Exception("AMEF")
                End If
            ElseIf Product.Type = LockTypes.Enterprise Then
                ' Enterprise locks need a different bootload file depending on IsFlexLion.
                If Product.IsFlexLion Then
                    If Not HasBootloader("SRVF") Then
                        Throw New Exception("SRVF")
                    End If
                Else
                    If Not HasBootloader("CAB1") Then
                        Throw New Exception("CAB1")
                    End If
                End If
            ElseIf Product.Type = LockTypes.ltOem Then
                If Not HasBootloader("OEM1") Then
                    Throw New Exception("OEM1b")
                End If
            End If
        Catch ex As Exception
            ' The warning is shown but not rethrown, so the lock selection stays in effect.
            FormHelper.ModalMsgError($"To program an this lock, you must first upload an {ex.Message} bootload file to the database with the firmware manager.")

        End Try
    End Sub

#End Region

#Region "Tab4 -- form preset config"

    ''' <summary>
    ''' Loads the preset named in cmbPresets from the Presets table and pushes its stored values
    ''' into the form; if the preset row is not found, only an error is shown.
    ''' </summary>
    Private Sub PopulateForm()
        'from presets lookup table
        Try
            Dim col As New jCollection
            lblStatus.Caption = "Ready"
            ' The bad-database flag is reset for every load, so it only reflects this preset.
            _isBadDb = False
            ' Single quotes in the preset name are doubled so the name stays inside the SQL string
            ' literal; archived presets are never matched.
            Dim sql$ = $"SELECT * FROM Presets WHERE Archived= 0 AND PresetName= '{Replace(cmbPresets.Text, "'", "''")}'"
            Using rs = _dbPresets.ExecuteQuery(sql)

                SetMacVisible(False)

                If Not rs.EOF Then
                    'extract the array from collection string

                    col.importString(CStr(rs.Fields("cmbMK").Value), Nothing)
                    ' The database is reconnected only for a real preset whose ManufDbPath differs
                    ' from the cached path, compared case-insensitively; "None selected" never
                    ' switches databases.
                    If cmbPresets.Text <> NoneSelected AndAlso String.Compare(rs.Fields("ManufDbPath").Value.ToString, _lastMfDbPath, StringComparison.CurrentCultureIgnoreCase) <> 0 Then
                        XLog($"PopulateForm: MfrDbPath Mismatch: [preset][last]: [{rs.Fields("ManufDbPath").Value}][{_lastMfDbPath}]", "", "DEBUG")
                        ' A transient DSN is created for the preset's path and _dbManuf is rebound
                        ' to it; failure at either step marks the database as bad.
                        If CreateAccessODBC(GetDsnName(DsnType.Transient), CStr(rs.Fields("ManufDbPath").Value)) Then
                            If Not SqlDb.SetConnObject(GetDsnName(DsnType.Transient), _dbManuf) Then
                                _isBadDb = True
                            End If
                        Else
                            _isBadDb = True
                        End If
                    End If
                    If _isBadDb Then
                        'init session code database 
                        txtManufPath.Text = SetupDatabase
                        _lastMfDbPath = txtManufPath.Text

                        FormHelper.ModalMsgInfo("Go to Tab 1 and select a manufacturing database to be associated with this configuration:" & vbCrLf & "(" & cmbPresets.Text & ")")

                    End If

                    If cmbPresets.Text = NoneSelected Then
                        SelectDefaultLock()
                    Else
                        ' A missing LockIndex yields -1, which clears the dropdown selection.
                        cmbLocks.SelectedIndex = col.qi("LockIndex").ii(-1)
                        ' LAN times are stored in seconds and shown in minutes, for example 21600
                        ' stored becomes 360; the defaults are SRhh hours, RRmm minutes and FRhh
                        ' hours converted to seconds first.
                        txtSuccessRepeat.Text = CShort(col.qi("LanTimes").qi("SuccessRepeat").ii(SRhh * 3600) / 60)
                        txtRetryRepeat.Text = CShort(col.qi("LanTimes").qi("RetryRepeat").ii(RRmm * 60) / 60)
                        txtRetryCount.Text = col.qi("LanTimes").qi("RetryCount").ii(RCnum)
                        txtFailureRepeat.Text = CShort(col.qi("LanTimes").qi("FailureRepeat").ii(FRhh * 3600) / 60)
                    End If

                    ' A scanner is kept only for product types registered in NarcIdToRfidScanner;
                    ' it is built from the stored hex string when present, or else from defaults.
                    If col.Contains("ScanParams") Then
                        ScanParamsStr = col.qi("ScanParams").st
                        ScanParams = GetScanParamDictFromString(ScanParamsStr)
                        If HardwareHelper.NarcIdToRfidScanner.ContainsKey(Product.GetType()) Then
                            RfidScanner = HardwareHelper.NarcIdToRfidScanner(Product.GetType()).FromHexString(ScanParamsStr)
                        End If
                    Else
                        If HardwareHelper.NarcIdToRfidScanner.ContainsKey(Product.GetType()) Then
                            RfidScanner = HardwareHelper.NarcIdToRfidScanner(Product.GetType()).SetDefault()
                            ' Writing the default scanner back as hex keeps ScanParamsStr
                            ' consistent with RfidScanner.
                            ScanParamsStr = RfidScanner.ToHexString()
                        End If
                    End If

                    chke150Prox.Checked = (col.qi("e150Prox").ii(0) <> 0)

                    'manufacturer default values
                    If col.Contains("LatchFunc") Then
                        ' The preset's latch function list replaces the current one, and cloning
                        ' keeps col's later ZAP from affecting LatchIs.
                        LatchIs.removeName("LatchFunc")
                        LatchIs.AddList("LatchFunc", col.qi("LatchFunc").clone())
                    End If

                    If LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro) OrElse LockToBeProgrammed.IsLockType(LockTypes.ltElockv) Then
                        ' The default open time is 60 for Dortatro and Elockv and 5 for everything
                        ' else.
                        LatchIs.qi("LockOpenTime").i = col.qi("LockOpenTime").ii(60)
                    Else
                        LatchIs.qi("LockOpenTime").i = col.qi("LockOpenTime").ii(5)
                    End If

                    If LockToBeProgrammed.IsLockType(LockTypes.ltDortaTro) Then
                        ' Dortatro never reads RequireCanOpen from the preset; UseCanOpen is forced
                        ' to 0.
                        LatchIs.qi("UseCanOpen").i = 0
                    Else
                        LatchIs.qi("RequireCanOpen").i = col.qi("RequireCanOpen").ii(0)
                    End If

                    LatchIs.qi("NoPinReq").i = col.qi("NoPinReq").ii(0)
                    LatchIs.qi("PassageMode").i = col.qi("PassageMode").ii(0)

                    ' LatchToBe starts as a copy of the adjusted LatchIs, so later edits to one do
                    ' not change the other.
                    LatchToBe = LatchIs.clone()

                    'Line 4
                    If col.Contains("DoorAlarm") Then
                        DoorAlarmIs.removeName("DoorAlarm")
                        DoorAlarmIs.AddList("DoorAlarm", col.qi("DoorAlarm").clone)
                    End If
                    DoorAlarmToBe = DoorAlarmIs.clone       ' set default, fill to alarm values for printing 'see also Print menuitem code
                    ' A missing FWFlag falls back to "0000".
                    txtFWFlag.Text = col.qi("FWFlag").sst("0000")   ' Flag for firmware 2113 ...
                    cmbRadioType.ListIndex = col.qi("RadioType").ii(0)
                    'tab 1 values not set in preset.  Clear them instead in case not already clear.
                    SetSn("")
                    txtUC.Text = ""
                    txtFRC.Text = ""
                    cmbFRC.ListIndex = 0
                    lblFD.Caption = ""
                    lblFDafter.Caption = ""
                    lblMD.Caption = ""

                    txtFRC.Text = CStr(rs.Fields("FRC").Value)
                    ' cmbFRC is set only when the row has an FRC, so an empty FRC leaves the combo
                    ' at index 0.
                    If txtFRC.Text <> "" Then cmbFRC.Text = rs.Fields("cmbFRC").Value   ' prevent crash if FRC empty char

                    If IsManufAdminLogged Then
                        lblCurrentLock.Caption = "Configuration Codes"
                    Else
                        ' For non-admins, a preset with a fixed FRC locks both FRC controls so
                        ' setup staff cannot change it.
                        If rs.Fields("FRC").Value <> "" Then ' has hard-coded FRC, can't change it, tab1 setup personnel can't select the FRC combobox
                            txtFRC.Enabled = False
                            cmbFRC.Enabled = False
                        Else
                            txtFRC.Enabled = True
                            cmbFRC.Enabled = True
                        End If

                        lblCurrentLock.Caption = "Current Lock Codes"
                    End If

                    If LockToBeProgrammed.IsSSNID("61") Then ' 6300 series of dortatro locks
                        ' these values are stored as variables in 'check's and text in 'text's
                        If LatchToBe.qi("LockOpenTime").ii(60) < 1 Then     'if 0,display zero else display value read from SSC
                            txtOpenTime.Text = "0"
                        Else
                            txtOpenTime.Text = CStr(LatchToBe.qi("LockOpenTime").ii(60))
                        End If
                        chkLockPassage.Value = CType(LatchToBe.qi("PassageMode").ii(0), VBRUN.CheckBoxConstants)
                        chkNoPIN.Value = CType(LatchToBe.qi("NoPinReq").ii(0), VBRUN.CheckBoxConstants)
                        fraLANTimes.Visible = True
                        ' regardless of if all 1's (LAN disabled), it still reads seperately
                        ' unique to dortatro locks
                        If InStr(1, txtSuccessRepeat.Text, "-") Then
                            chkDisableLAN.Checked = True
                        Else
                            chkDisableLAN.Checked = False
                        End If

                        If CType(rs.Fields("chkLockOut").Value, Boolean) Then
                            chkDrawerAlarm.Checked = True
                        Else
                            chkDrawerAlarm.Checked = False
                        End If
                        txtTiltAlarmTime.Text = col.qi("TiltAlarmTime").ii(10)

                        If col.qi("LockOnShake").ii(0) = 1 Then
                            chkLockOnShake.Checked = True
                        Else
                            chkLockOnShake.Checked = False
                        End If

                        cmbVolume.ListIndex = (CType(rs.Fields("Volume").Value, Integer))
                        ' A null Tilt column falls back to index 0.
                        If Not VB6VariantMethods.IsNull6(rs.Fields("Tilt").Value) Then
                            cmbTilt.ListIndex = (CType(rs.Fields("Tilt").Value, Integer))
                        Else
                            cmbTilt.ListIndex = 0
                        End If
                    Else ' elockv and others
                        ' Setting -1 first guarantees that the next assignment is a change, even
                        ' when the stored index is already selected.
                        cmbNetOnOff.ListIndex = -1                ' forces comboclick event so 2400 setup on non-net supporeted model
                        cmbNetOnOff.ListIndex = col.qi("LanIdx").ii(0)             ' some models do not have lan
                        cmbTempOnOff.ListIndex = col.qi("TempIdx").ii(0)           ' 275 and 6100
                        ' Only "6" and "12" map to their own options; any other value, including
                        ' empty, selects 9V.
                        If rs.Fields("Volts").Value = "6" Then
                            opt6V.Checked = True
                        Else
                            If rs.Fields("Volts").Value = "12" Then
                                opt12V.Checked = True
                            Else
                                opt9V.Checked = True
                            End If
                        End If
                        ' Low-battery protection defaults to on when the preset does not store it.
                        If col.qi("LowBattProt").ii(1) = 1 Then
                            chkNoLowBatUnlk.Checked = True
                        Else
                            chkNoLowBatUnlk.Checked = False
                        End If
                        cmbBeepVolume.ListIndex = CInt(Val(rs.Fields("Volume").Value))
                        cmbPwrSave.ListIndex = col.qi("PwrSave").ii(1)                                ' music power save function
                    End If

                    ' The collection is cleared once all values are copied out; the cloned
                    ' LatchFunc and DoorAlarm lists stay valid.
                    col.ZAP()
                    col = Nothing
                    txtDescription.Text = rs.Fields("Description").Value
                    If cmbPresets.Text = NoneSelected Then
                        txtDateModified.Text = ""
                    Else
                        txtDateModified.Text = rs.Fields("DateModified").Value
                    End If
                    txtLockout.Text = CStr(rs.Fields("LockOut").Value)
                    ' The setup date is always today, built as month/day/year with each part
                    ' passed through PadString to widths 2, 2 and 4, for example 03/07/YYYY.
                    txtSD.Text = PadString(CStr(Month(Now)), 2, "0", 0) & "/" & PadString(CStr(DateAndTime.Day(Now)), 2, "0", 0) & "/" & PadString(CStr(Year(Now)), 4,
                                                                                                                                "0", 0)
                    If VB6VariantMethods.IsNull6(rs.Fields("Customer").Value) Then
                        cmbCustomer.Text = ""
                    Else
                        cmbCustomer.Text = rs.Fields("Customer").Value
                    End If

                    If CType(rs.Fields("ReprintLabel").Value, Boolean) Then   ' check box
                        chkPrintLabel.Checked = True
                    Else
                        chkPrintLabel.Checked = False
                    End If
                    cmbLabels.ListIndex = (CType(rs.Fields("Labels").Value, Integer))
                    If CType(rs.Fields("AddUsers").Value, Boolean) Then
                        chkAddUsers.Checked = True
                    Else
                        chkAddUsers.Checked = False
                    End If
                    FillMFUserValuesFromDb(rs)
                    If CType(rs.Fields("AdjustTime").Value, Boolean) Then
                        chkAdjustTime.Checked = True
                    Else
                        chkAdjustTime.Checked = False
                    End If
                    cmbTime.ListIndex = (CType(rs.Fields("TimeIndex").Value, Integer))

                    ' Print modes 1 to 3 select one of the three radio buttons; any other value
                    ' leaves them as they were.
                    _printMode = (CType(rs.Fields("PrintMode").Value, Short))
                    Select Case _printMode
                        Case 1 : mpm_oldWay.Value = True ' tag print only button
                        Case 2 : mpm_newWay.Value = True
                        Case 3 : mpm_custom.Value = True
                    End Select

                    mpm_printWhat.Text = (CType(rs.Fields("PrintWhat").Value, String))

                Else
                    FormHelper.ModalMsgError("Preset '" & cmbPresets.Text & "' was not found!")

                End If
            End Using

        Catch ex As Exception
            ' Any error while loading is reported, but controls already filled before the error
            ' keep their new values.
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

#End Region
End Class
