' Writes the setting SaveLsLog as the text "True" through SettingsHelper.DbSet when Cmd equals
' Code. Its counterpart, the SAVELSLOGOFF handler, deletes the same key rather than writing
' "False". The command is both exportable and listed in more windows.
Namespace Codez
''' <summary>
''' Sets "DbKeys.SaveLsLog" to true.
''' </summary>
Public Class BackupStartCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "SAVELSLOGON"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Backup lsLogs"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Sets ""DbKeys.SaveLsLog"" to true."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd

#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ZenteBex.lvupdate.Helpers.SettingsHelper.DbSet("SaveLsLog", "True")

        ' True is returned unconditionally; an exception from DbSet is not caught here and reaches
        ' the caller.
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
