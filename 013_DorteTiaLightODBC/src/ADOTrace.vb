Imports System.Reflection

Partial Public Class ADOTrace

#Region "Configuration"

  ''' <summary>
  ''' Set to True to enable trace output.
  ''' </summary>
  Public Shared Enabled As Boolean = False

  ''' <summary>
  ''' Set to True to also trace calls to other framework methods within ADOLibrary methods 
  ''' </summary>
  Public Shared IncludeInnerCalls As Boolean = True

#End Region

#Region "Variables"

  ' Variables used to handle code line breaks and keep track of multiple assignments on the same line

  ' Actual object for the trace information that has not yet been emitted
  Private Shared PendingObject As Object
  ' Actual method for the trace information that has not yet been emitted
  Private Shared PendingMethod As System.Reflection.MethodBase

#End Region

#Region "IADOLibTracer"

  ''' <summary>
  ''' Traces a given message.
  ''' </summary>
  Public Shared Sub TraceMessage(ByVal obj As Object, ByVal message As String, ByVal ParamArray args As Object())

    If Enabled Then
      String.Format(message, args)
    End If

  End Sub

  ''' <summary>
  ''' Traces a method call.
  ''' </summary>
  Public Shared Sub TraceMethod(ByVal obj As Object, ByVal ParamArray args() As Object)

    ' Passing Missing.Value tells TraceCore that no "' => " return comment is wanted.
    TraceCore(obj, Missing.Value, args)

  End Sub

  ''' <summary>
  ''' Traces a method return.
  ''' </summary>
  Public Shared Sub TraceReturn(ByVal obj As Object, ByVal returnValue As Object)

    EmitString(String.Format("  ' => {0}", GetObjectName(returnValue)), False)

  End Sub

  ''' <summary>
  ''' Trace a method call including the optionally returned value.
  ''' </summary>
  Public Shared Sub TraceMethodReturn(ByVal obj As Object, ByVal returnValue As Object, _
         ByVal ParamArray args() As Object)

    TraceCore(obj, returnValue, args)

  End Sub

#End Region

#Region "Helpers"

  ' A helper function to handle both,  the tracing of a method call and its optionally returned value

  Private Shared Sub TraceCore(ByVal obj As Object, ByVal returnValue As Object, _
           ByVal ParamArray args() As Object)

    ' While a line is built, Enabled is False, so traces raised by nested calls emit nothing. It
    ' is set back to True at the end.
    If Enabled Then

      ' Build string to emit
      Dim s As New System.Text.StringBuilder
      ' Get information about the calling method
      Dim st As New System.Diagnostics.StackTrace(1)
      ' Get calling method
      Dim mOldCaller As System.Reflection.MethodBase = st.GetFrame(1).GetMethod

      ' Check for recursive calls within the ADOLibrary
      If st.GetFrame(2).GetMethod.DeclaringType.FullName.Contains("ADOLibrary.") Then
        ' Trace recursive calls only if desired
        If IncludeInnerCalls Then
          ' Make recursive calls stand out by inserting a comment heading
          s.Insert(0, "  ' ")
        Else
          ' Make sure that no trace information is emitted
          Exit Sub
        End If
      End If

      ' Disable trace output to prevent recursive calls to AddMessageToTrace from actually 
      ' outputting any additional data.
      Enabled = False

      ' Handle creation of new objects 
      ' E.g.: Dim rs as New ADOLibrary.Recordset
      ' Get name for this object
      Dim sObjName As String = GetObjectName(obj)
      ' Get name of method call
      Dim sMethoName As String = mOldCaller.Name
      ' Get arguments supplied to the method call
      Dim sArgs As String = GetArgumentValues(sMethoName, args)

      ' Flags whether the output is supposed to show on a new line
      Dim bNewLine As Boolean = False

      ' StackTrace(1) skips TraceCore itself, so frame 1 is the traced library member and frame 2
      ' is whoever called it. Constructors arrive as ConstructorInfo, and property accessors by
      ' their get_/set_ names.
      If TypeOf mOldCaller Is System.Reflection.ConstructorInfo Then

        ' Type constructor
        '
        ' E.g.: Dim rs as New ADOLibrary.Recordset

        s.AppendFormat("Dim {0} As New {1}{2}", sObjName, obj.GetType.Name, sArgs)

      ElseIf sMethoName.StartsWith("get_") Then

        ' Attempt to read a property
        '
        ' E.g.: Debug.Write(rs.LockType)


        s.AppendFormat("Debug.WriteLine({0}.{1}{2})", sObjName, sMethoName.Substring(4), sArgs)

        ' Since property reads can be nested within other tracing calls,
        ' don't add a newline 
        bNewLine = True

      ElseIf sMethoName.StartsWith("set_") Then

        ' Attempt to write a property
        '
        ' E.g.: rs.LockType = ADOLibrary.LockTypeEnum.adLockOptimistic

        Dim obj2 As Object = args(args.Length - 1)
        ' For a setter the last argument is the assigned value and is printed after "=", while
        ' GetArgumentValues leaves it out of the index list. Setters must therefore pass at least
        ' that value argument.
        s.AppendFormat("{0}.{1}{2} = {3}", sObjName, sMethoName.Substring(4), sArgs, _
                      GetObjectName(obj2))

      Else

        ' Normal method call
        '
        ' E.g.: rs.MoveFirst()

        s.AppendFormat("{0}.{1}{2}", sObjName, sMethoName, sArgs)

        ' Only add new line when executed method does not return any value
        bNewLine = DirectCast(mOldCaller, System.Reflection.MethodInfo).ReturnType.FullName <> "System.Void"

      End If

      ' Missing.Value means no return value was supplied, as TraceMethod passes it. Nothing is a
      ' real return value and is still printed as a trailing comment.
      If (returnValue Is Nothing) OrElse TypeOf returnValue IsNot Missing Then
        ' Comment out any potentially returned values.
        s.AppendFormat("  ' => {0}", GetObjectName(returnValue))
        ' Allow further output on same line.
        bNewLine = False
      End If

      ' First emit whatever was pending
      EmitPendingNewline()

      ' Now emit the current trace
      EmitString(s.ToString, bNewLine)

      ' A non-Nothing PendingMethod makes EmitPendingNewline break the line before the next trace
      ' is written.
      If bNewLine Then
        ' Flag that we  need to emit a new line the next time we output something
        PendingObject = obj
        PendingMethod = mOldCaller
      Else
        ' Nothing is pending
        PendingObject = Nothing
        PendingMethod = Nothing
      End If

      ' Enable the further emittance of trace output
      Enabled = True

    End If

  End Sub

  ' A helper function to emit text to the output device
  
  Private Shared Sub EmitString(ByVal text As String, Optional ByVal suppressNewLine As Boolean = False)
    ' For  testing purposes add carriage return and newline if not otherwise desired
    If Enabled AndAlso Not suppressNewLine Then text &= vbCrLf
  End Sub

  ' A helper function to emit a newline

  Private Shared Sub EmitPendingNewline()

    ' Only PendingMethod is tested, since PendingObject is always set and cleared together with
    ' it.
    If (PendingMethod IsNot Nothing) Then
      EmitString("")
      ' No pending method exists anymore
      PendingMethod = Nothing
      PendingObject = Nothing
    End If

  End Sub

  ' A helper function to get an identifier for the given object for use in the trace output
  
  Private Shared Function GetObjectID(ByVal obj As Object) As String
    ' obj must derive from ADOElementBase, or DirectCast throws InvalidCastException.
    Return DirectCast(obj, ADOElementBase).ID.ToString()
  End Function

  ' A helper function to extract the arguments for the method currently executed

  Private Shared Function GetArgumentValues(ByVal methodName As String, _
          ByVal args() As Object) As String

    ' Names not matching ADOHelpers.reGetSet always get parentheses, even with zero arguments.
    ' Matching names get them only when numArgs > 0.
    Dim b As Boolean = Not ADOHelpers.reGetSet.IsMatch(methodName)

    ' Get number of relevant arguments
    Dim numArgs As Integer = args.Length
    ' E.g. set_ with args (i, v) gives numArgs 1 and prints "(i)", with v shown after "=".
    If methodName.StartsWith("set_") Then
      ' Also ignore potential value argument
      numArgs -= 1
    End If

    ' Assemble output
    Dim s As New System.Text.StringBuilder

    If b OrElse (numArgs > 0) Then s.Append("(")

    For i As Integer = 0 To numArgs - 1

      If i > 0 Then s.Append(", ")

      Dim arg As Object = args(i)

      s.Append(GetObjectName(arg))

    Next

    If b OrElse (numArgs > 0) Then s.Append(")")

    Return s.ToString

  End Function

#End Region

End Class
