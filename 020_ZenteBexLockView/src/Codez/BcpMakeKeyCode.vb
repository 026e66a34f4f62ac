' Builds a new encoded key from one the user enters. The entered key is decoded, the local date is
' placed in front of it, and the combined text is encoded again and shown in a copyable box.
' Trigger checks only Cmd, so on an install without the flag the command still matches, and Action
' returns False without prompting.
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvSysParamUtil

Namespace Codez
''' <summary>
''' Command "MAKETBRKEY" turns an entered PRIRALIX key into a result bound to today's date. It works only
''' where the PRIRALIX registry flag holds "True".
''' </summary>
Public Class BcpMakeKeyCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "MAKETBRKEY"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "?"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "?"
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        If clsSysParamUtil.GetRegistry("PRIRALIX", "False") = "True" Then
            Dim key As String = FormHelper.ModalInput("PRIRALIX Key:", "")
            ' yyMMdd yields six digits with leading zeros kept, so month 3 is written as 03. These
            ' digits precede the decoded key in the text that encodeString receives.
            FormHelper.ModalMsgInfoWithCopy(encodeString(DateTime.Now.ToString("yyMMdd") & decodeString(key)))
            Return True
        End If

        ' False reports that no prompt was shown because the flag did not hold "True".
        Return False
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return Cmd = Code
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
