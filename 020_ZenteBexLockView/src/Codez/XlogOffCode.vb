' Turns extended logging off for the running program by clearing the shared IsXlogOn flag. It also
' saves "False" under the XLog setting so the choice is stored, and confirms the change with a
' message.
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate.Helpers

Namespace Codez
    Public Class XlogOffCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "XLOGOFF"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "Extended logging: OFF"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Less details are being saved to LockView5.log"
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' The flag is set before DbSet runs, so it is already False even if the write then
            ' throws.
            IsXlogOn = False
            ' The value is stored as the text "False", not as a Boolean.
            SettingsHelper.DbSet("XLog", "False")
            FormHelper.ModalMsg("Extended Logging: OFF", Nothing)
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
