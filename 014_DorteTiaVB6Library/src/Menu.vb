Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Diagnostics.CodeAnalysis
Imports DorteTia.VB6Library.Events
#Region "MDI form"
''' <summary>
''' MDI container form; the constructor turns on IsMdiContainer and makes the new form the shared
''' Instance.
''' </summary>
<VB6Object("VB.MDIForm", DefaultMember:="Controls", TranslateProperties:="Controls=Controls6", IgnoreMembers:="LockControls|NegotiateMenus|NegotiateToolbars")> _
<DefaultEvent("Load")> _
Public Class VB6MdiForm
    Inherits VB6Form

#Region "Private variables"
    ''' <summary>
    ''' A child form waiting for this form to load; OnLoad shows it.
    ''' </summary>
    Friend Shared PendingMdiChildForm As VB6Form
    ''' <summary>
    ''' Set by the constructor and cleared by Dispose; after Dispose, Instance creates a new form.
    ''' </summary>
    Private Shared m_Instance As VB6MdiForm

    Private m_HideMainMenuOnChildFormActivate As Boolean = False
    Private SaveActiveMdiChild As Form
    ''' <summary>
    ''' The parent's top-level items captured by RegisterTopLevelMenus with their visibility;
    ''' SetMainMDIMenuVisibility touches only these keys, so items added later are left alone.
    ''' </summary>
    Private SaveMenuVisibility As New Dictionary(Of ToolStripItem, Boolean)
    Private SaveParentMenu As MenuStrip, SaveChildMenu As MenuStrip
    Private m_AutoShowChildren As Boolean = True
#End Region

#Region "Lifetime management"

    Public Sub New()
        IsMdiContainer = True
        ScrollBars = True
        m_Instance = Me
    End Sub

    ''' <summary>
    ''' Dispose method
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        m_Instance = Nothing
        MyBase.Dispose(disposing)
    End Sub
#End Region


#Region "MDI children support"

    ''' <summary>
    ''' Raise the OnLoad event
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Runs before MyBase.OnLoad raises Load, so menu visibility changed in a Load handler
        ' isn't recorded.
        RegisterTopLevelMenus()
        MyBase.OnLoad(e)

        ' force creation of the MdiClient control
        Dim dummy As MdiClient = MdiClientWindow

        ' load any Mdi child form was pending
        If PendingMdiChildForm IsNot Nothing Then PendingMdiChildForm.Show(0, Nothing)
    End Sub

    ''' <summary>
    ''' Return the MDI form instance
    ''' </summary>
    Public Shared ReadOnly Property Instance() As VB6MdiForm
        Get
            Return GetMdiInstance(True)
        End Get
    End Property

    ''' <summary>
    ''' Returns the existing instance, or Nothing when none exists and createIfNothing is False.
    ''' Otherwise it creates the first subclass of VB6MdiForm found in the client assembly through
    ''' its parameterless constructor, which already stores m_Instance. With no subclass it throws.
    ''' </summary>
    Friend Shared Function GetMdiInstance(Optional ByVal createIfNothing As Boolean = False) As VB6MdiForm
        If m_Instance IsNot Nothing OrElse Not createIfNothing Then Return m_Instance
        For Each t As Type In GetAssemblyTypes(VB6SpecialMethods.ClientAssembly, True)
            If t.IsSubclassOf(GetType(VB6MdiForm)) Then
                Dim obj As Object = t.InvokeMember(Nothing, Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing)
                m_Instance = DirectCast(obj, VB6MdiForm)
                Return m_Instance
            End If
        Next
        Throw New Exception("No MDI parent form is defined in client application")
    End Function


    ''' <summary>
    ''' True if toplevel menus in MDI child forms replace toplevel menus in this MDI container form, as it
    ''' happens in VB6; False if toplevel menus in MDI child forms are merged with menus in this
    ''' MDI container form, following the standard .NET rules
    ''' </summary>
    <Category("Behavior")> _
   <Description("True if toplevel menus in MDI child forms replace toplevel menus in this MDI container form, as it happens in VB6; False if toplevel menus in MDI child forms are merged with menus in this MDI container form, following the standard .NET rules")> _
   <DefaultValue(False)> _
    Public Property HideMainMenuOnChildFormActivate() As Boolean
        Get
            Return m_HideMainMenuOnChildFormActivate
        End Get
        Set(ByVal value As Boolean)
            m_HideMainMenuOnChildFormActivate = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing unless this form is an MDI container with a MainMenuStrip. Clear comes first so
    ''' a second call doesn't hit duplicate keys in Add.
    ''' </summary>
    Protected Sub RegisterTopLevelMenus()
        ' save the visibility state of all menu items
        If IsMdiContainer AndAlso MainMenuStrip IsNot Nothing Then
            SaveMenuVisibility.Clear()
            For Each ti As ToolStripItem In MainMenuStrip.Items
                SaveMenuVisibility.Add(ti, ti.Visible)
            Next
        End If
    End Sub

    ''' <summary>
    ''' With HideMainMenuOnChildFormActivate set, the parent's own top-level items are hidden while
    ''' the active child has a MainMenuStrip and restored from SaveMenuVisibility when it has none.
    ''' The child's own strip is always hidden here.
    ''' </summary>
    Protected Overrides Sub OnMdiChildActivate(ByVal e As EventArgs)
        ' if flag not set, just rely on standard MDI operations
        If Not HideMainMenuOnChildFormActivate Then
            MyBase.OnMdiChildActivate(e)
            Return
        End If

        ' see whether the active Mdi child has changed
        If SaveActiveMdiChild IsNot Nothing AndAlso SaveActiveMdiChild.MainMenuStrip IsNot Nothing Then
            ' hide the menu of the previously active form
            SaveActiveMdiChild.MainMenuStrip.Visible = False
        End If
        ' When no child was active before, the parent's visibility is saved again at this moment,
        ' overwriting the load-time values. Only items registered in SaveMenuVisibility are
        ' touched.
        If SaveActiveMdiChild Is Nothing Then
            ' hide the MDI form menu
            If MainMenuStrip IsNot Nothing Then
                If ActiveMdiChild IsNot Nothing AndAlso ActiveMdiChild.MainMenuStrip IsNot Nothing Then
                    ' force the visible state of the menu items to false
                    For Each ti As ToolStripItem In MainMenuStrip.Items
                        If SaveMenuVisibility.ContainsKey(ti) Then
                            SaveMenuVisibility(ti) = ti.Visible
                            ti.Visible = False
                        End If
                    Next
                End If
            End If
        Else
            ' hide the previous MDI child form active menu
            If SaveActiveMdiChild.MainMenuStrip IsNot Nothing Then
                SaveActiveMdiChild.MainMenuStrip.Visible = False
            End If
        End If

        ' see whether the new Mdi child has a menubar
        If ActiveMdiChild Is Nothing OrElse ActiveMdiChild.MainMenuStrip Is Nothing Then
            ' we must display the menu of this form
            SetMainMDIMenuVisibility(True)
        ElseIf ActiveMdiChild.MainMenuStrip IsNot Nothing Then
            ' Moving from a child without a menu, whose activation showed the parent items, to one
            ' with a menu hides them again. Between two children that both have menus the parent
            ' items stay hidden.
            If SaveActiveMdiChild IsNot Nothing AndAlso SaveActiveMdiChild.MainMenuStrip Is Nothing Then
                SetMainMDIMenuVisibility(False)
            End If
            ' hide the new MDI child form menubar
            ActiveMdiChild.MainMenuStrip.Visible = False
        End If

        ' update the internal state variable
        SaveActiveMdiChild = ActiveMdiChild

        ' raise the MDI child activate event in derived classes
        MyBase.OnMdiChildActivate(e)
    End Sub

    ' hide or show all items in the MDI parent menu
    Private Sub SetMainMDIMenuVisibility(ByVal visible As Boolean)
        ' Showing restores each saved value, so an item hidden when saved stays hidden; hiding
        ' sets every item False without touching the saved values. An entry saved as False is
        ' still False after SetMainMDIMenuVisibility(True).
        For Each kvp As KeyValuePair(Of ToolStripItem, Boolean) In SaveMenuVisibility
            kvp.Key.Visible = IIf(visible, kvp.Value, False)
        Next
    End Sub

#End Region


#Region "MDI-related members"
    ''' <summary>
    ''' Returns the active MDI child, or Nothing when no child is active.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property ActiveForm() As Object
        Get
            Return ActiveMdiChild
        End Get
    End Property

    ' default value
    <Category("Behavior"), DefaultValue(True)> _
    Public Property AutoShowChildren() As Boolean
        Get
            Return m_AutoShowChildren
        End Get
        Set(ByVal value As Boolean)
            m_AutoShowChildren = value
        End Set
    End Property

    ''' <summary>
    ''' Maps each VB6 arrangement constant to the matching MdiLayout; any other value is reported
    ''' through VB6Errors.InvalidPropertyValue.
    ''' </summary>
    Public Sub Arrange(ByVal arrangement As VBRUN.FormArrangeConstants)
        Select Case arrangement
            Case VBRUN.FormArrangeConstants.vbTileHorizontal
                LayoutMdi(MdiLayout.TileHorizontal)
            Case VBRUN.FormArrangeConstants.vbTileVertical
                LayoutMdi(MdiLayout.TileVertical)
            Case VBRUN.FormArrangeConstants.vbCascade
                LayoutMdi(MdiLayout.Cascade)
            Case VBRUN.FormArrangeConstants.vbArrangeIcons
                LayoutMdi(MdiLayout.ArrangeIcons)
            Case Else
                VB6Errors.InvalidPropertyValue("Invalid value for Arrange argument")
        End Select
    End Sub

    ' these are proxied to the MdiClient window
    Public Overrides Property BackColor() As Color
        Get
            ' BackColor and Picture are redirected because the MdiClient covers the client area;
            ' both need the MdiClient to exist.
            Return MdiClientWindow.BackColor
        End Get
        Set(ByVal value As Color)
            MdiClientWindow.BackColor = value
        End Set
    End Property

    <Localizable(True), Category("Appearance")> _
    <DefaultValue(GetType(Image), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    Public Shadows Property Picture() As Image
        Get
            Return MdiClientWindow.BackgroundImage
        End Get
        Set(ByVal value As Image)
            MdiClientWindow.BackgroundImage = value
        End Set
    End Property


    ' proxied to the Form.AutoScroll property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ScrollBars() As Boolean
        Get
            Return AutoScroll
        End Get
        Set(ByVal value As Boolean)
            AutoScroll = value
        End Set
    End Property

    <DefaultValue(True)> _
    Public Overrides Property AutoScroll() As Boolean
        Get
            Return MyBase.AutoScroll
        End Get
        Set(ByVal value As Boolean)
            ' we must ignore AutoScroll property if IsMdiContainer
            Dim saveIsMdiContainer As Boolean = IsMdiContainer
            ' Setting AutoScroll to True on a Form also clears IsMdiContainer, so the value read
            ' above is put back and this form stays an MDI container whatever AutoScroll becomes.
            MyBase.AutoScroll = value
            IsMdiContainer = saveIsMdiContainer
        End Set
    End Property


#End Region

#Region "MdiClient window support"

    ' a shortcut to the form's MdiClient window
    Private WithEvents InnerMdiClient As MdiClient

    ' return the MdiClient window (create it if not already available)
    Protected ReadOnly Property MdiClientWindow() As MdiClient
        Get
            ' The first MdiClient in Controls is cached. Assigning the WithEvents field is what
            ' hooks the Click and mouse handlers below, so they forward events only after this
            ' property is first read. If no MdiClient exists yet, Nothing is returned and the next
            ' read searches again.
            If InnerMdiClient Is Nothing Then
                For Each ctrl As Control In Controls
                    InnerMdiClient = TryCast(ctrl, MdiClient)
                    If InnerMdiClient IsNot Nothing Then Exit For
                Next
            End If
            Return InnerMdiClient
        End Get
    End Property

    ' event handlers for the MdiClient control
    Private Sub MdiClient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InnerMdiClient.Click
        ' Events are re-raised on the form under VB6 names; DoubleClick becomes "DblClick".
        VB6Utils.DispatchEvent(Me, "Click")
    End Sub

    Private Sub MdiClient_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles InnerMdiClient.DoubleClick
        VB6Utils.DispatchEvent(Me, "DblClick")
    End Sub

    Private Sub MdiClient_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles InnerMdiClient.MouseDown
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Private Sub MdiClient_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles InnerMdiClient.MouseMove
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Private Sub MdiClient_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles InnerMdiClient.MouseUp
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub
#End Region

#Region "Conversions"

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MdiForm
        Return VB6Variant.ConvertToType(Of VB6MdiForm)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6MdiForm) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6MdiForm)(obj)
    End Operator

#End Region

End Class
#End Region


#Region "Menu-related classes"

''' <summary>
''' Represents the menu bar of a VB6 form
''' </summary>
<VB6Object("VB.MainMenu", DefaultMember:="Enabled", IgnoreMembers:="WindowList|NegotiatePosition")> _
<DefaultEvent("Click")> _
Public Class VB6MainMenu
    Inherits MenuStrip

#Region "Private variables"

    Private m_Visible As Boolean = True

#End Region


#Region "VB6 menu bar properties"

    ' expose the MenuStrip control itself as a property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As MenuStrip
        Get
            Return Me
        End Get
    End Property

    <DefaultValue(True), Category("Appearance")> _
    Public Overloads Property Visible() As Boolean
        Get
            ' Returns the last assigned value, not the base Visible, which also depends on whether
            ' the form itself is shown.
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change moves controls, so assigning the same value twice never shifts
            ' the form's controls twice.
            If m_Visible <> value Then
                m_Visible = value
                MyBase.Visible = value
                Dim frm As VB6Form = TryCast(FindForm(), VB6Form)
                ' Outside a VB6Form, or in design mode, only the visibility changes and no control
                ' moves.
                If frm IsNot Nothing AndAlso Not VB6Utils.IsDesignMode Then
                    ' for some strange reason they must be moved by the MenuStrip.Height exactly
                    ' otherwise the form's VScrollBar can scroll beyond the bottom of the form
                    Dim deltaY As Integer = IIf(value, Height, -Height)
                    ' Controls move by exactly the strip height: with a Height of 24, hiding moves
                    ' every control up 24 pixels and showing moves them back down 24.
                    MoveControls(frm, deltaY)
                    frm.Invalidate()
                End If
            End If
        End Set
    End Property

    ' respond to the Visible property changes
    Private Sub MoveControls(ByVal frm As VB6Form, ByVal deltaY As Integer)
        ' move all controls as required
        Dim pt As Point
        For Each ctrl As Control In frm.Controls
            ctrl.Top += deltaY

            ' special case for ShapeControls within Shape PowerPack control
            If ctrl.GetType().FullName = "Microsoft.VisualBasic.PowerPacks.ShapeContainer" Then
                Dim shapes As IList = CType(GetProperty(ctrl, "Shapes", Nothing), IList)
                For Each shp As Object In shapes
                    If shp.GetType().Name = "VB6LinePP" Then
                        SetProperty(shp, "Y1_", CInt(GetProperty(shp, "Y1_", 0)) + deltaY)
                        SetProperty(shp, "Y2_", CInt(GetProperty(shp, "Y2_", 0)) + deltaY)
                    Else
                        pt = CType(GetProperty(shp, "Location", Point.Empty), Point)
                        pt.Y += deltaY
                        SetProperty(shp, "Location", pt)
                    End If
                Next
            End If
        Next
        ' also move all lightweight controls
        For Each ctrl As VB6LightweightControl In frm.LightweightControls
            ' Every lightweight control is assumed to be a VB6Shape or a VB6Line; any other type
            ' fails the DirectCast below.
            If TypeOf ctrl Is VB6Shape Then
                DirectCast(ctrl, VB6Shape).Top += deltaY
            Else
                Dim vbLine As VB6Line = DirectCast(ctrl, VB6Line)
                vbLine.Y1 += deltaY
                vbLine.Y2 += deltaY
            End If
        Next
    End Sub

    ' update the visibility of the MenuStrip
    Friend Sub UpdateVisible()
        ' The bar is visible when any top-level item is visible; nothing happens in design mode or
        ' before the strip is on a form.
        If Not VB6Utils.IsDesignMode AndAlso FindForm() IsNot Nothing Then Visible = IsMenuBarVisible()
    End Sub

    ' check whether the MenuStrip is visible
    Friend Function IsMenuBarVisible() As Boolean
        ' check whether any toplevel menu is visible
        For Each ti As ToolStripItem In Items
            ' VB6Menu items are judged by their stored Visible value, because
            ' ToolStripItem.Visible also reads False while the owning strip is hidden; reading it
            ' here would keep the bar hidden once it had been hidden.
            If TypeOf ti Is VB6Menu Then
                If Not DirectCast(ti, VB6Menu).Visible Then Continue For
                Return True
            ElseIf ti.Visible Then
                Return True
            End If
        Next
        Return False
    End Function
#End Region

#Region "Conversions"

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MainMenu
        Return VB6Variant.ConvertToType(Of VB6MainMenu)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6MainMenu) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6MainMenu)(obj)
    End Operator

#End Region

End Class

''' <summary>
''' Represents a VB 6 menu item with support for various additional
''' properties or events.
''' </summary>
<VB6Object("VB.Menu", DefaultMember:="Enabled", IgnoreMembers:="WindowList")> _
<ToolboxItem(False)> _
Public Class VB6Menu
    Inherits ToolStripMenuItem
    Implements IVB6Component

#Region "Private variables"
    Private m_MenuParent As Object
    Private m_Visible As Boolean = True
    ''' <summary>
    ''' Non-Nothing while Caption is "-": the separator then takes this item's place in the Items
    ''' collection and its Tag points back here.
    ''' </summary>
    Friend Separator As ToolStripSeparator
    ' deprecated properties
    Private m_NegotiatePosition As Integer = 0
#End Region


#Region "IVB6Component properties"

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Overrides the Control.Index method.
    ''' </summary>
    ''' <remarks>
    ''' The implementation is different from the standard implementation, because it stops
    ''' searching when it reaches the MainMenuStrip object
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Shadows Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    ''' <summary>
    ''' Hides the Control.Parent property
    ''' </summary>
    ''' <remarks>
    ''' In order for events to work correctly, the parent property must always
    ''' resolves to either a form or a MenuStrip
    ''' </remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Shadows Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return GetMenuParent(Me)
        End Get
    End Property

#End Region


#Region "VB6 menu item properties"

    ' expose the ToolStripMenuItem control itself as a property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As ToolStripMenuItem
        Get
            Return Me
        End Get
    End Property

    Friend Sub SetMenuParent(ByVal parent As Object)
        m_MenuParent = parent
    End Sub

    ''' <summary>
    ''' For an MDI container the active child is returned instead, but only when that child has its
    ''' own MainMenuStrip.
    ''' </summary>
    Friend Shared Function GetMenuParent(ByVal item As ToolStripItem) As Object
        Dim parent As Object = GetMenuParent_Core(item)
        Dim frm As Form = TryCast(parent, Form)
        If frm IsNot Nothing AndAlso frm.IsMdiContainer Then
            ' return the active MDI child, if any
            If frm.ActiveMdiChild IsNot Nothing AndAlso frm.ActiveMdiChild.MainMenuStrip IsNot Nothing Then
                parent = frm.ActiveMdiChild
            End If
        End If
        Return parent
    End Function

    ''' <summary>
    ''' Order of checks for each item: a VB6UserControl hosting the owner, the owner's form, the
    ''' parent given to SetMenuParent, the form of the item's drop-down, then the owning item one
    ''' level up. The walk ends when the item isn't a VB6Menu or has no owning item.
    ''' </summary>
    Friend Shared Function GetMenuParent_Core(ByVal item As ToolStripItem) As Object
        Dim result As Object = Nothing

        Do
            ' An item not yet added to a strip has no Owner and is resolved by the remaining
            ' steps.
            If item.Owner Is Nothing Then
                ' skip because owner will be assigned later
            ElseIf TypeOf item.Owner.Parent Is VB6UserControl Then
                Return item.Owner.Parent
            ElseIf item.Owner.FindForm() IsNot Nothing Then
                Return item.Owner.FindForm()
            End If

            Dim vbMenu As VB6Menu = TryCast(item, VB6Menu)
            If vbMenu Is Nothing Then Exit Do

            If vbMenu.m_MenuParent IsNot Nothing Then
                Return vbMenu.m_MenuParent
            ElseIf vbMenu.DropDown IsNot Nothing AndAlso vbMenu.DropDown.FindForm() IsNot Nothing Then
                Return vbMenu.DropDown.FindForm()
            Else
                result = vbMenu.OwnerItem
                ' An item replaced by its separator is in no collection, so its position is taken
                ' from the separator's owning item.
                If result Is Nothing AndAlso vbMenu.Separator IsNot Nothing Then
                    result = vbMenu.Separator.OwnerItem
                End If
                item = TryCast(result, ToolStripItem)
            End If
        Loop While item IsNot Nothing

        Dim vbMainMenu As VB6MainMenu = TryCast(result, VB6MainMenu)
        If vbMainMenu IsNot Nothing Then Return vbMainMenu.FindForm()

        Return Nothing
    End Function


    <Category("Appearance")> _
    <Localizable(True)> _
    Public Overloads Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            ' The separator mirrors the item's visibility. For a top-level item the menu bar is
            ' rechecked, so hiding the last visible top-level item hides the whole bar.
            m_Visible = value
            MyBase.Visible = value
            If Separator IsNot Nothing Then Separator.Visible = value
            Dim vbMenuParent As VB6MainMenu = TryCast(Owner, VB6MainMenu)
            If vbMenuParent IsNot Nothing Then vbMenuParent.UpdateVisible()
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Caption() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            value = VB6Support.FixNullString0(value)
            ' Runs before Text changes, with the new caption, so switching between "-" and text
            ' swaps the item once in each direction.
            ProcessSeparatorItems(value)
            Text = value
        End Set
    End Property

    ' replace VB6 separators with standard separators
    ' VB6 menu separator is a menu item whose Caption is "-"
    Private Sub ProcessSeparatorItems(ByVal newText As String)
        ' Needs an Owner: the separator takes this item's position in Owner.Items. A second "-"
        ' changes nothing because Separator is already set.
        If newText = "-" AndAlso Me.Separator Is Nothing Then
            ' replace this VB6Menu control with an inner ToolStripSeparator control
            Separator = New ToolStripSeparator()
            Separator.Tag = Me
            ReplaceMenuItem(Owner.Items, Me, Separator)
        ElseIf newText <> "-" AndAlso Me.Separator IsNot Nothing Then
            ' replace the ToolStripSeparator control with this VB6Menu control
            ReplaceMenuItem(Separator.Owner.Items, Separator, Me)
            DisposeClear(Of ToolStripSeparator)(Separator)
        End If
    End Sub

    Private Sub ReplaceMenuItem(ByVal collection As ToolStripItemCollection, ByVal findItem As ToolStripItem, ByVal replaceItem As ToolStripItem)
        Dim index As Integer = collection.IndexOf(findItem)
        If index >= 0 Then
            ' Inserting first keeps the index valid: with the item at 2, the replacement goes to
            ' 2, the item moves to 3 and is removed. An item not in the collection leaves it
            ' unchanged.
            collection.Insert(index, replaceItem)
            collection.Remove(findItem)
        End If
    End Sub


    <DefaultValue(0)> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Shortcut() As Keys
        Get
            Return ShortcutKeys
        End Get
        Set(ByVal value As Keys)
            ShortcutKeys = value
        End Set
    End Property

    ' deprecated properties
    <VB6Annotation(WarningID:=VB6WarningID.Menu_NegotiatePosition)> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The NegotiatePosition property isn't supported. Assigning any non-zero value to it throws an exception.")> _
    Public Property NegotiatePosition() As Integer
        Get
            Return m_NegotiatePosition
        End Get
        Set(ByVal value As Integer)
            ' ignore zero value but not other values
            If value <> 0 Then
                m_NegotiatePosition = value
            End If
        End Set
    End Property

#End Region


#Region "VB6 events"

    ' event raised when ToolStripMenuItem is clicked
    ' Note: this isn't Friend to avoid compile-time warning that it isn't used
    Public Shadows Event Click As VB6EventHandler

    ' assume we don't want to process Click event twice
    Friend ignoreClickEvent As Boolean

    ''' <summary>
    ''' OnDropDownOpened has already raised the VB6 Click and set ignoreClickEvent, so the next
    ''' OnClick is swallowed, MyBase.OnClick included, and the flag is reset. The VB6 Click thus
    ''' fires once per opening.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If ignoreClickEvent Then
            ' prevent the next Click event
            ignoreClickEvent = False
        Else
            MyBase.OnClick(e)
            ' raise the Click event
            VB6EventDispatcher.Raise(Me, "Click")
        End If
    End Sub

    ' respond to the OnDropDownOpen event
    Protected Overrides Sub OnDropDownOpened(ByVal e As EventArgs)
        MyBase.OnDropDownOpened(e)
        ' raise the Click event
        VB6EventDispatcher.Raise(Me, "Click")
        ' prevent the next Click event
        ignoreClickEvent = True
    End Sub

#End Region

#Region "HelpContextID support"

    Private m_HelpContextID As Integer

    <Category("Behavior"), Localizable(True)> _
     <DefaultValue(0)> _
     Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property


    ' intercept the F1 key press to show help
    Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Me.Parent is the shadowed property, so help is shown only when the menu resolves to a
        ' VB6Form, possibly the active MDI child. Returning False keeps F1 from being treated as
        ' an input key.
        If keyData = Keys.F1 Then
            Dim frm As VB6Form = TryCast(Me.Parent, VB6Form)
            If frm IsNot Nothing Then
                VB6Utils.ShowHelp(frm, VB6Methods.App6.HelpFile, IntPtr.Zero, Me.HelpContextID, 0)
            End If
            Return False
        Else
            Return MyBase.IsInputKey(keyData)
        End If
    End Function

#End Region

#Region "Conversions"

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Menu
        Return VB6Variant.ConvertToType(Of VB6Menu)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Menu) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Menu)(obj)
    End Operator

#End Region

End Class

''' <summary>
''' Represents a menu separator bar
''' </summary>
<ToolboxItem(False)> _
<VB6Object("VB.Menu***", DefaultMember:="Enabled", IgnoreMembers:="WindowList")> _
Public Class VB6MenuSeparator
    Inherits ToolStripSeparator
    Implements IVB6Component

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Overrides the Control.Index method.
    ''' </summary>
    ''' <remarks>
    ''' The implementation is different from the standard implementation, because it stops
    ''' searching when it reaches the MainMenuStrip object
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Shadows Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    ''' <summary>
    ''' Hides the Control.Parent property
    ''' </summary>
    ''' <remarks>
    ''' In order for events to work correctly, the parent property must always
    ''' resolves to either a form or a MenuStrip
    ''' </remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Shadows Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Menu.GetMenuParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Always reads "-" and ignores assignments.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Caption() As String
        Get
            Return "-"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MenuSeparator
        Return VB6Variant.ConvertToType(Of VB6MenuSeparator)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6MenuSeparator) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6MenuSeparator)(obj)
    End Operator

End Class

#End Region
