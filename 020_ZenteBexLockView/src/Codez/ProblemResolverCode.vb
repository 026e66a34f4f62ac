' Opens ProblemResolverForm, owned by frmMain, unless IsAccessDb is set. With that flag set,
' Action shows a not-supported notice instead, and IsExportable returns False. The same flag
' therefore decides both whether the form opens and whether the command is exportable.
Imports ZenteBex.LockView.Helpers

Namespace Codez
Public Class ProblemResolverCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "PROBRES"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return ProblemResolverForm.Title
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(ProblemResolverForm)
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd


#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        If IsAccessDb Then
            FormHelper.ModalMsgInfo("Not supported in Access DB")
            ' True is returned in this branch too, so the result alone does not tell the caller
            ' whether the form opened.
            Return True
        End If

        ' Show rather than ShowDialog is used, so Action returns while the form stays open.
        ProblemResolverForm.Show(frmMain)

        Return True

    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return Cmd = Code
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return Not IsAccessDb
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return True
    End Function
#End Region
End Class
End Namespace
