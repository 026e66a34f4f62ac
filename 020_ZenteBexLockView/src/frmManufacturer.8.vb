Option Explicit On
Imports DorteTia.ADODBGate
Imports DorteTia.ExcelGate
Imports DorteTia.VB6File
Imports DorteTia.VBPowerPack
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports LvSysParamUtil
Imports IxlaLix.Helper
Imports IxlaLix.Product
Imports IxlaLix.Log
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers
Imports System.Text
Imports System.Text.Encoding
Imports System.IO
Imports LvAppLogging
Imports System.Data.OleDb

Partial Friend Class frmManufacturer
    Inherits VB6Form

    ''' <summary>
    ''' Matches on the text labels written by FixLockFam, so this must run after FixLockFam on the
    ''' same row; while column 44 still holds the raw number, no case here matches.
    ''' </summary>
    Private Sub FixPerLockType(ByVal row As Short)
        'to post-process the grid, removing properties not allowed by the lock type
        Dim s As String
        s = grdManuf.TextMatrix(row, 44)
        Select Case s
            Case "DortaTro"
                grdManuf.TextMatrix(row, 7) = Na
                grdManuf.TextMatrix(row, 9) = Na
                grdManuf.TextMatrix(row, 10) = Na
                grdManuf.TextMatrix(row, 15) = Na
                grdManuf.TextMatrix(row, 16) = Na
                grdManuf.TextMatrix(row, 17) = Na
                grdManuf.TextMatrix(row, 18) = Na
                grdManuf.TextMatrix(row, 19) = Na
                grdManuf.TextMatrix(row, 45) = Na
            Case "uElock"
                grdManuf.TextMatrix(row, 11) = Na
                grdManuf.TextMatrix(row, 12) = Na
                grdManuf.TextMatrix(row, 13) = Na
                grdManuf.TextMatrix(row, 14) = Na
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the first 10 characters. Shorter text is kept whole.
    ''' </summary>
    Private Sub FixDateModified(ByVal row As Short)
        Dim str As String = Strings.Left(grdManuf.TextMatrix(row, 3), 10)
        grdManuf.TextMatrix(row, 3) = str
    End Sub
    Private Sub FixCardDevSnap(ByVal row As Short)
        grdManuf.TextMatrix(row, 11) = Na
    End Sub
    Private Sub FixCardDevEl2(ByVal row As Short)
        grdManuf.TextMatrix(row, 15) = Na
    End Sub
    ''' <summary>
    ''' Like the other Fix routines, this reads the cell as a Short. A non-numeric cell, or a cell
    ''' already converted to text, throws, so each must run once per row.
    ''' </summary>
    Private Sub FixLatchType(ByVal row As Short)
        Dim val As Short, txt As String
        val = grdManuf.TextMatrix(row, 16)
        txt = ""
        Select Case val
            Case 0
                txt = "eLatch"
            Case 1
                txt = "Strike 0"
            Case 2
                txt = "Strike50"
            Case 3
                txt = "Strike25"
            Case 4
                txt = "eLatch3"
            Case Else
                txt = "None"
        End Select
        grdManuf.TextMatrix(row, 16) = txt
    End Sub

    Private Sub FixLabels(ByVal row As Short)
        Dim val As Short, txt As String
        val = grdManuf.TextMatrix(row, 23)
        txt = ""
        Select Case val
            Case 0
                txt = "Encrypted"
            Case 1
                txt = "NoGraphics"
            Case 2
                txt = "Unencryptd"
            Case Else
                txt = Na
        End Select
        grdManuf.TextMatrix(row, 23) = txt
    End Sub

    ''' <summary>
    ''' Column 41 stores an offset around 12, where 12 means sync. For example, 9 becomes "-3" and
    ''' 15 becomes "+3".
    ''' </summary>
    Private Sub FixTime(ByVal row As Short)
        Dim val As Short, txt As String
        val = grdManuf.TextMatrix(row, 41)
        txt = ""
        If val = 12 Then
            txt = "SyncTime"
        ElseIf val < 12 Then
            txt = "-" & (12 - val)
        Else
            txt = "+" & (val - 12)
        End If
        grdManuf.TextMatrix(row, 41) = txt
    End Sub


    Private Sub FixPrintMode(ByVal row As Short)
        Dim val As Short, txt As String
        val = grdManuf.TextMatrix(row, 42)
        txt = ""
        Select Case val
            Case EnumPrintStyles.OldWay
                txt = "Old Way"
            Case EnumPrintStyles.NewWay
                txt = "New Way"
            Case EnumPrintStyles.Custom
                txt = "Custom"
            Case Else
                txt = "None"
        End Select
        grdManuf.TextMatrix(row, 42) = txt
    End Sub

    Private Sub FixLockFam(ByVal row As Short)
        Dim val As Short, txt As String
        val = grdManuf.TextMatrix(row, 44)
        txt = ""
        Select Case val
            Case 2
                txt = "DortaTro"
            Case 3
                txt = "eLock2"
            Case Else
                txt = "Other"
        End Select
        grdManuf.TextMatrix(row, 44) = txt
    End Sub
    Private Sub FixEl2Fam(ByVal row As Short)
        Dim val As Short, el2Fam As String
        val = grdManuf.TextMatrix(row, 45)
        el2Fam = ""
        Select Case val
            Case EnumEl2LockFamily.Galletec
                el2Fam = "Galletec"
            Case EnumEl2LockFamily.StdLogic
                el2Fam = "Standard"
            Case EnumEl2LockFamily.MMI
                el2Fam = "MMI"
            Case EnumEl2LockFamily.eLock3
                el2Fam = "eLock3"
            Case Else
                ' Values outside the listed families fall back to the description of the lock
                ' stored in column 8.
                el2Fam = GetLockDescriptionForGrid(row)
        End Select
        grdManuf.TextMatrix(row, 45) = el2Fam
    End Sub

    ''' <summary>
    ''' Reads LockIndex from the collection stored in column 8, falling back to
    ''' ElockDefaultArylockIndex when the key has no value. Any parse or index failure gives
    ''' "Other", the same fallback FixLockFam uses.
    ''' </summary>
    Private Function GetLockDescriptionForGrid(ByVal row As Short) As String

        Try
            Dim _jcol As New ZenteBex.JColDLL.jCollection
            Dim _ml As Integer
            _jcol.importString(grdManuf.TextMatrix(row, 8), Nothing)
            _ml = _jcol.qi("LockIndex").ii(ElockDefaultArylockIndex)
            Return locks(_ml).Description

        Catch ex As Exception
            Return "Other"

        End Try

    End Function

    Private Sub cmdViewPrintLabel_Click() Handles cmdViewPrintLabel.Click
        Dim SaveMode As LockInfo, lockPath As String, oldPath As String, retstr As String, frcText As String
        Dim tempLock As IxlaLix.Product.ILock


        retstr = ""
        frcText = ""
        SaveMode = LockToBeProgrammed

        tempLock = IxlaLix.Helper.ProductHelper.LockProducts.Where(Function(d) d.Description.Equals(cmbLocks.Text)).FirstOrDefault()

        Try

            lockPath = grdManuf.TextMatrix(grdManuf.Row, 10)
            oldPath = grdManuf.TextMatrix(grdManuf.Row, 11)
            ' Column 10 goes in as the preset ID and column 11 as the preset database path. The
            ' call replaces LockToBeProgrammed through ByRef, which is why it was saved above and
            ' is put back in Finally.
            SetLockInfoToPrint(LockToBeProgrammed, lockPath, oldPath)
            txtSN.Text = grdManuf.TextMatrix(grdManuf.Row, 0)                  'Serial Number
            txtUC.Text = grdManuf.TextMatrix(grdManuf.Row, 1)                  'Unit Code
            lblMAC.Caption = grdManuf.TextMatrix(grdManuf.Row, 2)              'MAC Address
            lblMD.Caption = grdManuf.TextMatrix(grdManuf.Row, 8)               'Lock Descr
            _fwDate = grdManuf.TextMatrix(grdManuf.Row, 9)                     'Firmware Date
            _fwVersion = grdManuf.TextMatrix(grdManuf.Row, 12)                 'Firmware Verion
            cmbLabels.Text = "Standard (encrypted)"

            ' RPFW is taken from the seventh character on, and only for a networked lock. A
            ' 9-character value gives its last 3 characters. If cmbLocks.Text matches no product,
            ' tempLock is Nothing and RPFW stays empty.
            If grdManuf.TextMatrix(grdManuf.Row, 4).Length > 6 Then   'RPFW
                If tempLock IsNot Nothing AndAlso tempLock.HasNetwork Then
                    RPFW = grdManuf.TextMatrix(grdManuf.Row, 4).Substring(6)
                End If
            End If

            ' The last two characters of column 3 choose the credential type. For PB and IB the
            ' text is shortened by two through Len6 before it goes into txtFRC. PX and every other
            ' ending keep the full text.
            retstr = Strings.Right(grdManuf.TextMatrix(grdManuf.Row, 3), 2)
            frcText = grdManuf.TextMatrix(grdManuf.Row, 3)
            If retstr = "PB" Then
                txtFRC.Text = Strings.Left(frcText, Len6(frcText) - 2)
                cmbFRC.Text = "Pushbutton"
            ElseIf retstr = "IB" Then
                txtFRC.Text = Strings.Left(frcText, Len6(frcText) - 2)
                cmbFRC.Text = "Barcode"
            ElseIf retstr = "PX" Then
                txtFRC.Text = frcText
                cmbFRC.Text = "Proxcard"
            Else
                'Not to mislead, load the track 2 data when a card is passed
                txtFRC.Text = frcText
                cmbFRC.Text = "Magstripe"
            End If

            'Start the actual printing using the PrintLabel function 
            PrintLabel()
            'End printing functionality ==================================================

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)

        Finally
            'finally, set LockToBeProgrammed back to what it was before any of the above tricks were performed.
            LockToBeProgrammed = SaveMode
            SetSn("")
            txtUC.Text = ""
            txtFRC.Text = ""
            cmbFRC.ListIndex = 0
            lblMAC.Caption = ""
            lblMD.Caption = ""
            _fwDate = ""
            _fwVersion = ""
            RPFW = ""

        End Try

    End Sub

    ''' <summary>Given a Preset File path & ID, load lock index and state for printing</summary>
    ''' <param name="li">>LockInfo to fill in</param>
    ''' <param name="presentId">Reference to the row in the Presets table which sets this lock as Preset-able.</param>
    ''' <remarks>This feature was introduced in v5.0.6 to enable printing of labels for locks which
    ''' might otherwise be too confusing or complex.</remarks>
    Private Sub SetLockInfoToPrint(ByRef li As LockInfo, ByVal presentId As String, ByVal path As String)

        Dim lockIndex As Integer

        If System.IO.File.Exists(path) Then
            Try

                ' Through the Access ODBC driver, as the screen's other Access reads (no Jet OLE DB provider here).
                Dim cnt1 = New System.Data.Odbc.OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};DBQ=" & path & ";Database=" & path)
                cnt1.Open()
                Dim com As String = "SELECT LockFamily, el2Family, cmbMK FROM Presets WHERE ID = ?"
                Dim cmd1 As System.Data.Odbc.OdbcCommand = New System.Data.Odbc.OdbcCommand(com, cnt1)
                cmd1.Parameters.AddWithValue("ID", CInt(presentId))
                Dim dasa1 As System.Data.Odbc.OdbcDataAdapter = New System.Data.Odbc.OdbcDataAdapter(cmd1)
                Dim data1 = New DataSet
                dasa1.Fill(data1)

                If data1.Tables(0).Rows.Count > 0 Then     'presetID is assumed to be unique, because db.ID is the primary key

                    ' We have the right sequence number, now apply parameters
                    Dim jc As New jCollection
                    ' Row items follow the SELECT order: 0 is LockFamily, 1 is el2Family, 2 is
                    ' cmbMK. Reordering the SELECT breaks these reads.
                    jc.importString(data1.Tables(0).Rows(0)(2), Nothing)
                    ' A stored LockIndex always wins. The legacy family and type columns are read
                    ' only for records that were never upgraded.
                    If jc.Contains("LockIndex") Then
                        lockIndex = jc.qi("LockIndex").ii(-1)               'NOP when LockIndex == -1
                    Else
                        lockIndex = GetLockIndexFromFamType(data1.Tables(0).Rows(0)(0), data1.Tables(0).Rows(0)(1), jc)
                    End If
                    If lockIndex < 0 Then       'Failsafe as no preset change went wrong
                        Throw New Data.DataException("Failed to determine LockIndex for PresetID: " & presentId)
                    End If

                Else                                          'PresetID not found
                    Throw New Data.DataException("PresetID '" & presentId & "' not found.")

                End If

                li = locks(lockIndex)                       'Return back the lockIndex.
                cnt1.Close()

            Catch ex As Exception
                Throw New Data.DataException("Cannot open Preset DB '" & path & "': " & ex.Message)

            End Try

        Else
            Throw New DataMisalignedException("File not found, or access denied: " & path)

        End If

    End Sub


    Private Sub Combo1_Click() Handles Combo1.Click
        Update_Combos()
    End Sub

    ''' <summary>
    ''' The hour values are shown in minutes: 2 hours gives 120. RRmm is already minutes, so 5 stays
    ''' 5.
    ''' </summary>
    Private Sub ShowDefaultLanTimes()
        txtSuccessRepeat.Text = ((SRhh * 3600) / 60)
        txtRetryRepeat.Text = ((RRmm * 60) / 60)
        txtRetryCount.Text = RCnum
        txtFailureRepeat.Text = ((FRhh * 3600) / 60)
    End Sub

    ''' <summary>
    ''' The two sleeps block the UI thread for about one second in total.
    ''' </summary>
    Private Sub SetStandardState()
        'Make sure Standard State for Setup
        HaltLockServUsbPolling(False)
        System.Threading.Thread.Sleep(500)
        Dim tcpmsg1 As String = "P"
        Dim retStr1 As String = ""
        SendTCPmsg(tcpmsg1, retStr1, Nothing, 15)
        System.Threading.Thread.Sleep(500)
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

        ' Cancel keeps the form open and skips all cleanup below.
        If MsgBox6("Any lock left connected after this point might be knocked out of 'Setup ready' mode." & vbNewLine & vbNewLine & _
                   "Click OK after you have disconnected your cables from all locks.", MsgBoxStyle.OkCancel, "Please Disconnect from Locks") = MsgBoxResult.Ok Then
            Try
                ' 1 is the ADO open state, so only open connections are closed.
                If _dbPresets.State = 1 Then _dbPresets.Close()
                If _dbManuf.State = 1 Then _dbManuf.Close()
            Finally
                EnableFrmMain(True)
                DecrProhibitUsbUpdate()
                IsManufOpen = False

                'And reset the UsbHid back to default.
                Dim tcpmsg As String = String.Format(UsbHidPattern, UsbHidStandard)
                Dim retStr As String = ""
                SendTCPmsg(tcpmsg, retStr, Nothing, 15)

            End Try

        Else
            Cancel = True
        End If

    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        Dim j As Short

        Try
            IncrProhibitUsbUpdate()
            IsManufOpen = True                            'Indicates that frmauto is loaded.
            EnableFrmMain(False)  'At the moment, when manufacturer is opened, it disables frmMain/USB-MonitorTimer from which the new Ver-Check is done.
            txtManufPath.Text = SetupDatabase
            _lastMfDbPath = SetupDatabase
            txtPresetPath.Text = SetupDatabase

            ' Must come before the database work and before the UsbHid switch at the end of this
            ' routine.
            SetStandardState()                  'Before any other action
            IsManufAdminLogged = False                  'Before Admin Log-In
            cmdGo.Visible = 0 '0 = Invisible

            'This best be done before any DSN ops
            _dbManuf = New ADOConnection()
            _dbPresets = New ADOConnection()
            ' The scan parameters that SavePreset stores for a lock without an RFID scanner start as
            ' their defaults, as the scan parameters window starts them.
            SetScanParams()

            lblMode.Caption = ModeProduction            'Begin Production operations mode.
            lblMode.ForeColor = System.Drawing.Color.Green

            FillCmbTiltList()                           'Fill the Tilt list
            FillCmbAudioList()                          'Fill the Audio list
            FillCmbRadioType()

            LoadCmbCredDescr(Me.cmbFRC)                 'Bring up Credential List

            cmdAdminLogin.Caption = ModeAdministrate    'Load the name on the cmdAdminLogin Button
            _printMode = 2   'New Way by Default.                         'PrintMode "New Way" label gives handle multi-passes in printing for the ZEBRA 105.(new printer)

            'Load the COM Printers in Printers List.
            mPrintName.Clear()

            For Each pr In VisualBasic6_Support.Printers6
                mPrintName.AddItem(pr.DeviceName, -1)
            Next

            ' Picks the first printer whose name contains "Zebra", compared case-sensitively. If
            ' none matches, the selection is left as it is.
            For Each pr In VisualBasic6_Support.Printers6    'to automatically add the name
                If InStr(1, pr.DeviceName, "Zebra") Then    'of a ZEBRA to the print QUEUE.
                    mPrintName.Text = pr.DeviceName
                    Exit For
                End If
            Next

            ' Clears five slots, so MFUsers needs at least five entries.
            For j = 0 To 4
                MFUsers(j).Pin = ""                       'Resets the Admin Fields for Stealth Mode.
                MFUsers(j).Type = ""
                MFUsers(j).Supervisor = 0
                MFUsers(j).DualPin = ""
            Next

            cmdDelCanx.Caption = "Delete"               'Initialize Mod-Del-Cancel Mode to Delete.
            cmdDelCanx.Enabled = 0
            cmdSaveOrEditPreset.Caption = "Edit"        'Initialize Save-Edit Mode to Edit.
            cmdSaveOrEditPreset.Enabled = 0             'In Edit Action check if this record was
            'modified by another user in background.
            cmdAdminLogin.Enabled = 1                   'Admin Log-In for Mod-Del Actions on
            cmdAdminLogin.Visible = 1                   'Preset Database.

            cmbLabels.AddItem("Standard (unencrypted)", -1)
            cmbLabels.Text = "Standard (encrypted)"

            cmbTime.Text = "sync time"

            'Initialize the SD control with today's Date in MM/DD/YYYY Format.
            txtSD.Text = PadString(Month(Now), 2, "0", 0) & "/" & PadString(DateAndTime.Day(Now), 2, "0", 0) & "/" & PadString(Year(Now), 4, "0", 0)

            Combo4.Text = ""                        'Leave the Filter By <All Customers> field Blank.
            Combo1.Text = "Filter By"
            cmbCustomer.Text = ""

            fraSnapCmb.Container = SSTab1_TabPage1  'One of the two different panels
            'Location of the DortaTro Latch Selector
            fraSnapCmb.Location = New System.Drawing.Point(19, 127) 'AKA 2nd tab
            'Now its time to open the DataBase For Demo Purposes showing the default
            'lockserv.mdb in SetupDatabase Path.
            If EstablishMdbConnection(_dbPresets, DsnType.Preset) Then
                txtPresetPath.Text = GetDsnPath(DsnType.Preset)
                ReloadCmbCustomer()
                UpgradeLockSelector()
            End If

            'We need this method for Preset menu module in framnufac
            If EstablishMdbConnection(_dbManuf, DsnType.Mfr) Then
                txtManufPath.Text = GetDsnPath(DsnType.Mfr)
                _lastMfDbPath = txtManufPath.Text
            End If

            LoadCmbLocks()

            EnableControls(0)
            ScaleLineShapes(frmMain.currentScaleFactor)
            SSTab1.TabEnabled(0) = True 'AKA 1st tab
            ' Tabs 1 and 2 open only when both paths were changed from SetupDatabase by a
            ' successful connection. Otherwise only the first tab is usable.
            If (Not txtPresetPath.Text = SetupDatabase) And (Not txtManufPath.Text = SetupDatabase) Then
                SSTab1.TabEnabled(1) = True
                SSTab1.TabEnabled(2) = True
                SSTab1.Tab = 1
                SSTab1_Click(1)
            Else
                SSTab1.Tab = 0
                SSTab1.TabEnabled(1) = False
                SSTab1.TabEnabled(2) = False
            End If

            'Now also, switch UsbHid in LockService to pause monitoring on the HID threads
            'send a command to LockService over loopback to start same.
            Dim tcpmsg As String = String.Format(UsbHidPattern, UsbHidBcp)
            Dim retStr As String = ""
            SendTCPmsg(tcpmsg, retStr, Nothing, 15)

        Catch ex As Exception
            ' On any load failure the form stays open with only the first tab enabled.
            FormHelper.ModalMsgError(ex)
            SSTab1.Tab = 0  '.Tab = 0 AKA 1st tab
            SSTab1.TabEnabled(1) = False
            SSTab1.TabEnabled(2) = False
        End Try


    End Sub

    '''<summary>To convert lock 'Type/Family' from before the Enum EnumCustodialFuncType-change to the current ILock.Description representation</summary>
    <Obsolete("Implemented in v5.5.4 (Oct 2019). Soon, this function can be eliminated.")>
    Private Function GetLockIndexFromFamType(val As Integer, type As Integer, jc As jCollection) As Integer
        Select Case val
            Case EnumCustodialFuncType.Dortatro
                Return DortatroDefaultArylockIndex

            Case EnumCustodialFuncType.Locker
                Select Case type
                    Case EnumEl2LockFamily.Galletec
                        ' FWFlag is parsed as hex and defaults to "0000". Bit &H10 picks the
                        ' second variant, so "0010" returns 1 and "0000" returns 0. A non-hex
                        ' FWFlag throws here.
                        If (CLng("&H" & jc.qi("FWFlag").sst("0000")) And &H10) <> 0 Then Return 1
                        Return 0

                    Case EnumEl2LockFamily.StdLogic
                        Return ElockDefaultArylockIndex

                    Case EnumEl2LockFamily.MMI
                        Return 14

                    Case EnumEl2LockFamily.eLock3
                        If jc.qi("NarcLock").ii(0) > 0 Then Return 15
                        If (CLng("&H" & jc.qi("FWFlag").sst("0000")) And &H10) <> 0 Then Return 3
                        Return 2

                    Case EnumEl2LockFamily.eLockPro
                        If jc.qi("150OEM").ii(0) > 0 Then Return 6
                        Return 4
                End Select

            Case 4
                If type = 3 Then Return 10
                Return 7

            Case 5
                If type = 4 Then
                    Return 11
                Else
                    Return 8
                End If

            Case 6
                If type = 4 Then
                    Return 12
                Else
                    Return 9
                End If
        End Select

        ' Also reached when a Locker record has an el2Family not listed above. The message box
        ' appears once per unsupported record, including during UpgradeLockSelector at form load.
        ' Callers treat -1 as failure.
        FormHelper.ModalMsgError("This Preset is not supported.")

        Return -1
    End Function


    '''<summary>Identify existing Presets which have a legacy Family-Type value, and convert to LockIndex...</summary>
    ''' <remarks>This will apply a LockIndex to every accessible Preset.</remarks>
    Private Sub UpgradeLockSelector()
        Dim q As String            'Query

        q = "SELECT ID, PresetName, LockFamily, el2Family, cmbMK from Presets WHERE Archived = False"

        Try
            Dim id As Integer
            Using rs As ADORecordset = _dbPresets.ExecuteQuery(q)
                If (Not rs.EOF) Then

                    Dim jc As New jCollection()

                    While (Not rs.EOF)
                        id = rs.Fields("ID").Value

                        Try
                            Dim lockIndex As Integer

                            jc.importString(rs.Fields("cmbMK").Value, Nothing)
                            ' Records that already have a LockIndex are skipped, so running this
                            ' again on every form load rewrites nothing twice.
                            If Not jc.Contains("LockIndex") Then
                                lockIndex = GetLockIndexFromFamType(rs.Fields("LockFamily").Value, rs.Fields("el2Family").Value, jc)
                                If lockIndex < 0 Then
                                    Throw New IndexOutOfRangeException("Bad Preset Fam-Type data")
                                End If
                                jc.AddInt("LockIndex", lockIndex)
                                ' Single quotes are doubled because the dumped collection is
                                ' embedded in a SQL string literal.
                                q = String.Format("UPDATE Presets SET cmbMK = '{0}' WHERE ID = {1}", jc.dumpString().Replace("'", "''"), id)
                                _dbPresets.ExecuteSqlNonQuery(q)
                            End If

                        Catch et As Exception
                            LogThisIDE("Corrupt/Invalid Preset. PID: " & id & "-" & rs.Fields("PresetName").Value)
                        End Try

                        rs.MoveNext()   'iterate
                    End While
                End If
            End Using

        Catch ex As Exception
            LogThisIDE(ex)

        End Try

    End Sub

    ''' <summary>
    ''' The same constants serve as indexes into locks elsewhere in this class. Selecting them here
    ''' points at the matching entry only while cmbLocks keeps that order.
    ''' </summary>
    Private Sub SelectDefaultLock()
        If IsDortaTroSystem Then
            cmbLocks.SelectedIndex = DortatroDefaultArylockIndex
        Else
            cmbLocks.SelectedIndex = ElockDefaultArylockIndex
        End If
    End Sub

    Private Sub ScaleLineShapes(ByVal size As SizeF)
        'Scaling Control Locations and Dimension on Other Machines
        Line1.Scale(size)
        Line2.Scale(size)
        Line3.Scale(size)
        Line4.Scale(size)
        Line5.Scale(size)
        Line6.Scale(size)
    End Sub

    Private Sub InitGlobalObjects()
        Dim upd As New ZenteBex.lvupdate.clsUpdate

        LatchIs.ZAP()
        LatchToBe.ZAP()
        If TypeOf Product Is Flex200_300 OrElse TypeOf Product Is Lion200_300 OrElse TypeOf Product Is MatrixTwo Then
            LatchIs = upd.GetDefaultMultiServoLFParams()
        Else
            LatchIs = upd.GetDefaultStdLF(1)
        End If
        ' The "to be" latch and door alarm objects start as clones of the current ones.
        LatchToBe = LatchIs.clone

        upd = Nothing

        DoorAlarmIs.ZAP()
        If Product.IsNarcId Then
            SetObjectDoorAlarmToDefaults(DoorAlarmIs, True)
        Else
            SetObjectDoorAlarmToDefaults(DoorAlarmIs, False)
        End If
        DoorAlarmToBe = DoorAlarmIs.clone

    End Sub

    Private Sub mpm_Custom_Click() Handles mpm_custom.Click
        _printMode = EnumPrintStyles.Custom
    End Sub

    Private Sub mpm_newWay_Click() Handles mpm_newWay.Click
        _printMode = EnumPrintStyles.NewWay
    End Sub

    Private Sub mpm_oldWay_Click() Handles mpm_oldWay.Click
        _printMode = EnumPrintStyles.OldWay
    End Sub

    ''' <summary>
    ''' Nine entries, so the list index equals the tilt level from 0 to 8.
    ''' </summary>
    Private Sub FillCmbTiltList()
        Dim i As Short, j As String
        i = 0
        j = ""
        cmbTilt.Clear()

        Do While i <= 8
            If i = 0 Then
                j = "0 - Off"
            ElseIf i = 8 Then
                j = i & " - Most Sensitive"
            Else
                j = i
            End If
            cmbTilt.AddItem(j, -1)
            i = i + 1
        Loop
    End Sub

    ''' <summary>
    ''' Ten entries, so the list index equals the volume level from 0 to 9.
    ''' </summary>
    Private Sub FillCmbAudioList()
        Dim i As Short, j As String
        i = 0
        j = ""
        cmbVolume.Clear()

        Do While i <= 9
            If i = 0 Then
                j = "0 - Off"
            ElseIf i = 3 Then
                j = "3 - Default"
            ElseIf i = 9 Then
                j = i & " - Loudest"
            Else
                j = i
            End If
            cmbVolume.AddItem(j, -1)
            i = i + 1
        Loop
    End Sub

    Private Sub FillCmbRadioType()
        cmbRadioType.Clear()
        For Each wifimod In WiFiModuleHelper.WifiModules
            cmbRadioType.AddItem(wifimod.Label, -1)
        Next
        ' Selects the first module, which assumes WifiModules is not empty.
        cmbRadioType.ListIndex = 0
    End Sub

    Private Sub pmHelp_Click() Handles pmHelp.Click
        Dim s As New StringBuilder
        s.Append("Label types (separate labels with blanks)")
        s.Append(vbNewLine)
        s.Append(vbNewLine)
        ' One line per print option, written as "key - value".
        s.Append(String.Join(Environment.NewLine, _printOptions.Select(Function(e) String.Format("{0} - {1}", e.Key, e.Value))))
        s.Append(vbNewLine)
        s.Append("Some of the above may be combined onto a single label")
        FormHelper.ModalMsgInfo(s.ToString)
    End Sub

End Class
