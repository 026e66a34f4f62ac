' Stores and reads string and date settings as rows of a DbKeys table, keyed by name, through Db's
' SQL calls. Text is escaped by SqlText and spliced into the SQL. Setters delete the key's row and
' then insert a new one. Every method catches exceptions and logs them with LogThisIDE_LVU, so
' readers fall back to their default.
Namespace Helpers
Public NotInheritable Class SettingsHelper

    ''' <summary>
    ''' Generally there is no need to create instance of this class, so it is marked as NotInheritable.
    ''' </summary>
    Private Sub New()
        ' Throwing makes even in-class construction fail; every shown member is Shared.
        Throw New Exception("Can't initialize this class.")
    End Sub

    ''' <summary>
    ''' Doubles single quotes so the text fits inside a quoted SQL literal, e.g. it's becomes it''s.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Public Shared Sub DbDel(key As String)
        Try
            Db.ExecuteSqlNonQuery(String.Format("DELETE FROM DbKeys WHERE DbKeyName='{0}'", SqlText(key)))
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Public Shared Function DbGet(key As String, Optional ByVal [default] As String = "") As String
        Dim ret As String = [default]
        Try
            Using rs = Db.ExecuteSqlRS(String.Format("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName='{0}'", SqlText(key)))
                If Not rs.EOF Then
                    ret = rs.Fields("DbKeyValue").Value
                End If
                rs.Close()
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return ret
    End Function

    Public Shared Function DbGetDate(key As String, [default] As DateTime) As Date
        ' The default is held as a string and converted back by CDate, so a missing row returns
        ' the default after that round trip.
        Dim ret As String = [default]
        Try
            Using rs = Db.ExecuteSqlRS(String.Format("SELECT DbKeyDate FROM DbKeys WHERE DbKeyName='{0}'", SqlText(key)))
                If Not rs.EOF Then
                    ret = CStr(rs.Fields("DbKeyDate").Value)
                End If
                rs.Close()
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return CDate(ret)
    End Function

    Public Shared Sub DbSet(key As String, val As String)
        ' Removing the old row first keeps one row per key; if the insert then fails, it is only
        ' logged and the key is left absent.
        DbDel(key)
        Try
            ' Db.TimeFunction goes into the SQL unquoted, so DbKeyDate takes whatever that text
            ' evaluates to in the database.
            Db.ExecuteSqlNonQuery(String.Format("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES('{0}','{1}',{2})", SqlText(key), SqlText(val), Db.TimeFunction))
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Public Shared Sub DbSetDate(key As String, val As Date)
        DbDel(key)
        Try
            Db.ExecuteSqlNonQuery(String.Format("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES('{0}','{1}','{2}')", SqlText(key), val, Db.DateToStringForDb(val)))
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

End Class
End Namespace
