' Asks the user for a window code and hands it, upper-cased, to MoreWindowsController.DoIt. The
' prompt itself is reached by the code MORECODE and appears in More Windows.
Imports ZenteBex.LockView.Controllers

Namespace Codez
    Public Class MoreWindowsPromptCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "MORECODE"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "Enter a Window Code"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Prompts for window code."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' No check is made here, so an empty code also goes to DoIt. Upper-casing means that
            ' typing "proxi" reaches DoIt as "PROXI".
            MoreWindowsController.DoIt(UCase(Helpers.FormHelper.ModalInput("Please enter the window code:", "")))
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return True
        End Function
    End Class
End Namespace
