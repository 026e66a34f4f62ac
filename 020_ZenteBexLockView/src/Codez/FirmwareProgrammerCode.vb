' Opens the firmware manager in its standard variant, choosing between FirmwareManagerForm and
' frmFirmwareManager through My.Settings.aFirmwareManager. Label and Description are read from
' frmFirmwareManager even when the setting routes to the other form.
Namespace Codez
''' <summary>
''' Opens "Firmware Manager".
''' </summary>
Public Class FirmwareProgrammerCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "FWMGR"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return frmFirmwareManager.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(frmFirmwareManager)
        End Get
    End Property


    Property Cmd As String Implements ICode.Cmd

#End Region


#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        If My.Settings.aFirmwareManager Then
            FirmwareManagerForm.ShowDialog(frmMain)
        Else
            ' HidePBar and ShowPBar bracket the form, so frmMain's progress bar is out of view
            ' while the form is up.
            frmMain.HidePBar()
            ' The advanced command sets "MANUF" on the same form, so Tag is assigned on every call
            ' before Show; an earlier call may have left the other value.
            frmFirmwareManager.Tag = "CUST"
            frmFirmwareManager.Show(1, frmMain)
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
