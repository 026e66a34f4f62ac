' Lets the user replace the More Windows password that MoreWindowsCode's Trigger compares against.
' The input is upper-cased and checked for emptiness and length, then passed through encodeString
' and saved under the MWP setting key.
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate.Helpers

Namespace Codez
    Public Class MoreWindowsPassCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "WINPASS"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "Change More Windows Password"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Changes more windows password. stored in ""DbKeys.MWP""."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            Dim csInput As String = UCase(FormHelper.ModalInput("Please enter your new ""More Windows"" password:", ""))

            ' VB's = treats an empty string and Nothing alike, so blank input leaves the current
            ' password unchanged.
            If csInput = vbNullString Then
                Return True
            End If

            ' The limit counts characters after upper-casing and before encoding. A 14-character
            ' password is saved, while 15 characters are refused with a message and nothing is
            ' stored.
            If csInput.Length > 14 Then
                FormHelper.ModalMsg("Password Too Long!", Nothing)
                Return True
            End If

            SettingsHelper.DbSet("MWP", encodeString(csInput))
            ' True is returned on every path, including blank and refused input.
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
