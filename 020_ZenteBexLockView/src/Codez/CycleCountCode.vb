' Opens frmCycleCount when the typed command equals Code. Label and Description are derived from
' that form, so they follow its caption. The command is exportable but kept out of the
' more-windows list.
Namespace Codez
''' <summary>
''' Opens "Cycle Count" form.
''' </summary>
Public Class CycleCountCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "CYCLECOUNT"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return frmCycleCount.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(frmCycleCount)
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        ' Action returns True once Show returns, without checking anything the form did.
        frmCycleCount.Show(1, Nothing)
        Return True
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' Whole-string equality: a Cmd with trailing text or spaces does not match.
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
