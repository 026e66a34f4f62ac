' Opens frmFwFtp with Show(1, Nothing) when Cmd exactly equals Code. Label and Description come
' from that form, through its Text and MoreWindowsForm.GetFormName. The command is exportable and
' not in more windows.
Namespace Codez
''' <summary>
''' Opens "Set Firmware FTP" form.
''' </summary>
Public Class FirmwareFtpSetCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "SETFWFTP"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return frmFwFtp.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(frmFwFtp)
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        ' No result from the form is checked, and True is returned unconditionally.
        frmFwFtp.Show(1, Nothing)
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
