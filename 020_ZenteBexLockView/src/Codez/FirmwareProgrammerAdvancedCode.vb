' Opens the firmware manager in its advanced variant. The My.Settings.aFirmwareManager flag picks
' one of two forms: FirmwareManagerForm as a dialog owned by frmMain, or frmFirmwareManager tagged
' "MANUF". Unlike FirmwareProgrammerCode, which tags "CUST" and passes frmMain to Show, this path
' passes Nothing. Both paths return True.
Namespace Codez
''' <summary>
''' Opens "Firmware Manager" in advanced mode. Advanced mode allows to specify one lock which will receive the firmware upgrade.
''' </summary>
Public Class FirmwareProgrammerAdvancedCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "MKDFTJ42LPOR801HAZ9D"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Firmware Manager (Advanced)"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Opens ""Firmware Manager"" in advanced mode. Advanced mode allows to specify one lock which will receive the firmware upgrade."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        If My.Settings.aFirmwareManager Then
            ' No tag is set in this branch, so this dialog gets no mode marker from this handler.
            FirmwareManagerForm.ShowDialog(frmMain)
        Else
            ' The main form's progress bar is hidden before the form opens and shown again once
            ' Show returns.
            frmMain.HidePBar()
            ' The "MANUF" tag is what sets this call apart from the plain firmware manager
            ' command, which puts "CUST" on the same form.
            frmFirmwareManager.Tag = "MANUF"
            frmFirmwareManager.Show(1, Nothing)
            frmMain.ShowPBar()
        End If

        Return True

    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return Cmd = Code
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return True
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return True
    End Function
#End Region
End Class
End Namespace
