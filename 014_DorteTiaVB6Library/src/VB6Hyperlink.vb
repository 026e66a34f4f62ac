''' <summary>
''' Hyperlink object whose GoBack, GoForward and NavigateTo methods have empty bodies.
''' </summary>
<VB6Object("VBRUN.Hyperlink")>
Public Class VB6Hyperlink

    Public Sub GoBack()
    End Sub
    Public Sub GoForward()
    End Sub
    Public Sub NavigateTo(ByVal target As String, Optional ByVal location As String = "", Optional ByVal frameName As String = "")
    End Sub

End Class
