' Opens AppSettingsForm as a modal dialog when Cmd equals the literal, trailing exclamation mark
' included. Label is the form's Title, while Description is fixed text. The command is exportable
' and listed in more windows.
Namespace Codez
''' <summary>
''' Displays new "Settings" form.
''' </summary>
Public Class SettingstCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "SETTINGS!"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return AppSettingsForm.Title
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Show new settings"
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        ' ShowDialog is called with no owner, its result is discarded, and True is returned
        ' regardless.
        AppSettingsForm.ShowDialog()
        Return True
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return Cmd = Code
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return True
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return True
    End Function
#End Region
End Class
End Namespace
