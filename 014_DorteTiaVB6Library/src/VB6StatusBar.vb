' Wraps a WinForms StatusStrip so it behaves like the legacy status bar control, with a VB6Panels
' collection that mirrors the strip's ToolStripStatusLabel items as VB6Panel objects. Assigning
' StatusStrip swaps the inner control and rebuilds Panels, so EndInit and CopyFrom create the
' strip first and only then fill Panels. Click and mouse events from each registered label are
' routed back through the status bar, and mouse coordinates are shifted into strip coordinates. A
' one-second timer exists only while some panel has a non-text style, and each tick refreshes
' every panel. Simple style hides the other panels, shrinks the first and appends one spring text
' panel; switching back undoes this.
Imports DorteTia.VB6Library.MSComctlLib
Imports DorteTia.VB6Library.Internals
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.VBRUN

<VB6Object("MSComctlLib.StatusBar", AlternateName:="MSComctlLib.SBarCtrl.2", IgnoreMembers:="(?!(HelpContextID|MousePointer|MouseIcon|PanelKeys|PanelStyles|SimpleText|Style|OLEDropMode|WhatsThisHelpID)).+")> _
<ToolboxItem(True), DefaultEvent("PanelClick")> _
Public Class VB6StatusBar : Inherits VB6ControlWrapper : Implements IVB6CopyProperties

    ''' <summary>
    ''' Not Nothing only while CheckTimer has found at least one panel whose style is not sbrText;
    ''' each tick calls UpdatePanels.
    ''' </summary>
    Private WithEvents InnerTimer As Timer

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As StatusStrip
        Get
            Return StatusStrip
        End Get
    End Property

#Region " Initialization & Disposing "
    ''' <summary>
    ''' Builds a strip if none was assigned, naming it from Name and Index, so Name "sb1" with Index
    ''' 2 gives "sb1_002_Control"; Parent must be a Control for the cast to succeed. When Panels is
    ''' still empty, labels already present in the strip are wrapped instead of created.
    ''' </summary>
    Public Overrides Sub EndInit()
        If Not ObjectIsInitializing() Then Return
        If StatusStrip Is Nothing Then
            StatusStrip = New StatusStrip()
            StatusStrip.Name = String.Format("{0}_{1:000}_Control", Name, Index)
            StatusStrip.ShowItemToolTips = True
            CType(Parent, Control).Controls.Add(StatusStrip)
        End If
        If Panels.Count = 0 Then
            For Each panel As ToolStripStatusLabel In StatusStrip.Items
                Dim vb6panel As VB6Panel = Panels.Add(panel)
            Next
        End If
        MyBase.EndInit()
        ' The Style setter returns before doing any layout while ObjectIsInitializing is true, so
        ' reassigning here, after base initialization, applies a simple style that was chosen
        ' during initialization.
        Style = Style  ' Restore status bar style
        StatusStrip.BackColor = System.Drawing.SystemColors.Control
    End Sub

    ''' <summary>
    ''' Makes a new strip sized like the source and places it in the source's parent; assigning
    ''' StatusStrip also gives this control a fresh, empty Panels collection, which the loop then
    ''' fills. CType throws on a non-status-bar object, so only a Nothing source reaches the early
    ''' exit.
    ''' </summary>
    Private Sub CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim source As VB6StatusBar = CType(control, VB6StatusBar)
        If source Is Nothing Then Exit Sub

        StatusStrip = New StatusStrip()
        StatusStrip.Size = source.StatusStrip.Size
        CType(source, Control).Parent.Controls.Add(StatusStrip)
        MyBase.EndInit()

        ' copy container properties
        CopyProperties(source, Me, "Width", "Height")

        ' copy all panels
        For Each panel As VB6Panel In source.Panels
            ' Add with no index appends, so panel order matches the source; Key, Text and Style
            ' are excluded from CopyProperties because Add has already set them.
            Dim newpanel As VB6Panel = Panels.Add(, panel.Key, panel.Text, panel.Style)
            CopyProperties(panel, newpanel, "Key", "Text", "Style")
            ' now assign the picture
            newpanel.Picture = panel.Picture
        Next
    End Sub
#End Region

#Region " Timer Handling "
    ' Check whether current settings require a timer. If so, start it
    Friend Sub CheckTimer()
        ' Don't check timer during design mode
        If IsDesignMode Then Exit Sub

        ' Starts False, and one non-text panel is enough to make it True; with no panels at all
        ' the timer is removed.
        Dim needsTimer As Boolean
        For Each panel As VB6Panel In Panels
            ' any panel other than plain text needs a periodic refresh
            needsTimer = needsTimer OrElse panel.Style <> PanelStyleConstants.sbrText
        Next
        ' Disposing before dropping the reference stops the ticks, so a status bar whose panels
        ' all became plain text does no more periodic work.
        If Not needsTimer Then
            If InnerTimer IsNot Nothing Then InnerTimer.Dispose()
            InnerTimer = Nothing
        ElseIf InnerTimer Is Nothing Then
            ' A 1000 ms interval refreshes clock and key-state style panels once a second.
            InnerTimer = New Timer()
            InnerTimer.Interval = 1000
            InnerTimer.Enabled = True
        End If
    End Sub

    ' Update all panels with keyboard, datetime indicators
    Private Sub InnerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles InnerTimer.Tick
        UpdatePanels()
    End Sub

    ''' <summary>
    ''' Driven by the timer tick and also callable from elsewhere in the library; the work is done
    ''' by each panel's Style setter.
    ''' </summary>
    Friend Sub UpdatePanels()
        For Each panel As VB6Panel In Panels
            ' just reassign the same value to the Style property to force an update
            panel.Style = panel.Style
        Next
    End Sub
#End Region

#Region " Properties "
    Private WithEvents m_StatusStrip As StatusStrip = Nothing
    <Browsable(False)> _
    Public Property StatusStrip() As StatusStrip
        Get
            ' The getter reads the base InnerControl rather than m_StatusStrip; the setter keeps
            ' both pointing to the same strip.
            Return CType(MyBase.InnerControl, StatusStrip)
        End Get
        Set(ByVal Value As StatusStrip)
            MyBase.InnerControl = Value
            m_StatusStrip = Value
            ' Each new strip gets a new collection bound to its Items, so any earlier VB6Panel
            ' objects are dropped; Panels stays Nothing until this setter has run once.
            m_Panels = New VB6Panels(Me)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Align() As AlignConstants
        Get
            ' Dock values with no matching constant, such as Fill, are reported as vbAlignNone.
            Select Case StatusStrip.Dock
                Case DockStyle.Left
                    Return AlignConstants.vbAlignLeft
                Case DockStyle.Right
                    Return AlignConstants.vbAlignRight
                Case DockStyle.Top
                    Return AlignConstants.vbAlignTop
                Case DockStyle.Bottom
                    Return AlignConstants.vbAlignBottom
                Case Else
                    Return AlignConstants.vbAlignNone
            End Select
        End Get
        Set(ByVal Value As AlignConstants)
            Select Case Value
                Case AlignConstants.vbAlignNone
                    StatusStrip.Dock = DockStyle.None
                Case AlignConstants.vbAlignLeft
                    StatusStrip.Dock = DockStyle.Left
                Case AlignConstants.vbAlignRight
                    StatusStrip.Dock = DockStyle.Right
                Case AlignConstants.vbAlignTop
                    StatusStrip.Dock = DockStyle.Top
                Case AlignConstants.vbAlignBottom
                    StatusStrip.Dock = DockStyle.Bottom
                ' Values outside the five alignment constants go to InvalidPropertyValue, and Dock
                ' stays unchanged.
                Case Else
                    InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ShowTips() As Boolean
        Get
            Return StatusStrip.ShowItemToolTips
        End Get
        Set(ByVal Value As Boolean)
            StatusStrip.ShowItemToolTips = Value
        End Set
    End Property

    Private m_Panels As VB6Panels
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Panels() As VB6Panels
        Get
            Return m_Panels
        End Get
    End Property

    ''' <summary>
    ''' One label is reused for every switch to simple style, so SimpleText keeps its value even
    ''' while the bar shows its normal panels.
    ''' </summary>
    Private TextPanel As New ToolStripStatusLabel()
    ''' <summary>
    ''' Nothing means simple-style layout is not in effect; otherwise it holds the saved Visible
    ''' flag of each strip item by index, with slot 0 unused.
    ''' </summary>
    Private panelVisible As Boolean()
    ''' <summary>
    ''' Width of the first item before simple style shrank it to 1, restored on the way back.
    ''' </summary>
    Private savePanelWidth As Integer
    <Category("Appearance"), Localizable(True), DefaultValue("")> _
    Public Property SimpleText() As String
        Get
            Return TextPanel.Text
        End Get
        Set(ByVal value As String)
            TextPanel.Text = value
        End Set
    End Property

    Private m_Style As SbarStyleConstants = SbarStyleConstants.sbrNormal
    <Category("Appearance"), DefaultValue(GetType(SbarStyleConstants), "0")> _
    Public Property Style() As SbarStyleConstants
        Get
            Return m_Style
        End Get
        Set(ByVal Value As SbarStyleConstants)
            ' The value is stored even during initialization; the layout change is deferred until
            ' EndInit reassigns it.
            m_Style = Value
            If ObjectIsInitializing() Then Return
            ' Checking panelVisible stops a second sbrSimple assignment, such as Style = Style,
            ' from hiding panels again and adding TextPanel twice.
            If Value = SbarStyleConstants.sbrSimple AndAlso panelVisible Is Nothing Then
                ' Hide original panels if Style changes to 1-sbrSimple
                Dim n As Integer = StatusStrip.Items.Count
                ' With no items this gives an empty array that is still not Nothing, so the bar
                ' counts as being in simple layout.
                ReDim panelVisible(StatusStrip.Items.Count - 1)
                If n > 0 Then
                    ' With three items, items 1 and 2 are hidden and their flags saved in slots 1
                    ' and 2, while item 0 stays but is shrunk to width 1.
                    For i As Integer = 1 To StatusStrip.Items.Count - 1
                        Dim panel As ToolStripItem = StatusStrip.Items(i)
                        panelVisible(i) = panel.Visible
                        panel.Visible = False
                    Next
                    savePanelWidth = StatusStrip.Items(0).Width
                    StatusStrip.Items(0).Width = 1
                End If
                ' Initialize the text panel and add it to the control
                TextPanel.AutoSize = False
                ' Spring makes the text panel take all remaining strip width.
                TextPanel.Spring = True
                TextPanel.DoubleClickEnabled = True
                TextPanel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                TextPanel.AutoToolTip = False
                TextPanel.Height = StatusStrip.Height - StatusStrip.GripMargin.Vertical
                ' Appended last, which is why the sbrNormal branch removes the final item.
                StatusStrip.Items.Add(TextPanel)

            ElseIf Value = SbarStyleConstants.sbrNormal AndAlso panelVisible IsNot Nothing Then
                ' Make panel visible again and remove the simple text panel
                StatusStrip.Items.RemoveAt(StatusStrip.Items.Count - 1)
                ' Panels cannot be added or removed while in simple style, so once TextPanel is
                ' removed the item count matches the saved array again.
                Dim n As Integer = StatusStrip.Items.Count
                If n > 0 Then
                    ' restore original panel's width and visibility
                    StatusStrip.Items(0).Width = savePanelWidth
                    For i As Integer = 1 To StatusStrip.Items.Count - 1
                        Dim panel As ToolStripItem = StatusStrip.Items(i)
                        panel.Visible = panelVisible(i)
                    Next
                End If
                ' Cleared so that the next switch to simple style saves the visibility again.
                panelVisible = Nothing
            End If
        End Set
    End Property
#End Region

#Region " Panel Click Handling "
    Public Event PanelClick As VB6PanelEventHandler

    ''' <summary>
    ''' Maps the clicked label back to its wrapper; labels with no wrapper in Panels raise nothing.
    ''' </summary>
    Private Sub Panel_Click(ByVal sender As Object, ByVal e As EventArgs)
        If IsDisposed Then Exit Sub
        Dim panel As VB6Panel = Panels.FindVB6Item(DirectCast(sender, ToolStripStatusLabel))
        If panel IsNot Nothing Then VB6PanelEventDispatcher.Raise(Me, "PanelClick", panel)
    End Sub

    Public Event PanelDblClick As VB6PanelEventHandler

    Private Sub Panel_DblClick(ByVal sender As Object, ByVal e As EventArgs)
        If IsDisposed Then Exit Sub
        Dim panel As VB6Panel = Panels.FindVB6Item(DirectCast(sender, ToolStripStatusLabel))
        If panel IsNot Nothing Then VB6PanelEventDispatcher.Raise(Me, "PanelDblClick", panel)
    End Sub

    ''' <summary>
    ''' Called with True when a panel is added and False before it is removed or cleared, so each
    ''' label carries at most one set of these handlers.
    ''' </summary>
    Friend Sub RegisterItemEvents(ByVal item As VB6Panel, ByVal register As Boolean)
        If register Then
            AddHandler item.Object.Click, AddressOf Panel_Click
            AddHandler item.Object.DoubleClick, AddressOf Panel_DblClick
            AddHandler item.Object.MouseDown, AddressOf Panel_MouseDown
            AddHandler item.Object.MouseMove, AddressOf Panel_MouseMove
            AddHandler item.Object.MouseUp, AddressOf Panel_MouseUp
        Else
            RemoveHandler item.Object.Click, AddressOf Panel_Click
            RemoveHandler item.Object.DoubleClick, AddressOf Panel_DblClick
            RemoveHandler item.Object.MouseDown, AddressOf Panel_MouseDown
            RemoveHandler item.Object.MouseMove, AddressOf Panel_MouseMove
            RemoveHandler item.Object.MouseUp, AddressOf Panel_MouseUp
        End If
    End Sub

#End Region

#Region " Mouse Handling "
    Private Sub Panel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseStatusBarMouseEvent("MouseDown", sender, e)
    End Sub

    Private Sub Panel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseStatusBarMouseEvent("MouseMove", sender, e)
    End Sub

    Private Sub Panel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseStatusBarMouseEvent("MouseUp", sender, e)
    End Sub

    Private Sub RaiseStatusBarMouseEvent(ByVal eventName As String, ByVal sender As Object, ByVal e As MouseEventArgs)
        If IsDisposed Then Exit Sub
        ' convert to status bar coordinates
        Dim panel As ToolStripStatusLabel = TryCast(sender, ToolStripStatusLabel)
        ' Label-relative positions are offset by the label's bounds, so a click at X 5 on a panel
        ' whose Left is 100 is reported at X 105.
        Dim newEvent As New MouseEventArgs(e.Button, e.Clicks, panel.Bounds.Left + e.X, panel.Bounds.Top + e.Y, e.Delta)
        DispatchMouseEvent(Me, newEvent, eventName)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Context help goes through the help API only when the containing form has WhatsThisHelp
        ' set; otherwise normal help handling applies.
        Dim parentForm As VB6Form = GetFormContainer(Me)
        If parentForm IsNot Nothing AndAlso parentForm.WhatsThisHelp Then
            APIWrappers.ShowHelp(Handle, App6.HelpFile, HelpContextID, WhatsThisHelpID, parentForm.WhatsThisHelp)
        Else
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region " OLE Drag and Drop "
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    Public Sub OLEDrag()
        StartOLEDragDrop(Me, Nothing)
    End Sub
    ' property for drag&drop
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    <Localizable(True), DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, so the drag handlers below
            ' fire.
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    ' handle mouse over events for OLE drag-drop
    Protected Overridable Sub InnerControl_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragEnter
        DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overridable Sub InnerControl_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragOver
        DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overridable Sub InnerControl_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles InnerControl.DragLeave
        Dim dragEvent As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        DispatchOLEDragOverEvent(Me, dragEvent, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overridable Sub InnerControl_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragDrop
        DispatchOLEDragDropEvent(Me, e)
    End Sub
#End Region

#Region " Operators "
    ''' <summary>
    ''' Conversions to and from VB6Variant let the control be used where variant values are
    ''' expected.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6StatusBar
        Return VB6Variant.ConvertToType(Of VB6StatusBar)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6StatusBar) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
#End Region

End Class

#Region " VB6StatusBarPanels "
''' <summary>
''' Panel collection indexed from 1; each entry pairs a ToolStripStatusLabel in the strip's Items
''' with a VB6Panel wrapper.
''' </summary>
<VB6Object("MSComctlLib.Panels", DefaultMember:="Item")> _
Public Class VB6Panels : Inherits VB6ControlItemCollectionBase(Of VB6StatusBar, VB6Panel, ToolStripItemCollection, ToolStripStatusLabel)

    ' (private) Creates a new instance of the class
    Friend Sub New(ByVal control As VB6StatusBar)
        ' Base index 1 gives one-based panel numbering over the zero-based Items collection.
        MyBase.New(control, control.StatusStrip.Items, 1)
    End Sub

    ''' <summary>
    ''' Creates a non-autosizing label of width 98, puts it in the strip, wraps it, applies text,
    ''' key, picture, style and an inset bevel, registers events, then updates the lookup tables and
    ''' recomputes every panel's width.
    ''' </summary>
    Public Function Add(Optional ByVal index As Int32 = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing, Optional ByVal style As PanelStyleConstants = PanelStyleConstants.sbrText, Optional ByVal picture As System.Drawing.Image = Nothing) As VB6Panel
        CheckStatusBarStyle()
        OnAddItem(index, key)

        ' create the panel then add it to the collection
        Dim panel As New ToolStripStatusLabel()
        panel.DoubleClickEnabled = True
        panel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        panel.AutoSize = False
        panel.Width = 98
        If index = -1 Then
            Collection.Add(panel)
        Else
            ' One-based index converted to a strip position, so index 2 inserts at Items position
            ' 1.
            Collection.Insert(index - BaseIndex, panel)
        End If

        ' add the item to the MSComCtlLib.Panels collection
        Dim item As New VB6Panel(panel, Me)
        If text IsNot Nothing Then item.Text = text
        If key IsNot Nothing Then item.Key = key
        If picture IsNot Nothing Then item.Picture = picture
        item.Style = style
        item.Bevel = PanelBevelConstants.sbrInset

        ' set event handlers
        ParentControl.RegisterItemEvents(item, True)

        ' update tables and refresh panels
        UpdateTables(index, panel, item)
        RefreshPanelWidths()

        Return item
    End Function

    ''' <summary>
    ''' Wraps a label that is already in the strip, as EndInit does, so nothing is added to
    ''' Collection; it re-evaluates the timer because the new wrapper may have a non-text style.
    ''' </summary>
    Friend Function Add(ByVal panel As ToolStripStatusLabel) As VB6Panel
        Dim item As New VB6Panel(panel, Me)
        UpdateTables(-1, panel, item)
        ParentControl.CheckTimer()
        RefreshPanelWidths()

        ' set event handlers
        ParentControl.RegisterItemEvents(item, True)
        ' just in case we are inside a larger control
        RefreshPanelWidths()

        Return item
    End Function

    ''' <summary>
    ''' Each panel computes its own width; called after every add or remove because one change can
    ''' affect the others.
    ''' </summary>
    Private Sub RefreshPanelWidths()
        For Each panel As VB6Panel In ItemList
            panel.SetPanelWidth()
        Next
    End Sub

    ''' <summary>
    ''' Blocks Add, Remove and Clear in simple style, because restoring normal style depends on the
    ''' item count being unchanged.
    ''' </summary>
    Private Sub CheckStatusBarStyle()
        If ParentControl.Style = SbarStyleConstants.sbrSimple Then _
            Throw New NotSupportedException("Can't add or remove panels when the status bar's Style property is set to 1-sbrSimple")
    End Sub

    Public Overrides Sub Clear()
        CheckStatusBarStyle()
        ' Handlers are detached from every label before the base class removes them.
        For Each item As VB6Panel In ItemList
            ParentControl.RegisterItemEvents(item, False)
        Next
        MyBase.Clear()
    End Sub

    Public Overrides Sub Remove(ByVal indexOrKey As Object)
        CheckStatusBarStyle()
        ' The wrapper is looked up before removal so its label's handlers can be detached first.
        Dim item As VB6Panel = FindItem(indexOrKey, False)
        ParentControl.RegisterItemEvents(item, False)
        MyBase.Remove(indexOrKey)
        RefreshPanelWidths()
    End Sub
#Region " Operators "
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Panels
        Return VB6Variant.ConvertToType(Of VB6Panels)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Panels) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
#End Region
End Class
#End Region
