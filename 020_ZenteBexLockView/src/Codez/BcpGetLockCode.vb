' Shows this machine's CPU id, passed through encodeString, in an info box that lets the user copy
' the text, when Cmd equals Code. Nothing is stored and no registry value is checked. The command
' is neither exportable nor listed in more windows.
Imports ZenteBex.LockView.Helpers

Namespace Codez
''' <summary>
''' Displays something.
''' </summary>
Public Class BcpGetLockCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "GETBCPLOCK"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Batch Programmer Lock"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Displays something."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        ' GetCpuId runs first and its result is encoded before display, so the raw id is never
        ' shown.
        FormHelper.ModalMsgInfoWithCopy(encodeString(GetCpuId()))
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
