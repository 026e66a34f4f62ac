Option Strict On

Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms

'******************************************************************
' Class VB6ComponentWrapper
'
' This class is a base class for VB6-compatibility UserControls. It is
' also used to provide VB6-compatible serialization. Finally, VB6ComponentWrapper
' standardizes some behaviors present in the .NET control classes that
' are otherwise inconsistent.
'
<ToolboxItem(False)> _
Public MustInherit Class VB6ComponentWrapper
   Inherits VB6Component
   Implements ISupportInitialize

   Protected InnerComponent As System.ComponentModel.Component
   ''' <summary>
   ''' This starts True and is only cleared in EndInit. BeginInit does nothing, so a wrapper that
   ''' never receives EndInit keeps caching every value routed through WriteCacheProperty.
   ''' </summary>
   Protected ObjectIsInitializing As Boolean = True
   Private CachedPropertiesDict As StringDictionary(Of Object)

   Public Overridable Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

   End Sub

   '*****************************************************************
   ' EndInit

   Public Overridable Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
      ' The flag must be cleared before the replay below. Otherwise the SetProperty calls that
      ' reach WriteCacheProperty would cache the values again instead of applying them.
      ObjectIsInitializing = False

      ' apply cached properties
      If Not CachedPropertiesDict Is Nothing Then
         For Each item As KeyValuePair(Of String, Object) In CachedPropertiesDict
            SetProperty(Me, item.Key, item.Value)
         Next
         ' The cache is dropped after the replay, so a second EndInit applies nothing more.
         CachedPropertiesDict = Nothing
      End If
   End Sub

   '*****************************************************************
   ' WriteCacheProperty
   '
   ' Some properties can't be set until after all objects have been initialized.
   ' When ObjectIsInitializing = True, the VB6ComponentWrapper can choose to
   ' cache properties (where necessary) instead of assigning them immediately to
   ' one of the children.
   '
   Protected Function WriteCacheProperty(ByVal propertyName As String, ByVal propertyValue As Object) As Boolean
      If ObjectIsInitializing = True Then
         If CachedPropertiesDict Is Nothing Then
            CachedPropertiesDict = New StringDictionary(Of Object)
         End If
         CachedPropertiesDict.Add(propertyName, propertyValue)
         ' True tells the caller the value was held back and must not be applied now. False means
         ' it should be assigned directly.
         Return True
      Else
         Return False
      End If
   End Function

End Class
