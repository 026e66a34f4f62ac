' Edits the alert settings of one lock, the one whose identifier is held in the form's Tag. On
' first activation the form loads that lock's alerts into jcAlertsIs and clones them into
' jcAlertsToBe, the working copy. It shows or hides the temperature, auxiliary and overdue
' sections from the lock user form and DoorAlarmToBe, then fills the controls. Most edits set
' bChangesMade. Save copies the controls into jcAlertsToBe, makes jcAlertsIs match it, and writes
' it to the lock along with the overdue and update times. Closing with pending changes asks
' LoseChangesOk first.
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL.jCollection
Imports ZenteBex.lvupdate


Friend Class frmLockAlertConfig
    ''' <summary>
    ''' Set by most edit handlers and cleared after the activation load and after a save; Close and
    ''' QueryUnload pass it to LoseChangesOk.
    ''' </summary>
    Private bChangesMade As Boolean
    ''' <summary>
    ''' Lets Form_Activate load data only once, so later activations keep the user's edits.
    ''' </summary>
    Private bActivated As Boolean
    ''' <summary>
    ''' Captured the first time only, so each InitFormVals call rebuilds the caption from the
    ''' designer text instead of appending " of ..." again.
    ''' </summary>
    Private sBaseCaption As String
    Private cTT As cTooltip = New cTooltip
    ''' <summary>
    ''' Working copy that the controls are read into on save and shown from when Custom is chosen.
    ''' </summary>
    Private jcAlertsToBe As ZenteBex.JColDLL.jCollection = New JColDLL.jCollection
    ''' <summary>
    ''' Alerts as last loaded or saved; replaced wholesale on save.
    ''' </summary>
    Private jcAlertsIs As ZenteBex.JColDLL.jCollection = New JColDLL.jCollection

    Public txtAlertRepeatMins As VB6ControlArray(Of VB6TextBox)
    Public txtAlertRepeatTimes As VB6ControlArray(Of VB6TextBox)
    Public chkEscalate As VB6ControlArray(Of VB6CheckBox)
    Public Label8 As VB6ControlArray(Of VB6Label)
    Public Label13 As VB6ControlArray(Of VB6Label)
    Public Label12 As VB6ControlArray(Of VB6Label)
    Public Label14 As VB6ControlArray(Of VB6Label)
    Public optGlobal As VB6ControlArray(Of VB6OptionButton)
    Public Label2 As VB6ControlArray(Of VB6Label)

    Private Sub chkAjar_Click() Handles chkAjar.Click
        bChangesMade = True
        ' Checking gives a default of 60 in txtAjar, and unchecking writes 0.
        If chkAjar.Checked Then
            txtAjar.Text = "60"
        Else
            txtAjar.Text = "0"
        End If
    End Sub

    Private Sub chkAuxAlerts_Click() Handles chkAuxAlerts.Click
        'Some aux options are hard net only.
        If chkAuxAlerts.Checked Then
            ' The frame opens only while the checkbox is visible, so a lock without the aux switch
            ' never shows the aux options.
            If chkAuxAlerts.Visible Then
                fraAux.Visible = True
            End If
        Else
            ' Turning aux off also clears the options that depend on it.
            chkBreakin.Checked = False
            chkAjar.Checked = False
            fraAux.Visible = False
        End If
        bChangesMade = True
    End Sub

    Private Sub chkBreakin_Click() Handles chkBreakin.Click
        bChangesMade = True
    End Sub

    Private Sub chkEscalate_Click(ByRef Index As Short)
        ChkEscalate_Clicked(Me, Index)
        bChangesMade = True
    End Sub

    Private Sub chkLowBat_Click() Handles chkLowBat.Click
        bChangesMade = True
    End Sub

    Private Sub chkOverdue_Click() Handles chkOverdue.Click
        bChangesMade = True
        ' A zero or non-numeric value becomes the default 30 (Val("") = 0), an existing non-zero
        ' value is kept, and unchecking writes 0.
        If chkOverdue.Checked And Val(txtOverdue.Text) = 0 Then
            txtOverdue.Text = "30"
        ElseIf Not chkOverdue.Checked Then
            txtOverdue.Text = "0"
        End If
    End Sub

    Private Sub chkTemp_Click() Handles chkTemp.Click
        bChangesMade = True
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        'close this form
        If LoseChangesOk(bChangesMade) = vbYes Then Me.Close()
    End Sub

    Private Sub cmdSave_Click() Handles cmdSave.Click
        Dim sn As String = ""

        ' Without changes nothing is written, but the form still closes below.
        If bChangesMade Then
            sn = CStr(Me.Tag)
            'Set the new alerts
            UpdateMyAlertsObject(Me, jcAlertsToBe)
            'set global or custom - because jcAlerts is global
            If optGlobal(0).Value Then
                ' The Global flag is set after UpdateMyAlertsObject so that it reflects the option
                ' button.
                jcAlertsToBe("Alerts")("Global").i = 1
            Else
                jcAlertsToBe("Alerts")("Global").i = 0
            End If

            'now, update - 
            jcAlertsIs.ZAP()                        'clear is
            jcAlertsIs = jcAlertsToBe.clone()       'make is = tobe
            ' Writes under the lock identifier read from Tag at the start of the save.
            UnionToJcObjectSN(jcAlertsToBe, sn)     'update the DB
            SetOverdueTime(sn)
            SetUpdateTime(sn)
            ' Cleared before Close so the close that follows sees no pending changes.
            bChangesMade = False
        End If

        Me.Close()
    End Sub
    Private Sub InitFormVals()
        If sBaseCaption Is Nothing Then sBaseCaption = Me.Caption
        ' For example, a designer caption "Alerts" becomes "Alerts of " plus the lock name.
        Me.Caption = sBaseCaption & " of " & GetLockName(CStr(Me.Tag), True)

        ShowMyAlertsObject(Me, jcAlertsToBe)
        'now, set global/custom radio buttons
        If jcAlertsToBe("Alerts")("Global").ii(0) = 1 Then
            'it's global - make the form show a checked use global settings
            optGlobal(0).Value = True
            EnableFrmAlerts(Me, False)
        Else
            'ITS CUSTOM
            optGlobal(1).Value = True
            EnableFrmAlerts(Me, True)
        End If
    End Sub
    Private Sub ShowAux(ByVal bShow As Boolean)
        'called from form_activate
        If Not bShow Then
            ' Hiding the section also unchecks it, so a hidden aux option is not kept as on.
            chkAuxAlerts.Checked = False
        End If
        chkAuxAlerts.Visible = bShow
        fraAux.Visible = bShow
    End Sub
    Private Sub ShowTemp(ByVal bShow As Boolean)
        'Only show temperature if this lock is temperature monitored
        If Not bShow Then
            chkTemp.Checked = False
        End If
        fraTemperature.Visible = bShow
    End Sub
    Private Sub ShowOverdue(ByVal bShow As Boolean)
        If Not bShow Then
            chkOverdue.Checked = False
        End If
        fraOverdue.Visible = bShow
    End Sub
    Private Sub Form_Activate() Handles MyBase.Activate
        ' Loads the stored alerts once, so a later activation keeps the user's edits.
        If bActivated Then Exit Sub
        bActivated = True
        ' Any failure below shows the error number and text and closes the form.
        On Error GoTo ErrorHandler
        jcAlertsIs = GetLockAlertsObject(CStr(Me.Tag))
        jcAlertsToBe = jcAlertsIs.clone
        ' The temperature section follows the temperature checkbox on the lock user form.
        If My.Forms.eLock2_frmLockUser.chkTempLock.Checked Then
            ShowTemp(True)
        Else
            ShowTemp(False)
        End If


        'determine if Auxi is available (DoorAlarm tag in the DoorAlarmToBe) global var
        If DoorAlarmToBe.Contains("DoorAlarm") Then
            'It's there, 
            'which options to show?
            If DoorAlarmToBe("DoorAlarm")("AuxSwitch").ii(0) = 1 Then
                ShowAux(True)
            Else
                ShowAux(False)
            End If
        Else
            'It's not there, 
            ShowAux(False)
        End If

        'Handling overdue stuff
        'Overdue hardnetenable and network lock must both be on
        If My.Forms.eLock2_frmLockUser.jcLanToBe("HardNetEnable").ii(1) = 0 _
                    Or My.Forms.eLock2_frmLockUser.jcLanToBe("NetworkLock").ii(1) = 0 Then
            ShowOverdue(False)
        Else
            'It is a netlock
            ShowOverdue(True)
        End If

        ' Runs after the section visibility is set, so hidden sections are already unchecked when
        ' the values are shown.
        InitFormVals()

        ' The same checkbox is labelled "Key Override" when IsNarc is true for this lock.
        If IsNarc(CStr(Me.Tag)) Then
            'change breakin label to override 
            chkBreakin.Text = "Key Override"
        Else
            chkBreakin.Text = "Unauthorized Entry"
        End If


        ' Reset so the values just loaded count as the unchanged starting point.
        bChangesMade = False


        Exit Sub
ErrorHandler:
        MsgBox6(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.OkOnly, "Error Activating Alert Config Form")
        Me.Close()
    End Sub
    Private Sub Form_Load() Handles MyBase.Load

        cTT.Create(Me)
        cTT.MaxTipWidth = 240
        ' The tooltip stays up for 10000 ms.
        cTT(ttDelayTimeConstants.ttDelayShow) = 10000

        cTT.AddTool(optGlobal(0), "")                   'Show ToolTip on label
        cTT.ToolText(optGlobal(0)) = "Global settings are edited in the Notifier Setup screen"


        lblAlertRepInstruct.Caption = "* Enter ' i ' in this field to set repetition to infinite"

    End Sub
    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
        ' Setting Cancel to 1 keeps the form open when the user declines to lose changes.
        If LoseChangesOk(bChangesMade) = vbNo Then
            Cancel = 1
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Empties both collections before releasing them.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        cTT = Nothing
        jcAlertsToBe.ZAP()
        jcAlertsToBe = Nothing
        jcAlertsIs.ZAP()
        jcAlertsIs = Nothing

    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub

    ''' <summary>
    ''' Index 0 shows the global alerts from clsUpdate with the controls disabled; any other index
    ''' shows the working copy again, editable.
    ''' </summary>
    Private Sub optGlobal_MouseUp(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single)
        If Index = 0 Then
            'global setting is in effect, show global settings
            Dim oUpdate As New clsUpdate
            ShowMyAlertsObject(Me, oUpdate.GetGlobalAlertsObject())
            EnableFrmAlerts(Me, False)
            optGlobal(0).Caption = "Use Global Settings (as shown below)"
            oUpdate = Nothing
        Else
            'Custom - show jcalerts
            ShowMyAlertsObject(Me, jcAlertsToBe)
            EnableFrmAlerts(Me, True)
            optGlobal(0).Caption = "Use Global Settings"
        End If
        bChangesMade = True
    End Sub
    Private Sub txtAjar_KeyPress(ByRef KeyAscii As Short) Handles txtAjar.KeyPress
        If Not AscIsNumeric(KeyAscii) Then
            ' Setting KeyAscii to 0 discards the key, so only keys passing AscIsNumeric reach the
            ' box.
            KeyAscii = 0
            Exit Sub
        Else
            bChangesMade = True
        End If
    End Sub
    Private Sub txtAlertRepeatMins_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
        Else
            bChangesMade = True
        End If
    End Sub
    Private Sub txtAlertRepeatTimes_Change(ByRef Index As Short)
        bChangesMade = True
    End Sub
    Private Sub txtAlertRepeatTimes_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        ' "i" first empties the box and then lets the key through, so the box holds just "i"
        ' (infinite repeats). A digit typed after "i" replaces it, so the box holds either "i" or
        ' digits. Other keys are discarded. Changes are flagged by the Change handler, not here.
        If Chr(KeyAscii) = "i" Then
            txtAlertRepeatTimes(Index).Text = ""
            Exit Sub
        ElseIf Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
            Exit Sub
        Else
            If txtAlertRepeatTimes(Index).Text = "i" Then
                txtAlertRepeatTimes(Index).Text = ""
            End If
            Exit Sub
        End If
    End Sub
    Private Sub txtOverdue_KeyPress(ByRef KeyAscii As Short) Handles txtOverdue.KeyPress
        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
            Exit Sub
        Else
            bChangesMade = True
        End If

    End Sub

    ''' <summary>
    ''' Initializes the VB6 support library once, before any instance of the form is built.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    ''' <summary>
    ''' InitializeComponents builds the control arrays. Array position, not the control's name
    ''' suffix, gives the Index that handlers receive, so optGlobal(0), the global choice, is
    ''' optGlobal_001.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        'This call is required by the designer.
        InitializeComponents()

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        txtAlertRepeatMins = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtAlertRepeatMins_000, txtAlertRepeatMins_001, txtAlertRepeatMins_002})
        txtAlertRepeatTimes = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtAlertRepeatTimes_000, txtAlertRepeatTimes_001, txtAlertRepeatTimes_002})
        chkEscalate = New VB6ControlArray(Of VB6CheckBox)(New VB6CheckBox() {chkEscalate_001, chkEscalate_002})
        Label8 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label8_012, Label8_008, Label8_007, Label8_011, Label8_010, Label8_009, Label8_004, Label8_006, Label8_013, Label8_002, Label8_005, Label8_001, Label8_000, Label8_003})
        Label13 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label13_001, Label13_002, Label13_000})
        Label12 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label12_000})
        Label14 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label14_000, Label14_001})
        optGlobal = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optGlobal_001, optGlobal_000})
        Label2 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label2_003, Label2_004})
        Me.ObjectIsInitializing = False
    End Sub
End Class
