' Maps one typed command onto frmSetMSAccessDb: Trigger matches Cmd against Code, and Action then
' tags the form with DsnType.Bcp and opens it. Label and Description are read from the form
' itself, so changing its caption changes what lists show. The command is exportable and kept out
' of the more-windows list.
Namespace Codez
''' <summary>
''' Opens "MSAccess" form 
''' </summary>
Public Class AccessDBCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "1234ABCD"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return frmSetMSAccessDb.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(frmSetMSAccessDb)
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ' Tag is assigned before Show, so DsnType.Bcp is already on the form when it opens.
        frmSetMSAccessDb.Tag = DsnType.Bcp
        frmSetMSAccessDb.Show(1, Nothing)

        Return True

    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' Whole-string equality: a Cmd with extra leading or trailing text does not match.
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
