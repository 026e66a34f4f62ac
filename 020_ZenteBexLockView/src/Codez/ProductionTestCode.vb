' Ties a fixed command string to showing the frmPRIRALIXTest form as one ICode entry. Trigger
' compares the externally assigned Cmd with Code. Action shows the form's default instance, and
' Label and Description also read that instance. The entry reports itself as neither exportable
' nor in more windows.
Namespace Codez
Public Class ProductionTestCode
Implements ICode

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Code = "PRIRALIX1111"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            ' Touching the default frmPRIRALIXTest instance creates that form if needed.
            Label = frmPRIRALIXTest.Text
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Description = MoreWindowsForm.GetFormName(frmPRIRALIXTest)
        End Get
    End Property
    Private _Cmd As String
    ' Codez and actions keys are assigned manually is necessary,
    Public Property Cmd As String Implements ICode.Cmd
        Get
            Cmd = _Cmd
        End Get
        Set(value As String)
            _Cmd = value
        End Set
    End Property

    Public Function Action() As Boolean Implements ICode.Action
        Call frmPRIRALIXTest.Show()

        '' Do not exit on success
        Return True

    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        ' Plain string equality, so Cmd must equal "PRIRALIX1111" exactly; a Cmd never assigned
        ' stays Nothing and does not match.
        Return Cmd = Code
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return False
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return False
    End Function

End Class
End Namespace
