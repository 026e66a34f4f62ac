' Raises classic VB6 runtime errors through Err.Raise, each with its standard error number and
' default text, and shows a fatal-error message box for unhandled exceptions. Each raising helper
' uses its default text only when the caller passes Nothing, so an empty string is raised exactly
' as given. UnsupportedMember can be switched off by design mode and by a configuration flag, and
' CheckSupportedValue reaches it only when a value differs from the supported one.
' UnhandledExceptionHandler matches the UnhandledExceptionEventHandler signature and does nothing
' while a debugger is attached or when fatal-error logging is disabled.
Option Explicit On

Imports System.Runtime.CompilerServices
Imports CA = DorteTia
Imports RT = System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic


''' <summary>
''' Every member is Shared, so callers use the class without creating an instance.
''' </summary>
Public Class VB6Errors

   ' -----------------------------------------------------------------------------------------
   '
   ' Event handlers
   '
   ' -----------------------------------------------------------------------------------------

   '*******************************************************************************************
   '* Handles an unhandled exception, ensuring the display of an error message
   '*******************************************************************************************

   Friend Shared Sub UnhandledExceptionHandler(sender As Object, e As UnhandledExceptionEventArgs)

      ' Follow VB6/VBA behavior when debugger not attached.

      If Not Debugger.IsAttached Then
         ' With fatal-error logging disabled in configuration, the handler shows nothing at all.
         If Not VB6Config.LogFatalErrors Then Return
         Dim msg As String = "(unmanaged exception: unable to provide details)"
         ' ExceptionObject need not derive from Exception, and in that case TryCast yields Nothing
         ' and the placeholder text is kept.
         Dim ex As Exception = TryCast(e.ExceptionObject, Exception)
         ' Only the stack trace is shown, not the exception's message or type name.
         If Not ex Is Nothing Then msg = ex.StackTrace
         ' The {0} placeholder is used twice, so two carriage returns leave a blank line between
         ' the heading and the trace.
         msg = String.Format("The application has encountered a fatal error.{0}{0}{1}", ControlChars.Cr, msg)
         Dim rc As MsgBoxResult = VB6Methods.MsgBox6(msg, vbCritical, "Fatal error")
      End If

   End Sub

   ' -----------------------------------------------------------------------------------------
   '
   ' Error handling
   '
   ' -----------------------------------------------------------------------------------------

   ''' <summary>
   ''' Raises an error indicating that the member is unsupported
   ''' </summary>
   ''' 
   ''' <param name="obj">The object</param>
   ''' <param name="message">An optional message to be used instead of default</param>

   Public Shared Sub UnsupportedMember(obj As Object, Optional message As String = Nothing)

      ' In design mode the call returns without raising, whatever the configuration says.
      If VB6Utils.IsDesignMode Then Return
      ' When configuration turns this flag off, calls to unsupported members pass silently.
      If Not VB6Config.ThrowOnUnsupportedMembers Then Return
      If message Is Nothing Then
         message = "Unsupported member"
      ElseIf Not message.Contains(" ") Then
         message = "Unsupported member: " & message
      End If
      ' Number 999 sets this error apart from the standard runtime numbers raised by the helpers
      ' below, and Source is left as Nothing.
      Err.Raise(999, Nothing, message)

   End Sub

   ''' <summary>
   ''' Raises an error indicating that the member is unsupported
   ''' </summary>
   ''' 
   ''' <param name="obj">The object</param>
   ''' <param name="value">The value passed by the caller</param>
   ''' <param name="validValue">The value supported by the class</param>
   ''' <param name="message">A message to be used instead of default</param>

   Public Shared Sub CheckSupportedValue(
                     obj As Object, value As Object, validValue As Object, message As String)

      ' Object.Equals treats two Nothing values as equal and compares boxed values by both type
      ' and value. So a value of Integer 1 does not match a validValue of Long 1, and the error is
      ' raised.
      If Not Object.Equals(value, validValue) Then
         UnsupportedMember(obj, message)
      End If

   End Sub

   ''' <summary>
   ''' As in every helper below, only Nothing gets the default text, and the number matches the VB6
   ''' runtime code that callers may test through Err.Number.
   ''' </summary>
   Public Shared Sub InvalidProcedureCall(Optional msg As String = Nothing)
      If msg Is Nothing Then
         msg = "Invalid procedure call or argument"
      End If
      Err.Raise(5, Nothing, msg)
   End Sub

   Public Shared Sub Overflow(Optional msg As String = Nothing)
      If msg Is Nothing Then
         msg = "Overflow"
      End If
      Err.Raise(6, Nothing, msg)
   End Sub

   Public Shared Sub OutOfMemory(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Out of memory"
      End If
      Err.Raise(7, Nothing, message)
   End Sub

   Public Shared Sub SubscriptOutOfRange(Optional msg As String = Nothing)
      If msg Is Nothing Then
         msg = "Subscript out of range"
      End If
      Err.Raise(9, Nothing, msg)
   End Sub

   ''' <summary>
   ''' Error 11 is raised explicitly here. The caller decides when a zero divisor applies, and
   ''' nothing in this class checks any operands.
   ''' </summary>
   Public Shared Sub DivisionByZero(Optional msg As String = Nothing)
      If msg Is Nothing Then
         msg = "Division by zero"
      End If
      Err.Raise(11, Nothing, msg)
   End Sub

   Public Shared Sub TypeMismatch(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Type mismatch"
      End If
      Err.Raise(13, Nothing, message)
   End Sub

   Public Shared Sub FileNotFound(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "File not found"
      End If
      Err.Raise(53, Nothing, message)
   End Sub

   Public Shared Sub BadFileMode(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Bad file mode"
      End If
      Err.Raise(54, Nothing, message)
   End Sub

   Public Shared Sub FileAlreadyExists(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "File already exists"
      End If
      Err.Raise(58, Nothing, message)
   End Sub

   Public Shared Sub TooManyFiles(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Too many files"
      End If
      Err.Raise(67, Nothing, message)
   End Sub

   Public Shared Sub DeviceUnavailable(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Device unavailable"
      End If
      Err.Raise(68, Nothing, message)
   End Sub

   Public Shared Sub PathNotFound(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Path not found"
      End If
      Err.Raise(76, Nothing, message)
   End Sub

   ''' <summary>
   ''' Error 91 is the VB6 code for an unset object reference, not a .NET exception type.
   ''' </summary>
   Public Shared Sub NullReference(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Object variable or With block variable not set"
      End If
      Err.Raise(91, Nothing, message)
   End Sub

   Public Shared Sub InvalidUseOfNull(Optional msg As String = Nothing)
      If msg Is Nothing Then
         msg = "Invalid use of Null"
      End If
      Err.Raise(94, Nothing, msg)
   End Sub

   ''' <summary>
   ''' Error 361 covers failures both to load and to unload an object, as the default text states.
   ''' </summary>
   Public Shared Sub CantUnload(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Can't load or unload this object"
      End If
      Err.Raise(361, Nothing, message)
   End Sub

   ''' <summary>
   ''' Error 380 is the code for a property assignment that is rejected. Error 381, in the next
   ''' helper, is the separate code for a bad index into a property array.
   ''' </summary>
   Public Shared Sub InvalidPropertyValue(Optional msg As String = Nothing)
      If msg Is Nothing Then
         msg = "Invalid property value"
      End If
      Err.Raise(380, Nothing, msg)
   End Sub

   Public Shared Sub InvalidPropertyArrayIndex(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Invalid property array index"
      End If
      Err.Raise(381, Nothing, message)
   End Sub

   Public Shared Sub ReadOnlyProperty(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Property is read-only"
      End If
      Err.Raise(383, Nothing, message)
   End Sub

   Public Shared Sub ObjectRequired(Optional msg As String = Nothing)
      If msg Is Nothing Then
         msg = "Object required"
      End If
      Err.Raise(424, Nothing, msg)
   End Sub

   ''' <summary>
   ''' Error 438 is the code for a member that an object does not expose, which differs from
   ''' UnsupportedMember's configurable error 999.
   ''' </summary>
   Public Shared Sub ObjectDoesntSupportPropertyOrMethod(Optional message As String = Nothing)
      If message Is Nothing Then
         message = "Object doesn't support this property or method"
      End If
      Err.Raise(438, Nothing, message)
   End Sub

End Class
