' Emits one statement that sets a flat scroll bar's Orientation from its stored value, in VB or C#
' syntax.
Imports DorteTia.VB6Library

<VB6ControlSupport(GetType(VB6FlatScrollBar))> _
Public Class VB6FlatScrollBar_Support
   Inherits VB6ControlSupportBase

   Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
      Dim comp As VBComponent = info.Component
      Dim code As String = "§t§t§0.Orientation = MSComCtl2.OrientationConstants."
      ' Even values, including the default 0, give vertical and odd values give horizontal. For
      ' example, 3 Mod 2 = 1 selects cc2OrientationHorizontal.
      If comp.GetPropertyValue("Orientation", 0) Mod 2 = 0 Then
         code = code & "cc2OrientationVertical"
      Else
         code = code & "cc2OrientationHorizontal"
      End If
      ' C# output uses CompRefCS and adds a semicolon.
      If Not info.UseCSharp Then
         Return OutputCode.FormatCode(code & "§n", info.CompRef)
      Else
         Return OutputCode.FormatCode(code & ";§n", info.CompRefCS)
      End If
   End Function

End Class
