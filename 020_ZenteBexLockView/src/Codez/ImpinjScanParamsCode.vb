' Calls SetScanParams, then shows one of two scan parameter forms. My.Settings.aScanParamsForm
' decides whether RfidScannerForm or frmScanParams appears, each modally through ShowDialog. Label
' and Description always describe frmScanParams.
Namespace Codez
''' <summary>
''' Opens "Scan Params".
''' </summary>
Public Class ImpinjScanParamsCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "SCANPARAMS"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return frmScanParams.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(frmScanParams)
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        ' SetScanParams runs before either form opens, whichever form the setting selects.
        SetScanParams()
        If My.Settings.aScanParamsForm Then
            RfidScannerForm.ShowDialog()
        Else
            frmScanParams.ShowDialog()
        End If

        ' The dialog result is ignored, and Action returns True.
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
