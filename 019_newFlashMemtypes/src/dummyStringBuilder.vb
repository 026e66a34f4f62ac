''' <summary>
''' Has the members of a string builder but keeps nothing: appends are ignored, toString gives an
''' empty string, and Length reads 0 whatever it is set to.
''' </summary>
Friend Class dummyStringBuilder
    Public Overrides Function toString() As String
        Return String.Empty
    End Function
    Public Sub append(ByVal st As String)
    End Sub
    Public Sub appendFormat(ByVal st As String, ByVal ParamArray stuff() As Object)
    End Sub

    Public Property Length As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property
End Class
