Imports DorteTia.VB6Library
Imports System.Windows.Forms

<VB6ControlSupport(GetType(VB6Frame))> _
<VB6ControlSupport(GetType(VB6WLFrame))> _
Public Class VB6Frame_Support
   Inherits VB6ControlSupportBase

   Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
      Dim comp As VBComponent = info.Component

      ' Determine if need to use NoBorder version to avoid a problem in 
      ' the Visual Basic Designer
      Dim noBorder As Boolean = (comp.NetType Is GetType(VB6Frame) AndAlso comp.GetPropertyValue("BorderStyle", 1) = 0) OrElse _
         (comp.NetType Is GetType(VB6WLFrame) AndAlso comp.GetPropertyValue("BorderStyle", 0) = 0)

      ' if not, check if the first array element uses noborder
      Dim typeNameNoBorder As String = comp.NetTypeName & "NoBorder"
      ' For an array element, the first element decides, so all elements share one type:
      ' borderless unless it has a nonzero BorderStyle and is not already the NoBorder type.
      ' Outside an array, the result from the frame's own type and BorderStyle stands.
      Dim firstControl As VBComponent = info.FindFirstArrayComponent()
      If Not firstControl Is Nothing Then
         noBorder = Not (firstControl.GetPropertyValue("BorderStyle", 1) <> 0 AndAlso _
                     (String.IsNullOrEmpty(firstControl.NetTypeName) OrElse firstControl.NetTypeName <> typeNameNoBorder))

      End If
      If noBorder Then comp.NetTypeName = typeNameNoBorder

      ' Remove border style / get converted in the code above
      comp.RemoveProperty("BorderStyle")

      Return Nothing
   End Function
End Class
