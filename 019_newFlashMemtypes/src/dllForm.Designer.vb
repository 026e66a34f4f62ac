Partial Class dllForm
    Inherits Form

    Private WithEvents theButton As New Button()
End Class
