Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.MSComctlLib

''' <summary>
''' VB6.Panel (status bar panel) Support class
''' </summary>
<VB6ControlSupport(GetType(VB6Panel))> _
Public Class VB6Panel_Support
    Inherits VB6ControlSupportBase

    ' // overridden method to generate the code of a status bar panel
    Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
        ' Width, Height, Bevel, AutoSize and Alignment arrive already converted from
        ' VB6StatusBar_Support.ParseProperties. Every property emitted here goes into
        ' ExcludedProperties at the end, and any new one must be added to that list in both
        ' language variants.
        If info.UseCSharp Then Return GeneratePropertyCodeCS(info)

        Dim ctrlComp As VBComponent = info.Component
        Dim compRef As String = info.CompRef
        Dim strRet As String = ""
        Dim height As Integer
        Dim border3DStyle As String

        ' // this helper values will be used to adjust the size and alignment
        Dim width As Integer
        Dim horAlign As String
        Dim verAlign As String

        ' // was a value set?
        Dim value As String

        ' AutoSize is True only for AutoSize 2 together with Style 0; any other combination emits
        ' False, so the fixed Size below applies.
        If ctrlComp.GetPropertyValue(Of Integer)("AutoSize", 0) = 2 AndAlso ctrlComp.GetPropertyValue(Of Integer)("Style", 0) = 0 Then
            strRet &= OutputCode.FormatString("§t§t§0.AutoSize = True§n", compRef)
        Else
            strRet &= OutputCode.FormatString("§t§t§0.AutoSize = False§n", compRef)
        End If

        ' Width and Height were already scaled in ParseProperties; a missing value emits 0.
        width = ctrlComp.GetPropertyValue(Of Integer)("Width", 0)
        height = ctrlComp.GetPropertyValue(Of Integer)("Height", 0)
        strRet &= OutputCode.FormatString("§t§t§0.Size = New System.Drawing.Size(§1, §2)§n", compRef, width, height)

        ' // in any case, take over the tooltip text
        value = ctrlComp.GetPropertyValue(Of String)("ToolTipText", "")

        If value.Length > 0 Then
            strRet &= OutputCode.FormatString("§t§t§0.ToolTipText = §1§n", compRef, TranslateHelpers.EmbedInQuotes(value, False))
        End If

        ' // be sure
        strRet &= OutputCode.FormatString("§t§t§0.DoubleClickEnabled = True§n", compRef)

        ' // get the bevel property to reference it with the panel border - default is inset
        Dim intBevel As Integer = ctrlComp.GetPropertyValue(Of Integer)("Bevel", 1)
        ' Bevel 0, 1 or 2 picks the name. The chosen string is pasted into the generated code, so
        ' it must be a Border3DStyle member.
        border3DStyle = Functions.Choose(intBevel + 1, "Flat", "SunkenOuter", "RaisedOuter")
        strRet &= OutputCode.FormatString("§t§t§0.BorderStyle = System.Windows.Forms.Border3DStyle.§1§n", compRef, border3DStyle)

        ' // special enhancement for the border style inside the panel class - add the border sides
        If intBevel <> 0 Then
            ' Flat panels get no border sides, while raised or inset ones get all four.
            strRet &= OutputCode.FormatString("§t§t§0.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)§n", compRef)
        End If

        ' verAlign is written to TextAlign and horAlign to ImageAlign. Centered panels center only
        ' the text; right-aligned panels move both and put the text before the image.
        verAlign = "MiddleLeft"

        ' // the image alignment follows the text alignment
        horAlign = "MiddleLeft"
        Dim align As PanelAlignmentConstants = CType(ctrlComp.GetPropertyValue(Of Integer)("Alignment", 0), PanelAlignmentConstants)

        If align = PanelAlignmentConstants.sbrCenter Then
            verAlign = "MiddleCenter"
            ' // right aligned: the text comes before the image
        ElseIf align = PanelAlignmentConstants.sbrRight Then
            verAlign = "MiddleRight"
            horAlign = "MiddleRight"
            strRet &= OutputCode.FormatString("§t§t§0.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage§n", compRef)
        End If

        strRet &= OutputCode.FormatString("§t§t§0.ImageAlign = System.Drawing.ContentAlignment.§1§n", compRef, horAlign)
        strRet &= OutputCode.FormatString("§t§t§0.TextAlign = System.Drawing.ContentAlignment.§1§n", compRef, verAlign)

        ' // these properties have been handled here
        ctrlComp.ExcludedProperties.AddRange(New String() {"Width", "Height", "ToolTipText", "Bevel", "AutoSize", "Alignment"})


        Return strRet
    End Function

    ''' <summary>
    ''' This is the C# twin of GeneratePropertyCode, and the two must be kept in step.
    ''' </summary>
    Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String
        Dim ctrlComp As VBComponent = info.Component
        Dim compRef As String = info.CompRefCS
        Dim strRet As String = ""
        Dim height As Integer
        Dim border3DStyle As String

        ' // this helper values will be used to adjust the size and alignment
        Dim width As Integer
        Dim horAlign As String
        Dim verAlign As String

        ' // was a value set?
        Dim value As String

        If ctrlComp.GetPropertyValue(Of Integer)("AutoSize", 0) = 2 AndAlso ctrlComp.GetPropertyValue(Of Integer)("Style", 0) = 0 Then
            strRet &= OutputCode.FormatString("§t§t§0.AutoSize = true;§n", compRef)
        Else
            strRet &= OutputCode.FormatString("§t§t§0.AutoSize = false;§n", compRef)
        End If

        width = ctrlComp.GetPropertyValue(Of Integer)("Width", 0)
        height = ctrlComp.GetPropertyValue(Of Integer)("Height", 0)
        strRet &= OutputCode.FormatString("§t§t§0.Size = new System.Drawing.Size(§1, §2);§n", compRef, width, height)

        ' // in any case, take over the tooltip text
        value = ctrlComp.GetPropertyValue(Of String)("ToolTipText", "")

        If value.Length > 0 Then
            strRet &= OutputCode.FormatString("§t§t§0.ToolTipText = §1;§n", compRef, TranslateHelpers.EmbedInQuotes(value, False))
        End If

        ' // be sure
        strRet &= OutputCode.FormatString("§t§t§0.DoubleClickEnabled = true;§n", compRef)

        ' // get the bevel property to reference it with the panel border - default is inset
        Dim intBevel As Integer = ctrlComp.GetPropertyValue(Of Integer)("Bevel", 1)
        border3DStyle = Functions.Choose(intBevel + 1, "Flat", "SunkenOuter", "RaisedOuter")
        strRet &= OutputCode.FormatString("§t§t§0.BorderStyle = System.Windows.Forms.Border3DStyle.§1;§n", compRef, border3DStyle)

        ' // special enhancement for the border style inside the panel class - add the border sides
        If intBevel <> 0 Then
            strRet &= OutputCode.FormatString("§t§t§0.BorderSides = (System.Windows.Forms.ToolStripStatusLabelBorderSides)(System.Windows.Forms.ToolStripStatusLabelBorderSides.Left | System.Windows.Forms.ToolStripStatusLabelBorderSides.Top | System.Windows.Forms.ToolStripStatusLabelBorderSides.Right | System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom);§n", compRef)
        End If

        verAlign = "MiddleLeft"

        ' // the image alignment follows the text alignment
        horAlign = "MiddleLeft"
        Dim align As PanelAlignmentConstants = CType(ctrlComp.GetPropertyValue(Of Integer)("Alignment", 0), PanelAlignmentConstants)

        If align = PanelAlignmentConstants.sbrCenter Then
            verAlign = "MiddleCenter"
            ' // right aligned: the text comes before the image
        ElseIf align = PanelAlignmentConstants.sbrRight Then
            verAlign = "MiddleRight"
            horAlign = "MiddleRight"
            strRet &= OutputCode.FormatString("§t§t§0.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage;§n", compRef)
        End If

        strRet &= OutputCode.FormatString("§t§t§0.ImageAlign = System.Drawing.ContentAlignment.§1;§n", compRef, horAlign)
        strRet &= OutputCode.FormatString("§t§t§0.TextAlign = System.Drawing.ContentAlignment.§1;§n", compRef, verAlign)

        ' // these properties have been handled here
        ctrlComp.ExcludedProperties.AddRange(New String() {"Width", "Height", "ToolTipText", "Bevel", "AutoSize", "Alignment"})


        Return strRet
    End Function
End Class
