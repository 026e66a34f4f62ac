' Sets BSC to the text "True" through SettingsHelper.DbSet and confirms with a message box. It
' then calls SetUpdateTimeOfAffectedLockSNs with a query over lsLocks. Because of this order, the
' user sees the confirmation before that call runs. The command is exportable and not in more
' windows.
Imports ZenteBex.LockView.Helpers

Namespace Codez
''' <summary>
''' Sets "DbKeys.BSC" to true.
''' </summary>
Public Class NorrerioOnCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "BSCENABLE"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Norrerio Special Card: Enable"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Sets ""DbKeys.BSC"" to true."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ZenteBex.lvupdate.Helpers.SettingsHelper.DbSet("BSC", "True")

        FormHelper.ModalMsg("Norrerio Special Card: Enabled", Nothing)

        ' The query has no WHERE clause, so every LockSN in lsLocks is selected, not only a
        ' subset.
        SetUpdateTimeOfAffectedLockSNs("SELECT LockSN FROM lsLocks")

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
