' Shows a small menu of labels; hovering a label makes it bold and clicking one closes the form
' with a command string left in frmMain.Tag. Highlight always calls ClearAll first, so at most one
' label is bold, and moving over the form's background clears them all. Form_Load reveals two
' labels only under conditions, while lbl11 stores a new uppercased password instead of closing.
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods

Partial Friend Class frmMoreWindows
    Inherits VB6Form

    ''' <summary>
    ''' Covers every label that Highlight can bold; a label added to Highlight but not here would
    ''' stay bold after the pointer leaves it.
    ''' </summary>
    Public Sub ClearAll()
        lbl1.FontBold = False
        lbl2.FontBold = False
        lbl3.FontBold = False
        lbl4.FontBold = False
        lbl6.FontBold = False
        lbl11.FontBold = False
        lbl20.FontBold = False
        lbl25.FontBold = False
        lblShowLvServ.FontBold = False
        lblTemperatureCalibration.FontBold = False
    End Sub

    ''' <summary>
    ''' The code is the label's number for numbered labels, for example 6 bolds lbl6.
    ''' </summary>
    Public Sub Highlight(ByVal lbl As Short)
        ClearAll()
        Select Case lbl
            Case 1
                lbl1.FontBold = True
            Case 2
                lbl2.FontBold = True
            Case 3
                lbl3.FontBold = True
            Case 4
                lbl4.FontBold = True
            Case 6
                lbl6.FontBold = True
            Case 11
                lbl11.FontBold = True
            Case 20
                lbl20.FontBold = True
            Case 25
                lbl25.FontBold = True
            ' Labels without a number use 99 and 98; a code with no Case, such as 5, leaves every
            ' label plain because ClearAll already ran.
            Case 99
                lblShowLvServ.FontBold = True
            Case 98
                lblTemperatureCalibration.FontBold = True
        End Select
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        ' lbl6 starts hidden and is shown only when the PRIRALIX user value is "True"; it defaults to
        ' "False" when unset.
        If lvSysParamUtil.clsSysParamUtil.GetUserValue("PRIRALIX", "False") = "True" Then lbl6.Visible = True
        ' The temperature calibration item can be clicked only when IsIDE() returns True here.
        If IsIDE() Then lblTemperatureCalibration.Visible = True
    End Sub

    Private Sub Form_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles MyBase.MouseMove
        ' A MouseMove reaching the form itself means the pointer is over no label, so no item
        ' stays highlighted.
        ClearAll()
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Unload6(Me)
    End Sub

    Private Sub lbl1_Click() Handles lbl1.Click
        ' Every menu click follows this pattern: set frmMain.Tag to a fixed command, then Close,
        ' so the choice is passed back only through that tag.
        frmMain.Tag = "SAVELSLOGOFF"
        Close()
    End Sub

    Private Sub lbl1_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl1.MouseMove
        Highlight(1)
    End Sub

    Private Sub lbl11_Click() Handles lbl11.Click
        Dim S As String

        ' The entry is uppercased before checking and storing, so "abc" and "ABC" give the same
        ' stored value; an empty result ends here and changes nothing.
        S = UCase(InputBox6("Please enter your new More Windows password:", Nothing, "", -1, -1))
        If S = "" Then Exit Sub

        ' The length is counted after uppercasing; a 15-character entry shows the message and
        ' nothing is saved.
        If Len6(S) > 14 Then
            MsgBox6("Password cannot exceed 14 characters", MsgBoxStyle.OkOnly, "Password Too Long!")
            Exit Sub
        End If

        ' Unlike the other labels, this one keeps the form open and stores the encoded password
        ' under the setting name "MWP".
        ZenteBex.lvupdate.Helpers.SettingsHelper.DbSet("MWP", encodeString(S))

    End Sub

    Private Sub lbl11_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl11.MouseMove
        Highlight(11)
    End Sub

    Private Sub lbl2_Click() Handles lbl2.Click
        frmMain.Tag = "FWMGR"
        Close()
    End Sub

    Private Sub lbl20_Click() Handles lbl20.Click
        frmMain.Tag = "ZKJHNR83JSALF81LF89M"
        Close()
    End Sub

    Private Sub lbl20_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl20.MouseMove
        Highlight(20)
    End Sub

    Private Sub lbl25_Click() Handles lbl25.Click
        ' The typed code goes into frmMain.Tag unchecked and the form closes, so whatever
        ' InputBox6 returns, including an empty string, becomes the command.
        frmMain.Tag = InputBox6("Please enter the window code:", "More Windows", "", -1, -1)
        Close()
    End Sub

    Private Sub lbl25_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl25.MouseMove
        Highlight(25)
    End Sub

    Private Sub lbl3_Click() Handles lbl3.Click
        frmMain.Tag = "scanparams"
        Close()
    End Sub

    Private Sub lbl4_Click() Handles lbl4.Click
        frmMain.Tag = "SAVELSLOGON"
        Close()
    End Sub

    Private Sub lbl4_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl4.MouseMove
        Highlight(4)
    End Sub

    Private Sub lbl6_Click() Handles lbl6.Click
        frmMain.Tag = "JSKERLSMV73HANFV9DFN"
        Close()
    End Sub

    Private Sub lbl6_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl6.MouseMove
        Highlight(6)
    End Sub

    Private Sub lbl3_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl3.MouseMove
        Highlight(3)
    End Sub

    Private Sub lbl2_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lbl2.MouseMove
        Highlight(2)
    End Sub

    Private Sub lblShowLvServ_Click() Handles lblShowLvServ.Click
        frmMain.Tag = "showlvserv"
        Close()
    End Sub

    Private Sub lblShowLvServ_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lblShowLvServ.MouseMove
        Highlight(99)
    End Sub

    Private Sub lblTemperatureCalibration_Click() Handles lblTemperatureCalibration.Click
        ' This command can only be chosen after Form_Load has made the label visible.
        frmMain.Tag = "tempcal"
        Close()
    End Sub

    Private Sub lblTemperatureCalibration_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) Handles lblTemperatureCalibration.MouseMove
        Highlight(98)
    End Sub
End Class
