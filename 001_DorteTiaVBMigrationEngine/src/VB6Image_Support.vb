' Writes a non-empty Picture property of image controls back through SetProperty, leaves an empty
' or missing one unchanged, and returns no extra components.
Imports DorteTia.VB6Library

<VB6ControlSupport(GetType(VB6Image))> _
Public Class VB6Image_Support
   Inherits VB6ControlSupportBase

   Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
      Dim comp As VBComponent = info.Component
      Dim picture As String = comp.GetPropertyValue("Picture", "")

      If picture.Length > 0 Then
         comp.SetProperty("Picture", picture)
      End If

      Return Nothing
   End Function

End Class
