' Resizes the Picture bitmap of VB6CommandButton and VB6WLCommand controls to a square of
' ButtonImageSize on each side before code generation. It generates no property code of its own.
Imports DorteTia.VB6Library
Imports System.Drawing
Imports System.Windows.Forms

<VB6ControlSupport(GetType(VB6CommandButton))> _
<VB6ControlSupport(GetType(VB6WLCommand))> _
Public Class VB6CommandButton_Support
   Inherits VB6ControlSupportBase

   Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
      Dim imageSize As Integer = DorteTia.VB6Library.DebugHelpers.ButtonImageSize
      Dim fileBytes() As Byte = Nothing
      fileBytes = info.Component.GetPropertyValue("Picture", fileBytes)
      ' The bytes stay as they are when there is no Picture or when the size is zero or less.
      If fileBytes IsNot Nothing AndAlso imageSize > 0 Then
         fileBytes = TranslateHelpers.ResizeBitmapResource(fileBytes, _
                  New Size(imageSize, imageSize))
         info.Component.SetProperty("Picture", fileBytes)
      End If
      Return Nothing
   End Function
End Class
