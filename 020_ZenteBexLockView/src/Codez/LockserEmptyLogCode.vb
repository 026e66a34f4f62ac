' Empties the lsLog table when Cmd equals EMPTYLSLOG. It runs one SQL DELETE through ADOExtension
' on the db connection, which this class uses but does not declare.
Namespace Codez
    Public Class LockserEmptyLogCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "EMPTYLSLOG"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "Delete LS logs"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Delete all rows from ""lsLog.*"" table."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' The statement has no WHERE clause and no prompt, so every row is removed at once. An
            ' already empty table simply has nothing deleted, and Action still returns True.
            ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM lsLog")
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return False
        End Function
    End Class
End Namespace
