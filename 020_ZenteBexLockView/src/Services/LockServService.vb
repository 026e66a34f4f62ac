' Keeps one lazily created service instance beside a class-level AppState that records connected
' locks and timestamped sent and received messages. MsgFromLs wraps each incoming text in a
' TimedMsg and appends it to that shared state.
Imports System.Threading

Namespace Services

Public NotInheritable Class LockServService
    Implements IDisposable

    Private Sub New()
    End Sub

    Private Shared ReadOnly _instance As New Lazy(Of LockServService)(Function() New LockServService(), LazyThreadSafetyMode.ExecutionAndPublication)
    Public Shared ReadOnly Property Instance As LockServService
        Get
            Return _instance.Value
        End Get
    End Property

    ''' <summary>
    ''' State is shared at class level, so callers reach it through the class name without touching
    ''' Instance.
    ''' </summary>
    Public Shared ReadOnly State As New AppState

    Public Sub LoopA()

    End Sub

    Public Sub MsgFromLs(msg As String)
        State.MsgsReceived.Add(New TimedMsg(msg))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class AppState
    Public ConnectedLocks As New List(Of String)
    Public MsgsSent As New List(Of TimedMsg)
    Public MsgsReceived As New List(Of TimedMsg)
    Public IsEFI As Boolean

    Public Function IsLockConnected() As Boolean
        ' A lock counts as connected as soon as ConnectedLocks holds at least one entry, whatever
        ' its text.
        Return ConnectedLocks.Count > 0
    End Function
End Class

Public Class TimedMsg
    Public Property Time As System.DateTime
    Public Property Msg As String

    Public Sub New(msg As String)
        ' Local time at construction, shown by ToString as "[time] message".
        Time = DateTime.Now
        Me.Msg = msg
    End Sub

    Public Overrides Function ToString() As String
        Return $"[{Time}] {Msg}"
    End Function
End Class


End Namespace
