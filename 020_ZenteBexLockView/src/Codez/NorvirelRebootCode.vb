' Runs the NorviRel reboot through modNorviRel.RpReboot on frmMain, tells the user whether it
' succeeded, and then disconnects from the wireless module. The code is not listed in More
' Windows. It is reached by typing RPREBOOT, the same code the failure message tells the user to
' retry.
Imports ZenteBex.LockView.Helpers

Namespace Codez
    ''' <summary>
    ''' Reboots the NorviRel wireless module through frmMain and reports the outcome in a message.
    ''' </summary>
    Public Class NorvirelRebootCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "RPREBOOT"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "NorviRel: Reboot"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "NorviRel: Reboot"
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' frmMain's Tag is cleared before RpReboot, which receives frmMain, so no value left
            ' there by an earlier operation is present during the reboot.
            frmMain.Tag = ""
            If modNorviRel.RpReboot(frmMain) Then
                FormHelper.ModalMsg("Reboot is Complete. Test the WLAN to verify functionality and check FW version.", Nothing)
            Else
                FormHelper.ModalMsg("An error occurred during Reboot. If WLAN is inoperative retry 'More Windows' code 'RPREBOOT' or contact product support.", Nothing)
            End If
            ' The disconnect runs after both outcomes, and Action returns True even when the
            ' reboot failed.
            modNetwModuleComm.DisconnectFromWireless(frmMain)
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return False
        End Function
    End Class
End Namespace
