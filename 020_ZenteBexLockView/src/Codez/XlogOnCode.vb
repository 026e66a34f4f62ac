' When Cmd equals "XLOGON", Action turns on the in-memory IsXlogOn flag, saves "True" under the
' "XLog" setting through SettingsHelper.DbSet, then shows a modal confirmation and returns True.
' Because the flag is set first, the running session has logging on even if the DbSet call throws.
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate.Helpers

Namespace Codez
    ''' <summary>
    ''' Turns extended logging on. XlogOffCode writes the opposite values.
    ''' </summary>
    Public Class XlogOnCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "XLOGON"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "Extended logging: ON"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "More details are being saved to LockView5.log"
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' The flag changes the running session at once. The "XLog" setting stores the choice.
            IsXlogOn = True
            ' The value is stored as the text "True", not as a Boolean, so code that reads "XLog"
            ' back has to compare or parse that text.
            SettingsHelper.DbSet("XLog", "True")
            ' The message comes after both writes, so it confirms a change that has already been
            ' made.
            FormHelper.ModalMsg("Extended Logging: ON", Nothing)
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
