' Writes the registry value Developer as "yes" when Cmd equals Code and does nothing else. The
' command is neither exportable nor listed in more windows.
Imports ZenteBex.lvSysParamUtil

Namespace Codez
''' <summary>
''' Sets developer mode flag in registry.
''' </summary>
Public Class DevEnableCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "CH3B5KBCPSLFNK349FSN"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Enable developer mode"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Set developer mode flag in registry."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ' The stored text is "yes", not the "True" that other handlers here write for their flags.
        clsSysParamUtil.SetRegistry("Developer", "yes")

        ' No confirmation is shown; True is returned as soon as the registry write completes.
        Return True

    End Function

    Public Function Trigger() As Boolean Implements ICode.Trigger
        Return Cmd = Code
    End Function

    Public Function IsExportable() As Boolean Implements ICode.IsExportable
        Return False
    End Function

    Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
        Return False
    End Function
#End Region
End Class
End Namespace
