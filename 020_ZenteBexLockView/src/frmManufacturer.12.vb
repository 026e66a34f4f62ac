' Form logic for programming a lock's configuration. It encrypts and decrypts barcodes with a
' 256-round cipher keyed by a master code, and creates preset databases from a template before
' binding them to an ODBC DSN connection. It also builds serial numbers that embed the lock's SSN
' plus a hardware bitmask, shows or hides controls for NARC ID products, and edits RFID scan
' parameters. Typing in cmbPresets restarts the _tmr1 debounce timer and validates at once; the
' timer tick later selects the exact match. Firmware details come back through Me.Tag after
' commands are sent over TCP, and Dispose releases the _dbManuf and _dbPresets connections.
Imports DorteTia.VB6Library
Imports ZenteBex.VB6Winsock
Imports ZenteBex.MSHFlexGrid
Imports lvCred
Imports System.ComponentModel.DataAnnotations
Imports DorteTia.LightODBC
Imports lvSysParamUtil
Imports lvupdate
Imports System.Data.Common
Imports System.ComponentModel
Imports DorteTia.LightODBC.Model
Imports ZenteBex.lvupdate.Cmds.Znum
Imports ZenteBex.lvupdate.Cmds
Imports ZenteBex.LockView.Helpers


Partial Friend Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Runs once before any instance is created, so the support library is set up before the first
    ''' form is built.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    '***************************************************************************************
    'Bar Code Encryption
    'Encrypts the barcode with the User's Master Security Key; mode 0 encrypts inserts,
    'mode 1 decrypts inserts
    '***************************************************************************************
    Private Sub CryptBarCode(ByRef stbuff As String, stmastercode As String, mode As Short)
        ' Any exception is logged and swallowed. stbuff is assigned only after all rounds finish,
        ' so an early failure leaves the caller's string unchanged.
        Try


            Dim r As Short
            Dim ae As Short, k As Short

            ' Fixed 16-entry tables used by the round function. Each round indexes them with 4-bit
            ' values taken from the working bytes.
            Dim sb(16 - 1) As Short
            sb(0) = &H96S
            sb(1) = &H9S
            sb(2) = &HBBS
            sb(3) = &HC3S
            sb(4) = &H9BS
            sb(5) = &H19S
            sb(6) = &HF6S
            sb(7) = &H77S
            sb(8) = &HF5S
            sb(9) = &H79S
            sb(10) = &HAS
            sb(11) = &H76S
            sb(12) = &HCDS
            sb(13) = &H67S
            sb(14) = &HF1S
            sb(15) = &H8CS

            Dim ex(16 - 1) As Short
            ex(0) = 14
            ex(1) = 63
            ex(2) = 15
            ex(3) = 127
            ex(4) = 108
            ex(5) = 127
            ex(6) = 236
            ex(7) = 222
            ex(8) = 129
            ex(9) = 196
            ex(10) = 244
            ex(11) = 189
            ex(12) = 43
            ex(13) = 158
            ex(14) = 23
            ex(15) = 2

            Dim g(16 - 1) As Short
            g(0) = 75
            g(1) = 36
            g(2) = 50
            g(3) = 114
            g(4) = 220
            g(5) = 16
            g(6) = 67
            g(7) = 37
            g(8) = 161
            g(9) = 45
            g(10) = 153
            g(11) = 56
            g(12) = 8
            g(13) = 28
            g(14) = 113
            g(15) = 77

            Dim ekey(16 - 1) As Short ' Expanded Key Space
            ' The master code is read as 32 hex digits, one byte per pair. For example, characters
            ' 3-4 become ekey(1).
            For k = 0 To 15
                ekey(k) = Val("&h" & Mid$(stmastercode, k * 2 + 1, 2))
            Next k

            '** Temporarily hold the barcode in kin(0-7)
            Dim kin(7) As Short
            ' Only the first 16 hex characters (8 bytes) of stbuff are ciphered; anything after
            ' them is carried through unchanged.
            For k = 0 To 7
                kin(k) = Val("&h" & Mid$(stbuff, k * 2 + 1, 2))
            Next k

            '****************************************************************
            '* Rounds 1-256 of the Block Cipher Algorithm
            '****************************************************************
            For k = 0 To 255
                ' Mode 0 encrypts and any other value decrypts. Encryption rotates the 8 bytes
                ' left before mixing, and decryption mixes first and then rotates right, so each
                ' decryption round undoes one encryption round in reverse order.
                If (mode = 0) Then
                    '** Mode 0 is for Encryption
                    ae = k
                    r = kin(0)
                    kin(0) = kin(1)
                    kin(1) = kin(2)
                    kin(2) = kin(3)
                    kin(3) = kin(4)
                    kin(4) = kin(5)
                    kin(5) = kin(6)
                    kin(6) = kin(7)
                    kin(7) = r
                Else
                    '** Mode 1 is for Decryption
                    ae = k Xor 255
                End If
                '** Encryption Rounds
                r = sb(kin(1) And 15) And ex(Int(kin(6) / 16)) Or g(Int(kin(4) / 4) And 15)
                kin(7) = kin(7) Xor r
                ' The round key index is (ae low nibble) Xor (ae high nibble), always 0-15. For
                ' example, ae=53 gives 5 Xor 3 = 6, so ekey(6) is used. In decryption ae runs 255
                ' down to 0, replaying the encryption keys backwards.
                kin(7) = kin(7) Xor ekey(ae And 15 Xor Int(ae / 16))

                If (mode <> 0) Then
                    '** Decryption Rounds
                    r = kin(7)
                    kin(7) = kin(6)
                    kin(6) = kin(5)
                    kin(5) = kin(4)
                    kin(4) = kin(3)
                    kin(3) = kin(2)
                    kin(2) = kin(1)
                    kin(1) = kin(0)
                    kin(0) = r
                End If
            Next

            '** Return the Encoded or Decoded Barcode in stbuff
            stbuff = Mid$(stbuff, 16 + 1)
            ' Bytes are rebuilt into two-digit uppercase hex, kin(0) first. Prefixing "0" and
            ' keeping the right two characters pads single digits, so 10 becomes "0A".
            For k = 7 To 0 Step -1
                stbuff = Strings.Right("0" & Hex(kin(k)), 2) & stbuff
            Next k
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The DSN is created first, then the connection is bound, and the path is stored only when
    ''' both steps succeed. A False result leaves the stored path untouched.
    ''' </summary>
    Private Function CreateConnectSave(type As modDSN.DsnType, path As String, ByRef conn As ADOConnection) As Boolean
        If modDSN.CreateAccessODBC(modDSN.GetDsnName(type), path) Then
            If SqlDb.SetConnObject(modDSN.GetDsnName(type), conn) Then
                StoreDsnPath(type, path)
                Return True
            End If
        End If

        Return False
    End Function

    Private Sub cmdCreateNewPresetDb_Click() Handles cmdCreateNewPresetDb.Click
        On Error GoTo bye
        Dim fso = New VB6FileSystemObject ' Set objects
' The dialog loops until the user picks a file name that does not exist yet, so an existing
' database is never overwritten by the template copy.
retry:
        With dlgDatabase
            .DialogTitle = "Save new database as:"
            .InitDir = GetDataPath()
            .Filter = "Microsoft Access Database (*.mdb)|*.mdb"
            .FileName = "Configurations.mdb"
            .ShowSave() 'Open save-file dialog
        End With
        If fso.FileExists(dlgDatabase.FileName) Then  'Check if file already exists
            MsgBox6("File already exists. Please enter a different database name.", MsgBoxStyle.Exclamation)
            GoTo retry
        End If
        'create a copy of the template database raw
        fso.CopyFile(GetAppPath() & "\Presets.tpl", dlgDatabase.FileName, True)

        ' The new database must be connected before the lock selector is upgraded and customers
        ' are reloaded, since both read from it.
        If Not CreateConnectSave(modDSN.DsnType.Preset, dlgDatabase.FileName, _dbPresets) Then Exit Sub

        UpgradeLockSelector()
        txtPresetPath.Text = dlgDatabase.FileName
        ReloadCmbCustomer()
        ' Tabs 1 and 2 are enabled only when the manufacturer path is not SetupDatabase.
        If txtManufPath.Text <> SetupDatabase Then
            SSTab1.TabEnabled(1) = True
            SSTab1.TabEnabled(2) = True
        End If
        Exit Sub
bye:
        ' Error 32755 is suppressed silently; every other error is shown with its number.
        If Err.Number <> 32755 Then MsgBox6(Err.Description & " :cmdCreateNewPresetDb_Click", vbCritical, Err.Number)
    End Sub

    ''' <summary>
    ''' Returns "" for an empty sn. Otherwise the sn is left-padded to 16 zeros and characters 4-7
    ''' are replaced by Ssn*100 plus the hardware bits. For example, Ssn "52" with bits 11 and sn
    ''' "ABC" gives "0000" + "5211" + "00000ABC".
    ''' </summary>
    Private Function GetSmartSn(sn As String) As String
        GetSmartSn = ""
        If Len(sn) > 0 Then
            GetSmartSn = sn.PadLeft(16, "0"c)

            Dim newSSN As String
            newSSN = (CShort(LockToBeProgrammed.Ssn & "00") + GetHardwareSSNID()).ToString()

            GetSmartSn = GetSmartSn.Substring(0, 4) + newSSN + GetSmartSn.Substring(8)
        End If
    End Function

    ''' <summary>
    ''' Builds a 4-bit mask from the two combo indexes. Net index 2 adds 2|8 and index 1 adds 2;
    ''' temperature index 2 adds 1|4 and index 1 adds 1. For example, net 2 with temperature 1 gives
    ''' 11. Any other index adds nothing.
    ''' </summary>
    Private Function GetHardwareSSNID() As Short

        Dim attachedHardware As Byte = 0

        If cmbNetOnOff.ListIndex = 2 Then
            attachedHardware = attachedHardware Or CByte(2 Or 8)
        ElseIf cmbNetOnOff.ListIndex = 1 Then
            attachedHardware = attachedHardware Or CByte(2)
        End If

        If cmbTempOnOff.ListIndex = 2 Then
            attachedHardware = attachedHardware Or CByte(1 Or 4)
        ElseIf cmbTempOnOff.ListIndex = 1 Then
            attachedHardware = attachedHardware Or CByte(1)
        End If
        LogThisIDE("In GetHardwareSSNID: " & attachedHardware, "", True, "INFO")
        Return attachedHardware
    End Function

    Private Sub ConfigPerNarcState()

        ' These two controls are set even with no product; every other control below keeps its
        ' previous state when Product is Nothing.
        Me.cmdLatchConfig.Visible = Product Is Nothing OrElse Not Product.IsNarcId
        Me.chkNoLowBatUnlk.Visible = (Not Product Is Nothing) AndAlso Product.HasLowBattProtection
        If Product Is Nothing Then Exit Sub

        lblRadioType.Visible = Not Product.IsNarcId
        cmbRadioType.Visible = Not Product.IsNarcId
        lblLockOut.Visible = Not Product.IsNarcId
        txtLockout.Visible = Not Product.IsNarcId
        cmdScanParams.Visible = Product.IsNarcId

        If Product.IsNarcId Then
            cmbRadioType.ListIndex = 1
            DoorAlarmToBe("DoorAlarm")("AuxSwitch").i = 1
            DoorAlarmToBe("DoorAlarm")("BreakIn").i = 1
            cmbPwrSave.Visible = False 'Power saving is not valid for NARC FID locks.
            cmbPwrSave.ListIndex = 0
            'This option doesn't make sense on a NARC FID lock
            lblLCD.Visible = False 'This option applies only to HID locks.
            ' A default scanner is created only when none exists or no preset is chosen, so scan
            ' parameters loaded from a preset are not replaced.
            If Me.RfidScanner Is Nothing OrElse cmbPresets.Text = NoneSelected Then
                Me.RfidScanner = Helpers.HardwareHelper.NarcIdToRfidScanner(Me.Product.GetType).SetDefault
            End If
        End If
    End Sub

    Private Sub cmbLocks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLocks.SelectedIndexChanged
        DoCmbLockChanged()

    End Sub

#Region "RfidConfig - Scan Params"
    Private Sub cmdScanParams_Click() Handles cmdScanParams.Click
        If Not Me.RfidScanner Is Nothing Then
            Dim elem = New View.Dialogs.RfidPropertyEditorDialog(Me.RfidScanner)

            Dim xargs As New DevExpress.XtraEditors.XtraDialogArgs
            With xargs
                .Content = elem
                .Caption = String.Format("RFID Manager: {0}", Me.RfidScanner.ToString)
            End With
            AddHandler xargs.Showing, AddressOf elem.Showing
            ' The dialog edits RfidScanner in place. ScanParamsStr is recomputed after it closes
            ' whatever the user pressed, keeping the hex string in step with the object.
            DevExpress.XtraEditors.XtraDialog.Show(xargs)

            'The ScanParamsStr needs to be updated with the new scan params
            ScanParamsStr = Me.RfidScanner.ToHexString

        End If
    End Sub
#End Region

#Region "Real-Time Validation Feedback"
    Private Function ValidateForm() As List(Of KeyValuePair(Of String, String))
        ' /* Get form validation errors */
        Dim errors As List(Of KeyValuePair(Of String, String)) ' <name of control, reason>
        errors = New List(Of KeyValuePair(Of String, String))
        Dim reason As String = ""

        ' /* Validate the Preset/Configuration combo box. */
        Dim presetCode As String = cmbPresets.Text
        ' FindStringExact ignores case. Index 0 is treated as no configuration selected, and -1
        ' means the typed text matches no item.
        Dim idx As Integer = cmbPresets.FindStringExact(presetCode)
        If idx = 0 Then
            reason = String.Format("Please select configuration.")
            errors.Add(New KeyValuePair(Of String, String)("cmbPresets", reason))
        End If
        If idx = -1 Then
            reason = String.Format("A Configuration does not exist for product code: '{0}'", presetCode)
            errors.Add(New KeyValuePair(Of String, String)("cmbPresets", reason))
        End If


        ' /* Show the errors on form */
        FormRealTimeFeedback(errors)

        ' /* Return errors */
        Return errors
    End Function

    Private Sub FormRealTimeFeedback(errors As List(Of KeyValuePair(Of String, String)))
        For Each err As KeyValuePair(Of String, String) In errors
            Dim fieldName As String = err.Key
            Select Case fieldName ' /* Set fieldName as the name of the control in the case statement below */
                Case "cmbPresets"
                    ' The outline is drawn straight onto the frame's surface and is not retained,
                    ' so the next repaint of the frame removes it. Nothing else clears it when the
                    ' error goes away.
                    Using gfx As Graphics = framPresets.CreateGraphics, redPen As New Pen(Color.Red, 2)
                        gfx.DrawRectangle(
                        redPen, New Rectangle(cmbPresets.Location.X - 2,
                                                             cmbPresets.Location.Y - 2,
                                                             cmbPresets.Bounds.Width + 4,
                                                             cmbPresets.Bounds.Height + 4))
                    End Using
            End Select
        Next
    End Sub

    Private Sub cmbPresets_KeyUp(ByRef keyCode As Short, ByRef shift As Short) Handles cmbPresets.KeyUp
        ' Stopping and restarting the timer on each key means the tick fires only after typing
        ' pauses for the timer's full interval.
        If _tmr1.Enabled Then _tmr1.Stop()
        _tmr1.Start()
        ValidateForm()
    End Sub

    ''' <summary>
    ''' Selects the item that exactly matches the typed text, does nothing when there is no match,
    ''' and stops the timer so each restart yields a single tick.
    ''' </summary>
    Private Sub debounceTimer_Tick(sender As Object, e As EventArgs)
        Dim count = cmbPresets.Items.Count

        Dim text As String = cmbPresets.Text
        Dim index As Integer = cmbPresets.FindStringExact(text)
        If count > 0 AndAlso index > -1 Then  'If the user typed a valid option in
            cmbPresets.SelectedIndex = index
        ElseIf count > 0 Then  'If the user Cleared all text does nothing
            'Do Nothing to set a selection
        End If
        _tmr1.Stop()
    End Sub

#End Region

    Private Sub Autocorrect()
        ' When the flag is set, SSN "51" is rewritten to "52" before programming.
        If IsIxtavioFlag() AndAlso _
                LockToBeProgrammed.IsSSNID("51") Then
            LockToBeProgrammed.Ssn = "52"
        End If
    End Sub


    Private Sub ReadFwMetaData()
        ' The label stays at Unknown unless a valid firmware header is parsed below.
        lblFD.Text = Unknown

        Dim FwCmd As New SerialAndFwVersionCmd()
        'Try read myself if indicated
        If GetExclusiveMode(_snOriginal, ProgrammerType.Usb, False) Then

            ' Each request is sent with its own wait so the lock can answer before the next one.
            ' The answer is then read from Me.Tag rather than from a return value.
            ModTCP.SendTCPmsg("P", "", Nothing, 15) 'Blink tx/rx lights
            For Each req As ZnumRequest In FwCmd.Requests
                ' /* Send command */
                ModTCP.SendTCPmsg(req.Raw, "%Z", Nothing, 15)
                ' /* Wait for lock do respond */
                System.Threading.Thread.Sleep(req.Wait)
            Next
        End If
        Dim z = Me.Tag
        ' If exclusive mode was not obtained, whatever response is already in Tag is still checked
        ' and used.
        If Not z Is Nothing AndAlso FwCmd.IsResponseValid(z) Then
            FwCmd.SetResponse(z)
            _fwLine = FwHelper.GetDetailsFromFwHeader(FwCmd.FwVerbose)
            If _fwLine.IsValid Then
                lblFD.Text = _fwLine.FwDateRaw.ToString("MM/dd/yyyy")
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        ObjectIsInitializing = True
        InitializeComponent()

        Label102 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(Label102_000)
        lblTimeS = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(lblTimeS_001)
        Label12 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(Label12_001, Label12_000)
        ObjectIsInitializing = False
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
                ' Both database connections are owned by the form and released here. The base
                ' Dispose runs in Finally, so it happens even if one of them throws.
                If _dbManuf IsNot Nothing Then
                    _dbManuf.Dispose()
                End If
                If _dbPresets IsNot Nothing Then
                    _dbPresets.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' WithEvents fields allow the Handles clauses used above, such as cmdCreateNewPresetDb.Click,
    ''' to bind to these controls.
    ''' </summary>
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents fmTab0 As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdBrowse As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdNewDatabase As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdMerge As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCreateNewPresetDb As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdBrowsePresets As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl01 As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents fraSnapCmb As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents fraTiltAlarmTime As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents Label7 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label5 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label21 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label20 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraSnapChk As DorteTia.VB6Library.VB6FrameNoBorder

End Class
