' Adjusts a DTPicker's parsed properties. Format is replaced by its dumped value when one exists,
' and a nonzero DateIsNull becomes Checked = False.
Imports DorteTia.VB6Library

<VB6ControlSupport(GetType(VB6DTPicker))> _
Public Class VB6DTPicker_Support
   Inherits VB6ControlSupportBase

   Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
      Dim comp As VBComponent = info.Component

      ' Removed first so that the Add below meets no existing key. If no dumped value exists,
      ' Format stays absent.
      comp.RemoveProperty("Format")
      Dim formatValue As Object = ResourceUtils.GetDumpedProperty(comp, "Format")
      If formatValue IsNot Nothing Then
         comp.Properties.Add("Format", formatValue)
      End If

      If comp.GetPropertyValue("DateIsNull", 0) <> 0 Then
         comp.Properties.Add("Checked", False)
         comp.RemoveProperty("DateIsNull")
      End If

      Return Nothing
   End Function

End Class
