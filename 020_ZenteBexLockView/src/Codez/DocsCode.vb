' Command entry that opens the documentation window. A caller sets Cmd, then asks Trigger, which
' is true only when Cmd equals the fixed code DOCS. The caller then runs Action, which shows
' DocsForm without blocking and always reports success.
Imports ZenteBex.LockView.Resources

Namespace Codez
Public Class DocsCode
    Implements ICode

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "DOCS"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Display Concepts and Documentation"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return ""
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
        DocsForm.Show()
        Return True
    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return (Cmd = Code)
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return True
    End Function

    ''' <summary>
    ''' Both the export flag and this flag are true, unlike the navigation entry, which returns
    ''' False here.
    ''' </summary>
    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return True
    End Function
End Class
End Namespace
