' Writes the setting BSC as the text "False" through SettingsHelper.DbSet, then confirms with a
' message box. Unlike the BSCENABLE handler, it does not call SetUpdateTimeOfAffectedLockSNs, so
' disabling stores the setting and nothing more. The command is exportable and not in more
' windows.
Imports ZenteBex.LockView.Helpers

Namespace Codez
''' <summary>
''' Sets "DbKeys.BSC" to false.
''' </summary>
Public Class NorrerioOffCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "BSCDISABLE"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Norrerio Special Card: Disable"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Sets ""DbKeys.BSC"" to false."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ZenteBex.lvupdate.Helpers.SettingsHelper.DbSet("BSC", "False")

        ' The confirmation is shown after DbSet returns, so it appears only if the write did not
        ' throw.
        FormHelper.ModalMsg("Norrerio Special Card: Disabled", Nothing)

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
