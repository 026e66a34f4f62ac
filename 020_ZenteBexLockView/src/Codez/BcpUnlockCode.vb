' Handles the command that switches a client install into batch-coder-only mode. On a server
' install Action only shows a refusal. Otherwise it prompts for a key and checks it with BcpKeyOk.
' On success it stores the key and several registry and INI settings, sets Constant.BcpOnly and
' opens the batch programmer form. A result message follows in both outcomes, and Action returns
' True in every branch, including a rejected key.
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvSysParamUtil

Namespace Codez
''' <summary>
''' Unlocks "Batch Programmer".
''' </summary>
Public Class BcpUnlockCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "UNLOCKBCP"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return $"Unlocks ""{frmBatchCodeProgrammer_Gen3.Text}"" form"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return $"Set some variables and opens ""{frmBatchCodeProgrammer_Gen3.Text}"" form."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        Dim msg As String
        If IsInstalledAsServer Then
            msg = "You cannot unlock an application installed as a Server!" & vbCrLf & "Re-install as a Client."
            FormHelper.ModalMsg(msg, Nothing)
        Else
            Dim key As String = FormHelper.ModalInput("Batch Coder Key:", "")
            If BcpKeyOk(key, False) Then
                ' Settings are written only after BcpKeyOk accepts the key, so an invalid key
                ' leaves the registry and INI as they were.
                clsSysParamUtil.SetRegistry("BCPUnlock", key)
                clsSysParamUtil.SetRegistry("Wizard Mode", "False")
                clsSysParamUtil.SetRegistry("AutoRefresh", "False")
                clsSysParamUtil.SetIni("DSN", " LockView5-LockView5")
                msg = "Batch Coder Activated"
                ' Constant.BcpOnly is set before the form is shown, so the flag is already in
                ' effect when the form opens.
                Constant.BcpOnly = True
                frmBatchCodeProgrammer_Gen3.Show(1, Nothing)
            Else
                msg = "Invalid Key"
            End If
            ' This message comes after the form call in both outcomes, so on success "Batch Coder
            ' Activated" appears once Show returns.
            FormHelper.ModalMsg(msg, Nothing)
        End If
        Return True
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
