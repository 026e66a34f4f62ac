''' <summary>
''' Declares the frmTest class; its body adds no members or behaviour.
''' </summary>
Public Class frmTest

End Class
