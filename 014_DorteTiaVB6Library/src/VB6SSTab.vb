Imports DorteTia.VB6Library.TabDlg

Imports DorteTia.VB6Library.Events

Imports DorteTia.VB6Library.VBRUN
Imports SD = System.Drawing
Imports SDI = System.Drawing.Imaging
Imports SW = System.Windows
Imports SWF = System.Windows.Forms
Imports SWFI = System.Windows.Forms.ImageList
Imports System.Text.RegularExpressions

''' <summary>
''' Represents the VB6 SSTab control
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
<VB6Object("TabDlg.SSTab", DefaultMember:="Tab", _
    TranslateProperties:="MultiLine=Multiline", DefaultPropertyValues:="SizeMode=1,MultiLine=True,ShowToolTips=True,BackColor=&H8000000F", _
    IgnoreMembers:="Tabs|TabHeight|Tab\(.+|TabCaption\(.+|TabPicture\(.+")> _
<System.ComponentModel.DefaultEvent("DblClick")> _
Public Class VB6SSTab
    Inherits SWF.TabControl
    Implements IVB6Control
    Implements IVB6ControlContainer
    Implements System.ComponentModel.ISupportInitialize
    Implements IVB6CopyProperties
    Implements IClassicDragDrop

#Region "Class TabPageInfo"

    ''' <summary>
    ''' Per-page state kept in TabPage.Tag. Its Parent survives removal of the page from TabPages,
    ''' and Enabled is the flag OnSelecting and OnDrawItem check.
    ''' </summary>
    Friend Class TabPageInfo
        Public Sub New(ByVal parentTab As VB6SSTab)
            Me.Parent = parentTab
        End Sub

        Public Parent As VB6SSTab
        Public Enabled As Boolean = True ' True to enable tab button
    End Class

#End Region

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns the top level .NET control
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
     System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As SWF.TabControl
        Get
            Return Me
        End Get
    End Property
#Region "Creation/initialization"

    ''' <summary>
    ''' True from construction until EndInit runs outside design mode. While True, the Tab setter
    ''' selects by raw index and no Click is raised.
    ''' </summary>
    Protected ObjectIsInitializing As Boolean = True

#Region "Implementation of ISupportInitialize"

    ' called before object is initialized by designer
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    ' called after object has been initialized by designer
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' In design mode nothing below runs: OriginalTabPages stays empty, no page events are
        ' registered, and ObjectIsInitializing stays True.
        If VB6Utils.IsDesignMode Then Return

        ' The shift logic in OnSelectedIndexChanged starts from this value. It must hold the page
        ' that was not pushed off-screen by the loop below.
        previousSelectedTab = SelectedIndex

        For i As Integer = 0 To TabPages.Count - 1
            If i <> SelectedIndex Then
                ' Controls on every page except the selected one are moved 75000 twips to the left
                ' so they start off-screen. At 15 twips per pixel that is 5000 pixels.
                ' OnSelectedIndexChanged moves them back by the same amount when their page is
                ' selected.
                AdjustLeftProperty(i, -75000)
            End If
            Dim page As SWF.TabPage = TabPages(i)

            ' register all custom events, and add it to the list of pages, in original order
            RegisterPageEvents(page, True)
            ' OriginalTabPages keeps the designer order for good. Every index used by Tab,
            ' TabVisible, TabEnabled and TabCaption refers to this list, not to TabPages.
            OriginalTabPages.Add(page)
        Next

        Dim form As SWF.Form = FindForm()
        ' Hot keys are caught at form level only when KeyPreview is on when EndInit runs.
        ' Otherwise the form has to call ProcessHotKey itself.
        If Not form Is Nothing AndAlso form.KeyPreview Then
            AddHandler form.KeyDown, AddressOf Form_KeyDown
        End If
        ' From here on, the Tab setter checks tab visibility, and OnSelectedIndexChanged may raise
        ' Click.
        ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Calls must pair a True with a later False for the same page. Registering a page twice would
    ''' raise every VB6 event twice.
    ''' </summary>
    Private Sub RegisterPageEvents(ByVal page As TabPage, ByVal register As Boolean)

        If register Then
            AddHandler page.Paint, AddressOf OnTabPaint
            AddHandler page.MouseLeave, AddressOf OnTabMouseLeave
            AddHandler page.MouseDown, AddressOf OnTabMouseDown
            AddHandler page.MouseUp, AddressOf OnTabMouseUp
            AddHandler page.MouseMove, AddressOf OnTabMouseMove
            AddHandler page.MouseDoubleClick, AddressOf OnTabMouseDoubleClick
        Else
            RemoveHandler page.Paint, AddressOf OnTabPaint
            RemoveHandler page.MouseLeave, AddressOf OnTabMouseLeave
            RemoveHandler page.MouseDown, AddressOf OnTabMouseDown
            RemoveHandler page.MouseUp, AddressOf OnTabMouseUp
            RemoveHandler page.MouseMove, AddressOf OnTabMouseMove
            RemoveHandler page.MouseDoubleClick, AddressOf OnTabMouseDoubleClick
        End If
    End Sub


#End Region

#Region "Hot key processing"

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As SWF.KeyEventArgs)
        ProcessHotKey(e)
    End Sub

    ''' <summary>
    ''' Called by top level form to process a key event that may correspond
    ''' to a hot key in one of the tabs.
    ''' </summary>
    ''' <param name="e">The key event args</param>
    Public Sub ProcessHotKey(ByVal e As SWF.KeyEventArgs)
        ' The form KeyDown handler added in EndInit is never removed, so this can run after the
        ' control is disposed.
        If e.Alt Then
            ' Create a regular expression that will match &<char> in a caption. Note that
            ' && should convert to & and isn't a hot key.
            If Me.IsDisposed Then Return
            ' For 0-9 and A-Z, Keys values equal the character codes of the digit or upper-case
            ' letter, for example Keys.A = 65. Chr(code) therefore gives the caption character to
            ' look for.
            Dim code As Integer = CInt(e.KeyCode)
            If (code >= Asc("0") AndAlso code <= Asc("9")) OrElse _
               (code >= Asc("A") AndAlso code <= Asc("Z")) Then

                ' The negative lookbehind stops "&&A" from matching, while "&A" matches.
                ' IgnoreCase lets Alt+A match both "&A" and "&a". The first match in TabPages
                ' order wins. Hidden pages are not in TabPages, so they never match.
                Dim r As New Regex("(?<!&)&" & Chr(code), RegexOptions.IgnoreCase)
                ' match the key to one of the tabs.
                For Each page As SWF.TabPage In TabPages
                    If r.IsMatch(page.Text) Then
                        ' Assigning SelectedTab goes through OnSelecting with IgnoreOnSelecting
                        ' False, so a disabled page's selection is cancelled there. The key is
                        ' still marked handled.
                        SelectedTab = page
                        e.Handled = True
                        e.SuppressKeyPress = True
                        Return
                    End If
                Next
            End If
        End If
    End Sub
#End Region

#Region "Implementation of IVB6ControlContainer"

    ''' <summary>
    ''' The scale is always twips; assignments are ignored.
    ''' </summary>
    Private Property ScaleMode() As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return VBRUN.ScaleModeConstants.vbTwips
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
        End Set
    End Property

    Private Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        ' In design mode values pass through unconverted.
        If Me.DesignMode Then Return width
        If fromScale < 0 Then fromScale = CInt(ScaleMode)
        If toScale < 0 Then toScale = CInt(ScaleMode)
        ' The value is divided by the source unit's ratio and multiplied by the target unit's.
        ' When both scales are omitted they are twips, so the value comes back unchanged.
        Return width / VB6Utils.UnitToPixelRatio(fromScale, True) * VB6Utils.UnitToPixelRatio(toScale, True)
    End Function

    Private Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        If Me.DesignMode Then Return height
        If fromScale < 0 Then fromScale = CInt(ScaleMode)
        If toScale < 0 Then toScale = CInt(ScaleMode)
        Return height / VB6Utils.UnitToPixelRatio(fromScale, False) * VB6Utils.UnitToPixelRatio(toScale, False)
    End Function

    Private Function IVB6ControlContainer_AllocateGraphics(Optional ByVal defaultGraphics As System.Drawing.Graphics = Nothing) As System.Drawing.Graphics Implements IVB6ControlContainer.AllocateGraphics
        ' No graphics are supplied, so callers receive Nothing.
        Return Nothing
    End Function

    Private Sub IVB6ControlContainer_ReleaseGraphics(ByVal gr As System.Drawing.Graphics) Implements IVB6ControlContainer.ReleaseGraphics
    End Sub

    Private Sub IVB6ControlContainer_Invalidate() Implements IVB6ControlContainer.Invalidate
    End Sub

    ''' <summary>
    ''' isSize is ignored here. CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer
        ' incoming value is twips
        Return CInt(Me.ScaleX(x, , VBRUN.ScaleModeConstants.vbPixels))
    End Function

    Private Function IVB6ControlContainer_ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return ToPixelsX(x, isSize)
    End Function

    Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, _
                                                 Optional ByVal ignoreMenu As Boolean = False) As Integer
        ' incoming value is twips
        Return CInt(Me.ScaleY(y, , VBRUN.ScaleModeConstants.vbPixels))
    End Function

    Private Function IVB6ControlContainer_ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return ToPixelsY(y, isSize, ignoreMenu)
    End Function

    Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single
        Return Me.ScaleX(x, VBRUN.ScaleModeConstants.vbPixels)
    End Function

    Private Function IVB6ControlContainer_FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return FromPixelsX(x, isSize)
    End Function

    Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, _
                                                    Optional ByVal ignoreMenu As Boolean = False) As Single
        Return Me.ScaleY(y, VBRUN.ScaleModeConstants.vbPixels)
    End Function

    Private Function IVB6ControlContainer_FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return FromPixelsY(y, isSize, ignoreMenu)
    End Function

#End Region

#End Region

#Region "Repainting"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Light-weight controls are drawn after the base paint so they appear above the
        ' background.
        OnTabPaint(e.Graphics)
    End Sub

    Protected Sub OnTabPaint(ByVal sender As Object, ByVal e As SWF.PaintEventArgs)
        OnTabPaint(e.Graphics)
    End Sub

    Protected Sub OnTabPaint(ByVal gr As SD.Graphics)
        ' draw all light-weight controls
        VB6Utils.RefreshLightweightControls(Me, gr)
    End Sub

    ' individual pages already set their tops correctly.
    Protected Sub OnTabMouseDown(ByVal sender As Object, ByVal e As SWF.MouseEventArgs)
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), "MouseDown")
    End Sub

    Protected Sub OnTabMouseUp(ByVal sender As Object, ByVal e As SWF.MouseEventArgs)
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), "MouseUp")
    End Sub

    Protected Sub OnTabMouseMove(ByVal sender As Object, ByVal e As SWF.MouseEventArgs)
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), "MouseMove")
    End Sub

    Protected Sub OnTabMouseDoubleClick(ByVal sender As Object, ByVal e As SWF.MouseEventArgs)
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), "DblClick")
    End Sub

    ' convert a mouse event on a page into coordinates relative to the control
    Private Function GetTabMouseArgs(ByVal e As SWF.MouseEventArgs) As SWF.MouseEventArgs
        ' Page coordinates start below the tab row, so only Y is shifted, by the tab height in
        ' pixels. For example, with a 300-twip tab height at 15 twips per pixel, a page point at Y
        ' = 5 is reported at Y = 25. X is passed through unchanged.
        Dim translate As Integer = CInt(ScaleY(Me.TabHeight, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        Return New SWF.MouseEventArgs(e.Button, e.Clicks, e.X, e.Y + translate, e.Delta)
    End Function

    ' redirected from TabPage.MouseLeave event
    Protected Sub OnTabMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

#End Region

#Region "Helpers for DockStyle"

    ' SSTab page is invisible when not selected which maps to the TabControl.SelectedTab; so, 
    ' we have to keep a list of pages which are always visible.
    Friend OriginalTabPages As New List(Of SWF.TabPage)

    ' Return the n-th page
    Protected Function GetPage(ByVal index As Integer) As SWF.TabPage
        ' The index refers to OriginalTabPages, so hidden pages are still reachable. Out-of-range
        ' values raise the VB6 invalid index error.
        If index < 0 OrElse index >= OriginalTabPages.Count Then
            VB6Errors.InvalidPropertyArrayIndex(Nothing)
        End If
        Return OriginalTabPages(index)
    End Function

    ' implement visibility logic for pages
    Private Function GetPageVisible(ByVal index As Integer) As Boolean
        ' only one page visible at a time
        Dim page As SWF.TabPage = GetPage(index)
        ' This returns False only for a page whose Visible is True and which is not the selected
        ' tab.
        If page.Visible AndAlso page IsNot SelectedTab Then Return False

        Return True
    End Function


    ''' <summary>
    ''' This counts pages reported visible and returns the original index of the SelectedIndex-th
    ''' one. It falls back to SelectedIndex if the count runs out, and returns a negative value
    ''' unchanged.
    ''' </summary>
    Private Function GetSelectedIndex() As Integer
        ' in case of error
        If SelectedIndex < 0 Then Return SelectedIndex

        Dim i As Integer = 0
        ' deduce from visbility
        For j As Integer = 0 To OriginalTabPages.Count - 1
            If GetPageVisible(j) Then
                If i = SelectedIndex Then
                    Return j
                End If
                i += 1
            End If
        Next
        Return SelectedIndex
    End Function

#End Region

#Region "PageParent property"


    ''' <summary>
    ''' retrieves the logical parent tab control of the specified page (if any).
    ''' Replacement functionality to access the invisible SSTabPage.Parent
    ''' property in VB6.
    ''' </summary>
    Public Shared Function GetTabPageParent(ByVal page As TabPage) As VB6SSTab
        ' This creates the info on first access. A page hidden through TabVisible has Parent set
        ' to this control, so the lookup works even though the page is no longer in the control's
        ' collection.
        Return GetTabPageInfo(page).Parent
    End Function

#End Region

#Region "Misc helper functions"

    ' returns an object containing info on the TabPage; physically create it,
    ' if necessary
    Private Shared Function GetTabPageInfo(ByVal page As SWF.TabPage) As TabPageInfo
        ' Any non-TabPageInfo value in page.Tag is replaced, so this control owns the Tag of its
        ' pages.
        Dim info As TabPageInfo = TryCast(page.Tag, TabPageInfo)
        If info Is Nothing Then
            ' Parent is Nothing if the page is not hosted by a VB6SSTab when the info is first
            ' created.
            info = New TabPageInfo(TryCast(page.Parent, VB6SSTab))
            page.Tag = info
        End If
        Return info
    End Function


#End Region

#Region "Implementation of IVB6CopyProperties"

    Public Sub CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        ' CType throws for an object of another type. Only Nothing reaches the early return.
        Dim other As VB6SSTab = CType(control, VB6SSTab)
        If other Is Nothing Then Return

        ' copy all properties
        VB6Utils.CopyProperties(other, Me, New String() {})

        ' copy content
        For Each otherPage As SWF.TabPage In other.OriginalTabPages
            ' Pages are appended after any existing ones. Only Text and the page's Enabled are
            ' copied; child controls and the stored TabPageInfo flag are not.
            Dim page As SWF.TabPage = CreateTabPage()
            page.Text = otherPage.Text
            page.Enabled = otherPage.Enabled
        Next
    End Sub

#End Region

#Region "Enabled control"

    ''' <summary>
    ''' This property is Shadows, so setting Enabled through a TabControl or Control reference skips
    ''' the refresh.
    ''' </summary>
    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
            ' vb6 requires an explicit refresh of the control after enabling/disabling the
            ' control in order to update all child controls.
            MyBase.Refresh()
        End Set
    End Property


#End Region

#Region "New Properties/Method"

#Region "Add/Remove SSTab page"


    Private SaveActiveControl As SWF.Control

    Private m_RestoreFocusOnTab As Boolean

    ' describes if the former focussed control should be reactivated when changing tab pages
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Behavior")> _
    Public Property RestoreFocusOnTab() As Boolean
        Get
            Return m_RestoreFocusOnTab
        End Get
        Set(ByVal value As Boolean)
            m_RestoreFocusOnTab = value
        End Set
    End Property

    Private Sub SaveFocusControl()
        ' Parent here is the shadowed VB6 Parent. Focus is only remembered when its object is a
        ' Form or a UserControl; for other parents the previously saved control is kept.
        Dim parentObject As Object = Me.Parent
        If Not Me.RestoreFocusOnTab Then Return

        ' save currenctly focussed control in parent form/control
        If TypeOf parentObject Is SWF.Form Then
            SaveActiveControl = CType(parentObject, SWF.Form).ActiveControl
        ElseIf TypeOf parentObject Is SWF.UserControl Then
            SaveActiveControl = CType(parentObject, SWF.UserControl).ActiveControl
        End If
    End Sub

    Private Sub RestoreFocusControl()
        ' The saved control is cleared after one attempt, so each save restores focus at most
        ' once. Focus failures are ignored.
        If SaveActiveControl IsNot Nothing Then
            Try
                SaveActiveControl.Focus()
            Catch ex As Exception
                ' ignore possible Control.Focus() failure when switching tabs.
            End Try
            SaveActiveControl = Nothing
        End If
    End Sub

    Private m_TabCaptionAlignment As SD.StringAlignment = SD.StringAlignment.Center

    ''' <summary>
    ''' Gets or sets the alignment of the control's caption.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(GetType(SD.StringAlignment), "Center")> _
    Public Property TabCaptionAlignment() _
        As SD.StringAlignment
        Get
            Return m_TabCaptionAlignment
        End Get
        Set(ByVal value As SD.StringAlignment)
            ' The refresh runs only when the value changes and refreshes are not paused.
            If m_TabCaptionAlignment <> value Then
                m_TabCaptionAlignment = value
                PerformRefresh()
            End If
        End Set
    End Property

    Private m_DisableRefresh As Boolean

    ''' <summary>
    ''' Pause all refreshes until enabled again.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DisableRefresh() As Boolean
        Get
            Return m_DisableRefresh
        End Get
        Set(ByVal value As Boolean)
            ' Setting False always refreshes, even if refreshes were not paused.
            m_DisableRefresh = value
            If value = False Then Me.Refresh()
        End Set
    End Property

    Protected Sub PerformRefresh()
        If Not Me.DisableRefresh Then Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the index of the currently selected tab. We may need to adjust
    ''' this if the tab control at design time had tabs which were marked invisible
    ''' or disabled.
    ''' </summary>
    ''' <value>The currently selected tab control.</value>
    Public Shadows Property Tab() As Short
        Get
            ' does not correspond to TabControl.SelectedTab
            If VB6Utils.IsDesignMode Then Return m_Tab
            ' This is the position of SelectedTab in OriginalTabPages, not in TabPages. It is -1
            ' when nothing is selected.
            If SelectedIndex >= 0 Then Return CShort(OriginalTabPages.IndexOf(SelectedTab))
            Return CShort(SelectedIndex)
        End Get
        Set(ByVal value As Short)
            ' The value is stored before the design-mode check, so the design-time getter returns
            ' what was last set.
            m_Tab = value
            ' does not correspond to TabControl.SelectedTab
            If VB6Utils.IsDesignMode Then Return

            ' The focused control is saved before the selection changes, so OnSelectedIndexChanged
            ' can restore it through RestoreFocusControl.
            SaveFocusControl()

            ' at startup, we don't care if the tab is not marked visible
            If ObjectIsInitializing OrElse Not Me.Visible Then
                ' VB will usually set this to the value it was saved with, even if
                ' enabled/visibility has changed from the initial condition. That's
                ' why we don't care if we set an invivible tab.
                SelectedIndex = CInt(value)
                Return
            End If

            ' Once initialised and visible, selecting a page that GetPageVisible reports as not
            ' visible raises the VB6 invalid property value error.
            If Not GetPageVisible(value) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If Me.Enabled Then
                ' This flag stops OnSelecting from cancelling the selection of a disabled page
                ' chosen from code. A user click on a disabled tab is still cancelled.
                IgnoreOnSelecting = True
                SelectedTab = GetPage(value)
                IgnoreOnSelecting = False
            Else
                ' IgnoreOnSelecting set to True so that OnSelecting doesn't cancel
                ' the selection of a disabled page
                IgnoreOnSelecting = True
                Try
                    ' necessary to allow setting SelectedIndex from a disabled
                    ' control.
                    If MyBase.Parent.Enabled Then
                        ' The base Enabled is set directly so the shadowed setter's Refresh is
                        ' skipped. The control is only re-enabled when its parent is enabled.
                        MyBase.Enabled = True
                    End If
                    SelectedTab = GetPage(value)
                Finally
                    ' restore changed value of enabled state
                    If MyBase.Parent.Enabled Then
                        ' This runs in Finally, so the control is disabled again even if GetPage
                        ' raises an error. Going through the shadowed Enabled also refreshes the
                        ' child controls.
                        Me.Enabled = False
                    End If
                    IgnoreOnSelecting = False
                End Try
            End If

            ' VB behaviour: changing the tab also sends a click event even if invisible.
            ' Raise the event manually
            If Not Me.Visible Then OnSelectedIndexChanged(EventArgs.Empty)

        End Set
    End Property

    ''' <summary>
    ''' Return or set the number of tabs in the control
    ''' </summary>
    ''' <value>The number of tabs</value>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Tabs() As Short
        Get
            ' return the *original* number of tabs, not the actual length
            ' of the TabControl.TabPages array
            Return CShort(OriginalTabPages.Count)
        End Get
        Set(ByVal value As Short)
            ' Pages are added or removed one at a time. Removals always take the last page in
            ' original order.
            While value <> Me.Tabs
                If value < Me.Tabs Then
                    RemoveLastTabPage()
                Else
                    CreateTabPage()
                End If
            End While
        End Set
    End Property

    ' creates a TabPage in the control as if a Tabs property were incremented
    Private Function CreateTabPage() As TabPage
        ' New pages take the colours held by the shadowed BackColor and ForeColor, not the
        ' TabControl's own colours.
        Dim page As New TabPage
        ' the new page takes the current color values
        page.BackColor = m_BackColor
        page.ForeColor = m_ForeColor
        ' set a default caption
        page.Text = "Tab " & Me.Tabs
        ' The caption above was set while Me.Tabs still held the old count, so the third page is
        ' named "Tab 2", matching its zero-based index.
        TabPages.Add(page)
        OriginalTabPages.Add(page)
        ' register all the events
        RegisterPageEvents(page, True)
        Return page
    End Function

    Private Sub RemoveLastTabPage()
        ' The last page may be hidden, which means it is not in TabPages. The Contains check below
        ' allows for that. Its events are unregistered first.
        Dim page As TabPage = GetPage(Me.Tabs - 1)
        RegisterPageEvents(page, False)
        If (TabPages.Contains(page)) Then
            TabPages.Remove(page)
        End If
        OriginalTabPages.Remove(page)
    End Sub

    ''' <summary>
    ''' return or set the tab control currently selected tab. This corresponds to
    ''' the Text property of the selected tab.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property Caption() As String
        Get
            ' Tab is the index in OriginalTabPages, which the default property indexes. A Tab of
            ' -1 reaches GetPage and raises the index error.
            Return Me(Tab)
        End Get
        Set(ByVal Value As String)
            Me(Tab) = Functions.FilterAmpersands(Value)
        End Set
    End Property

    ''' <summary>
    ''' Return or set the tab control selected tab caption. Translated to
    ''' the Text property of the specified tab.
    ''' </summary>
    ''' <value>The tab caption.</value>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Default Public Property TabCaption(ByVal index As Short) As String
        Get
            ' TabPage.Text -> TabControl.TabText with access modifiers and ampersand filtering
            Return GetPage(index).Text
        End Get
        Set(ByVal Value As String)
            GetPage(index).Text = Functions.FilterAmpersands(Value)
            PerformRefresh()
        End Set
    End Property

    ''' <summary>
    ''' Return or set the tab control tab orientation. Really a matter of where
    ''' the tabs are located: top, left, right or bottom.
    ''' </summary>
    ''' <value>One of the tab orientation values.</value>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property TabOrientation() As TabOrientationConstants
        Get
            ' Any alignment not listed reads as top, and any unknown orientation value sets top.
            Select Case Me.Alignment
                Case SWF.TabAlignment.Bottom
                    Return TabOrientationConstants.ssTabOrientationBottom
                Case SWF.TabAlignment.Left
                    Return TabOrientationConstants.ssTabOrientationLeft
                Case SWF.TabAlignment.Right
                    Return TabOrientationConstants.ssTabOrientationRight
                Case Else
                    Return TabOrientationConstants.ssTabOrientationTop
            End Select
        End Get
        Set(ByVal Value As TabOrientationConstants)
            Select Case Value
                Case TabOrientationConstants.ssTabOrientationBottom
                    Me.Alignment = SWF.TabAlignment.Bottom
                Case TabOrientationConstants.ssTabOrientationLeft
                    Me.Alignment = SWF.TabAlignment.Left
                Case TabOrientationConstants.ssTabOrientationRight
                    Me.Alignment = SWF.TabAlignment.Right
                Case Else
                    Me.Alignment = SWF.TabAlignment.Top
            End Select
        End Set
    End Property

#Region "Unsupported Properties"

    <System.ComponentModel.DesignerSerializationVisibility( _
     System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("The BackColor and ForeColor properties aren't supported.")> _
    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_BackColor)> _
    Public Overrides Property BackColor() As SD.Color
        Get
            ' NOT SUPPORTED IN VB6
            Return m_BackColor
        End Get
        Set(ByVal Value As SD.Color)
            ' NOT SUPPORTED IN VB6
            m_BackColor = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_BackColor)> _
    <System.Obsolete("The BackColor and ForeColor properties aren't supported.")> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property ForeColor() As SD.Color
        Get
            ' NOT SUPPORTED IN VB6
            Return m_ForeColor
        End Get
        Set(ByVal Value As SD.Color)
            ' NOT SUPPORTED IN VB6
            m_ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Return the number of lines in the control.
    ''' </summary>
    ''' <value>The number of lines.</value>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Rows() As Short
        Get
            Return CShort(RowCount)
        End Get
    End Property

    ''' <summary>
    ''' Return or set the tab control tab height. This is the ItemSize.Height port.
    ''' </summary>
    ''' <value>The tab height in twips.</value>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Shadows Property TabHeight() As Single
        Get
            Return VB6Utils.FromPixelY(Me, ItemSize.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            ' The value is in twips and is converted to pixels; the tab width is kept.
            Dim iPx As Integer = VB6Utils.ToPixelY(Me, Value, True, False)
            Dim sz As SD.Size = ItemSize
            ItemSize = New SD.Size(sz.Width, iPx)
        End Set
    End Property

    ''' <summary>
    ''' return or set the tab control maximum tab width
    ''' </summary>
    ''' <value>The width in twips</value>
    ''' <remarks>A nonzero value sets the width of the tabs when Style is
    ''' ssStyleTabbedDialog.</remarks>
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property TabMaxWidth() As Single
        Get
            Return Me.m_TabMaxWidth
        End Get
        Set(ByVal Value As Single)
            ' The value is stored even when it is not applied. The tab width changes only for a
            ' nonzero value while Style is ssStyleTabbedDialog. Setting Style later does not
            ' reapply it.
            m_TabMaxWidth = Value

            ' handle the special case.
            If Value <> 0 AndAlso Me.m_Style = TabDlg.StyleConstants.ssStyleTabbedDialog Then
                ' must do this at run-time
                Dim iPX As Integer = VB6Utils.ToPixelX(Me, Value, True)
                ItemSize = New SD.Size(iPX, ItemSize.Height)
            End If
        End Set
    End Property

    ' defines the representation of the tab control. This is approximated by setting
    ' the SizeMode property to Fixed (ssStyleTabbedDialog) or Normal (other styles).
    <System.Obsolete("The Style property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.SizeMode property.")> _
    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_Style)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Style() As TabDlg.StyleConstants
        Get
            Return m_Style
        End Get
        Set(ByVal value As TabDlg.StyleConstants)
            m_Style = value
            ' Fixed size mode makes every tab use ItemSize.Width, which TabMaxWidth sets.
            If value = TabDlg.StyleConstants.ssStyleTabbedDialog Then
                Me.SizeMode = SWF.TabSizeMode.Fixed
            Else
                Me.SizeMode = SWF.TabSizeMode.Normal
            End If
        End Set
    End Property

    ' Number of tabs before a second row is created: approximated by the Multiline property
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_TabsPerRow)> _
    <System.Obsolete("The TabsPerRows property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.MultiLine property.")> _
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property TabsPerRow() As Short
        Get
            Return m_TabsPerRow
        End Get
        Set(ByVal Value As Short)
            ' Multiline follows the tab count at the moment of assignment. For example, 3 per row
            ' with 5 tabs gives multi-line tabs, and 6 per row with 5 tabs gives single-line tabs.
            ' Later changes to Tabs do not update it.
            m_TabsPerRow = Value
            ' SSTab should set this property at design time. As a failsafe,
            ' imitate Win32 control behaviour
            Me.Multiline = (Value < Me.Tabs)
        End Set
    End Property


    ''' <summary>
    ''' The picture in the display area isn't supported.
    ''' </summary>
    ''' <value>Always Nothing</value>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("The Picture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_Picture)> _
    <System.ComponentModel.Browsable(False)> _
    Public Shadows Property Picture() As SD.Image
        Get
            Return Nothing          ' TabControl does not implement "classic style" tabs
        End Get
        Set(ByVal value As SD.Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, _
                     "The Picture property isn't supported. This replacement property always " & _
                             "returns Nothing; assigning a non-Nothing value throws an exception.")
            End If
        End Set
    End Property

#Region "Tab Dependent Properties/Methods"

    ''' <summary>
    ''' The picture of a tab isn't supported.
    ''' </summary>
    Public Property TabPicture(ByVal index As Short) As SD.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As SD.Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, _
                     "The TabPicture property isn't supported. This replacement property always " & _
                             "returns Nothing; assigning a non-Nothing value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return or set the visibility of the specified tab.
    ''' </summary>
    Public Property TabVisible(ByVal index As Short) As Boolean
        Get
            Return GetPageVisible(index)
        End Get
        Set(ByVal value As Boolean)
            If GetPageVisible(index) = value Then Return

            Dim isInTabPages, isSelected As Boolean
            Dim page As SWF.TabPage = GetPage(index)
            isSelected = page Is SelectedTab
            isInTabPages = TabPages.Contains(page)

            If isSelected Then
                If isInTabPages Then
                    ' no Click event when the selection moves away from a hidden tab
                    If Not value AndAlso TabCount > 1 Then
                        ' Changing SelectedTab below raises OnSelectedIndexChanged. This flag
                        ' suppresses the Click for that one change. It is cleared at the end of
                        ' OnSelectedIndexChanged, so only one Click is swallowed. It is not set
                        ' when this is the only tab left.
                        IgnoreClickEvent = True
                    End If
                    SelectedTab = Nothing
                End If
            End If
            If isSelected AndAlso Not value Then
                SaveFocusControl()
            End If

            page.Visible = Not value

            If Not value AndAlso isInTabPages Then
                ' Removing the page from TabPages hides its tab button. The page stays in
                ' OriginalTabPages, so indexes passed to Tab, TabVisible and TabEnabled keep
                ' pointing at the same page.
                TabPages.Remove(page)
                If isSelected AndAlso TabPages.Count > 0 Then
                    ' When the selected page is hidden, selection falls back to the first
                    ' remaining tab button, not to a neighbour.
                    SelectedTab = TabPages(0)
                End If
                ' remember the logical parent of the removed page
                GetTabPageInfo(page).Parent = Me
            ElseIf value And Not isInTabPages Then
                ' make sure the window handle exists before inserting the page
                Dim ctlHandle As IntPtr = Me.Handle
                ' The page goes back at a position equal to the number of earlier pages reported
                ' visible, so tab buttons keep their original relative order. For example,
                ' restoring index 3 while indexes 0 and 2 are visible inserts it at position 2.
                Dim position As Integer = 0
                For i As Integer = 0 To index - 1
                    If GetPageVisible(i) Then
                        position += 1
                    End If
                Next
                TabPages.Insert(position, page)
                PerformRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return or set whether the specified tab is enabled.
    ''' </summary>
    Public Property TabEnabled(ByVal index As Short) As Boolean
        Get
            ' The getter reads page.Enabled, while OnSelecting and OnDrawItem read the TabPageInfo
            ' flag.
            Return GetPage(index).Enabled
        End Get
        Set(ByVal value As Boolean)
            Dim page As SWF.TabPage = GetPage(index)
            ' The stored flag, not page.Enabled, decides whether anything changes. Both are
            ' updated together below.
            If GetTabPageInfo(page).Enabled = value Then Return
            page.Enabled = value
            GetTabPageInfo(page).Enabled = value
            PerformRefresh()
        End Set
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As SWF.DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        ' WinForms raises this only in owner-draw mode. An index of -1, or one past the current
        ' TabPages, draws nothing.
        If e.Index >= 0 Then
            If e.Index >= TabPages.Count Then Return

            Dim textColor As SD.Color
            Dim gr As SD.Graphics
            Dim page As SWF.TabPage = TabPages(e.Index)
            ' The text area starts 2 pixels lower and is 2 pixels shorter. For example, bounds (0,
            ' 0, 80, 20) become (0, 2, 80, 18).
            Dim rect As New SD.RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2)
            gr = e.Graphics

            Dim sf As New SD.StringFormat()
            sf.Alignment = SD.StringAlignment.Near
            sf.Trimming = SD.StringTrimming.Character
            ' Show draws "&File" with F underlined and "&&" as a single "&", matching the hot keys
            ' ProcessHotKey recognises.
            sf.HotkeyPrefix = SD.Text.HotkeyPrefix.Show
            sf.Alignment = TabCaptionAlignment
            sf.LineAlignment = SD.StringAlignment.Center

            textColor = SD.SystemColors.WindowText
            ' The caption is grey only when both page.Enabled and the stored flag are False.
            ' TabEnabled always sets the two together.
            If Not page.Enabled AndAlso Not PageIsEnabled(page) Then
                textColor = SD.SystemColors.GrayText
            End If

            Using brush As New SD.SolidBrush(page.BackColor)
                gr.FillRectangle(brush, rect)
            End Using
            Using brush As New SD.SolidBrush(textColor)
                gr.DrawString(page.Text, Me.Font, brush, rect, sf)
            End Using
            sf.Dispose()
        End If
    End Sub

    Protected Overrides Sub OnSelecting(ByVal e As SWF.TabControlCancelEventArgs)
        MyBase.OnSelecting(e)
        ' disabled tabs can't be selected by the user
        If e.TabPage IsNot Nothing AndAlso Not PageIsEnabled(e.TabPage) AndAlso Not IgnoreOnSelecting Then
            e.Cancel = True
        End If
    End Sub

    Private Function PageIsEnabled(ByVal page As SWF.TabPage) As Boolean
        ' A page that has no Tag counts as enabled, and no TabPageInfo is created just to check
        ' it.
        If page.Tag IsNot Nothing AndAlso Not GetTabPageInfo(page).Enabled Then Return False
        Return True
    End Function

    <VB6Annotation(WarningID:=VB6WarningID.SSTab_ShowFocusRect)> _
    <System.Obsolete("The ShowFocusRect property isn't supported. This replacement property always returns True; assigning a False value throws an exception.")> _
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property ShowFocusRect() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                VB6Errors.UnsupportedMember(Me, _
                     "The ShowFocusRect property isn't supported. This replacement property always " & _
                             "returns True; assigning a False value throws an exception.")
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.SSTab_WordWrap)> _
    <System.Obsolete("The WordWrap property isn't supported. This replacement property always returns False; assigning a True value throws an exception.")> _
    Public Property WordWrap() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember(Me, _
                     "The WordWrap property isn't supported. This replacement property always " & _
                             "returns False; assigning a True value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Move all controls in this tab page horizontally by "deltaLeft" twips
    ''' </summary>
    ''' <param name="tabIndex">The index of the tab page</param>
    ''' <param name="deltaLeft">The offset in twips</param>
    Public Sub AdjustLeftProperty(ByVal tabIndex As Integer, ByVal deltaLeft As Integer)
        ' An index outside 0 to Tabs - 1 is ignored silently, which also covers -1 before any page
        ' was selected.
        If tabIndex < 0 OrElse tabIndex >= Tabs Then Return
        Dim page As TabPage = GetPage(tabIndex)

        ' convert to pixels
        Dim px As Integer = deltaLeft
        ' Integer division truncates toward zero, so the pixel offset can be slightly smaller than
        ' the twip offset. For example, -75000 \ 15 = -5000 exactly, but 100 \ 15 = 6 (90 twips).
        px \= CInt(SupportMethods.TwipsPerPixelX())

        ' adjust Left property of controls
        For Each ctl As SWF.Control In page.Controls
            ' adjust properties of all controls (except if attempting to adjust out of bounds)
            If ctl.Left > -px AndAlso px < 0 OrElse ctl.Left < -px AndAlso px > 0 Then
                ctl.Left += px
            End If
        Next

        ' adjust properties of light weight controls: X1 and X2 properties of a line control, and Left property of shape
        Dim componentContainer As IVB6ComponentContainer = TryCast(Me.Container, IVB6ComponentContainer)
        ' If neither the container nor its parent holds light-weight controls, only the ordinary
        ' controls above are moved.
        If componentContainer Is Nothing Then
            componentContainer = TryCast(DirectCast(Me.Container, IVB6Control).Parent, IVB6ComponentContainer)
            If componentContainer Is Nothing Then Return
        End If

        For Each ctl As VB6LightweightControl In componentContainer.LightweightControls
            ' Only light-weight controls placed on this page are moved. Their positions are in
            ' twips, so deltaLeft is used unconverted.
            If ctl.GetNetContainer() IsNot page Then Continue For
            If TypeOf ctl Is VB6Line Then
                ' adjust X1 and X2 properties (although one of them is beyond the bounds, still adjust, for consistency)
                Dim line As VB6Line = DirectCast(ctl, VB6Line)
                If line.X1 > -deltaLeft AndAlso deltaLeft < 0 OrElse line.X1 < -deltaLeft AndAlso deltaLeft > 0 Then
                    ' X2 moves with X1 so the line keeps its length; only X1 decides whether the
                    ' line moves.
                    line.X1 += deltaLeft
                    line.X2 += deltaLeft
                End If
            ElseIf TypeOf ctl Is VB6Shape Then
                Dim shape As VB6Shape = DirectCast(ctl, VB6Shape)
                If shape.Left > -deltaLeft AndAlso deltaLeft < 0 OrElse shape.Left < -deltaLeft AndAlso deltaLeft > 0 Then
                    shape.Left += deltaLeft
                End If
            End If
        Next
    End Sub

#End Region

#End Region

#End Region

#End Region

#Region "Public enhancements"

#Region "DblClick event"

    Public Event DblClick As VB6EventHandler

    ''' <summary>
    ''' Raises the <see cref="Events.VB6EventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The base event is raised first, then the VB6 DblClick without arguments.
        MyBase.OnMouseDoubleClick(e)
        ' VB6 does not send args
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

#End Region

#Region "MouseDown event"

    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' Raises the <see cref="DorteTia.VB6Library.Events.VB6MouseEventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

#End Region

#Region "MouseUp event"

    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <summary>
    ''' Raises the <see cref="DorteTia.VB6Library.Events.VB6MouseEventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

#End Region

#Region "MouseMove event"

    Public Shadows Event MouseMove As VB6MouseEventHandler

    ''' <summary>
    ''' Raises the <see cref="DorteTia.VB6Library.Events.VB6MouseEventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

#End Region

#Region "hWnd and ToolTipText properties"

    ''' <summary>
    ''' Returns the handle of the control.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the tooltip text of the control.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

#End Region

#Region "KeyDown event"

    Public Shadows Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' Raises the <see cref="DorteTia.VB6Library.Events.VB6KeyEventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

#End Region

#Region "KeyUp event"

    Public Shadows Event KeyUp As VB6KeyEventHandler

    ''' <summary>
    ''' Raises the <see cref="DorteTia.VB6Library.Events.VB6KeyEventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

#End Region

#Region "KeyPress event"

    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    ''' <summary>
    ''' Raises the <see cref="DorteTia.VB6Library.Events.VB6KeyPressEventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

#End Region

#Region "SetFocus method"

    ''' <summary>
    ''' Transfer focus to the control
    ''' </summary>
    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

#End Region

#Region "GotFocus event"

    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        ' VB6 does not send a parameter
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

#End Region

#Region "LostFocus event"

    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        ' VB6 does not send a parameter
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#End Region

#Region "Validate event"

    ''' <summary>
    ''' Raised when the control is about to be validated.
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Raises the <see cref="DorteTia.VB6Library.Events.VB6CancelEventHandler"/> event.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region "Object property"

    ''' <summary>
    ''' Returns the .NET object behind the VB6 control.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "DataBindings property"

    ''' <summary>
    '''  Return the data bindings collection (not supported in VB6)
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing   ' not supported in VB6
        End Get
    End Property

#End Region

#Region "Help support"

    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Return or sets the context ID of the help topic associated with the control
    ''' </summary>
    <System.ComponentModel.Localizable(True), _
     System.ComponentModel.DefaultValue(0), _
     System.ComponentModel.Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal PropertyValue As Integer)
            m_HelpContextID = PropertyValue
        End Set
    End Property

    ''' <summary>
    ''' Return or sets the context ID of the What's This help topic associated with the control
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.Category("Help")> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal PropertyValue As Integer)
            m_WhatsThisHelpID = PropertyValue
        End Set
    End Property

    ''' <summary>
    ''' Shows the What's This help topic associated with the control,
    ''' using the application's help file.
    ''' </summary>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Raises the <see cref="HelpRequested"></see> event.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base HelpRequested is raised only when the VB6 help could not be shown.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "OLE events"

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

#End Region

#Region "OLEDrag method"

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

#End Region

#Region "OLEDropMode property"

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            ' OLEDropMode.OLEDropManual not supported in .NET
            m_OLEDropMode = value
            ' Any mode other than none turns on AllowDrop.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
#End Region

#Region "OLEDragOver event handlers"

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no data, so the event is raised with empty data, zero key state and a
        ' zero position.
        Dim dragEventArgs As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(dragEventArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As SWF.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As SWF.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region "DragIcon property"

    Private m_DragIcon As SD.Bitmap = Nothing

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    <System.ComponentModel.DefaultValue(GetType(SD.Icon), Nothing)> _
    Public Property DragIcon() As SD.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As SD.Bitmap)
            m_DragIcon = value
        End Set
    End Property

#End Region

#Region "DragMode property"

    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    <System.ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            VB6Utils.SetDragMode(Me, value, m_DragMode, _
                AddressOf Control_MouseMoveDD)
        End Set
    End Property

#End Region

#Region "Drag method"

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, CInt(action))
    End Sub

#End Region

#Region "DragDrop/DragOver event handlers"

    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

#End Region

    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' A variant holding another type is converted by VB6Variant.ConvertToType, as the original
    ''' comment notes.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSTab
        ' unpack the object or null if it's of a different class
        Return VB6Variant.ConvertToType(Of VB6SSTab)(var)
    End Operator

    ''' <summary>
    ''' Defines a conversion operator that makes a VB6Variant of
    ''' this type.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6SSTab) As VB6Variant
        ' Pack the object in a VB6Variant.
        Return VB6Variant.ConvertFromType(Of VB6SSTab)(obj)
    End Operator

    ' True while the Tab property selects a page, so that OnSelecting doesn't cancel
    ' the selection of a disabled page - see VB6SSTab.Tab
    Private IgnoreOnSelecting As Boolean

    ' value of Tab at design time
    Private m_Tab As Short = 0

    Private m_BackColor As SD.Color = VB6Support.FromOleColor6(&H8000000F)
    Private m_ForeColor As SD.Color = SD.Color.Black
    Private m_TabMaxWidth As Single = 0
    ''' <summary>
    ''' The default is the tabbed-dialog style, so a nonzero TabMaxWidth takes effect unless Style
    ''' is changed first.
    ''' </summary>
    Private m_Style As TabDlg.StyleConstants = TabDlg.StyleConstants.ssStyleTabbedDialog
    ''' <summary>
    ''' The default only affects Multiline once the setter runs.
    ''' </summary>
    Private m_TabsPerRow As Short = 3

    Private m_TransparentControls As List(Of IVB6TransparentControl)
    ' the collection of all light-weight controls
    Protected Friend Shadows Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(Me.m_TransparentControls, Me.Controls)
        End Get
        Set(ByVal value As List(Of IVB6TransparentControl))
            Me.m_TransparentControls = value
        End Set
    End Property

    ' clear the cached list of transparent controls
    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
        Handles Me.ControlAdded, Me.ControlRemoved
        ' clear cache of light-weight controls if any light weight control has been added or removed
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then m_TransparentControls = Nothing
    End Sub

#Region "Missing basic functionality"

#Region "Name property"

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

#End Region

#Region "Index property"

    ''' <summary>
    ''' Gets the index of the control in the control array.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

#End Region

#Region "Container property"

    ''' <summary>
    ''' Gets or sets the control container of the control.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

#End Region

#Region "Parent property"

    ''' <summary>
    ''' Gets the parent of the control.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region

#Region "Twip coordinates"

    ''' <summary>
    ''' Gets or sets the Left property, using twips coordinates.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Top property, using twips coordinates.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Width property, using twips coordinates.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Height property, using twips coordinates.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Changes Left (X), Top (Y), Width, and Height at the same time.
    ''' </summary>
    ''' <param name="left">Specifies a value indicating the new Left (X) coordinate. In .NET, the
    ''' Left coordinate of the control.</param>
    ''' <param name="top">Specifies a value indicating the new Top (Y) coordinate. In .NET, the
    ''' Top coordinate of the control.</param>
    ''' <param name="width">Specifies a value indicating the new Width. In .NET, the Width of the control.</param>
    ''' <param name="height">Specifies a value indicating the new Height. In .NET, the Height of the control.</param>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
                    Optional ByVal width As Single = Single.MinValue, _
                    Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue means "keep the current value", so passing it explicitly behaves like
        ' omitting the argument.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        ' use this approach to avoid triggering Resize event when top changes
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
                     VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

#End Region

#Region "Z-Order"

    ''' <summary>
    ''' Moves the control to the back or front of the z-order.
    ''' </summary>
    ''' <param name="position">Specifies the z-order position. If 0 or omitted, the control is 
    ''' placed at the front of the z-order. If 1, the object is placed at the back.</param>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#End Region

#Region "Mouse pointer"

    Private m_MousePointer As TabDlg.MousePointerConstants = TabDlg.MousePointerConstants.ssDefault

    ''' <summary>
    ''' Gets or sets the type of mouse pointer displayed when over part of an object.
    ''' </summary>
    ''' <value>One of the <see cref="TabDlg.MousePointerConstants"></see> constants.</value>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue(GetType(TabDlg.MousePointerConstants), "0")> _
    Public Property MousePointer() As TabDlg.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As TabDlg.MousePointerConstants)
            ' The cursor is applied with the current icon before the new pointer value is stored.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As SD.Icon  ' defaults to no icon

    ''' <summary>
    ''' Gets or sets a custom mouse icon.
    ''' </summary>
    ''' <value>Returns or sets an icon used as the mouse pointer.</value>
    ''' <remarks>The value of this property is considered only when MousePointer is set
    ''' to <b>vbCustom</b> (99).</remarks>
    <System.ComponentModel.DefaultValue(GetType(SD.Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property MouseIcon() As SD.Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As SD.Icon)
            ' The cursor is applied with the current pointer before the new icon is stored.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

#End Region

#Region "Fully compliant events"

    ''' <summary>
    ''' Occurs when a user presses  and releases a mouse button over an object.
    ''' </summary>
    Public Shadows Event Click As VB6ByrefShortEventHandler

    Private previousSelectedTab As Integer = -1
    ' true to prevent an ssTab click event from firing
    Private IgnoreClickEvent As Boolean

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If VB6Utils.IsDesignMode Then Return

        ' do not change visibility/order if we're changing to a page which is
        ' already selected. The selected index must not go out of range.
        If previousSelectedTab >= 0 AndAlso GetPage(previousSelectedTab) Is SelectedTab Then Exit Sub

        ' send off-screen x offset to the old page, on-screen is x offset to new page
        AdjustLeftProperty(previousSelectedTab, -75000)
        ' The old page's controls were pushed 75000 twips off to the left just above, and this
        ' line brings the new page's controls back by the same amount. On the first selection
        ' previousSelectedTab is -1, so the push above does nothing. Tab is an index into
        ' OriginalTabPages, which matches the indexes AdjustLeftProperty expects.
        AdjustLeftProperty(Tab, 75000)

        ' remember the previous tab, passed to the Click event
        Dim oldSelectedTab As Short = CShort(previousSelectedTab)

        ' The original index is kept so the next change knows which page to push off-screen and
        ' what to pass to Click.
        previousSelectedTab = Tab

        ' when setting tab this way, the control must refresh the previously selected tab
        ' and issue a Click event.
        If Tabs > 0 AndAlso SelectedTab IsNot Nothing Then
            ' The light-weight controls of the newly selected page are drawn at once rather than
            ' waiting for its next Paint.
            Using gr As SD.Graphics = SelectedTab.CreateGraphics
                OnTabPaint(gr)
            End Using
        End If

        ' Restore the focus control saved by SaveFocusControl().
        RestoreFocusControl()

        ' VB6 doesn't raise a Click event when instantiating the object, OR
        ' when setting Tab property as result of control visibility logic.
        If Not ObjectIsInitializing AndAlso Not IgnoreClickEvent Then
            ' Click receives the original index of the previously selected page, or -1 on the
            ' first selection.
            VB6ByrefShortEventDispatcher.Raise(Me, _
                                         "Click", oldSelectedTab)
        End If
        ' This reset runs whether or not Click was raised, so a suppression never carries over to
        ' a later change.
        IgnoreClickEvent = False
    End Sub

#End Region

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Pages hidden through TabVisible are not in Controls, so the base Dispose does not reach
        ' them. The loop releases every page in the original list, and any exception is swallowed.
        MyBase.Dispose(disposing)
        Try
            ' release all pages, including the ones that are hidden
            For Each page As SWF.TabPage In OriginalTabPages
                VB6SpecialMethods.SetNothing6(page)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
