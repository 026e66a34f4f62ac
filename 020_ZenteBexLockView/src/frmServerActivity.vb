' Shows which locks a lock server reports as active, over a Winsock TCP connection to an IP:port
' pair. Form_Load reads the last pair saved as MRUIpPort into Tag, and the first Activate connects
' with it. The buttons let the user edit and reconnect to a new pair. DataArrival adds each framed
' serial it receives to lstLocks and marks it as seen. tmrPersist asks for the lock list on each
' tick and removes rows that were not reported since the previous tick.
Imports ZenteBex.VB6Winsock
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.VB6Library.VB6ArrayMethods

Friend Class frmServerActivity
    Private _serverIp As String = ""
    Private _serverPort As String = ""
    ''' <summary>
    ''' Holds received text that does not yet make a whole record, so a record split across two
    ''' arrivals can be joined.
    ''' </summary>
    Private _buffer As String = ""
    ''' <summary>
    ''' Activate runs each time the form gains focus, and this flag limits the automatic connect to
    ''' the first time.
    ''' </summary>
    Private _loaded As Boolean
    ''' <summary>
    ''' Set before closing so that the timer stops working on the list and the socket.
    ''' </summary>
    Private _unloading As Boolean

#Region "Event Handlers"

    ''' <summary>
    ''' The caption selects the mode: in edit mode it restores the last saved IP and port and leaves
    ''' edit mode, otherwise it closes the form.
    ''' </summary>
    Private Sub cmdDone_Click() Handles cmdDone.Click
        cmdDone.Enabled = False
        If cmdDone.Caption = "Cancel Changes" Then
            txtIP.Text = _serverIp
            txtPort.Text = _serverPort
            txtIP.Enabled = False
            txtPort.Enabled = False
            cmdIpPort.Caption = "Change Server IP : Port"
            cmdDone.Caption = "Close Viewer"
            cmdDone.Enabled = True
        Else
            _unloading = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Both buttons stay disabled while this runs, so a second click cannot start another connect
    ''' until this one returns.
    ''' </summary>
    Private Sub cmdIpPort_Click() Handles cmdIpPort.Click
        cmdIpPort.Enabled = False
        cmdDone.Enabled = False
        If cmdIpPort.Caption = "Save Changes" Then
            txtIP.Enabled = False
            txtPort.Enabled = False
            cmdIpPort.Caption = "Change Server IP : Port"
            cmdDone.Caption = "Close Viewer"
            ' ConnectToServer writes _serverIp and _serverPort as soon as it finds a colon, even
            ' when the connection then fails, so the next Cancel restores the pair just typed.
            If ConnectToServer(txtIP.Text & ":" & txtPort.Text) Then
                _serverIp = txtIP.Text
                _serverPort = txtPort.Text
            End If
        Else
            txtIP.Enabled = True
            txtPort.Enabled = True
            cmdIpPort.Caption = "Save Changes"
            cmdDone.Caption = "Cancel Changes"
            txtIP.SetFocus()
        End If
        cmdIpPort.Enabled = True
        cmdDone.Enabled = True
    End Sub

    Private Function ConnectToServer(port As String) As Boolean
        If Constant.LsNoConnect Then Return False
        Try
            Dim ix As Short = InStr(1, port, ":")
            If ix = 0 Then
                Caption = "Lockserver Connection Failed"
                Helpers.FormHelper.ModalMsgError("Server IP and Port are unknown." & vbNewLine & "Select 'Change Server IP : Port' and supply these values.")
            Else
                _serverPort = Mid(port, ix + 1)
                _serverIp = Strings.Left(port, ix - 1)
                txtIP.Text = _serverIp
                txtPort.Text = _serverPort
                ' Closes any earlier connection before the socket is pointed at the new host and
                ' port.
                CloseTCPsock(Winsock1)
                Winsock1.RemoteHost = _serverIp
                Winsock1.RemotePort = _serverPort
                If OpenTCPsock(Winsock1) <> 7 Then
                    Caption = "Lockserver Connection Failed"
                    Helpers.FormHelper.ModalMsgError("Please verify or edit the Server IP and Port.")
                Else
                    Caption = "Lockserver Activity"
                    ZenteBex.lvupdate.Helpers.SettingsHelper.DbSet("MRUIpPort", port)
                    Return True
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    Private Sub Form_Activate() Handles Me.Activate
        If Not _loaded Then
            Caption = "Connecting to Server..."
            ConnectToServer(CStr(Tag))
        End If
        _loaded = True
    End Sub

    ''' <summary>
    ''' Load runs before the first Activate. If nothing was saved, Tag is empty and ConnectToServer
    ''' shows the "unknown" message.
    ''' </summary>
    Private Sub Form_Load() Handles Me.Load
        Tag = ZenteBex.lvupdate.Helpers.SettingsHelper.DbGet("MRUIpPort", "")
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        CloseTCPsock(Winsock1)
    End Sub

    Private Sub tmrPersist_Timer() Handles tmrPersist.Timer
        If _unloading Then Exit Sub
        Dim ms As Short
        Dim iCount, k As Integer
        iCount = lstLocks.ListCount
        ' Runs only when the list has rows. The persistence rate below is checked on every tick.
        If iCount Then
            ClearUnitsArrays()
            SendTCPmsg("L", "L:", Winsock1, 15)
            Dim uSerials As Integer = UBound6(LocksSn, 1)
            Dim i As Integer = 0
            ' Mark and sweep: ItemData 0 means reported since the last tick (a row's serial, its
            ' last 16 characters as in AddToList, is in the list just asked for). Entries still at 1
            ' are dropped, and the rest are reset to 1. After a removal, i stays put because the
            ' next item shifts into slot i.
            While i < iCount
                If Not _unloading Then
                    ' When LocksSn(0) is empty, nothing is marked as seen, so every row still at 1
                    ' is removed.
                    If LocksSn(0) <> "" Then
                        For k = 0 To uSerials
                            If Strings.Right(lstLocks.List(i), 16) = LocksSn(k) Then
                                lstLocks.ItemData(i) = 0
                            End If
                        Next k
                    End If
                    If lstLocks.ItemData(i) = 1 Then
                        lstLocks.RemoveItem(i)
                        iCount = iCount - 1
                    Else
                        lstLocks.ItemData(i) = 1
                        i = i + 1
                    End If
                Else
                    Exit Sub
                End If
            End While
        End If

        ' change persistence rate if changed
        If Not _unloading Then
            ' Accepts 1 to 60 seconds. For example, "5" sets the interval to 5000 ms. Other
            ' values, including non-numeric text, put the current interval in seconds back into
            ' the box.
            ms = CType(Val(txtPersist.Text), Short)
            If ms > 0 And ms < 61 Then
                If ms <> tmrPersist.Interval \ 1000 Then
                    tmrPersist.Interval = 1000 * Val(txtPersist.Text)
                    txtPersist.Text = CStr(ms)
                End If
            Else
                txtPersist.Text = CStr(tmrPersist.Interval \ 1000)
            End If
        End If
    End Sub

    Private Sub txtIP_GotFocus() Handles txtIP.GotFocus
        SelectText(txtIP)
    End Sub

    Private Sub txtPort_GotFocus() Handles txtPort.GotFocus
        SelectText(txtPort)
    End Sub

    Private Sub Winsock1_DataArrival(ByVal sender As Object, ByVal e As WinsockDataArrivalEventArgs) Handles Winsock1.DataArrival
        Dim wDA As String = ""
        Dim ix As Integer
        Dim sLockSn = ""
        Winsock1.GetData(wDA, 8)
        _buffer &= wDA
        ' Records are framed as "%L:" plus a 16-character serial, so 19 characters are needed.
        ' Every whole record of an arrival is taken; an incomplete one waits in _buffer for the
        ' next arrival.
        ix = InStr(1, _buffer, "%L:")
        If ix Then
            Do
                ' Drops everything before the marker, so the serial always starts at position 4.
                _buffer = Mid(_buffer, ix)
                If Len6(_buffer) < 19 Then Exit Sub
                sLockSn = Mid(_buffer, 4, 16)
                _buffer = Mid(_buffer, 20)
                AddToList(sLockSn)
                ix = InStr(1, _buffer, "%L:")
            Loop While ix
        Else
            ' Data with no marker (the lock list that tmrPersist asks for) goes to ModTCP as
            ' frmMain's socket's data does, where the list fills LocksSn.
            Buff &= _buffer
            ProcessTcpData()
            _buffer = ""
        End If
    End Sub

    ''' <summary>
    ''' Finds a row by comparing its last 16 characters with the serial. If no row matches, i ends
    ''' at ListCount and the new row is appended. The name is padded to 32 columns so the serial is
    ''' always the row's last 16 characters. For example, a 10-character name gets 22 spaces.
    ''' </summary>
    Private Sub AddToList(sNewSN As String)
        Dim iCount As Integer = lstLocks.ListCount
        Dim sLock = ""
        Dim found As Boolean
        Dim i As Short
        While Not found And i < iCount
            If Strings.Right(lstLocks.List(i), 16) = sNewSN Then
                found = True
            Else
                i = i + 1
            End If
        End While
        If found Then
            lstLocks.ItemData(i) = 0
        Else
            sLock = GetLockName(sNewSN, True)
            lstLocks.AddItem(sLock & Space(32 - Len6(sLock)) & sNewSN, i)
            lstLocks.ItemData(i) = 0
        End If
    End Sub

#End Region

End Class
