' Command entry for the code SCANPARAMS2 that opens the RFID scanner form as a modal dialog, but
' only when PickedLsn holds non-blank text. Label and Description both come from the form's Title,
' so renaming the form's title changes both.
Imports ZenteBex.LockView.Codez
Imports ZenteBex.LockView.Resources

Namespace Codez
Public Class ImpinjRfidScannerCode : Implements ICode

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "SCANPARAMS2"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return RfidScannerForm.Title
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            ' For example, a Title of Scan gives the text: Opens "Scan" form.
            Return String.Format("Opens ""{0}"" form.", Label)
        End Get
    End Property

    Private _Cmd As String

    Public Property Cmd As String Implements ICode.Cmd
        Get
            Return _Cmd
        End Get
        Set(value As String)
            _Cmd = value
        End Set
    End Property


    Public Function Action() As Boolean Implements ICode.Action
        ' Restrict Code Access to When Com Port is Set
        If String.IsNullOrWhiteSpace(PickedLsn) Then
            Helpers.FormHelper.ModalMsgInfo($"'{RfidScannerForm.Title}' only works with a NARC-iD lock connected through USB. Please connect and try again.")

        Else
            RfidScannerForm.ShowDialog()

        End If

        ' Returns True whether or not the dialog opened, so callers cannot tell the two outcomes
        ' apart.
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
