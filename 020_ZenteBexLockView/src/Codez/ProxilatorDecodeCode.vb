' Opens the card format decoder dialog modally over frmMain when Cmd equals PROXIDEC, taking its
' Label from the dialog's Title. It follows the same pattern as ProxilatorCode uses for the
' Proxilator dialog, and neither appears in More Windows.
Namespace Codez
Public Class ProxilatorDecodeCode
    Implements ICode

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "PROXIDEC"
        End Get
    End Property
    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return ProxilatorDecoderForm.Title
        End Get
    End Property
    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Card Format Decoder Tool"
        End Get
    End Property
    Public Property Cmd As String Implements ICode.Cmd
    Public Function Action() As Boolean Implements ICode.Action
        ProxilatorDecoderForm.ShowDialog(frmMain)
        Return True
    End Function
    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' PROXIDEC begins with PROXI, but both Triggers compare the whole string, so neither code
        ' matches the other's command.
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
