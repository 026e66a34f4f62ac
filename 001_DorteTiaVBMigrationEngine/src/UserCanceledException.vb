''' <summary>
''' Signals that the user aborted a conversion, as an ApplicationException.
''' </summary>
Public Class UserCanceledException
    Inherits ApplicationException


    ''' <summary>
    ''' Callers who omit msg get the default abort message.
    ''' </summary>
    Public Sub New(Optional ByVal msg As String = "Conversion aborted by user. ")
        MyBase.New(msg)
    End Sub

End Class
