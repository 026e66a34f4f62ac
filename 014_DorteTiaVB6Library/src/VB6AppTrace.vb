Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Traces method entry and exit to the debugger output and, optionally, a file. The main thread
''' has its own call stack and exclude flag. Every other thread shares a second set, because any
''' other thread is treated as the finalization thread.
''' </summary>
<VB6Object("VB6TraceLib.VB6AppTrace")>
Public Class VB6AppTrace
    Implements IDisposable

    Public Enabled As Boolean
    Public Options As AppTraceOptions
    Public TraceFileName As String
    Public ExcludePattern As String

    ''' <summary>
    ''' Holds the value of Timer6 at the first traced EnterMethod. -1 means no method has been
    ''' entered yet; ShowTime offsets are measured from this value.
    ''' </summary>
    Private StartTime As Single
    ' the file output stream
    Private writer As StreamWriter
    ' serializes opening of and writing to the file output stream
    Private ReadOnly writerLock As New Object
    ' a counter for methods nesting level
    Private MethodLevel As Integer
    Private ExcludeRegex As Regex

    Private CallStack As New Stack(Of VB6MethodTrace)
    ''' <summary>
    ''' Used by every thread other than MainThread, so concurrent non-main threads push onto
    ''' this one stack.
    ''' </summary>
    Private FinalizeStack As New Stack(Of VB6MethodTrace)
    ' the main thread for the caller application
    Friend MainThread As Thread = Thread.CurrentThread

    ' this variable is used to suppress enter/leave tracing when
    ' inside any method whose name matches the ExcludePattern regex
    ' The main thread and the thread created for object finalization have separate copies
    Private m_ExcludeMode, m_ExcludeModeFinalization As Boolean

    ' send a string to the debugger output
    Private Declare Sub OutputDebugString Lib "kernel32.dll" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    ' the regular expression below matches Class_Terminate, Form_Terminate, 
    ' UserControl_Terminate, UserDocument_Terminate. These are the methods
    ' invoked during finalization
    Private Shared reIsTerminateMethod As New Regex("\.(Class|Form|UserControl|UserDocument)_Terminate$", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Until Init is called, Options is None, which means no indentation, no time stamps and no
    ''' implicit exit lines.
    ''' </summary>
    Public Sub New()
        Enabled = True
        TraceFileName = "C:\TRACE_NET.TXT"
        Options = AppTraceOptions.None
        StartTime = -1
    End Sub

    ''' <summary>
    ''' Each call is routed by the calling thread, so exclude mode set on the main thread never
    ''' hides finalization output, and vice versa.
    ''' </summary>
    Friend Property ExcludeMode() As Boolean
        Get
            ' if we are inside a Terminate_method execute on the finalization thread
            If IsFinalizationThread() Then
                ' return the value of the ExcludeMode variable stored in this thread
                Return m_ExcludeModeFinalization
            Else
                Return m_ExcludeMode
            End If
        End Get
        Set(value As Boolean)
            ' if we are inside a Terminate_method execute on the finalization thread
            If IsFinalizationThread() Then
                ' set the value of the ExcludeMode variable stored in this thread
                m_ExcludeModeFinalization = value
            Else
                m_ExcludeMode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' An empty excludePattern leaves any earlier ExcludeRegex in place. The options argument
    ''' replaces Options entirely; flags are not merged.
    ''' </summary>
    Public Sub Init(Optional ByVal options As AppTraceOptions = AppTraceOptions.None, _
         Optional ByVal excludePattern As String = "", Optional ByVal traceFileName As String = "(Missing Value)" & vbVerticalTab & vbFormFeed)
        ' if the exclude expression is supplied, create the regex object
        If Not String.IsNullOrEmpty(excludePattern) Then ExcludeRegex = New Regex(excludePattern, RegexOptions.IgnoreCase)
        ' the traceFileName argument was supplied
        If Not IsMissing6(traceFileName) Then
            ' Every case-sensitive "VB6" in the path becomes "NET", e.g. C:\TRACE_VB6.TXT is
            ' written as C:\TRACE_NET.TXT. FileAppend is then cleared from options.
            Me.TraceFileName = traceFileName.Replace("VB6", "NET")
            ' When TraceFileName is supplied, ensure that FileAppend bit isn't set
            options = options And (Not AppTraceOptions.FileAppend)
        End If
        ' set the TraceOptions value here
        Me.Options = options
    End Sub

    ''' <summary>
    ''' Even when tracing is disabled, a tracer is returned, with no stack trace. This lets
    ''' callers always pass it to ExitMethod, which returns before reading it.
    ''' </summary>
    Public Function EnterMethod(methodName As String, ParamArray args() As Object) As VB6MethodTrace
        ' the tracing class isn't enabled; do nothing
        If Not Enabled Then Return New VB6MethodTrace(Me, methodName, Nothing)

        ' the first time EnterMethod is invoked, sets the start time
        If StartTime < 0 Then
            ' The first traced call stamps the start time and writes the START marker before
            ' anything else.
            StartTime = Timer6
            ' write the start marker line to the trace output
            SendToTrace("--- START -------------------------")
        End If
        ' if we have to preliminarily collect just to ensure that all 
        ' objects are tracked, do that now
        If (Options And AppTraceOptions.AutoGC) Then
            ' Runs pending finalizers now, so any Terminate tracing they produce appears
            ' before this Enter line rather than inside this method's output.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If

        ' create a stack trace object; skip the first two frames, which refer
        ' to this method and the method that invoked it
        Dim stackTrace As New System.Diagnostics.StackTrace(2)
        ' is the method call invoked by the main thread or by the one 
        ' for finalization?
        Dim cs As Stack(Of VB6MethodTrace) = Me.GetCallStack()

        ' Pops entries whose recorded frame count is not below the current one, because those
        ' methods returned without ExitMethod. Example: an entry recorded at 5 frames is
        ' popped by a sibling call at 5 frames, but kept for a callee at 6.
        Do While cs.Count > 0
            Dim tracb As VB6MethodTrace = cs.Peek()
            ' if this method has a lower stack frame count than the one 
            ' that last invoked an EnterMethod opcode, it is certainly
            ' exited (e.g. when a VB6 method invokes a .NET method and
            ' exits without calling ExitMethod - in that case the stack
            ' trace length would be higher because of the additional frame
            ' added by the .NET method.
            If tracb.StackTrace.FrameCount < stackTrace.FrameCount Then Exit Do

            ' pop this VB6 method from the stack
            cs.Pop()
            ' decrease the indentation level
            MethodLevel -= 1
            ' trace an "implicit exit" record
            TraceImplicitExit(tracb)
            ' restore the exclude mode that was in effect when the method was invoked
            Me.ExcludeMode = tracb.SaveExcludeMode
        Loop

        ' The tracer is built before ExcludeMode is updated, so SaveExcludeMode holds the
        ' caller's mode. Because ExcludeMode is set before the Enter line is sent, a matching
        ' method's own Enter line is already suppressed.
        Dim tracer As VB6MethodTrace
        ' create a new tracing object
        tracer = New VB6MethodTrace(Me, methodName, stackTrace)
        ' add this tracer to the top of the Callstack
        cs.Push(tracer)
        ' if we aren't yet in an "exclude mode", test whether this method
        ' name matches the ExcludePattern expression
        If Not ExcludeMode AndAlso ExcludeRegex IsNot Nothing Then
            ' the method is in exclude mode if this method name matches
            ' the ExcludePattern
            ExcludeMode = ExcludeRegex.IsMatch(methodName)
        End If

        ' send the "enter" message to the trace output, 
        ' provided that options are correctly set in order to send this message type 
        SendToTrace("Enter " & methodName & " " & GetParamText(args))

        ' increase the indentation level
        MethodLevel += 1

        ' return the tracer object to the caller, so that the latter can trace the Exit or custom messages
        Return tracer
    End Function

    ''' <summary>
    ''' SyncCallStack lowers MethodLevel before the Exit line is written, so Exit indents like
    ''' its Enter. The mode is restored only after writing, so an excluded method's Exit line is
    ''' also suppressed.
    ''' </summary>
    Public Sub ExitMethod(tracer As VB6MethodTrace, ParamArray args() As Object)
        ' the tracing class isn't enabled; do nothing
        If Not Enabled Then Return
        ' sync an eventual internal callstack to account for possible stack
        ' frames introduced by intermediapely calls
        SyncCallStack(tracer)
        tracer.HasExited = True
        ' When ExitMethod is invoked, the stack depth should correspond to the 
        ' method level at the time EnterMethod was called. 
        SendToTrace("Exit  " & tracer.MethodName & " " & GetParamText(args))
        ' restore the exclude mode that was in effect when the method was invoked
        Me.ExcludeMode = tracer.SaveExcludeMode
    End Sub

    Public Sub Trace(text As String)
        ' send the message to the trace output
        Me.SendToTrace(text)
    End Sub

    ''' <summary>
    ''' Pops down to and including tracer. Each entry above it gets an implicit exit and has its
    ''' saved exclude mode restored. If tracer is no longer on the stack, the stack is emptied.
    ''' </summary>
    Private Sub SyncCallStack(tracer As VB6MethodTrace)
        ' is the method call invoked by the main thread or by the one 
        ' for finalization?
        Dim cs As Stack(Of VB6MethodTrace) = Me.GetCallStack()

        ' pop everything until we find the tracer in the stack
        Do While cs.Count <> 0
            Dim tracb As VB6MethodTrace = cs.Pop()
            ' decrease the indentation level
            MethodLevel -= 1

            ' exit if we have found the tracer itself
            If tracb Is tracer Then Return
            ' trace an "implicit exit" record
            TraceImplicitExit(tracb)
            ' restore the exclude mode that was in effect when the method was invoked
            Me.ExcludeMode = tracb.SaveExcludeMode
        Loop
        ' Reached only when tracer was not found, after every entry has been popped.
        SendToTrace(">>> Call stack is empty!!!", True)
    End Sub

    Private Function GetCallStack() As Stack(Of VB6MethodTrace)
        If IsFinalizationThread() Then Return FinalizeStack Else Return CallStack
    End Function

    Private Sub TraceImplicitExit(tracer As VB6MethodTrace)
        ' did the user specify the IncludeImplicit option flag?
        If (Options And AppTraceOptions.IncludeImplicit) <> 0 Then SendToTrace("Exit  " & tracer.MethodName, True)
    End Sub

    ''' <summary>
    ''' Filters are applied first, then decorations in a fixed order: indentation, then the "**"
    ''' prefix, then the time stamp. Example at level 2 with IndentTrace and ShowTime on the
    ''' finalization thread: "0012.30:**    Enter X".
    ''' </summary>
    Private Sub SendToTrace(text As String, Optional omitTime As Boolean = False)
        ' the tracing class isn't enabled; do nothing
        If Not Enabled Then Return
        ' if the call is inside a Terminate_method and the IncludeTerminate
        ' flag isn't set, don't write anything to the trace output
        If IsFinalizationThread() And ((Options And AppTraceOptions.IncludeTerminate) = 0) Then Return
        ' we are executing in exclude mode; do nothing
        If ExcludeMode Then Return

        ' should we indent the text?
        If (Options And AppTraceOptions.IndentTrace) <> 0 Then text = Space(MethodLevel * 2) & text
        ' should we preceed the text with a ** string?
        If IsFinalizationThread() Then text = "**" & text
        ' should we preceed the text with the time since the 1st EnterMethod?
        If (Options And AppTraceOptions.ShowTime) <> 0 Then
            ' this is the TimeStamp value that is prepended to the text
            Dim timeStamp As String = Format(Timer6 - StartTime, "0000.00") & ":"
            ' if in "omitTime" mode, produce the same number of spaces and
            ' concatenate it to the rest of the text for perfect alignments
            If omitTime Then
                ' "0000.00:" is 8 characters, so untimed lines get 8 spaces and stay aligned.
                ' Longer stamps after 9999.99 seconds are matched by using the stamp's actual
                ' length.
                text = Space(timeStamp.Length) & text
            Else
                ' prepend the time stamp string before the text
                text = timeStamp & text
            End If
        End If

        ' this code invokes the OutputDebugString API to display
        ' current text, such as in DbgView.exe application
        '
        ' when using DbgView.exe outside VS 200x IDE, running in Vista or Win7
        ' you must enable "Capture Win32" and "Capture Global Win32" in the
        ' Capture menu item, otherwise no text will be displayed
        '
        ' when running under the control of Visual Studio 200x, you can see 
        ' the text in the "Debug" pane in the Output window

        OutputDebugString(text)

        ' should we write this line to a file?
        If (Options And AppTraceOptions.OmitFile) = 0 AndAlso Len(TraceFileName) > 0 Then

            SyncLock writerLock
            ' open the file if this is the first time
            If writer Is Nothing Then writer = New StreamWriter(TraceFileName, (Options And AppTraceOptions.FileAppend) <> 0)

            ' The file is created on the first line written and overwrites any existing file
            ' unless FileAppend is set. Only the write and flush are inside the Try.
            Try
                ' write to the output file
                writer.WriteLine(text)
                ' Without FastWrite every line is flushed, so the file holds all output even
                ' if Dispose is never reached.
                If (Options And AppTraceOptions.FastWrite) = 0 Then writer.Flush()
            Catch ex As Exception
                ' ignore all errors in debug tracing methods

            End Try
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Arguments are comma separated, e.g. ("a", 3) gives "a", 3 with the quotes. No arguments
    ''' gives an empty string.
    ''' </summary>
    Private Function GetParamText(ParamArray args() As Object) As String
        Dim result As String = ""
        Dim element As Object
        For Each element In args
            If Len(result) > 0 Then result &= ", "
            result &= GetValueText(element)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The order of tests matters: strings, dates and arrays are formatted before the IsNull6
    ''' and IsObject6 checks. Any exception while formatting yields an empty string.
    ''' </summary>
    Private Function GetValueText(var As Object) As String
        Try
            If TypeOf var Is String Then
                Return """" & CStr(var) & """"
            ElseIf TypeOf var Is Date Then
                Return "#" & var.ToString() & "#"
            ElseIf TypeOf var Is Array Then
                Return "{Array}"
            ElseIf IsNull6(var) Then
                Return "{Null}"
            ElseIf Not IsObject6(var) Then
                Return var.ToString()
            ElseIf var Is Nothing Then
                Return "{Nothing}"
            Else
                Return "{" & TypeName(var) & "}"
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ' is this method name a Class_Terminate, Form_Terminate, UserControl_Terminate, UserDocument_Terminate?
    Private Function IsTerminateMethod(methodName As String) As Boolean
        Return reIsTerminateMethod.IsMatch(methodName)
    End Function

    ''' <summary>
    ''' MainThread is captured when the instance is constructed, so the constructing thread
    ''' counts as the main one.
    ''' </summary>
    Friend Function IsFinalizationThread() As Boolean
        Return Not (Thread.CurrentThread Is MainThread)
    End Function

    ''' <summary>
    ''' Collecting first puts any pending finalizer tracing before the END marker. Leftover
    ''' entries only produce lines with IncludeImplicit, and MethodLevel is left as it is.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' if we are tracing object termination, make sure that any pending
        ' finalization method calls are executed now, so that tracing
        ' takes place within this pair of Enter and Exit markers
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' exit from any eventual function that was entered but not exited
        Do While FinalizeStack.Count <> 0
            TraceImplicitExit(FinalizeStack.Pop())
        Loop
        Do While CallStack.Count <> 0
            TraceImplicitExit(CallStack.Pop())
        Loop
        ' write the end marker line to the trace file
        SendToTrace("--- END   -------------------------")
        ' close the output file if opened
        If Not (writer Is Nothing) Then writer.Close()
    End Sub

End Class

''' <summary>
''' One instance per EnterMethod call. It records, at entry, whether it runs off the main thread
''' and the exclude mode to restore on exit.
''' </summary>
<VB6Object("VB6TraceLib.VB6MethodTrace")>
Public Class VB6MethodTrace
    Public Parent As VB6AppTrace
    Public MethodName As String
    Public HasExited As Boolean
    Public StackTrace As Diagnostics.StackTrace
    Public InsideFinalization As Boolean
    Public SaveExcludeMode As Boolean

    Friend Sub New(parent As VB6AppTrace, methodName As String, stackTrace As Diagnostics.StackTrace)
        Me.Parent = parent
        Me.MethodName = methodName
        Me.InsideFinalization = parent.IsFinalizationThread()
        Me.SaveExcludeMode = parent.ExcludeMode
        Me.StackTrace = stackTrace
    End Sub

    Public Sub Trace(text As String)
        ' send a message to the trace output that includes the method name
        Me.Parent.Trace(Me.MethodName & ": " & text)
    End Sub
End Class
