''' <summary>
''' Each getter returns a fixed value, 1 for firmwaremode and False for the others, and each setter
''' ignores what it is given, so a read after a write still returns the fixed value.
''' </summary>
Public Class myAppSettings

    Public Shared Property firmwaremode As Integer
        Get
            Return 1 ' set default value of 1 because firmware mode is expected.
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public Shared Property FastConnect As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Shared Property EmulSocket As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Shared Sub save()
    End Sub
End Class
