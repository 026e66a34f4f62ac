' Async-property result that adds a target path to the base holder and derives its size and status
' from it. The byte counts come from the file named by Target, and StatusCode depends on whether
' Value is Nothing.
Imports Io = System.IO

<VB6Object("VBRUN.AsyncProperty", DefaultMember:="Value")>
Public Class VB6AsyncProperty
    Inherits VB6AsyncProperty_VB5

    Private m_Target As String

    Friend Sub New(ByVal target As String, ByVal asyncType As VBRUN.AsyncTypeConstants, ByVal propertyName As String, ByVal value As Object)
        MyBase.New(asyncType, propertyName, value)
        m_Target = target
    End Sub

    Public ReadOnly Property BytesMax() As Integer
        Get
            ' Reads the whole file to get its length. For example, a 2048-byte file gives 2048,
            ' and a path that does not exist gives 0.
            If Io.File.Exists(Target) Then
                Return Io.File.ReadAllBytes(Target).Length
            End If
            Return 0
        End Get
    End Property
    Public ReadOnly Property BytesRead() As Integer
        Get
            Return BytesMax
        End Get
    End Property
    Public ReadOnly Property Status() As String
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property StatusCode() As VBRUN.AsyncStatusCodeConstants
        Get
            If Value Is Nothing Then
                Return VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeError
            End If
            Return VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeEndSyncOperation
        End Get
    End Property

    Public ReadOnly Property Target() As String
        Get
            Return m_Target
        End Get
    End Property

End Class
