' Converts VB6 form controls into Windows Forms designer state, one support class per VB6 library
' type named in its VB6ControlSupport attribute. ParseProperties rewrites, moves or drops
' properties on the parsed component and may return extra components. The ListView support returns
' a companion ListView and its column headers this way. GeneratePropertyCode returns extra
' designer lines in VB, or hands off to GeneratePropertyCodeCS when info.UseCSharp is set. Some
' GeneratePropertyCode overrides emit no code and only change the component's properties before
' they are written. The ListView names built in ParseProperties ("_Control", "_Column<n>") must
' match the references its code generators rebuild from the component reference.
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 ListView.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6ListView))> _
Public Class VB6ListView_Support 
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Read external properties and generate additional components.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Additional child components or Nothing</returns>
  Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()

    ' Splits the VB6 ListView into the original component plus a sibling Windows Forms ListView
    ' and one ColumnHeader component per VB6 column, then moves or translates the VB6 settings
    ' onto them.
    Dim comp As VBComponent = info.Component
    Dim sName As String

    'replace "Picture" property with "returned file" if necessary (OLE container)
    ResourceUtils.ReplaceBinaryProperty(comp, "Picture", info.FileBytes, VB6BinaryFormat.Ocx, Nothing)

    ' Collects every new component in creation order: the companion ListView first, then the
    ' columns by index. The array returned at the end is how the caller receives them.
    Dim children As New List(Of VBComponent)

    'create ListView control within panel container (see VB6SSTab support)
    Dim vbName As String = comp.NetName & "_Control"
    Dim vbCtl As VBComponent
    ' The companion takes comp.Container, so it sits beside comp rather than inside it. Its name
    ' must stay "<NetName>_Control", because the generated code rebuilds it by appending
    ' "_Control" to the component reference.
    vbCtl = New VBComponent(vbName, GetType(ListView), comp.Container)
    vbCtl.TypeName = "MSComctlLib.ListView"
    comp.CompanionComponent = vbCtl
    children.Add(vbCtl)

    ' ShowItemToolTips is set on the companion whatever the VB6 properties say.
    vbCtl.Properties.Add("ShowItemToolTips", True)

    ResourceUtils.ReplaceBinaryProperty(comp, "Picture", info.FileBytes, VB6BinaryFormat.ImageList, Nothing)

    ' Fresh object passed as the lookup default; each lookup below runs only after ContainsKey
    ' succeeds.
    Dim noneValue As New Object()

    'move properties
    For Each sName In New String() {"Left", "Top", "Width", "Height", _
                                    "Font.Name", "Font.Size", "Font.Charset", _
                                    "Font.Weight", "Font.Underline", "Font.Italic", _
                                    "Font.Strikethrough", "BackColor", "CausesValidation", _
                                    "Enabled", "ForeColor", "TabIndex", "TabStop", _
                                    "Tag", "Visible", "ToolTipText", _
                                    "AllowReorder", "Checkboxes", "FullRowSelect", _
                                    "GridLines", "HideSelection", "HotTracking", _
                                    "HoverSelection", "LabelWrap", "Picture"}

      ' Properties the form file did not set are skipped, so the companion receives only values
      ' actually present on comp.
      If comp.Properties.ContainsKey(sName) Then
        Dim nName As String = sName

        ' Only two names differ between VB6 and Windows Forms: AllowReorder becomes
        ' AllowColumnReorder and Picture becomes BackgroundImage. Every other name, dotted Font.*
        ' names included, is copied as is.
        Select Case sName
          Case "AllowReorder"
            nName = "AllowColumnReorder"
          Case "Picture"
            nName = "BackgroundImage"
        End Select

        vbCtl.Properties.Add(nName, comp.GetPropertyValue(Of Object)(sName, noneValue))

        ' Left and Top are copied but also kept on comp, so both components carry the position.
        ' Every other listed property moves and disappears from comp.
        If Not Functions.IsAnyOf(sName, "Left", "Top") Then
          comp.RemoveProperty(sName)
        End If

      End If
    Next sName

    Dim s As String

    'named list imageList -> ImageList
    s = VBComponent.GetNetControlName(comp.GetPropertyValue(Of String)("Icons", ""))
    ' LargeImageList is added only when the converted control name is non-empty. It points at that
    ' control's ImageList member, as "<converted name>.ImageList".
    If s.Length > 0 Then
      vbCtl.Properties.Add("LargeImageList", s & ".ImageList")
    End If

    'named list imageCombo -> ImageList
    s = comp.GetPropertyValue(Of String)("SmallIcons", "")
    ' ColHdrIcons is the fallback source, so a ListView with only header icons still gets a
    ' SmallImageList.
    If s.Length = 0 Then
      s = comp.GetPropertyValue(Of String)("ColHdrIcons", "")
    End If

    If s.Length > 0 Then
      ' The chosen name is written back, so after this step comp's SmallIcons holds the
      ' ColHdrIcons value whenever SmallIcons was missing.
      comp.SetProperty("SmallIcons", s)
      vbCtl.Properties.Add("SmallImageList", VBComponent.GetNetControlName(s) & ".ImageList")
    End If

    'Arrange
    s = comp.GetPropertyValue(Of String)("Arrange", "0")
    ' The value indexes the table: "1" gives ListViewAlignment.Left. A missing value defaults to
    ' "0" and gives Default. Any other value adds nothing.
    If Functions.IsAnyOf(s, "0", "1", "2") Then
      Dim arrangetbl As ListViewAlignment() = {ListViewAlignment.Default, ListViewAlignment.Left, ListViewAlignment.Top}
      vbCtl.Properties.Add("Alignment", arrangetbl(CInt(s)))
    End If

    'BorderStyle
    s = comp.GetPropertyValue(Of String)("BorderStyle", "")
    ' A missing BorderStyle reads as "" and adds nothing; "0" gives None and "1" gives Fixed3D.
    If Functions.IsAnyOf(s, "0", "1") Then
      Dim bordertbl As BorderStyle() = {BorderStyle.None, BorderStyle.Fixed3D}
      vbCtl.Properties.Add("BorderStyle", bordertbl(CInt(s)))
    End If

    'HideColumnHeaders = True
    s = comp.GetPropertyValue(Of String)("HideColumnHeaders", "")
    ' Form files store True as "-1", so only that value hides the headers. "0" or a missing value
    ' leaves HeaderStyle unset.
    If s = "-1" Then
      vbCtl.Properties.Add("HeaderStyle", ColumnHeaderStyle.None)
    End If

    'LabelEdit
    s = comp.GetPropertyValue(Of String)("LabelEdit", "0")
    ' LabelEdit becomes a Boolean: "0", which is also the default when the property is missing,
    ' gives True, and any other value gives False.
    vbCtl.Properties.Add("LabelEdit", s = "0")

    'MultiSelect
    s = comp.GetPropertyValue(Of String)("MultiSelect", "0")
    ' Any value other than "0" turns MultiSelect on; a missing value gives False.
    vbCtl.Properties.Add("MultiSelect", s <> "0")

    'View
    s = comp.GetPropertyValue(Of String)("View", "")
    ' "3" selects View.Details, for example. A missing or out-of-range value adds nothing, so the
    ' companion keeps its own default view.
    If Functions.IsAnyOf(s, "0", "1", "2", "3") Then
      Dim viewtbl As View() = {View.LargeIcon, View.SmallIcon, View.List, View.Details}
      vbCtl.Properties.Add("View", viewtbl(CInt(s)))
    End If

    'PictureAlignment
    s = comp.GetPropertyValue(Of String)("PictureAlignment", "0")
    ' Only "4" (Center) and "5" (Tile, tiled) change the layout; "0" to "3" give None and untiled.
    ' A missing value defaults to "0", so both properties are still added; values outside 0 to 5
    ' add neither.
    If Functions.IsAnyOf(s, "0", "1", "2", "3", "4", "5") Then
      Dim imageLayout As ImageLayout = ImageLayout.None
      Dim imageTiled As Boolean = False

      Select Case s
        Case "4"
          imageLayout = ImageLayout.Center
        Case "5"
          imageLayout = ImageLayout.Tile
          imageTiled = True
      End Select

      vbCtl.Properties.Add("BackgroundImageLayout", imageLayout)
      vbCtl.Properties.Add("BackgroundImageTiled", imageTiled)
    End If

    'SortOrder
    s = comp.GetPropertyValue(Of String)("SortOrder", "")
    ' Only "-1" is rewritten, to 1, on comp itself; every other value, including a missing one, is
    ' left unchanged.
    If s = "-1" Then
      comp.SetProperty("SortOrder", 1)
    End If

    Dim ctlImage As VBComponent
    Dim nIndex As Integer
    Dim sColName As String
    Dim sKey, sTag As String

    ' ctlImage is the component named by ColHdrIcons; it is the image source searched below when a
    ' column has an ImageKey but no ImageIndex.
    s = comp.GetPropertyValue(Of String)("ColHdrIcons", "")
    ctlImage = info.RootComponent.GetChildComponent(s, False)

    'create columns
    Dim nNumItems As Integer = comp.GetPropertyValue(Of Integer)("NumItems", 0)
    ' One ColumnHeader per NumItems, named "<NetName>_Column1" to "_ColumnN". GeneratePropertyCode
    ' rebuilds exactly these names, so both must change together. A NumItems of 0 or a missing
    ' NumItems creates no columns.
    For nIndex = 1 To nNumItems
      sColName = OutputCode.FormatString("§0_Column§1", comp.NetName, nIndex)
      Dim vbColumn As New VBComponent(sColName, GetType(ColumnHeader), comp.Parent)
      vbColumn.TypeName = "MSComctlLib.ColumnHeader"
      vbColumn.NetWrapperType = GetType(VB6ColumnHeader)
      children.Add(vbColumn)

      ' Prefix of the per-column form properties; column 2 reads keys such as
      ' "ColumnHeader(2).Key" and "ColumnHeader(2).Text".
      sKey = OutputCode.FormatString("ColumnHeader(§0).", nIndex)
      ' sTag gathers the fragments from VB6Utils.GetTagPropertyText for Key, ImageKey and Tag, in
      ' that order. Tag is set on the column only if the combined text is non-empty.
      sTag = ""

      'key
      sName = sKey & "Key"
      s = comp.GetPropertyValue(Of String)(sName, "")
      sTag &= VB6Utils.GetTagPropertyText("Key", s, "")

      sName = sKey & "ImageKey"
      s = comp.GetPropertyValue(Of String)(sName, "")
      sTag &= VB6Utils.GetTagPropertyText("ImageKey", s, "")

      'text
      sName = sKey & "Text"
      s = comp.GetPropertyValue(Of String)(sName, "")
      ' An empty caption leaves Text unset on the column.
      If s.Length > 0 Then
        vbColumn.Properties.Add("Text", s)
      End If

      'tag
      sName = sKey & "Object.Tag"
      s = comp.GetPropertyValue(Of String)(sName, "")
      sTag &= VB6Utils.GetTagPropertyText("Tag", s, "")
      If sTag.Length > 0 Then
        vbColumn.SetProperty("Tag", sTag)
      End If

      'alignment
      sName = sKey & "Alignment"
      s = comp.GetPropertyValue(Of String)(sName, "")
      ' Same table lookup as the other enums: "2" gives HorizontalAlignment.Center, and other
      ' values add nothing.
      If Functions.IsAnyOf(s, "0", "1", "2") Then
        Dim alignTbl As HorizontalAlignment() = {HorizontalAlignment.Left, HorizontalAlignment.Right, HorizontalAlignment.Center}
        vbColumn.Properties.Add("TextAlign", alignTbl(CInt(s)))
      End If

      'icon
      sName = sKey & "ImageIndex"
      s = comp.GetPropertyValue(Of String)(sName, "")
      ' An explicit ImageIndex wins; only when it is missing is the column's ImageKey resolved
      ' against the ColHdrIcons control.
      If s.Length = 0 Then
        s = VBComponent.GetImageIndex(ctlImage, comp.GetPropertyValue(Of String)(sKey & "ImageKey", ""))
      End If
      ' Non-numeric results are dropped. A numeric index is lowered by one to match the zero-based
      ' .NET ImageIndex, so 3 becomes 2.
      If s.Length > 0 AndAlso Versioned.IsNumeric(s) Then
        vbColumn.SetProperty("ImageIndex", CInt(s) - 1)
      End If

      'width
      sName = sKey & "Object.Width"
      ' A missing width defaults to "1440". It is divided by 26.4583 and rounded by CInt, so 1440
      ' gives about 54.42 and becomes 54.
      s = comp.GetPropertyValue(Of String)(sName, "1440")
      If s.Length > 0 AndAlso Versioned.IsNumeric(s) Then
        vbColumn.Properties.Add("Width", CInt(CInt(s) / 26.4583))
      End If
    Next nIndex

    ' Always returns an array, holding at least the companion ListView even when there are no
    ' columns.
    Return children.ToArray

  End Function

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String

    ' Everything below emits VB syntax. GeneratePropertyCodeCS must emit the same lines in C#, so
    ' any change has to be made in both.
    If info.UseCSharp Then
      Return GeneratePropertyCodeCS(info)
    End If

    Dim comp As VBComponent = info.Component
    Dim sRef As String = info.CompRef
    ' Rebuilds the companion's reference from the component reference; this matches comp.NetName &
    ' "_Control" from ParseProperties.
    Dim sRefCtl As String = sRef & "_Control"
    Dim sCode As String

    'put size
    '    Me.ictxCustomer.Size = New System.Drawing.Size(2, 2)
    sCode = OutputCode.FormatCode("§t§t§0.Size = New System.Drawing.Size(2, 2)§n", sRef)

    '    Me.ictxCustomer.ListView = Me.ictxCustomer_Control
    sCode &= OutputCode.FormatString("§t§t§0.ListView = §1§n", sRef, sRefCtl)

    'generate columns
    Dim nNumItems As Integer = comp.GetPropertyValue(Of Integer)("NumItems", 0)
    Dim nIndex As Integer

    ' With NumItems 3 and reference X, this emits "X_Control.Columns.AddRange(... {X_Column1,
    ' X_Column2, X_Column3})". With NumItems 0, no AddRange line is written.
    If nNumItems > 0 Then
      '    Me.RadListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {
      sCode &= OutputCode.FormatString("§t§t§0.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {", sRefCtl)
      For nIndex = 1 To nNumItems
        ' A separator goes before every name except the first, so the list never has a leading or
        ' trailing comma.
        If nIndex > 1 Then sCode &= ", "
        sCode &= OutputCode.FormatString("§0_Column§1", sRef, nIndex)
      Next nIndex
      '    })
      sCode &= OutputCode.FormatString("})§n")
    End If

    Return sCode
  End Function

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String

    ' Same output as the VB generator, using CompRefCS, array brackets and terminating semicolons.
    Dim comp As VBComponent = info.Component
    Dim sRef As String = info.CompRefCS
    Dim sRefCtl As String = sRef & "_Control"
    Dim sCode As String

    'put size
    '    this.ictxCustomer.Size = new System.Drawing.Size(2, 2);
    sCode = OutputCode.FormatCode("§t§t§0.Size = new System.Drawing.Size(2, 2);§n", sRef)

    '    this.ictxCustomer.ListView = this.ictxCustomer_Control;
    sCode &= OutputCode.FormatString("§t§t§0.ListView = §1;§n", sRef, sRefCtl)

    'generate columns
    Dim nNumItems As Integer = comp.GetPropertyValue(Of Integer)("NumItems", 0)
    Dim nIndex As Integer

    ' The column references follow the same "_Column<n>" pattern as ParseProperties; with NumItems
    ' 0, the AddRange statement is skipped.
    If nNumItems > 0 Then
      '    this.RadListView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
      sCode &= OutputCode.FormatString("§t§t§0.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {", sRefCtl)
      For nIndex = 1 To nNumItems
        If nIndex > 1 Then sCode &= ", "
        sCode &= OutputCode.FormatString("§0_Column§1", sRef, nIndex)
      Next nIndex
      '    });
      sCode &= OutputCode.FormatString("});§n")
    End If

    Return sCode
  End Function


End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 MainMenu.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6MainMenu))> _
Public Class VB6MainMenu_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Read external properties and generate additional components.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Additional child components or Nothing</returns>
  Public Overrides Function ParseProperties(info As ControlSupportInfo) As VBComponent()
    Dim rootSym As Symbol = info.RootComponent.Symbol

    ' A MainMenu inside a UserControl root is only hidden, never removed. Other roots are
    ' untouched, and Nothing is returned because no extra components are created.
    If rootSym.Kind = SymbolKind.UserControl Then
      'user controls cannot have a MainMenu (https://msdn.microsoft.com/en-us/library/s86f3c8c.aspx)
      'mark Menu invisible
      info.Component.SetProperty("Visible", False)
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(info As ControlSupportInfo) As String
    Dim comp As VBComponent = info.Component

    ' Stays "" when no sub-item has WindowList set. Each match overwrites sCode, so when several
    ' items are flagged, only the last one in Components order is emitted.
    Dim sCode As String = ""

    'set "WindowList" property
    For Each subComp As VBComponent In comp.Components
      If subComp.GetPropertyValue(Of Boolean)("WindowList", False) Then

        'specify which menu item contains the MDI children
        If Not info.UseCSharp Then
          ' VB prefixes the item with "Me."; the C# branch uses "this." and a trailing semicolon.
          sCode = OutputCode.FormatCode("§t§t§0.MdiWindowListItem = Me.§1§n", info.CompRef, subComp.NetName)
        Else
          sCode = OutputCode.FormatCode("§t§t§0.MdiWindowListItem = this.§1;§n", info.CompRefCS, subComp.NetName)
        End If
      End If
    Next subComp

    Return sCode
  End Function
End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 Menu.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6Menu))> _
Public Class VB6Menu_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Read external properties and generate additional components.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Additional child components or Nothing</returns>
  Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
    Dim comp As VBComponent = info.Component

    ' Only components still typed as VB6Menu with a caption of exactly "-" are converted. Once
    ' NetTypeName is changed below, a second pass leaves the separator alone.
    If comp.NetTypeName = GetType(VB6Menu).FullName AndAlso comp.GetPropertyValue(Of String)("Caption", "") = "-" Then
      'convert into Separator class
      comp.NetType = GetType(ToolStripSeparator)
      ' NetTypeName is taken from the new type so the two stay consistent.
      comp.NetTypeName = comp.NetType.FullName

      'remove properties
      Dim myIndex As Integer = comp.Index

      ' Index is read before Clear and then restored alone, so Caption and every other menu
      ' property is dropped from the separator.
      comp.Properties.Clear()
      comp.Properties.Add("Index", myIndex)
    End If

    Return Nothing
  End Function

End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 MaskEdBox.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6MaskEdBox))> _
Public Class VB6MaskEdBox_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Read external properties and generate additional components.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Additional child components or Nothing</returns>
  Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
    Dim comp As VBComponent = info.Component

    ' A missing PromptInclude counts as True and yields 3; False yields 0.
    Dim bPromptInclude As Boolean = comp.GetPropertyValue(Of Boolean)("PromptInclude", True)
    Dim nTextMaskFormat As Integer = Functions.IIF(Of Integer)(bPromptInclude, 3, 0)

    'generate TextMaskFormat depending on PromptInclude 
    comp.Properties.Add("TextMaskFormat", nTextMaskFormat)

    Return Nothing
  End Function

End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 MonthView.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6MonthView))> _
Public Class VB6MonthView_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    If info.UseCSharp Then
      Return GeneratePropertyCodeCS(info)
    End If

    Dim comp As VBComponent = info.Component
    Dim sRef As String = info.CompRef
    Dim sCode As String
    Dim sValue As String

    ' Me.MonthView.StartOfWeek = MSComCtl2.DayConstants.mvwSunday
    sCode = "§t§t§0.StartOfWeek = MSComCtl2.DayConstants."

    ' StartOfWeek defaults to mvwSunday and is reduced modulo 8 before matching. The matched
    ' constant's name completes the template line started above.
    Select Case CInt(comp.GetPropertyValue(Of DorteTia.VB6Library.MSComCtl2.DayConstants)("StartOfWeek", DorteTia.VB6Library.MSComCtl2.DayConstants.mvwSunday)) Mod 8
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwSunday
        sCode &= "mvwSunday§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwMonday
        sCode &= "mvwMonday§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwTuesday
        sCode &= "mvwTuesday§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwWednesday
        sCode &= "mvwWednesday§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwThursday
        sCode &= "mvwThursday§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwFriday
        sCode &= "mvwFriday§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwSaturday
        sCode &= "mvwSaturday§n"
    End Select
    ' FormatCode runs once on the finished template, replacing §0 with sRef and expanding the §t
    ' and §n markers.
    sCode = OutputCode.FormatCode(sCode, sRef)

    'MultiSelect = False
    If Not comp.GetPropertyValue(Of Boolean)("MultiSelect", False) Then
      '    Me.monthView1.MaxSelectionCount = 1
      sCode &= OutputCode.FormatCode("§t§t§0.MaxSelectionCount = 1§n", sRef)
    End If

    'current selected date
    sValue = ConvertDateProperty(info, "CurrentDate")
    ' The converted date is used as both start and end, which selects a single day; an empty
    ' conversion result emits nothing.
    If sValue.Length > 0 Then
      '    Me.monthView1.SelectionRange = New System.Windows.Forms.SelectionRange(DateTime.Now, DateTime.Now)
      sCode &= OutputCode.FormatCode("§t§t§0.SelectionRange = new System.Windows.Forms.SelectionRange(§1, §1)§n", sRef, sValue)
    End If

    Return sCode
  End Function

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String

    ' Same output as the VB generator, using CompRefCS and terminating semicolons.
    Dim comp As VBComponent = info.Component
    Dim sRef As String = info.CompRefCS
    Dim sCode As String
    Dim sValue As String

    ' this.MonthView.StartOfWeek = MSComCtl2.DayConstants.mvwSunday;
    sCode = "§t§t§0.StartOfWeek = MSComCtl2.DayConstants."

    ' Same modulo-8 match as the VB generator, with a semicolon appended to each constant name.
    Select Case CInt(comp.GetPropertyValue(Of DorteTia.VB6Library.MSComCtl2.DayConstants)("StartOfWeek", DorteTia.VB6Library.MSComCtl2.DayConstants.mvwSunday)) Mod 8
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwSunday
        sCode &= "mvwSunday;§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwMonday
        sCode &= "mvwMonday;§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwTuesday
        sCode &= "mvwTuesday;§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwWednesday
        sCode &= "mvwWednesday;§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwThursday
        sCode &= "mvwThursday;§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwFriday
        sCode &= "mvwFriday;§n"
      Case DorteTia.VB6Library.MSComCtl2.DayConstants.mvwSaturday
        sCode &= "mvwSaturday;§n"
    End Select
    sCode = OutputCode.FormatCode(sCode, sRef)

    'MultiSelect = False
    If Not comp.GetPropertyValue(Of Boolean)("MultiSelect", False) Then
      '    this.monthView1.MaxSelectionCount = 1;
      sCode &= OutputCode.FormatCode("§t§t§0.MaxSelectionCount = 1;§n", sRef)
    End If

    'current selected date
    sValue = ConvertDateProperty(info, "CurrentDate")
    ' As in VB, the single converted date fills both ends of the range, and the line is omitted
    ' when ConvertDateProperty returns "".
    If sValue.Length > 0 Then
      '    this.monthView1.SelectionRange = new System.Windows.Forms.SelectionRange(DateTime.Now, DateTime.Now);
      sCode &= OutputCode.FormatCode("§t§t§0.SelectionRange = new System.Windows.Forms.SelectionRange(§1, §1);§n", sRef, sValue)
    End If

    Return sCode
  End Function

End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 MsComm.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6MSComm))> _
Public Class VB6MSComm_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    ' Emits no code. It folds four form properties into one Settings string on comp and returns
    ' Nothing.
    Dim comp As VBComponent = info.Component

    'support Settings property of .NET MSCommLib wrapper

    ' create settings string
    ' .Settings = "9600,N,8,1"

    Dim nBaudRate As Integer = comp.GetPropertyValue(Of Integer)("BaudRate", 9600)
    Dim nParity As Integer = comp.GetPropertyValue(Of Integer)("ParitySetting", 0)
    Dim nDataBits As Integer = comp.GetPropertyValue(Of Integer)("DataBits", 8)
    Dim nStopBits As Integer = comp.GetPropertyValue(Of Integer)("StopBits", 0)    '0=>1 bit, 1=>1.5 bits, 2=>2 bits

    ' Out-of-range values fall back to the defaults: parity 0, 8 data bits, stop-bit code 0.
    If (nParity < 0 OrElse nParity > 4) Then nParity = 0
    If (nDataBits < 4 OrElse nDataBits > 8) Then nDataBits = 8
    If (nStopBits < 0 OrElse nStopBits > 2) Then nStopBits = 0

    ' Parity indexes "NOEMS": 0 gives N, 2 gives E. For example, BaudRate 19200, ParitySetting 2,
    ' DataBits 7 and StopBits 1 give "19200,E,7,1.5".
    Dim cParity As String = "NOEMS".Substring(nParity, 1)
    Dim stopBitsTbl As String() = {"1", "1.5", "2"}
    Dim sStopBits As String = stopBitsTbl(nStopBits)
    Dim sSettings As String = String.Format("{0},{1},{2},{3}", nBaudRate, cParity, nDataBits, sStopBits)

    comp.SetProperty("Settings", sSettings)
    ' The source properties are removed, so only Settings remains for the property writer.
    comp.RemoveProperties("BaudRate", "ParitySetting", "DataBits", "StopBits")

    Return Nothing
  End Function

End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 PictureBox.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6PictureBox))> _
Public Class VB6PictureBox_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String

    'This property does not exist in .NET since the units of measurement are determined 
    'by the user's interface.
    ProcessScaleMode(info)

    ' Emits no code; all the work is ProcessScaleMode's effect on the component.
    Return ""
  End Function

End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 Placeholder.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6Placeholder))> _
Public Class VB6Placeholder_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    Dim comp As VBComponent = info.Component
    ' Names are collected first and removed afterwards, so comp.Properties is not changed while it
    ' is being enumerated.
    Dim propNames As List(Of String) = New List(Of String)
    Dim keyValue As KeyValuePair(Of String, Object)
    Dim propName As String

    'remove properties that have no equivalent in .NET
    For Each keyValue In comp.Properties
      propName = keyValue.Key

      ' Only Name, Index and the four position and size properties survive; every other property
      ' is removed.
      If Not Functions.IsAnyOf(propName, "Name", "Index", "Left", "Top", "Width", "Height") Then
        propNames.Add(propName)
      End If
    Next keyValue

    'This removes all properties and methods without equivalent in class VB6Placeholder
    comp.RemoveProperties(propNames)

    Return ""
  End Function
End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 RichTextBox.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6RichTextBox))> _
Public Class VB6RichTextBox_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    Dim comp As VBComponent = info.Component
    ' Emits no code; it only rewrites font names inside the stored RTF text.
    Dim sRTF As String = comp.GetPropertyValue(Of String)("TextRTF", "")

    If sRTF.Length > 0 Then
      ' Only font-table entries whose name sits between "\fcharset0 " and ";}" match, ignoring
      ' case. For example, "\fcharset0 Fixedsys;}" becomes "\fcharset0 Courier New;}".
      sRTF = Regex.Replace(sRTF, "(?<=\\fcharset0 )(Courier|Fixedsys)(?=;})", "Courier New", RegexOptions.IgnoreCase)
      ' Listed names, and any name starting with "WST_" followed by word characters, become Arial.
      ' Entries with another charset are left unchanged.
      sRTF = Regex.Replace(sRTF, "(?<=\\fcharset0 )(Modern|MS Sans Serif|MS Serif|Roman|Script|Small Fonts|System|Terminal|WST_\w+)(?=;})", "Arial", RegexOptions.IgnoreCase)
      comp.SetProperty("TextRTF", sRTF)
    End If

    Return ""
  End Function
End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 Slider.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6Slider))> _
Public Class VB6Slider_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
    If info.UseCSharp Then
      Return GeneratePropertyCodeCS(info)
    End If

    Dim comp As VBComponent = info.Component
    Dim sRef As String = info.CompRef
    Dim sCode As String

    'vertical orientation: put size
    '    Me.MSSlider3.Size = New System.Drawing.Size(36, 120)

    sCode = ""

    ' Applies only to vertical sliders (Orientation "1") that have both Width and Height.
    ' Horizontal sliders, or ones missing a dimension, return "".
    If comp.GetPropertyValue(Of String)("Orientation", "0") = "1" AndAlso comp.Properties.ContainsKey("Width") AndAlso comp.Properties.ContainsKey("Height") Then
      Dim vTwipsPerPixelX As Double = TranslateHelpers.GetTwipsPerPixelsX
      Dim vTwipsPerPixelY As Double = TranslateHelpers.GetTwipsPerPixelsY
      ' Twips are converted to pixels and rounded by CInt; at 15 twips per pixel, Width 540 and
      ' Height 1800 give Size(36, 120).
      Dim nW As Integer = CInt(comp.GetPropertyValue(Of Single)("Width", 0) / vTwipsPerPixelX)
      Dim nH As Integer = CInt(comp.GetPropertyValue(Of Single)("Height", 0) / vTwipsPerPixelY)

      sCode &= OutputCode.FormatCode("§t§t§0.Size = New System.Drawing.Size(§1, §2)§n", sRef, nW, nH)
      ' Width and Height are removed once the Size line is emitted, so the dimensions are carried
      ' only by that line.
      comp.Properties.Remove("Width")
      comp.Properties.Remove("Height")
    End If

    Return sCode
  End Function

  ''' <summary>
  ''' Generate output code.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Formatted code snippet</returns>
  Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String

    Dim comp As VBComponent = info.Component
    Dim sRef As String = info.CompRefCS
    Dim sCode As String

    sCode = ""

    ' Same vertical-only rule and twips-to-pixels conversion as the VB generator, with C# syntax.
    If comp.GetPropertyValue(Of String)("Orientation", "0") = "1" AndAlso comp.Properties.ContainsKey("Width") AndAlso comp.Properties.ContainsKey("Height") Then
      Dim vTwipsPerPixelX As Double = TranslateHelpers.GetTwipsPerPixelsX
      Dim vTwipsPerPixelY As Double = TranslateHelpers.GetTwipsPerPixelsY
      Dim nW As Integer = CInt(comp.GetPropertyValue(Of Single)("Width", 0) / vTwipsPerPixelX)
      Dim nH As Integer = CInt(comp.GetPropertyValue(Of Single)("Height", 0) / vTwipsPerPixelY)

      sCode &= OutputCode.FormatCode("§t§t§0.Size = new System.Drawing.Size(§1, §2);§n", sRef, nW, nH)
      ' Removed here as well, so the C# output also carries the dimensions only through the
      ' emitted Size.
      comp.Properties.Remove("Width")
      comp.Properties.Remove("Height")
    End If

    Return sCode
  End Function

End Class

''' ----------------------------------------------------------------------------
''' <summary>
''' Control support for VB6 SSPanel.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6ControlSupport(GetType(VB6SSPanel))> _
Public Class VB6SSPanel_Support
  Inherits VB6ControlSupportBase

  ''' <summary>
  ''' Read external properties and generate additional components.
  ''' </summary>
  ''' <param name="info">Information object</param>
  ''' <returns>Additional child components or Nothing</returns>
  Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()

    ' No extra components are created; the only effect is the rearrangement of comp's children.
    Dim comp As VBComponent = info.Component

    'all specified coordinates of child controls are relative to this panel's upper left corner
    'but VB.NET uses absolute screen coordinates so we'll need to change them to relative 
    'coordinates
    comp.MoveChildComponentsToContainer()

    Return Nothing
  End Function

End Class
