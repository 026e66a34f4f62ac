' Runs a list of command steps one at a time over ModTCP: each step sends its command, then waits
' for a received TCP message that matches its success pattern, or for its timeout, and retries up
' to RetryMax times. Replies reach the waiting step through OnTcpMsg, which completes or faults
' the TaskCompletionSource of _currentStep, so Process must set _currentStep before the command
' goes out. Steps pass through a queue guarded by Synchro. Abort cancels the tokens of the steps
' still waiting there. Run returns True once the queue is drained, whatever the step outcomes.
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Services

Public Class Recipe
    Public Name As String
    Public Descriptin As String
    Public Steps As List(Of RecipeStep)
    Public Result As Boolean
End Class

''' <summary>
''' Cts is created once per instance and shared by every retry of the step; Tcs is renewed for
''' a retry after a failed response.
''' </summary>
Public Class RecipeStep

    Public ReadOnly Cts As New CancellationTokenSource()
    ''' <summary>
    ''' Completed by OnTcpMsg with the matching reply, or faulted on a fail match;
    ''' ProcessIngredientsAsync awaits it against the timeout.
    ''' </summary>
    Public Tcs As New TaskCompletionSource(Of String)()

    Private _cmd As String

    Public Property Cmd As String
        Get
            Return _cmd
        End Get
        Private Set
            _cmd = value
        End Set
    End Property

    Public FailRegex As String

    Public SuccessRegex As String
    Public Timeout As Integer

    Public RetryMax As Integer
    Public RetryCurrent As Integer

    Public FailResponse As String
    Public SuccessResponse As String

    ''' <summary>
    ''' Timeout is in milliseconds for Task.Delay. A retry of 0 means a single attempt, and an empty
    ''' successRegex means the step does not wait for any reply.
    ''' </summary>
    Public Sub New(cmd As String, Optional timeout As Integer = 1000, Optional retry As Integer = 0, Optional successRegex As String = "", Optional failRegex As String = "")
        Me.Cmd = cmd
        Me.FailRegex = failRegex
        Me.RetryMax = retry
        Me.SuccessRegex = successRegex
        Me.Timeout = timeout
    End Sub

    Public Function IsFailResponse(response As String) As Boolean
        ' An empty pattern matches every string and an unanchored one matches anywhere, which is
        ' why OnTcpMsg checks for blank patterns before calling this.
        Dim result = Regex.IsMatch(response, FailRegex)
        Console.WriteLine($"[IsFailResponse] Cmd: {Cmd}, Response: {response}, Result: {result}")

        If result Then FailResponse = response
        Return result
    End Function

    Public Function IsSuccessResponse(response As String) As Boolean
        Dim result = Regex.IsMatch(response, SuccessRegex)
        Console.WriteLine($"[IsSuccessResponse] Cmd: {Cmd}, Response: {response}, Result: {result}")

        If result Then SuccessResponse = response
        Return result
    End Function

    Public Overrides Function ToString() As String
        Return $"Cmd: {Cmd}; Timeout: {Timeout}; SuccessRegex: {SuccessRegex}; FailRegex: {FailRegex}"
    End Function
End Class

Public NotInheritable Class RecipeProcessorService
    Implements IDisposable

    Private Shared ReadOnly _instance As New Lazy(Of RecipeProcessorService)(Function() New RecipeProcessorService(), Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    Public Shared ReadOnly Property GetInstance As RecipeProcessorService
        Get
            Return _instance.Value
        End Get
    End Property

    Private _isRunning As Boolean
    Private _currentStep As RecipeStep

    Private Sub New()
        ' The handler is attached once, because the constructor only runs for the single lazy
        ' instance; Dispose detaches it.
        AddHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
    End Sub

    Public Sub Abort()
        SyncLock Synchro
            ' The queue holds only steps not yet started, because the step Process has already
            ' dequeued is no longer in it.
            For Each step0 In Queue

                ' -> (а) Для шагов в очереди
                step0.Cts.Cancel() ' -> Сработает прерывание Delay и все последующие шаги также прервутся (см. if (cancellationToken.IsCancellationRequested))...

            Next
        End SyncLock
    End Sub

    Private Sub OnTcpMsg(arg As TcpEvent)
        ' Echoes of our own sends are ignored, so only received messages can complete a step.
        If arg.Type = TcpEventType.Sent Then Return

        ' Before the first Run _currentStep is Nothing, so this check also guards the dereferences
        ' below.
        If Not _isRunning Then
            Return
        End If

        Dim response = arg.Msg

        ' Success is tested first, so a reply that matches both patterns completes the step. The
        ' TrySet calls do nothing on a Tcs that is already completed.
        If Not String.IsNullOrWhiteSpace(_currentStep.SuccessRegex) AndAlso
           _currentStep.IsSuccessResponse(response) Then

            _currentStep.Tcs.TrySetResult(response)

        ElseIf Not String.IsNullOrWhiteSpace(_currentStep.FailRegex) AndAlso
               _currentStep.IsFailResponse(response) Then

            _currentStep.Tcs.TrySetException(New Exception("Failed response."))

        ElseIf String.IsNullOrWhiteSpace(_currentStep.SuccessRegex) AndAlso
               String.IsNullOrWhiteSpace(_currentStep.FailRegex) Then

            _currentStep.Tcs.TrySetResult(response)

        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
    End Sub

    Private ReadOnly Synchro As New Object
    Private ReadOnly Queue As New Queue(Of RecipeStep)

    ''' <summary>
    ''' All steps are queued under the lock before draining starts.
    ''' </summary>
    Public Async Function Run(ingredients As List(Of RecipeStep)) As Task(Of Boolean)
        For Each ingredient In ingredients
            SyncLock Synchro
                Queue.Enqueue(ingredient)
            End SyncLock
        Next
        Return Await Process()
    End Function

    Private Async Function ProcessIngredientsAsync(ingredient As RecipeStep, cancellationToken As CancellationToken) As Task
        If cancellationToken.IsCancellationRequested Then
            Exit Function
        End If

        Dim success As Boolean

        Try
            ' The timer starts before the send, so the limit covers send plus wait. If the token
            ' is cancelled, WhenAny returns the cancelled delay and the step goes down the
            ' "Timeout" branch; the retry call then stops at the cancellation check.
            Dim timeout = Task.Delay(ingredient.Timeout, cancellationToken)

            ModTCP.JustSendTcpMsg(ingredient.Cmd)

            ' Without a success pattern the step is send-only: no wait, no retry.
            If Not String.IsNullOrWhiteSpace(ingredient.SuccessRegex) Then
                Dim completedTask = Await Task.WhenAny(ingredient.Tcs.Task, timeout)
                If completedTask Is ingredient.Tcs.Task Then
                    ' Awaiting rethrows the "Failed response." exception when OnTcpMsg faulted the
                    ' Tcs, so fail matches reach the general catch and may be retried.
                    Await ingredient.Tcs.Task
                    success = True
                Else
                    Throw New Exception("Timeout")
                End If
            Else
                Exit Function
            End If

        Catch ex As OperationCanceledException
            Exit Function
        Catch ex As Exception
            xLog($"{ingredient}: {ex.Message}", "", "ERROR")
        End Try

        ' Example: with RetryMax 2 the command is sent at most three times (RetryCurrent 0, 1, 2).
        ' RetryCurrent is never reset, so a reused step starts with its retries spent.
        If Not success AndAlso ingredient.RetryMax > 0 AndAlso ingredient.RetryCurrent < ingredient.RetryMax Then
            ingredient.RetryCurrent += 1
            ' After a timeout the pending Tcs is reused, but a faulted one must be replaced
            ' because it can no longer be completed.
            If ingredient.Tcs.Task.IsFaulted Then ingredient.Tcs = New TaskCompletionSource(Of String)()
            Await ProcessIngredientsAsync(ingredient, ingredient.Cts.Token)
        End If
    End Function

    Private Async Function Process() As Task(Of Boolean)
        While Me.Queue.Count > 0
            SyncLock Me.Synchro
                ' Set under the lock and before the send, so OnTcpMsg resolves this step's Tcs.
                Me._currentStep = Me.Queue.Dequeue()
                Me._isRunning = True
            End SyncLock
            Await ProcessIngredientsAsync(Me._currentStep, Me._currentStep.Cts.Token)
        End While
        ' Cleared after draining, so later replies are dropped.
        Me._isRunning = False

        Return True
    End Function
End Class
End Namespace
