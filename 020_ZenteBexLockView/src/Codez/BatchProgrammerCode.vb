Imports ZenteBex.LockView.Helpers

Namespace Codez
''' <summary>
''' Opens "Batch Programmer" form.
''' </summary>
Public Class BatchProgrammerCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "JSKERLSMV73HANFV9DFN"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return frmBatchCodeProgrammer_Gen3.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(frmBatchCodeProgrammer_Gen3)
        End Get
    End Property


    Property Cmd As String Implements ICode.Cmd


#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ' PRIRALIX is checked again even though Trigger already requires it. A direct call on a non-PRIRALIX
        ' install returns False without opening anything.
        If EnvHelper.IsPriralix() Then
            ' aBcpForm chooses between BcpForm, shown as a dialog owned by frmMain, and the Gen3
            ' form, which opens without an owner.
            If My.Settings.aBcpForm Then
                BcpForm.ShowDialog(frmMain)
            Else
                frmBatchCodeProgrammer_Gen3.Show(1, Nothing)
            End If
            Return True
        End If

        Return False
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' The code fires only on a PRIRALIX install. On any other install, typing it exactly still does
        ' not trigger.
        Return Cmd = Code AndAlso EnvHelper.IsPriralix()
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return False
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return EnvHelper.IsPriralix()
    End Function
#End Region
End Class
End Namespace
