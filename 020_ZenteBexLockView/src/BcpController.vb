' Asks for a database connection string, starting from the saved value, and saves the entry only
' if IsNothingOrEmpty does not flag it.
Imports ZenteBex.LockView.Helpers

Public NotInheritable Class BcpController
    Public Shared Sub DbConnPrompt()
        Dim cs = FormHelper.ModalInput("The database will be created if not exists. Please enter your connection string:", My.Settings.connStrBcp)
        If Not IsNothingOrEmpty(cs) Then
            My.Settings.connStrBcp = cs
            My.Settings.Save()
        End If
    End Sub
End Class
