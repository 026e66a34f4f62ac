''' <summary>
''' Declares no members or state of its own.
''' </summary>
Public Class BaseController
End Class
