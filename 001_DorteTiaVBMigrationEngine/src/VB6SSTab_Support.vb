Imports System.Windows.Forms
Imports DorteTia.VB6Library

''' <summary>
''' VB6.SSTab Support class
''' </summary>
<VB6ControlSupport(GetType(VB6SSTab))> _
Public Class VB6SSTab_Support
    Inherits VB6ControlSupportBase

    ' // overridden method to translate the control properties
    Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
        ' movedComps records every child placed through a Tab(n).Control(m) entry; any child
        ' missing from it afterwards is treated as an orphan and goes to the first page.
        Dim movedComps As List(Of VBComponent)
        Dim ctrlComp As VBComponent = info.Component

        ' // build the tab page structure
        Dim compList As New List(Of VBComponent)()
        Dim totalTabHeight As Single
        Dim tabCount As Integer
        Dim itemKeyList As New List(Of String)()
        movedComps = New List(Of VBComponent)()

        ' -1 means no selected tab found yet. AdjustLeftProperty sets it, through ByRef, to the
        ' tab of the first control whose Left was not shifted off screen.
        Dim selTabIndex As Integer = -1

        ' // get the translation-relevant property values
        tabCount = ctrlComp.GetPropertyValue(Of Integer)("Tabs", 3)
        ' TabHeight is read as an integer, default 520, and divided by 1.76; 520 gives about
        ' 295.45.
        Dim tabHeightInfo As Single = CSng(ctrlComp.GetPropertyValue(Of Integer)("TabHeight", 520) / 1.76)
        totalTabHeight = 0

        Dim tabPage As VBComponent
        Dim ctrlChild As VBComponent
        Dim childNdx As Integer
        Dim tabCaption As String
        Dim itemKey As String
        Dim itemText As String

        ' Only orientation 0 computes a vertical shift; any other value leaves totalTabHeight at
        ' 0, so Top values are kept.
        If ctrlComp.GetPropertyValue(Of Integer)("TabOrientation", 0) = 0 Then
            ' // tabs on top: child controls must be moved up by the height of the tabs
            totalTabHeight = tabHeightInfo

            ' // if a child control crosses the tab area, use its top position instead
            For Each childComp As VBComponent In ctrlComp.Components
                Dim temp1 As Single = childComp.GetPropertyValue(Of Single)("Top", 0)
                Dim temp2 As Single = temp1 + childComp.GetPropertyValue(Of Single)("Height", 0)

                ' Line controls have no Top or Height, so Y1 and Y2 are used as the upper and
                ' lower ends.
                If childComp.IsLineControl Then
                    temp1 = childComp.GetPropertyValue(Of Single)("Y1", 0)
                    temp2 = childComp.GetPropertyValue(Of Single)("Y2", 0)
                End If

                ' A child that starts inside the tab strip and ends below it lowers the shift to
                ' its own Top, so it lands at Top 0. Example: shift 295, child Top 200 and Height
                ' 300, shift becomes 200. Later children are compared against the lowered value.
                If temp1 - totalTabHeight < 0 AndAlso temp2 - totalTabHeight > 0 Then
                    totalTabHeight = temp1
                End If
            Next
        End If


        ' One TabPage is built per Tabs value, and these pages are the components returned.
        For tabNdx As Integer = 0 To tabCount - 1
            ' // build the tab page
            tabCaption = OutputCode.FormatString("§0_TabPage§1", ctrlComp.NetName, tabNdx)
            tabPage = New VBComponent(tabCaption, GetType(TabPage), ctrlComp)
            compList.Add(tabPage)
            itemText = OutputCode.FormatString("TabCaption(§0)", tabNdx)
            itemKey = ctrlComp.GetPropertyValue(Of String)(itemText, "")
            tabPage.Properties.Add("Text", Functions.FilterAmpersands(itemKey))
            tabPage.Properties.Add("BackColor", &H8000000F)

            ' // now move all the controls of this tab into the page
            tabCaption = OutputCode.FormatString("Tab(§0).", tabNdx)
            ' // get the count of controls for this particular tab
            ' // and loop in reverse order
            Dim ctrlCount As Integer = ctrlComp.GetPropertyValue(Of Integer)(tabCaption & "ControlCount", 0)
            Dim ctrlText As String

            For childNdx = ctrlCount - 1 To 0 Step -1
                ctrlText = ctrlComp.GetPropertyValue(Of String)(tabCaption & OutputCode.FormatString("Control(§0)", childNdx), "")
                ' // empty?
                If ctrlText = "" Then
                    Continue For
                End If

                ctrlChild = ctrlComp.GetChildComponent(ctrlText, False)

                ' An entry that names no child moves nothing. ConditionalBreak may stop in the
                ' debugger, and the loop then goes on.
                If ctrlChild Is Nothing Then
                    If VB6SpecialMethods.ConditionalBreak(1) Then
                        Stop
                    End If
                Else
                    ' Container is switched before the child joins the page, so it belongs to the
                    ' page rather than to the tab control.
                    ctrlChild.Container = tabPage
                    tabPage.Components.Add(ctrlChild)

                    ' // remember that the control has been moved
                    movedComps.Add(ctrlChild)

                    ' // adjust the left/top property of the control
                    AdjustLeftProperty(ctrlChild, tabNdx, selTabIndex, totalTabHeight)
                End If
            Next
        Next tabNdx

        ' // controls that are not listed in any tab are added to the first page
        If movedComps.Count < ctrlComp.Components.Count Then
            Dim page1Comp As VBComponent = compList(0)

            ' Orphans are adjusted with tabNdx 0, so one at an unshifted Left can make the first
            ' page the selected tab.
            For Each orphanComp As VBComponent In ctrlComp.Components
                If Not movedComps.Contains(orphanComp) Then
                    orphanComp.Container = page1Comp
                    AdjustLeftProperty(orphanComp, 0, selTabIndex, totalTabHeight)
                    page1Comp.Components.Add(orphanComp)
                End If
            Next
        End If

        ' Tab is only set when some control was found at an unshifted Left; otherwise the existing
        ' value stays.
        If selTabIndex >= 0 Then
            ' // set the selected tab
            ctrlComp.SetProperty("Tab", selTabIndex)
        End If

        ' // remove properties not available
        ctrlComp.RemoveProperties(itemKeyList)

        ' The children now live in the pages, so the tab control keeps none of them.
        ctrlComp.Components.Clear()

        Return compList.ToArray
    End Function

    ''' <summary>
    ''' check the position while adjusting
    ''' </summary>
    Private Sub AdjustLeftProperty(ByRef ctrlComp As VBComponent, _
                                   ByVal tabNdx As Integer, _
                                   ByRef selTabNdx As Integer, _
                                   ByVal deltaTop As Single)
        Dim val As Single

        ' Any exception is swallowed. Changes made before it stay in place, and the remaining ones
        ' are skipped.
        Try
            ' // controls on tabs that are not selected are moved to the left by 75000 twips,
            ' // so move them back into the visible area
            val = ctrlComp.GetPropertyValue(Of Single)("Left", 0)

            ' // check if the left property is outside the tab area
            If val < -50000 Then
                ' The -50000 threshold keeps controls that sit only slightly left of zero.
                ' Example: Left -74880 becomes 120.
                ctrlComp.SetProperty("Left", val + 75000)

                ' // in companion controls adjust as well
                If ctrlComp.CompanionComponent IsNot Nothing Then
                    ' The companion gets the control's restored Left, not its own Left shifted.
                    ctrlComp.CompanionComponent.SetProperty("Left", val + 75000)
                End If

                ' // check for line controls
            ElseIf ctrlComp.TypeName = "VB.Line" AndAlso ctrlComp.GetPropertyValue(Of Single)("X1", 0) < -50000 Then
                ' // in this case we don't have a Left property, it's X1 and X2
                ctrlComp.SetProperty("X1", ctrlComp.GetPropertyValue(Of Single)("X1", 0) + 75000)
                ctrlComp.SetProperty("X2", ctrlComp.GetPropertyValue(Of Single)("X2", 0) + 75000)

            ElseIf selTabNdx < 0 Then
                ' Only a control left in place marks its tab as selected, and only the first such
                ' control counts.
                selTabNdx = tabNdx
            End If

            ' // adjust the vertical position
            If Not ctrlComp.IsLineControl Then
                ' The vertical shift applies to every moved control on every page.
                val = ctrlComp.GetPropertyValue(Of Single)("Top", 0)
                ctrlComp.SetProperty("Top", val - deltaTop)

                ' // in companion controls adjust as well
                If ctrlComp.CompanionComponent IsNot Nothing Then
                    ctrlComp.CompanionComponent.SetProperty("Top", val - deltaTop)
                End If
            Else
                val = ctrlComp.GetPropertyValue(Of Single)("Y1", 0)
                ctrlComp.SetProperty("Y1", val - deltaTop)
                val = ctrlComp.GetPropertyValue(Of Single)("Y2", 0)
                ctrlComp.SetProperty("Y2", val - deltaTop)
            End If

        Catch ex As Exception
            ' // non found...
        End Try
    End Sub


    ' // overridden method to generate the size of the tabs
    Public Overloads Overrides Function GeneratePropertyCode(ByVal info As ControlSupportInfo) As String
        Dim ctrlComp As VBComponent = info.Component

        Dim tabHeight As Single

        ' // sizing
        tabHeight = CSng(ctrlComp.GetPropertyValue(Of Integer)("TabHeight", 520) / 1.76)
        ' Same scaling as ParseProperties before the pixel ratio; CInt rounds to the nearest
        ' value, with halves going to even. The item width is always 62.
        tabHeight /= VB6Utils.UnitToPixelRatio(1, True)

        ' // what language we use?
        If Not info.UseCSharp Then
            ' Visual Basic output refers to NetName, while C# output uses CompRefCS.
            Return OutputCode.FormatString( _
                "§t§t§0.ItemSize = New System.Drawing.Size(62, §1)§n", _
                ctrlComp.NetName, _
                CInt(tabHeight))
        Else
            Return OutputCode.FormatString( _
                "§t§t§0.ItemSize = new System.Drawing.Size(62, §1);§n", _
                info.CompRefCS, _
                CInt(tabHeight))
        End If

    End Function
End Class
