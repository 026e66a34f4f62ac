Option Strict On
Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' Subclasses an existing window handle and raises CallBackProc for each message it receives,
''' before the default processing runs.
''' </summary>
Public Class WindowSubclasser
   Inherits NativeWindow
   Implements IDisposable

   Public Event CallBackProc(ByRef m As Message)

   Public Sub New(ByVal handle As IntPtr)
      MyBase.New()
      AssignHandle(handle)
   End Sub

   Protected Overrides Sub WndProc(ByRef m As Message)
      ' The message is passed by reference, so any change a handler makes to m is what the base
      ' window procedure then processes.
      RaiseEvent CallBackProc(m)
      MyBase.WndProc(m)
   End Sub

   Private disposedValue As Boolean = False        ' To detect redundant calls

   ' IDisposable
   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' ReleaseHandle runs only on the first Dispose; any later call just sets the flag again.
      If Not Me.disposedValue Then
         ReleaseHandle()
      End If
      Me.disposedValue = True
   End Sub

#Region " IDisposable Support "
   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub
#End Region

End Class
