' Turns property data read from VB6 controls into Windows Forms components and emits the
' designer-style initialization code that wires them together, in VB or C#. Each support class is
' tied to one or more VB6 control types through a VB6ControlSupport attribute. ParseProperties
' runs first: it rewrites or removes the component's properties and can return extra components
' such as ToolStrip items or TabPages. GeneratePropertyCode then emits code lines that refer to
' those extra components by the same name patterns, so the two steps must stay in step. Everything
' here is compiled only when the VBC symbol is not defined.
#If Not VBC Then
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.MSComctlLib


''' <summary>
''' Maps a VB6 Toolbar onto a companion ToolStrip named "&lt;NetName&gt;_Control" plus one ToolStrip
''' item per VB6 button, and one menu item per dropdown button menu.
''' </summary>
<VB6ControlSupport(GetType(VB6Toolbar))> _
Public Class VB6Toolbar_Support : Inherits VB6ControlSupportBase

#Region "Overridable Methods"

  ''' <summary>
  ''' Returns the ToolStrip first, then each button in index order, with each dropdown button
  ''' followed directly by its menu items. The original component keeps only the properties that are
  ''' not moved to the ToolStrip.
  ''' </summary>
  Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()

    Dim comp As VBComponent = info.Component
    Dim list As New List(Of VBComponent)

    ' Create Additional ToolStip Control

    Dim tbcompName As String = comp.NetName & "_Control"
    ' The ToolStrip is created in the toolbar's container, but the buttons and menus below are
    ' created under comp.Parent.
    Dim tbcomp As New VBComponent(tbcompName, GetType(System.Windows.Forms.ToolStrip), comp.Container)
    tbcomp.TypeName = "MSComctlLib.Toolbar"
    list.Add(tbcomp)

    ' The original component holds the companion reference. The emitted code later assigns it
    ' through the "_Control" name.
    comp.CompanionComponent = tbcomp
    comp.MoveChildComponentsToContainer()

    ' Get common control properties.

    Dim unassignedProp As New Object()

    ' Each listed property that is present is copied to the ToolStrip. Wrappable is renamed
    ' CanOverflow and ToolTips is renamed ShowItemToolTips. Every copied property is then removed
    ' from the original, except Left and Top, which stay for positioning.
    Dim commonProps() As String = {"Left", "Top", "Width", "Height", _
                                   "Font.Name", "Font.Size", "Font.Charset", "Font.Weight", "Font.Underline", "Font.Italic", "Font.Strikethrough", _
                                   "BackColor", "CausesValidation", "Enabled", "ForeColor", "TabIndex", "TabStop", "Tag", "Visible", _
                                   "ToolTipText", "ToolTips", "Wrappable"}

    Dim commonProp, tbcommonProp As String
    For Each commonProp In commonProps
      If comp.Properties.ContainsKey(commonProp) Then
        tbcommonProp = commonProp
        Select Case tbcommonProp
          Case "Wrappable" : tbcommonProp = "CanOverflow"
          Case "ToolTips" : tbcommonProp = "ShowItemToolTips"
        End Select
        tbcomp.Properties.Add(tbcommonProp, comp.GetPropertyValue(Of Object)(commonProp, unassignedProp))
        Select Case commonProp
          Case "Left", "Top" ' Don't remove this property. It will be used to position the control.
          Case Else : comp.RemoveProperty(commonProp)
        End Select
      End If
    Next

    ' Map control specific properties.

    Dim AllowCustomize As String = comp.GetPropertyValue(Of String)("AllowCustomize", "-1")
    ' The default is "-1", so a missing AllowCustomize gives CBool("-1") = True and item
    ' reordering stays enabled. A value of "0" turns it off.
    tbcomp.Properties.Add("AllowItemReorder", CBool(AllowCustomize))

    ' The locals keep the unscaled values, and only the stored properties are divided. For
    ' example, the default width 609 is stored as 609 / 1.765 ≈ 345.0, but the per-button sizes
    ' below still start from 609 and 953.
    Dim ButtonWidth As Single = comp.GetPropertyValue(Of Single)("ButtonWidth", 609)
    Dim ButtonHeight As Single = comp.GetPropertyValue(Of Single)("ButtonHeight", 953)
    comp.SetProperty("ButtonWidth", ButtonWidth / 1.765F)
    comp.SetProperty("ButtonHeight", ButtonHeight / 1.765F)

    Dim TextAlignment As ToolbarTextAlignConstants = comp.GetPropertyValue(Of ToolbarTextAlignConstants)("TextAlignment", ToolbarTextAlignConstants.tbrTextAlignBottom)

    Dim ImageListName As String = comp.GetPropertyValue(Of String)("ImageList", "")
    If ImageListName.Length > 0 Then
      ' The value stored is a code expression, "<net name>.ImageList", rather than an object.
      tbcomp.Properties.Add("ImageList", VBComponent.GetNetControlName(ImageListName) & ".ImageList")
    End If
    ' The image list component is looked up even when no name was given. GetImageIndex below
    ' receives whatever this returns.
    Dim ImageListComp As VBComponent = info.RootComponent.GetChildComponent(ImageListName, False)

    ' "0" through "4" index into None, Top, Bottom, Left and Right. Any other value leaves Dock
    ' unset.
    Dim Align As String = comp.GetPropertyValue(Of String)("Align", "0")
    Select Case Align
      Case "0", "1", "2", "3", "4"
        Dim aligns() As System.Windows.Forms.DockStyle = {System.Windows.Forms.DockStyle.None, System.Windows.Forms.DockStyle.Top, System.Windows.Forms.DockStyle.Bottom, System.Windows.Forms.DockStyle.Left, System.Windows.Forms.DockStyle.Right}
        tbcomp.Properties.Add("Dock", aligns(CInt(Align)))
    End Select

    Dim count As Integer = comp.GetPropertyValue(Of Integer)("Buttons.NumButtons", 0)

    ' Buttons And Separators

    For ndx As Integer = 1 To count
      ' The "§0" placeholder is replaced by the index, giving a key prefix such as
      ' "Buttons.Button3.".
      Dim Prefix As String = OutputCode.FormatString("Buttons.Button§0.", ndx)
      Dim Additional As String = ""

      Dim Key As String = Prefix & "Style"
      Dim ButtonStyle As ButtonStyleConstants = comp.GetPropertyValue(Of ButtonStyleConstants)(Key, ButtonStyleConstants.tbrDefault)

      Dim NetButtonType As Type
      ' Separator, dropdown and placeholder styles get their own item types. Every other style,
      ' including default, becomes a plain ToolStripButton.
      Select Case ButtonStyle
        Case ButtonStyleConstants.tbrSeparator : NetButtonType = GetType(System.Windows.Forms.ToolStripSeparator)
        Case ButtonStyleConstants.tbrDropdown : NetButtonType = GetType(System.Windows.Forms.ToolStripDropDownButton)
        Case ButtonStyleConstants.tbrPlaceholder : NetButtonType = GetType(System.Windows.Forms.ToolStripLabel)
        Case Else : NetButtonType = GetType(System.Windows.Forms.ToolStripButton)
      End Select

      ' Create Buttons.

      Dim buttonName As String = OutputCode.FormatString("§0_Button§1", comp.NetName, ndx)
      Dim button As New VBComponent(buttonName, NetButtonType, comp.Parent)
      button.TypeName = "MSComctlLib.Button"
      button.NetWrapperType = GetType(VB6Button)
      list.Add(button)

      ' The variable Align is reused here as a general string buffer. Key, ImageKey, Style, Tag
      ' and Description are packed into one Tag string through GetTagPropertyText.
      Key = Prefix & "Key"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      Additional &= VB6Utils.GetTagPropertyText("Key", Align, "")

      Key = Prefix & "ImageKey"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      Additional &= VB6Utils.GetTagPropertyText("ImageKey", Align, "")

      Key = Prefix & "Style"
      Align = comp.GetPropertyValue(Of String)(Key, "0")
      Additional &= VB6Utils.GetTagPropertyText("Style", Align, "0")

      Key = Prefix & "Object.Tag"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      Additional &= VB6Utils.GetTagPropertyText("Tag", Align, "")

      Key = Prefix & "Description"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      Additional &= VB6Utils.GetTagPropertyText("Description", Align, "")

      ' Tag is set only when at least one of the packed values produced text.
      If Additional.Length > 0 Then button.Properties.Add("Tag", Additional)

      Key = Prefix & "ImageIndex"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      ' When no explicit ImageIndex is given, an index is resolved from ImageKey through the image
      ' list component.
      If Align.Length = 0 Then
        Align = VBComponent.GetImageIndex(ImageListComp, comp.GetPropertyValue(Of String)(Prefix & "ImageKey", ""))
      End If
      If Align.Length > 0 AndAlso IsNumeric(Align) Then
        ' This converts a 1-based index to 0-based, so "3" becomes 2. Empty or non-numeric results
        ' set no ImageIndex.
        button.Properties.Add("ImageIndex", CInt(Align) - 1)
      End If

      Key = Prefix & "Caption"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      ' Captions are dropped for separators and placeholders.
      If Align.Length > 0 AndAlso ButtonStyle <> ButtonStyleConstants.tbrPlaceholder AndAlso ButtonStyle <> ButtonStyleConstants.tbrSeparator Then
        button.Properties.Add("Text", Align)
      End If

      Key = Prefix & "Object.ToolTipText"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      If Align.Length > 0 Then
        button.Properties.Add("ToolTipText", Align)
      End If

      Key = Prefix & "Enabled"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      ' Enabled and Visible are written only when explicitly "0". Any other value leaves the .NET
      ' default in place.
      If Align = "0" Then button.Properties.Add("Enabled", "0")

      Key = Prefix & "Visible"
      Align = comp.GetPropertyValue(Of String)(Key, "")
      If Align = "0" Then button.Properties.Add("Visible", "0")

      button.Properties.Add("AutoSize", False)

      Key = Prefix & "Object.Width"
      ' The default width is the unscaled toolbar ButtonWidth, so 609 becomes "609" and then
      ' CInt(609 / 26.4583) = 23.
      Align = comp.GetPropertyValue(Of String)(Key, ButtonWidth.ToString)
      ' Separators always use "180", giving CInt(180 / 26.4583) = 7. A dropdown adds 9 * 26.4583
      ' before dividing. For example, "1000" becomes "1238.1247", CInt gives 1238, and 1238 /
      ' 26.4583 ≈ 46.8 rounds to 47.
      If ButtonStyle = ButtonStyleConstants.tbrSeparator Then
        Align = "180"
      ElseIf ButtonStyle = ButtonStyleConstants.tbrDropdown Then
        Align = (CInt(Align) + 9 * 26.4583).ToString
      End If
      button.Properties.Add("Width", CInt(CInt(Align) / 26.4583))

      ' Every button gets the toolbar height. With the default 953, that is CInt(953 / 26.4583) =
      ' 36.
      button.Properties.Add("Height", CInt(ButtonHeight / 26.4583))

      ' Bottom text alignment selects 1 for TextImageRelation and 512 for TextAlign. Any other
      ' alignment selects 4 and 64.
      Align = Functions.IIF(Of String)(TextAlignment = ToolbarTextAlignConstants.tbrTextAlignBottom, "1", "4")
      button.Properties.Add("TextImageRelation", CInt(Align))

      Align = Functions.IIF(Of String)(TextAlignment = ToolbarTextAlignConstants.tbrTextAlignBottom, "512", "64")
      button.Properties.Add("TextAlign", CInt(Align))

      button.Properties.Add("ImageScaling", 0)

      ' Only plain buttons take CheckState and Checked. Checked is set only when Value is exactly
      ' "1".
      If NetButtonType Is GetType(System.Windows.Forms.ToolStripButton) Then
        Key = Prefix & "MixedState"
        If comp.GetPropertyValue(Of Boolean)(Key, False) Then
          button.Properties.Add("CheckState", "2")
        End If

        Key = Prefix & "Value"
        If comp.GetPropertyValue(Of String)(Key, "0") = "1" Then
          button.Properties.Add("Checked", True)
        End If
      End If

      If NetButtonType Is GetType(System.Windows.Forms.ToolStripDropDownButton) Then
        ' NumButtonMenus is stored on the button so that VB6Button_Support.GeneratePropertyCode
        ' knows how many "_MenuItem" names to list.
        Dim menuCount As Integer = comp.GetPropertyValue(Of Integer)(Prefix & "ButtonMenus.NumButtonMenus", 0)
        button.Properties.Add("NumButtonMenus", menuCount)

        For menuNdx As Integer = 1 To menuCount
          ' Menu names extend the button name, for example "<button>_MenuItem2", which is the
          ' pattern VB6Button_Support emits.
          Dim menuName As String = OutputCode.FormatString("§0_MenuItem§1", buttonName, menuNdx)
          Dim menu As New VBComponent(menuName, GetType(System.Windows.Forms.ToolStripMenuItem), comp.Parent)
          menu.TypeName = "MSComctlLib.ButtonMenu"
          list.Add(menu)

          Dim MenuPrefix As String = Prefix & OutputCode.FormatString("ButtonMenus.ButtonMenu§0.", menuNdx)
          Dim Additional2 As String = ""

          Key = MenuPrefix & "Text"
          Align = comp.GetPropertyValue(Of String)(Key, "")
          ' Text is added even when empty, unlike the button Caption.
          menu.Properties.Add("Text", Align)

          Key = MenuPrefix & "Key"
          Align = comp.GetPropertyValue(Of String)(Key, "")
          Additional2 &= VB6Utils.GetTagPropertyText("Key", Align, "")

          Key = MenuPrefix & "Object.Tag"
          Align = comp.GetPropertyValue(Of String)(Key, "")
          Additional2 &= VB6Utils.GetTagPropertyText("Tag", Align, "")

          If Additional2.Length > 0 Then menu.Properties.Add("Tag", Additional2)

          Key = MenuPrefix & "Enabled"
          Align = comp.GetPropertyValue(Of String)(Key, "1")
          ' A hidden menu is expressed through Available = False, not Visible.
          If Align = "0" Then menu.Properties.Add("Enabled", False)

          Key = MenuPrefix & "Object.Visible"
          Align = comp.GetPropertyValue(Of String)(Key, "1")
          If Align = "0" Then menu.Properties.Add("Available", False)
        Next
      End If
    Next

    Return list.ToArray
  End Function

  ''' <summary>
  ''' This sets the toolbar's size and ToolStrip link, then adds every button to the ToolStrip in
  ''' index order. For example, a count of 3 emits "{X_Button1, X_Button2, X_Button3})", where X is
  ''' compRef. When there are no buttons, no AddRange line is written.
  ''' </summary>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    If info.UseCSharp Then Return GeneratePropertyCodeCS(info)
    Dim code As String

    Dim comp As VBComponent = info.Component
    Dim compRef As String = info.CompRef
    Dim compRef2 As String = compRef & "_Control"
    Dim ImageListName As String = VBComponent.GetNetControlName(comp.GetPropertyValue(Of String)("ImageList", ""))

    Dim size As String = OutputCode.FormatCode("§t§t§0.Size = New System.Drawing.Size(2, 2)§n", compRef)
    code = size & OutputCode.FormatString("§t§t§0.ToolStrip = §1§n", compRef, compRef2)

    Dim count As Integer = comp.GetPropertyValue(Of Integer)("Buttons.NumButtons", 0)
    If count > 0 Then
      code &= OutputCode.FormatString("§t§t§0.Items.AddRange(New System.Windows.Forms.ToolStripItem() {", compRef2)

      For buttonNdx As Integer = 1 To count
        If buttonNdx > 1 Then code &= ", "
        code &= OutputCode.FormatString("§0_Button§1", compRef, buttonNdx)
      Next buttonNdx

      code &= OutputCode.FormatString("})§n")
    End If

    Return code
  End Function

  ''' <summary>
  ''' This is the C# counterpart of GeneratePropertyCode. It uses CompRefCS, "new", array brackets
  ''' and semicolons, but follows the same naming and order.
  ''' </summary>
  Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String
    Dim code As String

    Dim comp As VBComponent = info.Component
    Dim compRef As String = info.CompRefCS
    Dim compRef2 As String = compRef & "_Control"
    Dim ImageListName As String = VBComponent.GetNetControlName(comp.GetPropertyValue(Of String)("ImageList", ""))

    Dim size As String = OutputCode.FormatCode("§t§t§0.Size = new System.Drawing.Size(2, 2);§n", compRef)
    code = size & OutputCode.FormatString("§t§t§0.ToolStrip = §1;§n", compRef, compRef2)

    Dim count As Integer = comp.GetPropertyValue(Of Integer)("Buttons.NumButtons", 0)
    If count > 0 Then
      code &= OutputCode.FormatString("§t§t§0.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {", compRef2)

      For buttonNdx As Integer = 1 To count
        If buttonNdx > 1 Then code &= ", "
        code &= OutputCode.FormatString("§0_Button§1", compRef, buttonNdx)
      Next buttonNdx

      code &= OutputCode.FormatString("});§n")
    End If

    Return code
  End Function

#End Region

End Class


''' <summary>
''' Emits per-item code for toolbar buttons created by VB6Toolbar_Support: a quoted tooltip, and the
''' dropdown menu items counted in NumButtonMenus.
''' </summary>
<VB6ControlSupport(GetType(VB6Button))> _
Public Class VB6Button_Support : Inherits VB6ControlSupportBase

#Region "Overridable Methods"

  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    If info.UseCSharp Then Return GeneratePropertyCodeCS(info)
    Dim code As String

    Dim comp As VBComponent = info.Component
    Dim compRef As String = info.CompRef
    code = ""

    Dim tooltip As String = comp.GetPropertyValue(Of String)("ToolTipText", "")
    If tooltip.Length > 0 Then
      code &= OutputCode.FormatString("§t§t§0.ToolTipText = §1§n", compRef, TranslateHelpers.EmbedInQuotes(tooltip, False))
    End If

    ' The count comes from the NumButtonMenus property that the toolbar's ParseProperties added.
    ' It is 0 for non-dropdown buttons, so no AddRange line is written for them.
    Dim menuCount As Integer = comp.GetPropertyValue(Of Integer)("NumButtonMenus", 0)
    If menuCount > 0 Then
      code &= OutputCode.FormatString("§t§t§0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {", compRef)

      For menuNdx As Integer = 1 To menuCount
        If menuNdx > 1 Then code &= ", "
        code &= OutputCode.FormatString("§0_MenuItem§1", compRef, menuNdx)
      Next menuNdx

      code &= OutputCode.FormatString("})§n")
    End If

    Return code
  End Function

  ''' <summary>
  ''' This is the C# form of GeneratePropertyCode, with the same checks and item names.
  ''' </summary>
  Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String
    Dim code As String

    Dim comp As VBComponent = info.Component
    Dim compRef As String = info.CompRefCS
    code = ""

    Dim tooltip As String = comp.GetPropertyValue(Of String)("ToolTipText", "")
    If tooltip.Length > 0 Then
      code &= OutputCode.FormatString("§t§t§0.ToolTipText = §1;§n", compRef, TranslateHelpers.EmbedInQuotes(tooltip, False))
    End If

    Dim menuCount As Integer = comp.GetPropertyValue(Of Integer)("NumButtonMenus", 0)
    If menuCount > 0 Then
      code &= OutputCode.FormatString("§t§t§0.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {", compRef)

      For menuNdx As Integer = 1 To menuCount
        If menuNdx > 1 Then code &= ", "
        code &= OutputCode.FormatString("§0_MenuItem§1", compRef, menuNdx)
      Next menuNdx

      code &= OutputCode.FormatString("});§n")
    End If

    Return code
  End Function

#End Region

End Class


''' <summary>
''' Turns each VB6 tab into a TabPage component named "&lt;NetName&gt;_TabPage&lt;n&gt;", created
''' inside the TabStrip itself.
''' </summary>
<VB6ControlSupport(GetType(VB6TabStrip))> _
Public Class VB6TabStrip_Support : Inherits VB6ControlSupportBase

#Region "Overridable Methods"

  Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()

    Dim comp As VBComponent = info.Component
    Dim list As New List(Of VBComponent)

    ' The image list component is resolved once and reused for every tab's ImageKey lookup.
    Dim ImageListName As String = comp.GetPropertyValue(Of String)("ImageList", "")
    Dim ImageListComp As VBComponent = info.RootComponent.GetChildComponent(ImageListName, False)

    Dim count As Integer = comp.GetPropertyValue(Of Integer)("Tabs.NumTabs", 0)

    For ndx As Integer = 1 To count
      Dim tabName As String = OutputCode.FormatString("§0_TabPage§1", comp.NetName, ndx)
      Dim tab As New VBComponent(tabName, GetType(System.Windows.Forms.TabPage), comp)
      tab.TypeName = "MSComctlLib.Tab"
      tab.NetWrapperType = GetType(VB6Tab)
      list.Add(tab)

      Dim Prefix As String = OutputCode.FormatString("Tabs.Tab§0.", ndx)
      Dim Additional As String = ""
      Dim key As String, Align As String

      key = Prefix & "Key"
      Align = comp.GetPropertyValue(Of String)(key, "")
      Additional &= VB6Utils.GetTagPropertyText("Key", Align, "")

      key = Prefix & "ImageKey"
      Align = comp.GetPropertyValue(Of String)(key, "")
      Additional &= VB6Utils.GetTagPropertyText("ImageKey", Align, "")

      key = Prefix & "Caption"
      Align = comp.GetPropertyValue(Of String)(key, "")
      ' FilterAmpersands is applied to the caption before it becomes the Text property.
      If Align.Length > 0 Then tab.Properties.Add("Text", Functions.FilterAmpersands(Align))

      key = Prefix & "Object.Tag"
      Align = comp.GetPropertyValue(Of String)(key, "")
      Additional &= VB6Utils.GetTagPropertyText("Tag", Align, "")

      key = Prefix & "Object.ToolTipText"
      Align = comp.GetPropertyValue(Of String)(key, "")
      If Align.Length > 0 Then tab.Properties.Add("ToolTipText", Align)

      key = Prefix & "Alignment"
      Align = comp.GetPropertyValue(Of String)(key, "")
      ' "0", "1" and "2" map to Left, Right and Center. Any other value sets no TextAlign.
      Select Case Align
        Case "0", "1", "2"
          Dim alignments() As System.Windows.Forms.HorizontalAlignment = { _
            System.Windows.Forms.HorizontalAlignment.Left, _
            System.Windows.Forms.HorizontalAlignment.Right, _
            System.Windows.Forms.HorizontalAlignment.Center}
          tab.Properties.Add("TextAlign", alignments(CInt(Align)))
      End Select

      key = Prefix & "ImageIndex"
      Align = comp.GetPropertyValue(Of String)(key, "")
      If Align.Length = 0 Then Align = VBComponent.GetImageIndex(ImageListComp, comp.GetPropertyValue(Of String)(Prefix & "ImageKey", ""))
      If Align.Length > 0 AndAlso IsNumeric(Align) Then
        ' This converts a 1-based index to 0-based, as for toolbar buttons.
        tab.Properties.Add("ImageIndex", CInt(Align) - 1)
      End If

      key = Prefix & "Object.Width"
      ' The default width is 1440, which gives CInt(1440 / 26.4583) = 54.
      Align = comp.GetPropertyValue(Of String)(key, CStr(1440))
      If Align.Length > 0 AndAlso IsNumeric(Align) Then
        tab.Properties.Add("Width", CInt(CInt(Align) / 26.4583))
      End If

      ' The packed Key, ImageKey and Tag text is stored only when something was produced.
      If Additional.Length > 0 Then tab.SetProperty("Tag", Additional)
    Next

    Return list.ToArray
  End Function

  ''' <summary>
  ''' Writes a ToolTipText assignment for each tab whose ToolTipText is non-empty. It rebuilds the
  ''' TabPage names with the same pattern that ParseProperties used.
  ''' </summary>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    If info.UseCSharp Then Return GeneratePropertyCodeCS(info)
    Dim code As New Text.StringBuilder
    Dim comp As VBComponent = info.Component

    Dim count As Integer = comp.GetPropertyValue(Of Integer)("Tabs.NumTabs", 0)

    For ndx As Integer = 1 To count
      Dim Prefix As String = OutputCode.FormatString("Tabs.Tab§0.", ndx)
      Dim key As String = Prefix & "Object.ToolTipText"
      Dim Align As String = comp.GetPropertyValue(Of String)(key, "")
      If Not String.IsNullOrEmpty(Align) Then
        Dim tabName As String = OutputCode.FormatString("§0_TabPage§1", comp.NetName, ndx)
        OutputCode.AppendCode(code, "§t§tMe.§0.ToolTipText = §1§n", tabName, TranslateHelpers.EmbedInQuotes(Align, False))
      End If
    Next

    Return code.ToString
  End Function

  ''' <summary>
  ''' This is the C# form, using "this." and semicolons.
  ''' </summary>
  Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String
    Dim code As New Text.StringBuilder
    Dim comp As VBComponent = info.Component

    Dim count As Integer = comp.GetPropertyValue(Of Integer)("Tabs.NumTabs", 0)

    For ndx As Integer = 1 To count
      Dim Prefix As String = OutputCode.FormatString("Tabs.Tab§0.", ndx)
      Dim key As String = Prefix & "Object.ToolTipText"
      Dim Align As String = comp.GetPropertyValue(Of String)(key, "")
      If Not String.IsNullOrEmpty(Align) Then
        Dim tabName As String = OutputCode.FormatString("§0_TabPage§1", comp.NetName, ndx)
        OutputCode.AppendCode(code, "§t§tthis.§0.ToolTipText = §1;§n", tabName, TranslateHelpers.EmbedInQuotes(Align, False))
      End If
    Next

    Return code.ToString
  End Function

#End Region

End Class


''' <summary>
''' One handler serves user controls, user documents and property pages. It has no separate C#
''' branch, because ProcessClientSize receives info and builds the text itself.
''' </summary>
<VB6ControlSupport(GetType(VB6UserControl))> _
<VB6ControlSupport(GetType(VB6UserDocument))> _
<VB6ControlSupport(GetType(VB6PropertyPage))> _
Public Class VB6UserControl_Support : Inherits VB6ControlSupportBase

#Region "Overridable Methods"

  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    Dim code As String

    Dim comp As VBComponent = info.Component
    code = ""

    ' Client size code is emitted only for a top-level component with no parent. ProcessScaleMode
    ' runs in every case, and nothing from it is added to the returned code.
    If comp.Parent Is Nothing Then code &= ProcessClientSize(info)

    ProcessScaleMode(info)

    Return code
  End Function

#End Region

End Class


#Region "UpDown Control"
<VB6ControlSupport(GetType(VB6UpDown))> _
Public Class VB6UpDown_Support : Inherits VB6ControlSupportBase

#Region "Overridable Methods"

  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    Dim code As String

    Dim comp As VBComponent = info.Component
    code = ""

    ' A missing BuddyProperty defaults to "0". A value of "0" is replaced with an empty string.
    If comp.GetPropertyValue(Of String)("BuddyProperty", "0") = "0" Then
      comp.Properties("BuddyProperty") = ""
    End If

    ' A named buddy becomes an assignment to BuddyControl_ using its .NET control name.
    ' BuddyControl is then always excluded from other property output, whether or not it was set.
    Dim BuddyControl As String = comp.GetPropertyValue(Of String)("BuddyControl", "")
    If BuddyControl <> "" Then
      If Not info.UseCSharp Then
        code = OutputCode.FormatCode("§t§t§0.BuddyControl_ = §1§n", info.CompRef, VB6Utils.GetNetControlName(BuddyControl))
      Else
        code = OutputCode.FormatCode("§t§t§0.BuddyControl_ = §1;§n", info.CompRefCS, VB6Utils.GetNetControlName(BuddyControl))
      End If
    End If
    comp.ExcludedProperties.Add("BuddyControl")

    Return code
  End Function

#End Region

End Class
#End Region

#Region "TextBox Support"
<VB6ControlSupport(GetType(VB6TextBox))> _
Public Class VB6TextBox_Support : Inherits VB6ControlSupportBase

#Region "Overridable Methods"

  ''' <summary>
  ''' Code is produced only for C#, and VB output gets an empty string. The password character is
  ''' written inside single quotes as a char literal, and the property is removed so that it is
  ''' handled only here.
  ''' </summary>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    If Not info.UseCSharp Then Return ""
    Dim code As String

    Dim comp As VBComponent = info.Component
    code = ""

    Dim PasswordChar As String = comp.GetPropertyValue(Of String)("PasswordChar", "")
    If PasswordChar <> "" Then
      code = OutputCode.FormatCode("§t§t§0.PasswordChar_ = '§1';§n", info.CompRefCS, PasswordChar)

      comp.RemoveProperty("PasswordChar")
    End If

    Return code
  End Function

#End Region

End Class
#End Region

#Region "Treeview Support"
<VB6ControlSupport(GetType(VB6TreeView))> _
Public Class VB6TreeView_Support : Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Only rescales Indentation in place and returns Nothing, so no extra components are added.
  ''' </summary>
  Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()

    Dim comp As VBComponent = info.Component

    ' Indentation is read as an Integer with a default of 1000, which gives 1000 / 1.764 ≈ 566.9
    ' before the division by UnitToPixelRatio.
    Dim Indentation As Single = comp.GetPropertyValue(Of Integer)("Indentation", 1000) / 1.764F
    Indentation /= VB6Utils.UnitToPixelRatio(1, True)

    comp.SetProperty("Indentation", Indentation)

    Return Nothing
  End Function

End Class
#End Region

''' <summary>
''' Any is declared last but has the value 0, so it is the default of any uninitialized
''' ArgumentKind. The brackets only escape VB keywords used as member names.
''' </summary>
Public Enum ArgumentKind As Short
  Scalar = 1
  [Object] = 2
  [ReDim] = 3
  Type = 4
  Method = 5
  Input = 6
  Print = 7
  [RaiseEvent] = 8
  CompilerDirective = 9
  Any = 0
End Enum

''' <summary>
''' Missing is 0, so it is the default of any uninitialized ArgumentType.
''' </summary>
Public Enum ArgumentType As Short
  Missing = 0
  Variable = 1
  Expression = 2
End Enum

''' <summary>
''' Unchanged is 0, so it is the default of any uninitialized ArrayBoundsOptions.
''' </summary>
Public Enum ArrayBoundsOptions As Integer
  Unchanged = 0
  ForceZero = 1
  Shift = 2
  VB6Array = 3
  ForceVB6Array = 4
End Enum

''' <summary>
''' Class is 0, so it is the default of any uninitialized ClassRenderMode.
''' </summary>
Public Enum ClassRenderMode As Integer
  [Class] = 0
  ClassAndInterface = 1
  [Interface] = 2
  [Module] = 3
End Enum

#End If
