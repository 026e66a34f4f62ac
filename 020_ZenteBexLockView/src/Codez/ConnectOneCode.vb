' Opens frmCmdConnOne as a modal dialog through ShowDialog when Cmd equals Code, and takes its
' list label and description from that same form. The command is exportable but not listed in more
' windows.
Namespace Codez
Public Class ConnectOneCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "CMDCONNONE"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return frmCmdConnOne.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(frmCmdConnOne)
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        ' ShowDialog blocks until the form closes, and its DialogResult is ignored; Action reports
        ' True regardless.
        frmCmdConnOne.ShowDialog()
        Return True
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
