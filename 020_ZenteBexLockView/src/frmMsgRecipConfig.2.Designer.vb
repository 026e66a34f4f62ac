Imports DorteTia.VB6Library
Imports DorteTia.LightODBC

Partial Friend Class frmMsgRecipConfig
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents imgLstRecip As DorteTia.VB6Library.VB6ImageList
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents fraDevices As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents fraVoice1 As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtVoiceNum1 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label1_005 As DorteTia.VB6Library.VB6Label
    Public WithEvents chkVoice1 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkVoice2 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkSMS As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkEmail As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraVoice2 As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtVoiceNum2 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label1_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraText As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtSMSnum As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label1_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraEmail As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtEmail As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label1_007 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label5 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents rtbNotes As DorteTia.VB6Library.VB6RichTextBox
    Public WithEvents fraLevel As DorteTia.VB6Library.VB6Frame
    Public WithEvents optLevel_002 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optLevel_001 As DorteTia.VB6Library.VB6OptionButton

    Private Sub FillRightListsWithRecips(ByVal lsn As String)
        Dim sql As String = String.Format("SELECT * FROM Recipients WHERE Deleted=0 AND (RecipID IN(SELECT RecipID FROM LockRecip WHERE LockSN = '{0}') OR Global=1) ORDER BY Global, RecipName", Replace(lsn, "'", "''"))
        Dim icon As String = ""
        Dim rsAlert As New ADORecordset()
        Dim rsNoAlert As New ADORecordset()
        lvAlert.ListItems.Clear()
        lvNoAlert.ListItems.Clear()
        rsAlert.Open(sql, modGlobal.db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
        Do While Not rsAlert.EOF
            If rsAlert.Fields("Global").Value = True Then
                icon = IconGlobe
            Else
                icon = IconBlank
            End If
            lvAlert.ListItems.Add(-1, rsAlert.Fields("RecipID").Value & "ID", String.Format("{0}  ({1})", rsAlert.Fields("RecipName").Value, rsAlert.Fields("NotifyLevel").Value), 0, icon)
            rsAlert.MoveNext()
        Loop
        rsAlert.Close()
        sql = String.Format("SELECT * FROM Recipients WHERE Deleted=0 AND RecipID NOT IN(SELECT RecipID FROM LockRecip WHERE LockSN = '{0}') AND Global=0 ORDER BY RecipName", Replace(lsn, "'", "''"))
        rsNoAlert.Open(sql, modGlobal.db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
        Do While Not rsNoAlert.EOF
            lvNoAlert.ListItems.Add(-1, rsNoAlert.Fields("RecipID").Value & "ID", String.Format("{0}  ({1})", rsNoAlert.Fields("RecipName").Value, rsNoAlert.Fields("NotifyLevel").Value), 0, IconBlank)
            rsNoAlert.MoveNext()
        Loop
        rsNoAlert.Close()
        If lvAlert.ListItems.Count > 0 Then
            lvAlert.SelectedItem.Selected = False
        End If
        If lvNoAlert.ListItems.Count > 0 Then
            lvNoAlert.SelectedItem.Selected = False
        End If
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        If Not TransitionOk(True) Then
            Cancel = 1
        End If
    End Sub

    Private Sub lvAlert_Click() Handles lvAlert.Click
        For Each item As VB6ListItem In lvNoAlert.ListItems
            item.Selected = False
        Next
    End Sub

    Private Sub lvLeft_Click() Handles lvLeft.Click
        If optLockRecip(0).Value Then
            FillRightListsWithRecips(modGlobal.GetLsnFromName(lvLeft.SelectedItem.Text))
        Else
            FillRightListsWithLocks(CInt(Val(lvLeft.SelectedItem.Key)))
        End If
    End Sub

    Private Sub lvNoAlert_Click() Handles lvNoAlert.Click
        For Each item As VB6ListItem In lvAlert.ListItems
            item.Selected = False
        Next
    End Sub

    Private Function TransitionOk(Optional ByVal closing As Boolean = False) As Boolean
        Dim msg As String = ""
        Dim title As String = ""
        If FormChanged() Then
            If closing Then
                msg = "You have unsaved changes on this form- " & vbCrLf & vbCrLf & "Do you want to save these changes before exiting?" & vbCrLf & vbCrLf & "Yes: Save and Exit - No: Exit and lose changes"
                title = "Save Before Exit?"
            Else
                msg = "You have unsaved changes on this form- " & vbCrLf & vbCrLf & "Do you want to save these changes before switching tabs?" & vbCrLf & vbCrLf & "Yes: Save and Switch  -  No: Switch now (You can decide about changes later)"
                title = "Save Changes Now?"
            End If
            Dim answer As Integer = CInt(VB6Methods.MsgBox6(msg, MsgBoxStyle.YesNoCancel, title))
            If answer = MsgBoxResult.Cancel Then
                Return False
            End If
            If answer = MsgBoxResult.Yes Then
                If Not ValidateForm() Then
                    Return False
                End If
                SaveRecip()
            End If
        End If
        Return True
    End Function

    Private Sub optLockRecip_Click(ByRef Index As Short)
        If Index = 0 Then
            lblLHList.Caption = "Lock Name:"
            lblNoAlert.Caption = "Responder(s) to whom Lock will not send alert(s):"
            lblAlert.Caption = "Responder(s) to whom Lock will send alert(s):"
        Else
            lblLHList.Caption = "Responder Name:"
            lblNoAlert.Caption = "Locks(s) from which Responder will not receive alert(s):"
            lblAlert.Caption = "Locks(s) from which Responder will receive alert(s):"
        End If
        RefreshLockRecipList()
    End Sub

    Private Sub SSTab1_Click(ByRef PreviousTab As Short) Handles SSTab1.Click
        If PreviousTab = 0 Then
            If TransitionOk(False) Then
                RefreshLockRecipList()
            Else
                SSTab1.Tab = 0
            End If
        End If
    End Sub

    Private Sub txtSMSNum_KeyPress(ByRef key As Short) Handles txtSMSnum.KeyPress
        If Not modGlobal.AscIsNumeric(key) Then
            key = 0
        End If
    End Sub

    Private Sub txtVoiceNum1_KeyPress(ByRef key As Short) Handles txtVoiceNum1.KeyPress
        If Not modGlobal.AscIsNumeric(key) Then
            key = 0
        End If
    End Sub

    Private Sub txtVoiceNum2_KeyPress(ByRef key As Short) Handles txtVoiceNum2.KeyPress
        If Not modGlobal.AscIsNumeric(key) Then
            key = 0
        End If
    End Sub

    Private Sub txtFaxNum_KeyPress(ByRef KeyAscii As Short)
        If Not modGlobal.AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
        End If
    End Sub

    Private Sub txtFromTime_KeyPress(ByRef idx As Short, ByRef KeyAscii As Short)
        KeyAscii = 0
    End Sub

    Private Sub txtToTime_KeyPress(ByRef idx As Short, ByRef KeyAscii As Short)
        KeyAscii = 0
    End Sub

    Private Sub txtFromTime_Change(ByRef idx As Short)
        modDayTimeRestricts.SetDayAfter(idx, Me)
    End Sub

    Private Sub txtToTime_Change(ByRef idx As Short)
        modDayTimeRestricts.SetDayAfter(idx, Me)
    End Sub

    Private Sub txtToTime_GotFocus(ByRef Index As Short)
        If Not txtToTimeSelectedDone AndAlso System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
            txtToTime(Index).SelectAll()
            txtToTimeSelectedDone = True
        Else
            txtToTimeSelectedDone = False
        End If
    End Sub

    Private Sub txtToTime_LostFocus(ByRef Index As Short)
        txtToTimeSelectedDone = False
    End Sub

    Private Sub txtToTime_MouseUp(ByRef idx As Short, ByRef button As Short, ByRef shift As Short, ByRef X As Single, ByRef Y As Single)
        If Not txtToTimeSelectedDone AndAlso txtToTime(idx).SelectionLength = 0 Then
            txtToTime(idx).SelectAll()
            txtToTimeSelectedDone = True
        End If
    End Sub

    Private Sub txtFromTime_GotFocus(ByRef Index As Short)
        If Not txtFromTimeSelectedDone AndAlso System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
            txtFromTime(Index).SelectAll()
            txtFromTimeSelectedDone = True
        Else
            txtFromTimeSelectedDone = False
        End If
    End Sub

    Private Sub txtFromTime_LostFocus(ByRef Index As Short)
        txtFromTimeSelectedDone = False
    End Sub

    Private Sub txtFromTime_MouseUp(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        If Not txtFromTimeSelectedDone AndAlso txtFromTime(Index).SelectionLength = 0 Then
            txtFromTime(Index).SelectAll()
            txtFromTimeSelectedDone = True
        End If
    End Sub

    Private Sub cmbFromTime_Click(ByRef idx As Short)
        If cmbFromTime(idx).Text = "12:00 noon" Then
            txtFromTime(idx).Text = "12:00 PM"
        ElseIf cmbFromTime(idx).Text = "12:00 mid" Then
            txtFromTime(idx).Text = "12:00 AM"
        Else
            txtFromTime(idx).Text = cmbFromTime(idx).Text
        End If
        txtFromTime(idx).SetFocus()
    End Sub

    Private Sub cmbToTime_Click(ByRef idx As Short)
        If cmbToTime(idx).Text = "12:00 noon" Then
            txtToTime(idx).Text = "12:00 PM"
        ElseIf cmbToTime(idx).Text = "12:00 mid" Then
            txtToTime(idx).Text = "12:00 AM"
        Else
            txtToTime(idx).Text = cmbToTime(idx).Text
        End If
        txtToTime(idx).SetFocus()
    End Sub

    Private Sub chkExpiredNarcs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExpiredNarcs.CheckedChanged
        If chkExpiredNarcs.Checked Then
            spinDaysNotice.Visible = True
            lblDaysNotice.Visible = True
        Else
            spinDaysNotice.Visible = False
            lblDaysNotice.Visible = False
        End If
    End Sub

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Tt = New cTooltip()
        txtToTimeSelectedDone = False
        txtFromTimeSelectedDone = False
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        optLockRecip = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optLockRecip_001, optLockRecip_000})
        Label1 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label1_005, Label1_003, Label1_001, Label1_007, Label1_000, Label1_006})
        optLevel = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optLevel_002, optLevel_001, optLevel_000})
        chkSetTime = New VB6ControlArray(Of VB6CheckBox)(New VB6CheckBox() {chkSetTime_006, chkSetTime_005, chkSetTime_004, chkSetTime_003, chkSetTime_002, chkSetTime_001, chkSetTime_000})
        chkAllDay = New VB6ControlArray(Of VB6CheckBox)(New VB6CheckBox() {chkAllDay_000, chkAllDay_001, chkAllDay_002, chkAllDay_003, chkAllDay_004, chkAllDay_005, chkAllDay_006})
        txtToTime = New VB6ControlArray(Of VB6MaskEdBox)(New VB6MaskEdBox() {txtToTime_004, txtToTime_006, txtToTime_005, txtToTime_003, txtToTime_002, txtToTime_001, txtToTime_000})
        txtFromTime = New VB6ControlArray(Of VB6MaskEdBox)(New VB6MaskEdBox() {txtFromTime_006, txtFromTime_005, txtFromTime_004, txtFromTime_003, txtFromTime_002, txtFromTime_001, txtFromTime_000})
        cmbFromTime = New VB6ControlArray(Of VB6ComboBox)(New VB6ComboBox() {cmbFromTime_000, cmbFromTime_001, cmbFromTime_002, cmbFromTime_003, cmbFromTime_004, cmbFromTime_005, cmbFromTime_006})
        cmbToTime = New VB6ControlArray(Of VB6ComboBox)(New VB6ComboBox() {cmbToTime_000, cmbToTime_001, cmbToTime_002, cmbToTime_004, cmbToTime_003, cmbToTime_005, cmbToTime_006})
        lblNotAvail = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblNotAvail_006, lblNotAvail_001, lblNotAvail_002, lblNotAvail_003, lblNotAvail_004, lblNotAvail_005, lblNotAvail_000})
        lblDayAfter = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblDayAfter_000, lblDayAfter_001, lblDayAfter_002, lblDayAfter_003, lblDayAfter_004, lblDayAfter_005, lblDayAfter_006})
        Label2 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label2_000})
        Label3 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label3_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
