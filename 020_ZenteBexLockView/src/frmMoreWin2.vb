' Holds printer and database settings and a serial-number lookup. Form_Load lists the installed
' printers and selects the first one whose name contains the printer name stored in the registry.
' Pressing Enter after typing an 8-character serial pads the serial and counts the matching rows
' in the Locks table of the BCP database. Closing the form saves both DPI values to the INI
' settings, but the close is refused until both values are numeric.
Imports DorteTia
Imports DorteTia.VB6Library.VB6Methods
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil

Partial Friend Class frmMoreWin2

    Public Label1 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)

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
        Label1 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label1_003, Label1_002, Label1_001, Label1_000})
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmbPrinter_Click() Handles cmbPrinter.Click
        SetRegistry("BCPPrinter", cmbPrinter.Text)
        ' Resetting the DPI fields to "TBD" makes them non-numeric, so QueryUnload blocks closing
        ' until DPI values are entered for the new printer.
        txtDpiX.Text = "TBD"
        txtDpiY.Text = "TBD"
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Unload6(Me)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        SetPrinter()
    End Sub

    Private Sub Label1_Click(ByRef Index As Short)
        Select Case Index

            Case 0
                SendTCPmsg("#SHOW", "", Nothing, 15)
            Case 1
                frmInterfaceUser.Show(1, Nothing)
            Case 2
                frmSetMSAccessDb.Tag = modDSN.DsnType.Bcp
                frmSetMSAccessDb.Show(1, Nothing)
            Case 3
                frmFirmwareManager.Show(1, Nothing)
        End Select
    End Sub

    Private Sub SetPrinter()
        Dim strDefaultPrinter As String = "" ' from registry
        Dim objPrinter As VBPowerPack.VB6PrinterPP

        cmbPrinter.Clear()
        For Each objPrinter In Printers6
            cmbPrinter.AddItem(objPrinter.DeviceName, -1)
        Next objPrinter

        strDefaultPrinter = GetRegistry("BCPPrinter", "3742")
        For Each objPrinter In Printers6
            ' InStr returns a nonzero position on a partial match, so a stored name that is part
            ' of a device name selects that device.
            If InStr(1, objPrinter.DeviceName, strDefaultPrinter) Then
                cmbPrinter.Text = objPrinter.DeviceName
                Exit For
            End If
        Next objPrinter

        txtDpiX.Text = GetIni("PRINTERDPI_X", "TBD")
        txtDpiY.Text = GetIni("PRINTERDPI_Y", "TBD")

    End Sub

    Private Sub ShowSNResult()
        On Error GoTo PROC_ERR
        Dim strSQL As String = ""
        Dim cnDB As New DorteTia.LightODBC.ADOConnection

        If SetConnObject(modDSN.DsnType.Bcp, cnDB) Then

            ' Doubling single quotes keeps a quote in the serial from ending the SQL string
            ' literal.
            strSQL = String.Format("SELECT Count(*) FROM Locks WHERE SerialNumber = '{0}'", txtSN.Text.Replace("'", "''"))

            If GetSqlScalar(strSQL, cnDB) > 0 Then
                lblSNResult.Caption = "SN PRESENT in " & cnDB.DefaultDatabase
            Else
                lblSNResult.Caption = "SN NOT present in " & cnDB.DefaultDatabase
            End If

        Else
            ' Raising the error jumps to PROC_ERR, which shows the message and then goes to
            ' PROC_EXIT to close the connection.
            Err.Raise(4444, "ShowSNResults", "Unable to open BCP Database")
        End If

PROC_EXIT:
        On Error Resume Next
        cnDB.Close()
        cnDB = Nothing
        Exit Sub

PROC_ERR:
        MsgBox6("Error " & Err.Number & " " & Err.Description & " in ShowSNResult", MsgBoxStyle.Exclamation, "OOPS")
        ' Resume ends the error handling, so On Error Resume Next covers the close there.
        Resume PROC_EXIT

    End Sub

    Private Sub ClearSNResult()
        lblSNResult.Caption = ""
    End Sub
    Private Sub txtSN_KeyPress(ByRef KeyAscii As Short) Handles txtSN.KeyPress
        ClearSNResult()

        If KeyAscii = 13 Then

            If Len6(txtSN.Text) <> 8 Then
                MsgBox6("The serial number must be 8 digits long.", MsgBoxStyle.Exclamation, "Please Reenter the Serial Number!")
                txtSN.Text = ""
            Else
                ' Only 8-character input reaches this line, and it is padded with "0" to 16
                ' characters before the lookup.
                txtSN.Text = PadString(txtSN.Text, 16, "0", 0)
                ShowSNResult()
            End If
            SelectText(txtSN)
        End If

    End Sub

    Private Sub frmMoreWin2_QueryUnload(ByRef cancel As Short, ByRef unloadMode As Short) Handles Me.QueryUnload
        If IsNumeric(txtDpiX.Text) And IsNumeric(txtDpiY.Text) Then
            SetIni("PRINTERDPI_X", txtDpiX.Text)
            SetIni("PRINTERDPI_Y", txtDpiY.Text)
        Else
            MessageBox.Show("Please enter valid dpi values for this printer", "Need DPI")
            ' A nonzero cancel stops the form from unloading.
            cancel = True
        End If
    End Sub
End Class
