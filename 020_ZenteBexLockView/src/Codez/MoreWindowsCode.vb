' Opens the More Windows dialog and accepts two triggers: the fixed code string, or the password
' kept in the settings database under MWP. The MWP value is written by MoreWindowsPassCode
' (WINPASS) and read back here through decodeString.
Imports ZenteBex.lvupdate.Helpers

Namespace Codez
    Public Class MoreWindowsCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "FNK349FSNCVJSLFH3B5J"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "More Windows"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return String.Format("Opens ""{0}"" form.", Label)
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            MoreWindowsForm.ShowDialog()
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            ' When no MWP setting exists, the text "Sorry" is passed to decodeString instead, so
            ' that result is what Cmd must match.
            Return ((Cmd = Code) OrElse (Cmd = decodeString(SettingsHelper.DbGet("MWP", "Sorry"))))
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return True
        End Function
    End Class
End Namespace
