' Opens frmAlterEgo when Cmd equals Code, but only on a server install. Trigger does not look at
' the install type, so on a client the command still matches, and Action then opens nothing and
' returns False. Label and Description are fixed text rather than being read from the form.
Namespace Codez
''' <summary>
''' If installed as server, opens "User Accounts for Services".
''' </summary>
Public Class AlteregoCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "ALTEREGO"
        End Get
    End Property

    Public ReadOnly Property AltCode As String
        Get
            Return "EREPACCT"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "User Accounts for Services"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "In server mode, opens ""User Accounts for Services""."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ' IsInstalledAsServer is read on every call, so the result follows the current install
        ' mode.
        If IsInstalledAsServer Then
            frmAlterEgo.Show(1, Nothing)
            Return True
        Else
            ' False is the only signal that nothing was opened; no message is shown on a client
            ' install.
            Return False
        End If

    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return Cmd = Code
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return True
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return False
    End Function
#End Region
End Class
End Namespace
