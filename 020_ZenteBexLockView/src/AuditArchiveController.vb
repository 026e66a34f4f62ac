''' <summary>
''' Deletes the audit trail archive sessions selected in AuditArchiveForm (the class was missing): each
''' selected session's archived entries (EntryLogArchive) and its history row (EntryLogHistory), as
''' frmArchive does.
''' </summary>
Public NotInheritable Class AuditArchiveController
    Private Sub New()
    End Sub

    ''' <summary>SQL Server: the grid lists EntryLogHistory rows of the context.</summary>
    Public Shared Sub LogDelete(db As ZenteBex.lvupdate.Models.ContextSQL.ContextSql, gv As DevExpress.XtraGrid.Views.Grid.GridView)
        For Each row As Integer In gv.GetSelectedRows()
            Dim sessionId = DirectCast(gv.GetRow(row), ZenteBex.lvupdate.Models.ContextSQL.EntryLogHistory).SessionID
            db.EntryLogArchives.RemoveRange(db.EntryLogArchives.Where(Function(e) e.SessionID = sessionId))
            db.EntryLogHistories.RemoveRange(db.EntryLogHistories.Where(Function(e) e.SessionID = sessionId))
        Next
        db.SaveChanges()
    End Sub

    ''' <summary>Access: the grid lists a DataTable with a SessionID column.</summary>
    Public Shared Sub LogDeleteAccess(conn As System.Data.OleDb.OleDbConnection, gc As DevExpress.XtraGrid.GridControl)
        Dim gv = DirectCast(gc.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        For Each row As Integer In gv.GetSelectedRows()
            Dim sessionId = CStr(DirectCast(gc.DataSource, DataTable).Rows(gv.GetDataSourceRowIndex(row))("SessionID"))
            For Each table In {"EntryLogArchive", "EntryLogHistory"}
                Using cmd As New System.Data.OleDb.OleDbCommand("DELETE FROM " & table & " WHERE SessionID = ?", conn)
                    cmd.Parameters.AddWithValue("SessionID", sessionId)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        Next
    End Sub
End Class
