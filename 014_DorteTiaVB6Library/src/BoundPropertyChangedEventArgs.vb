Option Strict On
'******************************************************************
' BoundPropertyChangedEventArgs
'
' This class is used within VB classes that implement IPropertyBindable.
'
Public Class BoundPropertyChangedEventArgs
   Inherits EventArgs

   ''' <summary>
   ''' Assigned once in the constructor and never checked, so it can be Nothing or empty.
   ''' </summary>
   Public ReadOnly PropertyName As String ' Property name

   ' Create a BoundPropertyChangedEventArgs class.

   Public Sub New(ByVal propertyName As String)
      MyBase.New()
      Me.PropertyName = propertyName
   End Sub
End Class
