' Shows MainExperimentalForm as a dialog owned by frmMain when Cmd equals Code. Any exception
' while showing it is caught and passed to FormHelper.ModalMsgError, so a failure shows an error
' box instead of reaching the caller. The command is listed in more windows and is exportable.
Imports ZenteBex.LockView.Helpers

Namespace Codez
''' <summary>
''' Displays proposed main form.
''' </summary>
Public Class MainNewCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "NEWMAIN"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Main Form (Development)"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Display proposed main form."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        Try
            MainExperimentalForm.ShowDialog(frmMain)
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

        ' True is returned even after an error, so the caller cannot tell a failed display from a
        ' successful one.
        Return True
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger

        Return Cmd = Code
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return True
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return True
    End Function
#End Region
End Class
End Namespace
