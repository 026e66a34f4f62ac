' clsUpdate members that lockViewUpdate.exe (007), LockServ (019) and the Notifier (023) call.
' Each hands on to the module member that does the work.
Partial Public Class clsUpdate

    ''' <summary>
    ''' One update cycle over what all locks have reported: the audit rows that LockServ left in
    ''' lsLog are processed into the log tables (see ProcessLogs for the result codes; 0 = done).
    ''' </summary>
    Public Function UpdateFromAllLocks() As Integer
        Return ProcessLogs()
    End Function

    Public Function GetLockObject(ByVal lsn As String, ByVal isWas As String) As jCollection
        Return modUpdate.GetLockObject(lsn, isWas)
    End Function

    Public Function GetGUID() As String
        Return modUpdate.GetGuid()
    End Function

    Public Function GetLockNameFromSN(ByVal lsn As String) As String
        Return GetLockNameByLsn(lsn)
    End Function

    ''' <summary>Leaves a message for LockView in DbKeys under keyName (as AddMsgBox does).</summary>
    Public Sub DbKeysMsgBox(ByVal msg As String, ByVal buttons As Integer, ByVal caption As String, ByVal keyName As String)
        AddMsgBox(msg, buttons, caption, keyName)
    End Sub
End Class
