''' <summary>The lock server's own errors; each kind says what went wrong with a lock. They are
''' ApplicationExceptions, as a sync catches them: an error in a sync ends that sync, not the lock's link.</summary>
Public Module modExceptions
    Public Class jxErr
        Inherits ApplicationException
        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub
        Public Sub New(msg As String, inner As Exception)
            MyBase.New(msg, inner)
        End Sub
    End Class

    ''' <summary>The link to the lock failed.</summary>
    Public Class jxCommErr
        Inherits jxErr
        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub
        Public Sub New(msg As String, inner As Exception)
            MyBase.New(msg, inner)
        End Sub
    End Class

    ''' <summary>Data from the lock or the database makes no sense.</summary>
    Public Class jxDataErr
        Inherits jxErr
        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub
        Public Sub New(msg As String, inner As Exception)
            MyBase.New(msg, inner)
        End Sub
    End Class

    ''' <summary>The lock refused.</summary>
    Public Class jxRefused
        Inherits jxErr
        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub
        Public Sub New(msg As String, inner As Exception)
            MyBase.New(msg, inner)
        End Sub
    End Class

    ''' <summary>The lock or the server is busy with something else.</summary>
    Public Class jxBusy
        Inherits jxErr
        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub
        Public Sub New(msg As String, inner As Exception)
            MyBase.New(msg, inner)
        End Sub
    End Class

    ''' <summary>The lock is in a state between two others.</summary>
    Public Class jxLimbo
        Inherits jxErr
        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub
        Public Sub New(msg As String, inner As Exception)
            MyBase.New(msg, inner)
        End Sub
    End Class
End Module
