' Decrypts a credential string appended to the command and shows the plain result in a message
' box. Trigger matches on the first nine characters only, so any text after the code still
' triggers. Action then rebuilds the input that clsCrypt.DecryptCred expects.
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvCred

Namespace Codez
''' <summary>
''' Strips off the leading "TBRDECODE" then decodes the remainder.
''' </summary>
Public Class DecodeCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "TBRDECODE"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Decode Z string"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Use like ""TBRDECODEz[0-9A-F]{32}""."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        Dim crypt As New clsCrypt
        ' Mid is 1-based, so Mid(Cmd, 11) skips the nine-character code plus one more character,
        ' and the literal "z" is put back in front. For Cmd "TBRDECODEz" followed by 32 hex
        ' digits, DecryptCred receives "z" plus those digits. For a Cmd of ten characters or
        ' fewer, Mid returns an empty string and only "z" is passed.
        Dim s As String = crypt.DecryptCred("z" & Mid(Cmd, 11))
        FormHelper.ModalMsg(s, Nothing)
        Return True
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' Left returns the whole string when Cmd is shorter than nine characters, so a short Cmd
        ' simply fails the comparison.
        Return Left(Cmd, 9) = Code
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return False
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return False
    End Function
#End Region
End Class
End Namespace
