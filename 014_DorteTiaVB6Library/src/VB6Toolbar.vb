Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Windows.Forms

Imports DorteTia.VB6Library.Internals
Imports DorteTia.VB6Library.Events


''' <summary>
''' Represents the VB6 Toolbar control, a wrapper of a .NET ToolStrip control.
''' </summary>
<ToolboxItem(True),
DefaultEvent("ButtonClick"),
VB6Object("MSComctlLib.Toolbar", IgnoreMembers:="(?!(ButtonHeight|ButtonWidth|HelpContextID|HelpFile|ImageList|MousePointer|MouseIcon|OLEDropMode|TextAlignment|WhatsThisHelpID)).+")>
Public Class VB6Toolbar
    Inherits VB6ControlWrapper
    Implements IVB6CopyProperties


    ' Represents the real ToolStrip control (which is protected in VB6ControlWrapper)
    Private WithEvents m_ToolStrip As ToolStrip = Nothing


    ' Represents the old MSComctlLib.Buttons collection.
    Private m_Buttons As VB6Buttons

    ''' <inheritdoc cref="VB6ControlWrapper.NetObject"/>
    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As ToolStrip
        Get
            Return ToolStrip
        End Get
    End Property

    Public Overrides Sub EndInit()
        If (ObjectIsInitializing() = False) Then Exit Sub

        ' Create the internal ToolStrip if it doesn't already exist
        If (ToolStrip Is Nothing) Then
            ' Assigning through the property rather than the field also mounts the ToolStrip
            ' as InnerControl and replaces the Buttons wrapper with a new one.
            ToolStrip = New ToolStrip()

            ' For example, Name "Toolbar1" with Index 2 gives "Toolbar1_002_Control".
            ToolStrip.Name = String.Format("{0}_{1:000}_Control", Me.Name, Me.Index)

            ' Add the control to the Controls collection of the container.
            DirectCast(Me.Parent, System.Windows.Forms.Control).Controls.Add(ToolStrip)

            ' Show tooltips
            ToolStrip.ShowItemToolTips = True
        End If

        ' Items already on the ToolStrip are wrapped only while Buttons is empty, so a second
        ' pass cannot wrap the same items twice.
        If (Buttons.Count = 0) Then
            For Each button As ToolStripItem In ToolStrip.Items
                Dim addedButton As VB6Button = Buttons.Add(button)

                If TypeOf button Is ToolStripDropDownButton Then
                    ' Entries of a drop-down button become ButtonMenus of its wrapped button,
                    ' in the same order.
                    For Each buttonMenu As ToolStripMenuItem In CType(button, ToolStripDropDownButton).DropDownItems.OfType(Of ToolStripMenuItem)()
                        addedButton.ButtonMenus.Add(buttonMenu)
                    Next
                End If
            Next
        End If

        ' Must be called last!
        MyBase.EndInit()
    End Sub

    ''' <inheritdoc cref="VB6Utils.CopyProperties"/>
    Private Sub IVB6CopyProperties_CopyFrom(ByVal sourceControl As Object) Implements IVB6CopyProperties.CopyFrom
        Dim source As VB6Toolbar = TryCast(sourceControl, VB6Toolbar)
        ' Sources that aren't a VB6Toolbar are ignored without an error.
        If source Is Nothing Then Exit Sub

        ' A new ToolStrip is created for the copy, so its Buttons wrapper starts from the new,
        ' empty strip.
        Me.ToolStrip = New ToolStrip()
        Me.ToolStrip.Size = source.ToolStrip.Size

        ' Add the control to the Controls collection of the container.
        DirectCast(source, System.Windows.Forms.Control).Parent.Controls.Add(Me.ToolStrip)

        ' Calls the base EndInit directly, skipping this class's override, so no existing
        ' ToolStrip items are imported into Buttons and ShowItemToolTips is not set here.
        MyBase.EndInit()

        ' Copy toolbar properties.
        VB6Utils.CopyProperties(source, Me, {"Width", "Height"})

        ' The same VB6ImageList instance is shared with the source.
        Me.ImageList = source.ImageList

        For Each sourceButton As VB6Button In source.Buttons
            ' Key, Caption and Style are passed to Add, so they are excluded from the property
            ' copy below.
            Dim button As VB6Button = Me.Buttons.Add(-1, sourceButton.Key, sourceButton.Caption, sourceButton.Style, 0)

            ' Position and size are excluded. The size is copied from the underlying item
            ' next.
            VB6Utils.CopyProperties(sourceButton, button, {"Key", "Caption", "Style", "Left", "Top", "Width", "Height"})

            button.Image = sourceButton.Image

            ' The pixel size of the underlying .NET item is copied directly.
            button.Object.Size = sourceButton.Object.Size

            For Each sourceButtonMenu As VB6ButtonMenu In sourceButton.ButtonMenus
                Dim buttonMenu As VB6ButtonMenu = button.ButtonMenus.Add(-1, sourceButtonMenu.Key, sourceButtonMenu.Text)

                ' Key and Text were already set by Add.
                VB6Utils.CopyProperties(sourceButtonMenu, buttonMenu, {"Key", "Text"})
            Next
        Next
    End Sub

#Region "Toolbar-specific properties"
    ' Gets or sets the internal ToolStrip control
    Public Property ToolStrip() As ToolStrip
        Get
            Return m_ToolStrip
        End Get
        Set(ByVal value As ToolStrip)
            ' Replacing the ToolStrip also replaces the Buttons wrapper. VB6Button references
            ' obtained earlier belong to the previous wrapper.
            m_ToolStrip = value

            ' Mount the inner control on the underlying ToolStrip.
            InnerControl = value

            ' Create the wrapper for easy access to the Buttons collection.
            m_Buttons = New VB6Buttons(Me)
        End Set
    End Property
    ' Wraps the "Buttons" collection of MSComctlLib.Toolbar.
    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Buttons() As VB6Buttons
        Get
            Return m_Buttons
        End Get
    End Property

    ' Indicates that an ImageList control is used to mark buttons and other elements of the toolbar.
    Private m_ImageList As VB6ImageList

    <Browsable(False)>
    <DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property ImageList() As VB6ImageList
        Get
            Return m_ImageList
        End Get
        Set(ByVal value As VB6ImageList)
            m_ImageList = value

            ' While initializing, or before the ToolStrip exists, only the field is stored and
            ' the ToolStrip keeps its current image list.
            If (ObjectIsInitializing() = True) Then Exit Property
            If (Me.ToolStrip Is Nothing) Then Exit Property

            If (value Is Nothing) Then
                Me.ToolStrip.ImageList = Nothing
            Else
                ' The ToolStrip receives the .NET ImageList held by the wrapper, not the
                ' wrapper itself.
                Me.ToolStrip.ImageList = value.ImageList
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_DisabledImageList)>
    <Obsolete("The DisabledImageList property isn't supported. It always returns the value of the ImageList property. Assignments throw an exception.")>
    Public Property DisabledImageList() As VB6ImageList
        Get
            ' Mirrors ImageList.
            Return Me.ImageList
        End Get
        Set(ByVal value As VB6ImageList)
            ' Any assignment raises an error, including Nothing.
            VB6Errors.UnsupportedMember(Me, "The DisabledImageList property isn't supported. It always returns the value of the ImageList property. Assignments throw an exception.")
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_HotImageList)>
    <Obsolete("The HotImageList property isn't supported. It always returns the value of the ImageList property. Assignments throw an exception.")>
    Public Property HotImageList() As VB6ImageList
        Get
            ' Mirrors ImageList.
            Return Me.ImageList
        End Get
        Set(ByVal value As VB6ImageList)
            ' Any assignment raises an error, including Nothing.
            VB6Errors.UnsupportedMember(Me, "The HotImageList property isn't supported. It always returns the value of the ImageList property. Assignments throw an exception.")
        End Set
    End Property

    ' The height of all the buttons, in twips.
    Private m_ButtonHeight As Single = 569

    <Localizable(True)>
    <DefaultValue(569!)>
    <Category("Appearance")>
    Public Property ButtonHeight() As Single
        Get
            Return m_ButtonHeight
        End Get
        Set(ByVal value As Single)
            ' Assignments are kept only during initialization. Outside it, the value is left
            ' unchanged. At 96 DPI (15 twips per pixel), the default of 569 twips is about 38
            ' pixels.
            If ObjectIsInitializing() Then m_ButtonHeight = value
        End Set
    End Property

    ' The width of all the buttons, in twips.
    Private m_ButtonWidth As Single = 824

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(824!)>
    Public Property ButtonWidth() As Single
        Get
            Return m_ButtonWidth
        End Get
        Set(ByVal value As Single)
            ' Assignments are kept only during initialization. At 96 DPI, the default of 824
            ' twips is about 55 pixels.
            If ObjectIsInitializing() Then m_ButtonWidth = value
        End Set
    End Property

    ' Determines the alignment of the toolbar in relation to the form's display area.
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Align() As VBRUN.AlignConstants
        Get
            ' DockStyle.Fill, like None, is reported as vbAlignNone.
            Select Case Me.ToolStrip.Dock
                Case DockStyle.Left
                    Return VBRUN.AlignConstants.vbAlignLeft
                Case DockStyle.Right
                    Return VBRUN.AlignConstants.vbAlignRight
                Case DockStyle.Top
                    Return VBRUN.AlignConstants.vbAlignTop
                Case DockStyle.Bottom
                    Return VBRUN.AlignConstants.vbAlignBottom
                Case Else
                    Return VBRUN.AlignConstants.vbAlignNone
            End Select
        End Get

        Set(ByVal value As VBRUN.AlignConstants)
            Select Case value
                Case VBRUN.AlignConstants.vbAlignNone
                    Me.ToolStrip.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignLeft
                    Me.ToolStrip.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight
                    Me.ToolStrip.Dock = DockStyle.Right
                Case VBRUN.AlignConstants.vbAlignTop
                    Me.ToolStrip.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom
                    Me.ToolStrip.Dock = DockStyle.Bottom
                Case Else
                    ' Any value outside the five align constants raises an error, and Dock is
                    ' left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ' Indicates whether the user can change the layout of the toolbar at runtime.
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property AllowCustomize() As Boolean
        Get
            Return Me.ToolStrip.AllowItemReorder
        End Get
        Set(ByVal value As Boolean)
            Me.ToolStrip.AllowItemReorder = value
        End Set
    End Property

    ' The toolbar buttons can wrap when the toolbar is too small to show all of the buttons at once.
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Wrappable() As Boolean
        Get
            ' Maps to CanOverflow: items that don't fit move to the overflow menu instead of
            ' wrapping to a new row.
            Return Me.ToolStrip.CanOverflow
        End Get
        Set(ByVal value As Boolean)
            Me.ToolStrip.CanOverflow = value
        End Set
    End Property

    ' Enables or disables ToolTips on the toolbar.
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ShowTips() As Boolean
        Get
            Return Me.ToolStrip.ShowItemToolTips
        End Get
        Set(ByVal value As Boolean)
            Me.ToolStrip.ShowItemToolTips = value
        End Set
    End Property

    ' Indicates whether text appears to the right or to the bottom of the image in the button.
    Private m_TextAlignment As MSComctlLib.ToolbarTextAlignConstants = MSComctlLib.ToolbarTextAlignConstants.tbrTextAlignBottom

    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(GetType(MSComctlLib.ToolbarTextAlignConstants), "0")>
    Public Property TextAlignment() As MSComctlLib.ToolbarTextAlignConstants
        Get
            Return m_TextAlignment
        End Get
        Set(ByVal value As MSComctlLib.ToolbarTextAlignConstants)
            m_TextAlignment = value

            ' During initialization, or before Buttons exists, only the field is stored and
            ' the existing buttons are not restyled.
            If ObjectIsInitializing() Then Exit Property
            If Me.Buttons Is Nothing Then Exit Property

            For Each button As VB6Button In Me.Buttons
                ' Values other than bottom and right leave the buttons' layout unchanged.
                If value = MSComctlLib.ToolbarTextAlignConstants.tbrTextAlignBottom Then
                    button.Object.TextAlign = ContentAlignment.BottomCenter
                    button.Object.TextImageRelation = TextImageRelation.ImageAboveText
                ElseIf value = MSComctlLib.ToolbarTextAlignConstants.tbrTextAlignRight Then
                    button.Object.TextAlign = ContentAlignment.MiddleRight
                    button.Object.TextImageRelation = TextImageRelation.ImageBeforeText
                End If
            Next
        End Set
    End Property

    ' Indicates that the ToolBar has no border.
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The BorderStyle property isn't supported. It always returns 0=None, assignments to it throw an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_BorderStyle)>
    Public Property BorderStyle() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
            ' Assigning 0 is accepted silently, so code that sets the only supported value
            ' keeps running.
            If (value <> 0) Then _
                VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. It always returns 0=None, assignments to it throw an exception.")
        End Set
    End Property

    ' Returns an empty collection of controls.
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Controls property isn't supported. It always returns an empty collection.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Controls)>
    Public Shadows ReadOnly Property Controls() As System.Windows.Forms.Control.ControlCollection
        Get
            ' A new empty collection is returned on each call, so two reads never return the
            ' same instance.
            Return New Control.ControlCollection(Me)
        End Get
    End Property

    ' Not supported.
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Style)>
    <Obsolete("The Style property isn't supported. It always returns 0=tbrStandard, assignments to it throw an exception.")>
    Public Property Style() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
            ' Assigning 0 is accepted silently, so code that sets the only supported value
            ' keeps running.
            If (value <> 0) Then _
                VB6Errors.UnsupportedMember(Me, "The Style property isn't supported. It always returns 0=tbrStandard, assignments to it throw an exception.")
        End Set
    End Property

#End Region

#Region "Toolbar-specific events"

    ' The event that occurs when you click a toolbar button.
    Public Event ButtonClick As VB6ButtonEventHandler

    ' Dispatches click button event.
    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        If (Me.IsDisposed) Then Exit Sub
        ' Separators never raise ButtonClick.
        If (TypeOf sender Is ToolStripSeparator) Then Exit Sub

        Dim clickedButton As VB6Button = Buttons.FindVB6Item(CType(sender, ToolStripItem))
        ' A check button toggles: pressed becomes unpressed, and any other value becomes
        ' pressed.
        If (clickedButton.Style = MSComctlLib.ButtonStyleConstants.tbrCheck) Then
            clickedButton.Value = Functions.IIF(Of MSComctlLib.ValueConstants)(
            clickedButton.Value = MSComctlLib.ValueConstants.tbrPressed,
            MSComctlLib.ValueConstants.tbrUnpressed,
            MSComctlLib.ValueConstants.tbrPressed)

        ElseIf (clickedButton.Style = MSComctlLib.ButtonStyleConstants.tbrButtonGroup) Then
            ' A group button always ends up pressed, including when it was already pressed.
            clickedButton.Value = MSComctlLib.ValueConstants.tbrPressed
        End If

        ' Value has already been updated here, so ButtonClick handlers see the new pressed
        ' state.
        If (clickedButton IsNot Nothing) Then VB6ButtonEventDispatcher.Raise(Me, "ButtonClick", clickedButton)
    End Sub

    ' The event that occurs when you click a toolbar button that has a drop-down menu.
    Public Event ButtonDropDown As VB6ButtonEventHandler

    ' Dispatches dropdown event.
    Private Sub Button_DropDown(ByVal sender As Object, ByVal e As EventArgs)
        If (Me.IsDisposed) Then Exit Sub
        If (TypeOf sender Is ToolStripSeparator) Then Exit Sub

        Dim clickedButton As VB6Button = Buttons.FindVB6Item(CType(sender, ToolStripItem))
        If (clickedButton IsNot Nothing) Then VB6ButtonEventDispatcher.Raise(Me, "ButtonDropDown", clickedButton)
    End Sub

    ' The event that occurs when you click a toolbar menu item.
    Public Event ButtonMenuClick As VB6ButtonMenuEventHandler

    ' Dispatches click event.
    Private Sub ButtonMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If (Me.IsDisposed) Then Exit Sub
        If (TypeOf sender Is ToolStripSeparator) Then Exit Sub

        Dim buttonMenu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' OwnerItem is the drop-down button whose menu holds the clicked entry.
        Dim button As ToolStripItem = buttonMenu.OwnerItem

        Dim ownerButton As VB6Button = Buttons.FindVB6Item(button)
        Dim clickedMenu As VB6ButtonMenu = ownerButton.ButtonMenus.FindVB6Item(buttonMenu)

        ' The event carries the clicked VB6ButtonMenu, not its owner button.
        If (ownerButton IsNot Nothing) Then VB6ButtonMenuEventDispatcher.Raise(Me, "ButtonMenuClick", clickedMenu)
    End Sub

    ' Registers/unregisters to the internal events of the underlying .NET ToolStripItem.
    ' When registering, handlers transform args sent to event handlers configured by VB6 programmer 
    ' to VB6-specific args.
    Friend Sub RegisterItemEvents(vb6item As VB6Button, register As Boolean)
        Dim netItem As ToolStripItem = vb6item.Object

        ' Register and unregister calls must be paired. Registering the same item twice
        ' attaches each handler twice, and every event is then raised twice.
        If (register = True) Then
            AddHandler netItem.Click, AddressOf Button_Click
            AddHandler netItem.MouseDown, AddressOf Button_MouseDown
            AddHandler netItem.MouseMove, AddressOf Button_MouseMove
            AddHandler netItem.MouseUp, AddressOf Button_MouseUp
            If (TypeOf netItem Is ToolStripDropDownItem) Then AddHandler DirectCast(netItem, ToolStripDropDownItem).DropDownOpening, AddressOf Button_DropDown

        Else
            RemoveHandler netItem.Click, AddressOf Button_Click
            RemoveHandler netItem.MouseDown, AddressOf Button_MouseDown
            RemoveHandler netItem.MouseMove, AddressOf Button_MouseMove
            RemoveHandler netItem.MouseUp, AddressOf Button_MouseUp
            If (TypeOf netItem Is ToolStripDropDownItem) Then RemoveHandler DirectCast(netItem, ToolStripDropDownItem).DropDownOpening, AddressOf Button_DropDown

        End If
    End Sub

    ' Registers/unregisters to the internal events of the underlying .NET ToolStripMenuItem.
    ' When registering, handlers transform args sent to event handlers configured by VB6 programmer 
    ' to VB6-specific args.
    Friend Sub RegisterItemEvents(vb6item As VB6ButtonMenu, register As Boolean)
        Dim netItem As ToolStripMenuItem = vb6item.Object

        If (register = True) Then
            AddHandler netItem.Click, AddressOf ButtonMenu_Click

        Else
            RemoveHandler netItem.Click, AddressOf ButtonMenu_Click

        End If
    End Sub

    ' Dispatches MouseDown event.
    Private Sub Button_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseToolbarMouseEvent("MouseDown", sender, e)
    End Sub

    ' Dispatches MouseMove event.
    Private Sub Button_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseToolbarMouseEvent("MouseMove", sender, e)
    End Sub

    ' Dispatches the MouseUp event.
    Private Sub Button_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseToolbarMouseEvent("MouseUp", sender, e)
    End Sub

    ' Raises mouse event which concernes a button.
    Private Sub RaiseToolbarMouseEvent(ByVal eventName As String, ByVal sender As Object, ByVal e As MouseEventArgs)
        If (Me.IsDisposed) Then Exit Sub

        Dim netItem As ToolStripItem = DirectCast(sender, ToolStripItem)

        Dim button As VB6Button = Buttons.GetButtonFromToolStripItem(netItem)
        If (button Is Nothing) Then Exit Sub

        ' e.X and e.Y are relative to the item, so the button's offset is added to make them
        ' relative to the toolbar. For example, a click at (5, 4) on a button whose Left
        ' converts to 60 pixels is reported at X = 65.
        Dim netEvents As New MouseEventArgs(e.Button, e.Clicks, e.X + VB6Utils.ToPixelX(Me, button.Left, False), e.Y + VB6Utils.ToPixelY(Me, button.Top, False, False), e.Delta)
        VB6Utils.DispatchMouseEvent(Me, netEvents, eventName)
    End Sub

    ' Not supported.
    <Obsolete("The Change event isn't supported, because toolbars can't be customized.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Change)>
    Public Event Change As VB6EventHandler
#End Region

#Region "Overridable methods"

    ' Creates a ToolStripItem control based on the given style.
    Friend Function CreateToolStripItem(ByVal buttonStyle As MSComctlLib.ButtonStyleConstants) As ToolStripItem
        Dim item As ToolStripItem = Nothing
        Dim separator As Boolean = False

        Select Case buttonStyle
            Case MSComctlLib.ButtonStyleConstants.tbrDefault
                item = New ToolStripButton()

            Case MSComctlLib.ButtonStyleConstants.tbrCheck
                item = New ToolStripButton()

            Case MSComctlLib.ButtonStyleConstants.tbrButtonGroup
                item = New ToolStripButton()

            Case MSComctlLib.ButtonStyleConstants.tbrDropdown
                item = New ToolStripDropDownButton()

            Case MSComctlLib.ButtonStyleConstants.tbrPlaceholder
                ' A placeholder is an empty, fixed-size label that reserves room on the
                ' toolbar.
                item = New ToolStripLabel()

                ' This needs specific, because caption "-" appears when AutoSize is True.
                DirectCast(item, ToolStripLabel).AutoSize = False
                DirectCast(item, ToolStripLabel).Text = ""

            Case MSComctlLib.ButtonStyleConstants.tbrSeparator
                item = New ToolStripSeparator()
                separator = True
        End Select

        ' Only separators size themselves. Every other item has a fixed size, so its width and
        ' height must be set explicitly.
        item.AutoSize = separator

        Return item
    End Function

    ' Moves the given control over the specified button.
    Public Sub MoveControlOverButton(ByVal ctrl As IVB6Control, ByVal buttonIndex As Integer,
                                     Optional ByVal resizeControl As Boolean = False)
        ' Resolves the button through the Buttons indexer, then places the control over that
        ' button.
        MoveControlOverButton(ctrl, Buttons(buttonIndex), resizeControl)
    End Sub

    ' List of controls already added.
    Private ContainedControls As New List(Of Control)

    ' The last position of the ToolStrip, in screen coordinates.
    Private LastPosition As Point

    ' Moves the given control over the specified button.
    Public Sub MoveControlOverButton(ByVal ctrl As IVB6Control, ByVal button As VB6Button,
                                     Optional ByVal resizeControl As Boolean = False)
        Dim netCtrl As Control = DirectCast(ctrl, Control)

        ' Passing Nothing detaches the control. It stops following the toolbar's moves and is
        ' sent behind its siblings.
        If button Is Nothing Then
            If (ContainedControls.Contains(netCtrl) = True) Then
                ContainedControls.Remove(netCtrl)
            End If

            netCtrl.SendToBack()

            Return
        End If

        ' This fixes the Container property.
        ctrl.Container = Me.Container

        ' The button offset is converted to pixels and added to the ToolStrip's location. This
        ' assumes the control and the ToolStrip share the same parent. For example, a
        ' ToolStrip at (0, 30) with a button Left of 48 pixels places the control at (48, 30).
        netCtrl.Location = New Point(ToolStrip.Left + VB6Utils.ToPixelX(Me, button.Left, False),
                                     ToolStrip.Top + VB6Utils.ToPixelY(Me, button.Top, False, False))
        If resizeControl = True Then
            netCtrl.Size = New Size(VB6Utils.ToPixelX(Me, button.Width, True), VB6Utils.ToPixelY(Me, button.Height, True, False))
        End If

        ' Keeps the control drawn above the ToolStrip, which would otherwise hide it.
        netCtrl.BringToFront()

        ' Each control is listed once, so Control_Move moves it only once per toolbar move.
        If (ContainedControls.Contains(netCtrl) = False) Then
            ContainedControls.Add(netCtrl)
        End If

        ' Point.Empty means no position has been recorded yet. The position is captured at the
        ' first placement and from then on is kept current by Control_Move.
        If LastPosition.Equals(Point.Empty) = True Then
            LastPosition = ToolStrip.Location
        End If
    End Sub

    ' Repositions the controls when the toolbar is moved.
    Private Sub Control_Move(ByVal sender As Object, ByVal e As EventArgs) Handles m_ToolStrip.Move
        ' Each tracked control is shifted by the toolbar's movement, which keeps its offset
        ' from the toolbar. For example, if the toolbar moved from (0, 30) to (0, 60), a
        ' control at (48, 30) goes to (48, 60).
        For Each netControl As Control In ContainedControls
            netControl.Location = New Point((netControl.Left - LastPosition.X) + ToolStrip.Location.X,
                                            (netControl.Top - LastPosition.Y) + ToolStrip.Location.Y)
        Next

        ' This must run after the loop. Updating it first would make the movement zero, and no
        ' control would move.
        LastPosition = ToolStrip.Location
    End Sub
#End Region

#Region "Methods not implemented"
    ' Enables you to customize a Toolbar control at run time. 
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Customize)>
    <Obsolete("The Customize method isn't supported. Invoking it throws an exception.")>
    Public Sub Customize()
        VB6Errors.UnsupportedMember(Me, "The Customize method isn't supported. Invoking it throws an exception.")
    End Sub

    ' Restores the toolbar from a specified source.
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_RestoreToolbar)>
    <Obsolete("The RestoreToolbar method isn't supported. Invoking it throws an exception.")>
    Public Sub RestoreToolbar(ByVal key As String, ByVal subkey As String, ByVal value As String)
        VB6Errors.UnsupportedMember(Me, "The RestoreToolbar method isn't supported. Invoking it throws an exception.")
    End Sub

    ' Saves the toolbar to a specified source.
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_SaveToolbar)>
    <Obsolete("The SaveToolbar method isn't supported. Invoking it throws an exception.")>
    Public Sub SaveToolbar(ByVal key As String, ByVal subkey As String, ByVal value As String)
        VB6Errors.UnsupportedMember(Me, "The SaveToolbar method isn't supported. Invoking it throws an exception.")
    End Sub
#End Region

#Region "Properties not implemented"
    ' Returns or sets the appearance of an object at run time.
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    <Obsolete("The Appearance property isn't supported. Assigning a zero value throws an exception.")>
    Public Property Appearance() As MSComctlLib.AppearanceConstants
        Get
            Return MSComctlLib.AppearanceConstants.cc3D
        End Get
        Set(ByVal value As MSComctlLib.AppearanceConstants)
            ' Assigning cc3D, the value the getter always returns, is accepted silently. Any
            ' other value raises an error.
            If (value <> MSComctlLib.AppearanceConstants.cc3D) Then _
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assigning a zero value throws an exception.")
        End Set
    End Property

    ' Returns a VB6DataBindings object enabling to set the Text property's binding to a data source.
    ' Not supported.
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region "Unsupported properties works only if called inside class"
    ' Represents the string specifying the path and file name of the Help file 
    ' that is associated with the current control.
    <DefaultValue("")>
    <Localizable(True)>
    <Category("Help")>
    Public Shadows Property HelpFile() As String
        Get
            Return m_HelpFile
        End Get
        Set(ByVal value As String)
            m_HelpFile = value
        End Set
    End Property
    Private m_HelpFile As String = ""

    ' This event is triggered for all controls on the form.
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' Falls back to the application's help file when this control's HelpFile is Nothing or
        ' empty.
        Dim helpFilePath As String = Functions.IIF(Of String)(String.IsNullOrEmpty(Me.HelpFile), VB6Methods.App6.HelpFile, Me.HelpFile)

        ' The base handler runs only when ShowHelp reports that no help was shown.
        If (VB6Utils.ShowHelp(Me, helpFilePath, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) = False) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region "OLE methods"
    ' Occurs when a ToolBar control with its OLEDragMode property set to Automatic is dragged.
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ' Occurs when the source component of an OLE drag-and-drop operation is dropped or canceled.
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ' Occurs when the mouse is moved over the target form or control during an OLE drag-drop operation.
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ' Occurs to provide visual feedback to the user during any OLE drag-and-drop operation.
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ' Occurs when a drop is made on the target during an OLE Drag/Drop operation.
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ' Occurs when a target needs to get data in a specified format from the source during a manual drag-and-drop operation.
    Public Event OLESetData As VB6OLESetDataEventHandler

    ' Initiates the OLE dragging operation. 
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ' Indicates the type of OLE drop operations that the Toolbar recognizes.
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <Category("Behavior")>
    <Localizable(True)>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value

            ' Any mode other than vbOLEDropNone enables dropping on the wrapper.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ' Dispatches the OLEDragOver event.
    Protected Overridable Sub InnerControl_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragEnter
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    ' Dispatches the OLEDragOver event.
    Protected Overridable Sub InnerControl_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragOver
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ' Dispatches the OLEDragOver event.
    Protected Overridable Sub InnerControl_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles InnerControl.DragLeave
        ' DragLeave carries no drag data, so the event gets arguments with no data, zero keys
        ' and coordinates, and all effects allowed.
        Dim netArgs As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)

        VB6Utils.DispatchOLEDragOverEvent(Me, netArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ' Dispatches the OLEDragDrop event.
    Protected Overridable Sub InnerControl_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragDrop
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
#End Region

#Region "Cast helpers"
    ' Helper cast from VB6Variant to VB6Toolbar
    Public Overloads Shared Widening Operator CType(ByVal [var] As VB6Variant) As VB6Toolbar
        Return VB6Variant.ConvertToType(Of VB6Toolbar)([var])
    End Operator

    ' Helper cast from VB6Toolbar to VB6Variant
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6Toolbar) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Toolbar)(obj)
    End Operator
#End Region

End Class
