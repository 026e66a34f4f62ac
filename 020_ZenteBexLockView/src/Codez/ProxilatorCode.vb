' Opens the Proxilator dialog modally over frmMain when Cmd equals PROXI. The label shown for the
' code is the dialog's own Title, so it follows any change to that title. The code is not listed
' in More Windows.
Namespace Codez
    Public Class ProxilatorCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "PROXI"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return ProxilatorForm.Title
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Experimental Proxilator Dialog"
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' ShowDialog blocks until the dialog closes, so Action returns True only afterwards.
            ProxilatorForm.ShowDialog(frmMain)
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
