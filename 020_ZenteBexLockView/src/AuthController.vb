' Checks a username and password against the stored interface users. Check gets the matching
' record through GetUser and returns the username only when CheckCrypt accepts the password;
' otherwise it returns Nothing.
Imports ZenteBex.lvupdate.Models.ContextSQL

Public NotInheritable Class AuthController

    Private Sub New()
        ' Throwing here means the class is used only through its shared members.
        Throw New Exception("Can't initialize this class.")
    End Sub

    Public Shared Function Check(ByVal user As String, ByVal pass As String)
        Dim sysUser As InterfaceUser = GetUser(user)

        If sysUser IsNot Nothing AndAlso CheckCrypt(pass, sysUser.Password) Then
            Return user
        End If

        Return Nothing
    End Function

    Private Shared Function GetUser(ByVal username As String)
        Using ctx As New ContextSql
            ' FirstOrDefault gives Nothing when no username matches, which Check treats as a
            ' failed login.
            Return (From t In ctx.InterfaceUsers
                Where t.Username = username).FirstOrDefault
        End Using
    End Function

End Class
