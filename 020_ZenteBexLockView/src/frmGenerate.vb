' Lets the user pick a PIN length on the up-down control, builds a PIN of that length with
' modGlobal.CreatePin, and copies it into both PIN boxes of eLock2_frmLockUser. It then closes and
' shows the PIN once in a message box.
Imports DorteTia.VB6Library

Friend Class frmGenerate

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Unload6(Me)
    End Sub
    Private Sub cmdOK_Click() Handles cmdOK.Click
        Dim intLen As Short
        Dim strLen As String
        Dim a As String
        ' The up-down value, not the text box, sets the length, because txtLength only mirrors it.
        intLen = UpDown1.Value
        strLen = modGlobal.CreatePin(intLen)
        eLock2_frmLockUser.txtPIN.Tag = ""
        eLock2_frmLockUser.txtPIN.Text = strLen
        eLock2_frmLockUser.txtPINRetype.Text = strLen
        ' The dialog closes before the message box appears.
        Me.Close()
        a = "Your Pushbutton PIN is: " & strLen & vbNewLine & "This will be the only time you are shown the PIN so please take note of it."
        MsgBox6(a, MsgBoxStyle.Information, "Your Random PIN")
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        txtLength.Text = UpDown1.Value
    End Sub

    Private Sub txtLength_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single) Handles txtLength.MouseMove
        ' Hovering over the length box moves focus to the up-down control.
        UpDown1.SetFocus()
    End Sub

    Private Sub UpDown1_Change() Handles UpDown1.Change
        txtLength.Text = UpDown1.Value
    End Sub

    ''' <summary>
    ''' Me.Close in cmdOK_Click also reaches this handler and Unload6.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub
End Class
