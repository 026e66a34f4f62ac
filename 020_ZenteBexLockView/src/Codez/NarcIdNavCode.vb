' Command entry for the code NARCNAV that shows the ribbon form owned by the main form. Label
' reads the form's current Text, and Description asks MoreWindowsForm.GetFormName for that form,
' so both follow the form instance instead of fixed strings.
Imports ZenteBex.LockView.Codez
Imports ZenteBex.LockView.Resources

Namespace Codez
Public Class NarcIdNavCode : Implements ICode

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "NARCNAV"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return NarcIdRibbonForm.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return MoreWindowsForm.GetFormName(NarcIdRibbonForm)
        End Get
    End Property

    Private _Cmd As String

    Public Property Cmd As String Implements ICode.Cmd
        Get
            Return _Cmd
        End Get
        Set(value As String)
            _Cmd = value
        End Set
    End Property


    Public Function Action() As Boolean Implements ICode.Action
        ' With frmMain as owner, the ribbon form stays above the main window and is minimized and
        ' closed with it.
        NarcIdRibbonForm.Show(frmMain)
        Return True
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return (Cmd = Code)
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return True
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        ' Unlike the other entries, this one returns False for this flag.
        Return False
    End Function
End Class
End Namespace
