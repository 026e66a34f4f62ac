' Turns SaveLsLog off by deleting the key through SettingsHelper.DbDel instead of storing "False",
' so after it runs the key is absent rather than false. It pairs with the SAVELSLOGON handler,
' which writes the same key.
Namespace Codez
''' <summary>
''' Deletes "DbKeys.SaveLsLog".
''' </summary>
Public Class BackupStopCode
    Implements ICode

#Region "Form properties"

    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "SAVELSLOGOFF"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "End Backup lsLogs"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Deletes ""DbKeys.SaveLsLog""."
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action

        ' No check is made that the key exists first, and Action returns True either way.
        ZenteBex.lvupdate.Helpers.SettingsHelper.DbDel("SaveLsLog")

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
