' Hands all of its work to frmMain.DoKillCommas when Cmd equals Code. This class decides only when
' that method runs, not what it changes. The command is exportable but not in more windows.
Namespace Codez
''' <summary>
''' Removes commas in "Locks.LockLocation" table.
''' </summary>
Public Class KillCommasCode
    Implements ICode

#Region "Form properties"
    Public ReadOnly Property Code As String Implements ICode.Code
        Get
            Return "KILLCOMMAS"
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ICode.Label
        Get
            Return "Utility: kill commas"
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ICode.Description
        Get
            Return "Removes commas in ""Locks.LockLocation"" table. Why?"
        End Get
    End Property

    Property Cmd As String Implements ICode.Cmd
#End Region

#Region "Triggered actions"

    Public Function Action() As Boolean Implements ICode.Action
        ' An exception from DoKillCommas is not caught here; when the call returns normally,
        ' Action reports True.
        frmMain.DoKillCommas()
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
