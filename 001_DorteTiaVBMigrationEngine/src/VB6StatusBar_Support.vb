' Converts a VB6 status bar into three kinds of component: the wrapper, a separate StatusStrip
' companion, and one ToolStripStatusLabel per panel. ParseProperties runs first. It creates the
' companion and moves the visual properties onto it. It maps Align to Dock and builds the panel
' components, packing several panel values into one Tag text. GeneratePropertyCode and
' GeneratePropertyCodeCS then emit code that links the wrapper to the strip and adds the panels by
' name. The emitted names use the same "_Control" and "_Panel" plus 1-based index patterns that
' ParseProperties used when creating those components.
Imports System.Windows.Forms
Imports DorteTia.VB6Library

''' <summary>
''' VB6.StatusBar Support class
''' </summary>
<VB6ControlSupport(GetType(VB6StatusBar))> _
Public Class VB6StatusBar_Support
    Inherits VB6ControlSupportBase

    ''' <summary>
    ''' Returns only the newly created strip and panel components. The wrapper keeps whatever
    ''' properties are not moved or removed here, including every Panels.* entry, which the
    ''' generators read again.
    ''' </summary>
    Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
        Dim ctrlComp As VBComponent = info.Component
        Dim addedComps As New List(Of VBComponent)

        ' // get the panels
        Dim panelCount As Integer

        Dim defValue As Object
        Dim i As Integer
        Dim properties() As String

        ' // add the StatusStrip component
        Dim statusBarControl As VBComponent

        Dim statusStripName = ctrlComp.NetName & "_Control"
        ' The strip is parented to the wrapper's container, so it sits beside the wrapper rather
        ' than inside it. Its TypeName still identifies it as the VB6 status bar.
        statusBarControl = New VBComponent(statusStripName, GetType(StatusStrip), ctrlComp.Container)
        statusBarControl.TypeName = "MSComctlLib.StatusBar"

        ' // add the statusstrip control
        addedComps.Add(statusBarControl)

        '// set the companion 
        ctrlComp.CompanionComponent = statusBarControl

        ' // ShowTips defaults to True
        If Not ctrlComp.Properties.ContainsKey("ShowTips") Then
            ' Added before the move loop so that ShowTips is always moved. On the strip it becomes
            ' ShowItemToolTips = True even when the form never stored ShowTips.
            ctrlComp.Properties.Add("ShowTips", True)
        End If

        ' Fallback object passed to GetPropertyValue in the move loop. Each name there is checked
        ' with ContainsKey first.
        defValue = New Object()

        Dim propName As String
        Dim actualPropName As String

        properties = New String() {"Left", "Top", "Width", "Height", _
                                   "Font.Name", "Font.Size", "Font.Charset", "Font.Weight", _
                                   "Font.Underline", "Font.Italic", "Font.Strikethrough", _
                                   "BackColor", "CausesValidation", "Enabled", "ForeColor", _
                                   "ToolTipText", "TabIndex", "TabStop", "Tag", "Visible", "ShowTips"}

        ' Every listed property that is present is copied to the strip. All except Left and Top
        ' are then removed from the wrapper, so those two end up on both components. Absent
        ' properties create no entry on the strip.
        For Each propName In properties
            If ctrlComp.Properties.ContainsKey(propName) = True Then
                actualPropName = propName

                If propName = "ShowTips" Then
                    actualPropName = "ShowItemToolTips"
                End If

                ' // move the property to the statusstrip control
                statusBarControl.Properties.Add(actualPropName, ctrlComp.GetPropertyValue(Of Object)(propName, defValue))

                ' // be sure not to remove the Left/Top props
                If Not Functions.IsAnyOf(propName, "Left", "Top") Then
                    ctrlComp.RemoveProperty(propName)
                End If
            End If
        Next propName

        ' // handle given Align property
        Dim align As String = ctrlComp.GetPropertyValue(Of String)("Align", "")

        ' Align is mapped only for the digit strings 0 to 4, used as an index into the array. For
        ' example, "2" gives DockStyle.Bottom. An empty or other value leaves the strip without
        ' Dock.
        If Functions.IsAnyOf(align, "0", "1", "2", "3", "4") Then
            Dim dockStyleArray() As DockStyle = { _
                DockStyle.None, DockStyle.Top, DockStyle.Bottom, _
                DockStyle.Left, DockStyle.Right}

            statusBarControl.Properties.Add("Dock", dockStyleArray(CInt(align)))
        End If

        ' Panels are numbered from 1 in the form's properties, for example Panels.Panel1.Key. A
        ' count of 0 skips the loop, so no labels are created.
        panelCount = ctrlComp.GetPropertyValue(Of Integer)("Panels.NumPanels", 0)

        For i = 1 To panelCount
            ' // we add a panel now 
            Dim itemName = OutputCode.FormatString("§0_Panel§1", ctrlComp.NetName, i)

            ' The label is parented to the wrapper's Parent. NetWrapperType VB6Panel is the type
            ' VB6Panel_Support is registered for through its attribute.
            Dim statusLabel As New VBComponent(itemName, GetType(ToolStripStatusLabel), ctrlComp.Parent)
            statusLabel.TypeName = "MSComctlLib.Panel"
            statusLabel.NetWrapperType = GetType(VB6Panel)
            addedComps.Add(statusLabel)

            ' // go over all values to store
            Dim panelName As String
            Dim value As String
            Dim tagProperties As String
            Dim style As Integer

            Dim panelPrefix = OutputCode.FormatString("Panels.Panel§0.", i)

            ' // get the key
            panelName = panelPrefix & "Key"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "")

            ' tagProperties accumulates Key, Style, AutoSize, Text, MinWidth and the panel Tag
            ' through GetTagPropertyText. Each call gets its VB6 default as the third argument.
            tagProperties = VB6Utils.GetTagPropertyText("Key", value, "")

            panelName = panelPrefix & "Style"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "0")

            tagProperties &= VB6Utils.GetTagPropertyText("Style", value, "0")
            ' Style is read again as an integer only to decide below whether Enabled is copied.
            style = ctrlComp.GetPropertyValue(Of Integer)(panelName, 0)

            panelName = panelPrefix & "AutoSize"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "0")

            tagProperties &= VB6Utils.GetTagPropertyText("AutoSize", value, "0")

            panelName = panelPrefix & "Text"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "")

            If value.Length > 0 Then
                statusLabel.Properties.Add("Text", value)
                ' // need to be handled using the tag prop
                tagProperties &= VB6Utils.GetTagPropertyText("Text", value, "")
            End If

            panelName = panelPrefix & "MinWidth"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "")

            If value.Length > 0 Then
                ' // width determines if we must convert something
                Dim numVal As Integer = 0

                If Integer.TryParse(value, numVal) Then
                    ' MinWidth is divided by 1.764 and rounded, for example 1440 / 1.764 = 816.3,
                    ' giving 816. Values that are not integers skip this and add nothing to the
                    ' tag.
                    numVal = CInt(CInt(value) / 1.764)
                    value = numVal.ToString()
                    tagProperties &= VB6Utils.GetTagPropertyText("MinWidth", value, "")
                End If
            End If

            ' // picture handling (same as with toolbar)
            panelName = panelPrefix & "Picture"
            If ctrlComp.Properties.ContainsKey(panelName) Then
                ' The binary picture data is replaced first, and only then is the resulting
                ' property value handed to the label's Image.
                ResourceUtils.ReplaceBinaryProperty(ctrlComp, panelName, info.FileBytes, VB6BinaryFormat.Icon, Nothing)
                statusLabel.Properties.Add("Image", ctrlComp.Properties(panelName))
            End If

            ' // Enabled and Visible
            panelName = panelPrefix & "Enabled"

            value = ctrlComp.GetPropertyValue(Of String)(panelName, "")

            If value.Length > 0 Then
                If style = 0 Then
                    ' Enabled is copied only for Style 0 panels. For any other style the stored
                    ' Enabled value is dropped.
                    statusLabel.Properties.Add("Enabled", CBool(value))
                End If
            End If

            panelName = panelPrefix & "Visible"

            value = ctrlComp.GetPropertyValue(Of String)(panelName, "")

            If value.Length > 0 Then
                statusLabel.Properties.Add("Visible", CBool(value))
            End If

            ' // another special treatment is AutoSize
            panelName = panelPrefix & "AutoSize"
            ' Passed on as an integer from 0 to 2. VB6Panel_Support emits AutoSize = True for the
            ' value 2 when the label's Style property reads as 0.
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "0")

            ' // handle the AutoSize
            If Functions.IsAnyOf(value, "0", "1", "2") Then
                statusLabel.Properties.Add("AutoSize", CInt(value))
            End If

            panelName = panelPrefix & "Alignment"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "0")

            If Functions.IsAnyOf(value, "0", "1", "2") Then
                ' VB6Panel_Support casts this value to PanelAlignmentConstants. Center and right
                ' alignment change TextAlign and ImageAlign there.
                statusLabel.Properties.Add("Alignment", CInt(value))
            End If

            panelName = panelPrefix & "Bevel"
            ' A missing Bevel defaults to "1". VB6Panel_Support maps 0, 1 and 2 to Flat,
            ' SunkenOuter and RaisedOuter.
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "1")

            If Functions.IsAnyOf(value, "0", "1", "2") Then
                statusLabel.Properties.Add("Bevel", CInt(value))
            End If

            ' // at least, handle a tooltip
            panelName = panelPrefix & "Object.ToolTipText"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "")

            If value.Length > 0 Then
                statusLabel.Properties.Add("ToolTipText", value)
            End If

            ' // the panel's own Tag is stored together with the other values in the Tag property
            panelName = panelPrefix & "Object.Tag"
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "")

            tagProperties &= VB6Utils.GetTagPropertyText("Tag", value, "")

            ' // possibly set a new Tag 
            If tagProperties.Length > 0 Then
                ' // add the changed tag property
                statusLabel.SetProperty("Tag", tagProperties)
            End If

            panelName = panelPrefix & "Object.Width"
            ' A missing width defaults to 2592 twips, and 2592 / 26.4583 = 97.97, giving 98. The
            ' label's height comes from the strip's already moved Height, whose default 375 gives
            ' 14.
            value = ctrlComp.GetPropertyValue(Of String)(panelName, "2592")

            If value.Length > 0 AndAlso IsNumeric(value) Then
                ' // convert the size from twips using a constant factor
                Dim temp As Double = 26.4583
                Dim heightTemp As Integer = statusBarControl.GetPropertyValue(Of Integer)("Height", 375)

                statusLabel.Properties.Add("Width", CInt(CInt(value) / temp))
                statusLabel.Properties.Add("Height", CInt(CInt(heightTemp) / temp))
            End If
        Next i

        ' // so we return the added controls now
        Return addedComps.ToArray()
    End Function


    ' // overridden method to generate additional code - add the management properties
    Public Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
        ' The C# variant produces the same statements in C# syntax.
        If info.UseCSharp Then Return GeneratePropertyCodeCS(info)

        Dim ctrlComp As VBComponent = info.Component
        Dim compRef As String = info.CompRef

        ' // the value
        Dim strRet As String

        ' Same suffix that ParseProperties appended to name the companion strip.
        Dim statusStripName = compRef & "_Control"

        ' // its visual control
        strRet = OutputCode.FormatCode("§t§t§0.Size = New System.Drawing.Size(2, 2)§n", compRef)
        ' The wrapper receives only a fixed 2x2 size before this line. The strip it is linked to
        ' here carries the real size and panels.
        strRet &= OutputCode.FormatString("§t§t§0.StatusStrip = §1§n", compRef, statusStripName)

        ' // add the ToolStripStatusLabel of each panel
        Dim panelCount = ctrlComp.GetPropertyValue(Of Integer)("Panels.NumPanels", 0)

        If panelCount > 0 Then
            ' Emits a single AddRange call. For three panels on Sb it reads
            ' Sb_Control.Items.AddRange(New ... {Sb_Panel1, Sb_Panel2, Sb_Panel3}). With no panels
            ' it is skipped entirely.
            strRet &= OutputCode.FormatString("§t§t§0.Items.AddRange(New System.Windows.Forms.ToolStripItem() {", statusStripName)

            For i As Integer = 1 To panelCount
                ' Puts a separator before every name except the first.
                If i > 1 Then strRet &= ", "
                strRet &= OutputCode.FormatString("§0_Panel§1", compRef, i)
            Next

            strRet &= OutputCode.FormatString("})§n")
        End If

        Return strRet
    End Function

    ' // overridden method to generate additional code - add the management properties
    Public Overrides Function GeneratePropertyCodeCS(ByVal info As ControlSupportInfo) As String
        Dim ctrlComp As VBComponent = info.Component
        Dim compRef As String = info.CompRefCS

        ' // the value
        Dim strRet As String

        Dim statusStripName = compRef & "_Control"

        ' // its visual control
        strRet = OutputCode.FormatCode("§t§t§0.Size = new System.Drawing.Size(2, 2);§n", compRef)
        strRet &= OutputCode.FormatString("§t§t§0.StatusStrip = §1;§n", compRef, statusStripName)

        ' // add the ToolStripStatusLabel of each panel
        Dim panelCount = ctrlComp.GetPropertyValue(Of Integer)("Panels.NumPanels", 0)

        If panelCount > 0 Then
            ' Same list built with C# array syntax and a closing semicolon.
            strRet &= OutputCode.FormatString("§t§t§0.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {", statusStripName)

            For i As Integer = 1 To panelCount
                If i > 1 Then strRet &= ", "
                strRet &= OutputCode.FormatString("§0_Panel§1", compRef, i)
            Next

            strRet &= OutputCode.FormatString("});§n")
        End If

        Return strRet
    End Function
End Class
