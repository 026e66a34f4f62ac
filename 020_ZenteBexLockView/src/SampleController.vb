Imports ZenteBex.lvupdate.Models.ContextSQL

' Best Practice Class + sub
Public Class SampleController
    Public Function SaveSample(ByVal sSample As String) As Integer
        Dim t As New lvupdate.zTmpAR With {
            .UserID = "1230",
            .LatchID = "1231",
            .LockSN = "1232"
        }

        ' Errors show in a message box and are then rethrown, so callers get 0 only when the
        ' save succeeds.
        Try
            Using ctx As New ContextSql
                ctx.zTmpARs.Add(t)
                ctx.SaveChanges()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Throw
        End Try

        Return 0
    End Function
End Class
