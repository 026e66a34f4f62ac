' Scans the wireless module for visible networks, fills lstSSID with one padded line per network,
' and copies the chosen SSID into frmNetwModuleConfig.txtSSID before the form unloads. The first
' Activate runs GetSSIDs once, guarded by bSSIDlistOpen, which Form_Unload clears; Retry clears
' the list and scans again. GetSSIDs connects and then takes one of two paths. A NorviRel radio is
' initialised and scanned by GetSsidRp, and ProcessRpSsid decodes its fixed-width records; other
' radios get the RP11 command, and ProcessSSID reads line-separated text. Both paths read the raw
' reply from Me.Tag, hex-decode it from character 20 on, and pass each network to AddSSIDtoList,
' whose 35-character SSID column SelectLine later cuts back out.
Option Strict Off
Option Explicit On


Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Friend Class frmSSIDlist
    Inherits VB6Form
    '** This form accepts no data entry

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    '------------------------------------------------------------
    Private Sub SelectLine()
        '------------------------------------------------------------

        Dim sTmp As String

        ' Disabling the buttons first keeps a second click or double click from running the
        ' selection again while the form unloads.
        EnableCmds(False) ' Just in case this can be triggered by double click on a line

        ' copy selected SSID into Config form
        sTmp = Trim(Strings.Left(lstSSID.Text, 35))
        ' AddSSIDtoList pads the SSID to 35 characters, so trimming the first 35 characters of the
        ' selected line gives the SSID back, with any comma or single quote already turned into an
        ' asterisk.
        frmNetwModuleConfig.txtSSID.Text = sTmp

        ' Close form
        Unload6(Me)
    End Sub

    '------------------------------------------------------------
    Private Sub cmdSelect_Click() Handles cmdSelect.Click
        '------------------------------------------------------------

        ' just check here for no selection before selecting the line
        If lstSSID.SelCount = 0 Then
            ' SelectLine reads lstSSID.Text, so without a selection it would copy an empty or
            ' stale value; the user is told instead and the form stays open.
            ModalMsgInfo("Please select an SSID from the list")
            Exit Sub
        End If

        SelectLine()
    End Sub

    '------------------------------------------------------------
    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        '------------------------------------------------------------

        EnableCmds(False) ' Just in case this can be triggered soon enough!

        Unload6(Me)
    End Sub


    '------------------------------------------------------------
    Private Sub cmdRetry_Click() Handles cmdRetry.Click
        '------------------------------------------------------------

        EnableCmds(False) ' temporarily disable all buttons

        ' Clearing first keeps a rescan from appending its results after the previous ones.
        lstSSID.Clear()

        GetSSIDs()

        ' Me.Tag holds the raw module reply that the parsers read; emptying it after the scan, as
        ' Form_Activate also does, leaves no stale reply behind.
        Tag = ""

        EnableCmds(True) ' reenable command buttons
    End Sub

    '------------------------------------------------------------
    Private Sub EnableCmds(Optional ByVal bEnable As Boolean = True)
        '------------------------------------------------------------

        cmdRetry.Enabled = bEnable
        cmdSelect.Enabled = bEnable
        cmdCancel.Enabled = bEnable

    End Sub

    '------------------------------------------------------------
    Private Sub GetSSIDs()
        '------------------------------------------------------------

        Dim oFrm As System.Windows.Forms.Form

        oFrm = Me

        ' The module is disconnected at the end whether or not this connection succeeded.
        If ConnectToWirelessRadio(oFrm) Then

            If IsNorviRelRadio() Then
                GetSsidRp()
            Else
                ' get here if radio is not a NorviRel module
                If SendWirelessCommand(Me, "RP11", "", False, True, "") Then
                    ' ProcessSSID parses the reply from Me.Tag, and only when the send returns
                    ' True.
                    ProcessSSID(Me.Tag)
                End If
            End If

        Else
            lblStatus.Text = "Unable to list SSIDs"
        End If

        DisconnectFromWireless(Me)

    End Sub

    '------------------------------------------------------------
    Private Sub Form_Activate() Handles MyBase.Activate
        '------------------------------------------------------------

        If bSSIDlistOpen Then Exit Sub

        ' Activate can fire again when the form regains focus, for instance after a message box
        ' closes; the flag, cleared in Form_Unload, limits the scan to once per opening.
        bSSIDlistOpen = True

        GetSSIDs()

        Me.Tag = ""

    End Sub

    '------------------------------------------------------------
    Private Function OperModeIsEnterprise() As Boolean
        '------------------------------------------------------------

        ' Returns TRUE if OperMode = 2 is found
        Dim sOperMode$
        Dim lPos%

        sOperMode = GetBlock(Me, FwBlock.OperMode)
        ' Returns False when no '=' is found or it sits at position 8 or earlier; otherwise the
        ' single character after '=' decides. For example, '=' at position 9 followed by "2" at
        ' position 10 gives True.
        lPos = InStr(sOperMode, "=")

        If lPos > 8 Then
            If Mid$(sOperMode, lPos + 1, 1) = "2" Then
                OperModeIsEnterprise = True
            Else
                OperModeIsEnterprise = False
            End If
        End If

    End Function

    '------------------------------------------------------------
    Private Sub GetSsidRp()
        '------------------------------------------------------------

        Dim s As String
        Dim oFrm As System.Windows.Forms.Form

        s = ""

        Try

            lblStatus.Text = "Initializing WLAN Module..."

            oFrm = Me
            ' s carries the first error message; while it stays empty, every step so far has
            ' succeeded, and it gates both the scan and the final status.
            If InitNorviRel(oFrm, True, True) Then

                lblStatus.Text = "Begin SSID Scan..."

                ' Initialize EAP command (this may need to be EEP instead, and it also depends on OperMode block)
                If OperModeIsEnterprise() Then
                    ' In enterprise mode the EAP block is sent before scanning; an error number in
                    ' its reply stops the scan.
                    If RpResponseErrorNum(SendBlock(Me, FwBlock.Eap, True)) Then
                        s = "Failed to initialize Enterprise EAP"
                    End If
                End If


                If s = "" Then

                    ' The command arrays are reset and given the scan request before
                    ' AssembleWirelessCommand builds the command for SelectedIdx.
                    ClearArrays()
                    FillArray("_scan=0")

                    ' The reply is read from Me.Tag; its first 19 characters are skipped and the
                    ' rest is hex-decoded before parsing.
                    TransmitZCmdLargeResponse(Me, AssembleWirelessCommand(SelectedIdx), 520, vbCrLf, True)

                    ' Parse results here
                    ProcessRpSsid(HexToString(Mid(Me.Tag, 20)))
                End If
            Else
                s = "RP WLAN Module Failed to Initialize"
            End If

            If s <> "" Then
                ModalMsgError(s)
                lblStatus.Text = s
            Else
                lblStatus.Text = "SSID Scan Complete"
            End If

        Catch ex As Exception
            ' Any exception from initialisation, sending or parsing is shown to the user, and the
            ' status label keeps its last text.
            ModalMsgError(ex)
        End Try


    End Sub

    '------------------------------------------------------------
    Private Sub ProcessRpSsid(ByVal str As String)
        '------------------------------------------------------------

        Dim lNumSSIDs As Long
        Dim lPos As Long
        Dim sSsid As String
        Dim sSecType As String
        Dim sRssi As String
        Dim sTemp As String

        Try

            ' A count outside 0 to 11 aborts before anything is added to the list.
            lNumSSIDs = ParseVal(str, ValType.Lng, 3, 4)

            ' The count is checked for range, and together with the string length it bounds the
            ' loop.
            If lNumSSIDs > 11 Or lNumSSIDs < 0 Then
                LogThisIDE("Invalid SSID count: " & lNumSSIDs)
                ModalMsgInfo("Module did not return a valid SSID response. Please try again.")
                lblStatus.Text = "Invalid SSID Response"
                Exit Sub
            End If

            '           SSID     SecType  RSSI  ...
            ' Offset:   11       12       13
            ' Len:      35       1        1
            ' str line: <SSID>   2        45    ...

            ' parsed str: <SSID>,WPA2,-45 dBm
            lPos = 11
            ' The loop runs once per 46-character record and stops at the count or at the end of
            ' the string. For 2 SSIDs the bound is 3 + 2*46 = 95, so i takes 49 and 95 when the
            ' string is at least 95 long, but only 49 if it is 60 long. A count of 1 gives bound
            ' 49 and one record; 0 gives bound 3 and none. i only counts; lPos, starting at 11,
            ' locates each record's fields.
            For i As Long = 49 To Math.Min(CLng(str.Length), 3 + lNumSSIDs * 46) Step 46

                sTemp = "" ' reset each time

                ' SSID
                sTemp = ParseVal(str, ValType.Ascii, lPos + 4, 34)

                ' SecType
                sSecType = ParseVal(str, ValType.Lng, lPos + 1, 1)
                sTemp = sTemp & "," & GetSecTypeName(sSecType)

                ' RSSI
                sRssi = ParseVal(str, ValType.Lng, lPos + 2, 1)
                ' The RSSI is shown as a negative dBm value, so 45 becomes -45 dBm, producing for
                ' example "<SSID>,WPA2,-45 dBm" for AddSSIDtoList to split.
                sTemp = sTemp & String.Format(",-{0} dBm", sRssi)

                AddSSIDtoList(sTemp)

                lPos += 46

            Next

            lblStatus.Text = "Finished"

        Catch ex As Exception
            ' Parse errors are only logged; records already added stay in the list, and the status
            ' is not set to Finished.
            LogThisIDE(ex)
        End Try

    End Sub


    '--------------------------------------------------
    Private Function GetSecTypeName(type As String) As String
        '--------------------------------------------------

        Select Case type
            ' Maps the single-digit security code from ProcessRpSsid to a label; any other value
            ' becomes ???.
            Case "0"
                Return "Open"
            Case "1"
                Return "WPA"
            Case "2"
                Return "WPA2"
            Case "3"
                Return "WEP"
            Case "4"
                Return "WPA Ent"
            Case "5"
                Return "WPA2 Ent"
            Case Else
                Return "???"
        End Select

    End Function

    '------------------------------------------------------------
    Private Sub ProcessSSID(ByVal tag As String)
        '------------------------------------------------------------


        Dim s As String
        Dim ZeroPos As Short
        Dim End0Pos As Short
        Dim bGotError As Boolean

        Dim SSIDtmp As String

        s = ""

        ' Spin thru response and add SSID to list
        tag = HexToString(Mid(tag, 20))

        ' Look for I/ERR(NN)
        ZeroPos = InStr(1, tag, "I/ERR")
        ' An I/ERR reply shows the text between the first ( and the following ) as the error
        ' number and adds nothing to the list.
        If ZeroPos > 0 Then
            ' Found I/ERR - get error and show it in status label
            ZeroPos = InStr(1, tag, "(")
            tag = Mid(tag, ZeroPos + 1)
            ZeroPos = InStr(1, tag, ")")
            tag = Strings.Left(tag, ZeroPos - 1)
            lblStatus.Caption = "Module reports error # " & tag
            Exit Sub
        End If

        ' get rid of echoed command
        ZeroPos = Max(InStr(1, tag, vbCr), InStr(1, tag, vbLf))

        ' The larger of the first CR and first LF positions marks the end of the first line, so
        ' everything up to and including the echoed command's line ending is dropped.
        tag = Mid(tag, ZeroPos + 1)

        'get list of SSIDs, carefully
        bGotError = False
        ' Each pass takes one line as an entry; lines without at least three comma-separated
        ' fields are later skipped by AddSSIDtoList.
        While Not bGotError
            End0Pos = Max(InStr(1, tag, vbCr), InStr(1, tag, vbLf))

            If End0Pos = 0 Then
                bGotError = True
            Else

                ' For "abc" followed by CR and LF, CR is at 4 and LF at 5, so End0Pos is 5. Left
                ' then keeps 3 characters, "abc", and Mid resumes at position 6, past the line
                ' ending.
                SSIDtmp = Strings.Left(tag, (End0Pos - 2))
                AddSSIDtoList(SSIDtmp)

                tag = Mid(tag, End0Pos + 1) ' must account for 1-byte CRLF

                ' next SSID must be preceded end of I/O cmd
                If Strings.Left(tag, 3) = "I/O" Then bGotError = True

            End If
        End While

        lblStatus.Caption = "Finished"
    End Sub

    '------------------------------------------------------------
    Private Sub AddSSIDtoList(ByVal str As String)
        '------------------------------------------------------------

        Dim strArr() As String
        Dim sTmp As String

        strArr = Split6(str, ",")
        sTmp = ""

        ' 0=ssid, 1=couldBeSecType -> most likely enc type, 2=couldBeSignal -> most likely signal strength

        If UBound6(strArr) >= 2 Then

            ' validate signal level
            Select Case strArr(2)
                ' Entries with fewer than three fields are skipped entirely. Only the exact codes
                ' 0, 1 and 2 become words, so the RP path's "-NN dBm" text passes through
                ' unchanged.
                Case "0"
                    strArr(2) = "Low"
                Case "1"
                    strArr(2) = "Good"
                Case "2"
                    strArr(2) = "Excellent"
            End Select

            ' The warning does not stop the entry; the SSID is still added with those characters
            ' turned into asterisks, and SelectLine copies it as shown.
            If SsidValidates(strArr(0)) = False Then
                ModalMsgInfo("Neither commas nor single quotes are acceptable in the SSID. " & vbNewLine &
                             "Illegal characters were replaced with an Asterisk. " & vbNewLine &
                             "Do not choose such an SSID.")
            End If

            strArr(0) = strArr(0).Replace(",", "*")
            strArr(0) = strArr(0).Replace("'", "*")

            ' The columns are 35, 9 and 9 wide, and the SSID width must stay in step with the 35
            ' characters SelectLine reads back.
            sTmp = PadString(strArr(0), 35, " ", 1) & PadString(strArr(1), 9, " ", 1) & PadString(strArr(2), 9, " ", 0)

            lstSSID.AddItem(sTmp)
        End If
    End Sub

    '------------------------------------------------------------
    Private Sub Form_Load() Handles MyBase.Load
        '------------------------------------------------------------

        lblStatus.Caption = "Seeking Access Points..."

    End Sub

    '------------------------------------------------------------
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        '------------------------------------------------------------

        bSSIDlistOpen = False

    End Sub


    '------------------------------------------------------------
    Private Sub lstSSID_DblClick() Handles lstSSID.DblClick
        '------------------------------------------------------------

        SelectLine()

    End Sub


End Class
