Imports DorteTia.VB6Library
Imports System.Windows.Forms

<VB6ControlSupport(GetType(VB6Form))> _
<VB6ControlSupport(GetType(VB6MdiForm))> _
Public Class VB6Form_Support
   Inherits VB6ControlSupportBase

   Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
      Dim comp As VBComponent = info.Component

      ' have menu?
      Dim menuComp As VBComponent = comp.GetMenuComponent()
      ' A form with a menu gets MainMenuStrip and a DeltaTop of 24, which ProcessClientSize adds
      ' to the client height.
      If Not menuComp Is Nothing Then
         ' add the MainMenuStrip property
         comp.Properties.Add("MainMenuStrip", menuComp)

         ' ***** adjust the form's Top to reserve the room occupied by the menuComp
         comp.DeltaTop = 24
      End If

      ' add the form's font if specified in the Pragma collection
      If Not info.Pragmas Is Nothing AndAlso Not comp.Properties.ContainsKey("Font.Name") Then
         Dim formFontPragma As VBPragma = info.Pragmas.Search("formfont")
         If Not formFontPragma Is Nothing Then
            comp.Properties.Add("Font.Name", formFontPragma.Arguments(0))
            If formFontPragma.Arguments.Length >= 2 Then comp.Properties.Add("Font.Size", formFontPragma.Arguments(1))
         End If
      End If

      ' add StartupPosition property (not inherited in VB.NET)
      If Not comp.Properties.ContainsKey("StartUpPosition") Then comp.Properties.Add("StartUpPosition", 0)

      ' some properties might be discarded
      If comp.GetPropertyValue(Of String)("LinkTopic", "").Length > 0 AndAlso comp.GetPropertyValue("LinkMode", 0) = 0 Then
         ' LinkTopic is dropped only when LinkMode is 0.
         comp.Properties.Remove("LinkTopic")
      End If

      Return Nothing
   End Function

   Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
      Dim code As String = ProcessClientSize(info)
      ProcessScaleMode(info)

      Return code
   End Function

End Class
