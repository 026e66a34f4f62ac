' Stand-in for DevExpress.XtraBars, .Ribbon and .Navigation (DevExpress is not to be had): the
' ribbon shows its pages as tabs of buttons, bars and status bars show their items, tile bars show
' tiles as buttons, and a click raises ItemClick. NavigationFrame shows its selected page.
Namespace DevExpress.XtraBars
    Public Enum BarItemVisibility
        Always
        Never
        OnlyInRuntime
    End Enum
    Public Enum RibbonItemStyles
        [Default]
        Large
        All
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item : Me.Link = link
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class
    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class BarItem
        Inherits Component
        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility
        Private _glyph As Image
        Friend Event Changed As EventHandler
        Public Property Manager As BarManager
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Hint As String
        Public Property Description As String
        Public Property RibbonStyle As RibbonItemStyles
        Public Event ItemClick As ItemClickEventHandler
        Public Sub New()
        End Sub
        Public Sub New(manager As BarManager, caption As String)
            Me.Manager = manager : _caption = caption
            If manager IsNot Nothing Then manager.Items.Add(Me)
        End Sub
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Visibility As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(value As BarItemVisibility)
                _visibility = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Glyph As Image
            Get
                Return _glyph
            End Get
            Set(value As Image)
                _glyph = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Sub PerformClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, Nothing))
            Manager?.RaiseItemClick(Me)
        End Sub
        ''' <summary>A ToolStrip item that shows this item and clicks it.</summary>
        Friend Overridable Function CreateToolItem() As ToolStripItem
            Dim b As New ToolStripButton()
            AddHandler b.Click, Sub() PerformClick()
            Return b
        End Function
        Friend Sub Update(t As ToolStripItem)
            t.Text = Caption
            t.Image = Glyph
            t.Enabled = Enabled
            t.Visible = Visibility <> BarItemVisibility.Never
            t.ToolTipText = Hint
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
        Public Sub New()
        End Sub
        Public Sub New(manager As BarManager, caption As String)
            MyBase.New(manager, caption)
        End Sub
    End Class

    Public Class BarLargeButtonItem
        Inherits BarButtonItem
        Public Sub New()
        End Sub
        Public Sub New(manager As BarManager, caption As String)
            MyBase.New(manager, caption)
        End Sub
    End Class

    Public Class BarStaticItem
        Inherits BarItem
        Friend Overrides Function CreateToolItem() As ToolStripItem
            Return New ToolStripLabel()
        End Function
    End Class

    ''' <summary>Hosts a repository item's editor in a bar.</summary>
    Public Class BarEditItem
        Inherits BarItem
        Public Property Edit As RepositoryItem
        Public Property EditValue As Object
        Public Property EditWidth As Integer = 100
        Public Property AutoFillWidth As Boolean
        Public Sub New()
        End Sub
        Public Sub New(manager As BarManager, edit As RepositoryItem)
            MyBase.New(manager, "")
            Me.Edit = edit
        End Sub
        Friend Overrides Function CreateToolItem() As ToolStripItem
            Dim owner = If(Edit IsNot Nothing, Edit.Owner, Nothing)
            If owner IsNot Nothing Then Return New ToolStripControlHost(owner) With {.Width = EditWidth}
            Return New ToolStripLabel()
        End Function
    End Class

    Public Class BarItemLink
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As BarItem
        ''' <summary>The linked item's caption; setting it shows the new text wherever the item is.</summary>
        Public Property Caption As String
            Get
                Return Item.Caption
            End Get
            Set(value As String)
                Item.Caption = value
            End Set
        End Property
    End Class

    Public Class BarItemLinkCollection
        Inherits XtraEditors.Controls.NotifyingCollection(Of BarItemLink)
        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim l As New BarItemLink(item)
            MyBase.Add(l)
            Return l
        End Function
        Public Overloads Sub AddRange(items As BarItem())
            MyBase.AddRange(items.Select(Function(i) New BarItemLink(i)))
        End Sub
    End Class

    ''' <summary>A ToolStrip showing the items linked to it.</summary>
    Public Class Bar
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Public Property BarName As String = ""
        Public Property Text As String = ""
        Public Property Manager As BarManager
        Friend ReadOnly Strip As New ToolStrip()
        Public Sub New()
            AddHandler ItemLinks.Changed, Sub() Fill(Strip, ItemLinks)
        End Sub
        Public Sub New(manager As BarManager)
            Me.New()
            Me.Manager = manager
            manager?.Bars.Add(Me)
        End Sub
        Public Sub New(manager As BarManager, name As String)
            Me.New(manager)
            BarName = name
        End Sub
        Public Function AddItem(item As BarItem) As BarItemLink
            Return ItemLinks.Add(item)
        End Function
        Friend Shared Sub Fill(strip As ToolStrip, links As IEnumerable(Of BarItemLink))
            strip.Items.Clear()
            For Each l In links
                Dim t = l.Item.CreateToolItem()
                l.Item.Update(t)
                Dim item = l.Item
                AddHandler item.Changed, Sub() item.Update(t)
                strip.Items.Add(t)
            Next
        End Sub
    End Class

    ''' <summary>Keeps the items and bars of a form; the status bar is docked at its bottom.</summary>
    Public Class BarManager
        Inherits Component
        Private _form As Control
        Private _statusBar As Bar
        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property Bars As New List(Of Bar)
        Public Property MaxItemId As Integer
        Public Event ItemClick As ItemClickEventHandler
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public Function GetNewItemId() As Integer
            MaxItemId += 1
            Return MaxItemId
        End Function
        Friend Sub RaiseItemClick(item As BarItem)
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(item, Nothing))
        End Sub
        Public Property Form As Control
            Get
                Return _form
            End Get
            Set(value As Control)
                _form = value
                ShowStatusBar()
            End Set
        End Property
        Public Property StatusBar As Bar
            Get
                Return _statusBar
            End Get
            Set(value As Bar)
                _statusBar = value
                ShowStatusBar()
            End Set
        End Property
        Private Sub ShowStatusBar()
            If _form Is Nothing OrElse _statusBar Is Nothing Then Return
            _statusBar.Strip.Dock = DockStyle.Bottom
            _form.Controls.Add(_statusBar.Strip)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon
    Public Enum RibbonControlStyle
        [Default]
        Office2013
        MacOffice
        Office
    End Enum
    Public Enum RibbonQuickAccessToolbarLocation
        [Default]
        Above
        Below
        Hidden
    End Enum

    Public Enum RibbonPageGroupItemsLayout
        [Default]
        TwoRows
    End Enum

    Public Class RibbonPageGroup
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Public Property ItemsLayout As RibbonPageGroupItemsLayout
        Public Property Text As String = ""
        Public Property Name As String = ""
        Public Property ShowCaptionButton As Boolean = True
        Public Property Visible As Boolean = True
        Public Sub New()
        End Sub
        Public Sub New(text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class RibbonPage
        Public ReadOnly Property Groups As New XtraEditors.Controls.NotifyingCollection(Of RibbonPageGroup)
        Public Property Text As String = ""
        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property Tag As Object
        Public Sub New()
        End Sub
        Public Sub New(text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class RibbonPageCategory
        Public ReadOnly Property Pages As New XtraEditors.Controls.NotifyingCollection(Of RibbonPage)
        Public Property Text As String = ""
        Public Property Color As Color
        Public Property Visible As Boolean = True
        Public Sub New()
        End Sub
        Public Sub New(text As String, color As Color)
            Me.Text = text : Me.Color = color
        End Sub
    End Class

    ''' <summary>Pages as tabs; each tab a ToolStrip of its groups' items.</summary>
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly tabs As New TabControl With {.Dock = DockStyle.Fill}
        Public ReadOnly Property Manager As New BarManager
        Public ReadOnly Property Pages As New XtraEditors.Controls.NotifyingCollection(Of RibbonPage)
        Public ReadOnly Property PageCategories As New XtraEditors.Controls.NotifyingCollection(Of RibbonPageCategory)
        Public Property ToolbarLocation As RibbonQuickAccessToolbarLocation
        Public Property ApplicationCaption As String
        Public Property ShowApplicationButton As DefaultBoolean
        Public Property ShowExpandCollapseButton As DefaultBoolean
        Public Property RibbonStyle As RibbonControlStyle
        Public Property StatusBar As RibbonStatusBar
        Public Property Minimized As Boolean
        Public Sub New()
            Dock = DockStyle.Top
            Height = 110
            Controls.Add(tabs)
            AddHandler Pages.Changed, Sub() Rebuild()
            AddHandler PageCategories.Changed, Sub() Rebuild()
        End Sub
        Public ReadOnly Property Items As List(Of BarItem)
            Get
                Return Manager.Items
            End Get
        End Property
        Public Property SelectedPage As RibbonPage
            Get
                Dim all = AllPages()
                Return If(tabs.SelectedIndex >= 0 AndAlso tabs.SelectedIndex < all.Count, all(tabs.SelectedIndex), Nothing)
            End Get
            Set(value As RibbonPage)
                tabs.SelectedIndex = AllPages().IndexOf(value)
            End Set
        End Property
        Private Function AllPages() As List(Of RibbonPage)
            Return Pages.Concat(PageCategories.Where(Function(c) c.Visible).SelectMany(Function(c) c.Pages)).Where(Function(p) p.Visible).ToList()
        End Function
        Private Sub Hook(p As RibbonPage)
            RemoveHandler p.Groups.Changed, AddressOf Rebuild
            AddHandler p.Groups.Changed, AddressOf Rebuild
            For Each g In p.Groups
                RemoveHandler g.ItemLinks.Changed, AddressOf Rebuild
                AddHandler g.ItemLinks.Changed, AddressOf Rebuild
            Next
        End Sub
        Private Sub Rebuild()
            tabs.TabPages.Clear()
            For Each c In PageCategories
                RemoveHandler c.Pages.Changed, AddressOf Rebuild
                AddHandler c.Pages.Changed, AddressOf Rebuild
            Next
            For Each p In AllPages()
                Hook(p)
                Dim tp As New TabPage(p.Text)
                Dim strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .ImageScalingSize = New Size(32, 32)}
                For Each g In p.Groups.Where(Function(x) x.Visible)
                    If strip.Items.Count > 0 Then strip.Items.Add(New ToolStripSeparator())
                    Dim part As New ToolStrip()
                    Bar.Fill(part, g.ItemLinks)
                    For Each t In part.Items.Cast(Of ToolStripItem)().ToList()
                        t.TextImageRelation = TextImageRelation.ImageAboveText
                        strip.Items.Add(t)
                    Next
                Next
                tp.Controls.Add(strip)
                tabs.TabPages.Add(tp)
            Next
        End Sub
        Private Sub Rebuild(sender As Object, e As EventArgs)
            Rebuild()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A status strip showing its item links.</summary>
    Public Class RibbonStatusBar
        Inherits Control
        Private ReadOnly strip As New StatusStrip With {.Dock = DockStyle.Fill}
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Public Property Ribbon As RibbonControl
        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 24
            Controls.Add(strip)
            AddHandler ItemLinks.Changed, Sub()
                                              Dim tmp As New ToolStrip()
                                              Bar.Fill(tmp, ItemLinks)
                                              strip.Items.Clear()
                                              strip.Items.AddRange(tmp.Items.Cast(Of ToolStripItem)().ToArray())
                                          End Sub
        End Sub
    End Class

    Public Class RibbonForm
        Inherits XtraEditors.XtraForm
        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
        ''' <summary>In an MDI parent, the title shows the active child's caption after the form's own.</summary>
        Public Property ShowMdiChildCaptionInParentTitle As Boolean
        Private _title As String
        Protected Overrides Sub OnMdiChildActivate(e As EventArgs)
            MyBase.OnMdiChildActivate(e)
            If Not ShowMdiChildCaptionInParentTitle Then Return
            If _title Is Nothing Then _title = Text
            Text = If(ActiveMdiChild Is Nothing, _title, _title & " - [" & ActiveMdiChild.Text & "]")
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Navigation
    Public Enum TileBarItemSize
        [Default]
        Medium
        Wide
        Large
    End Enum

    Public Class SelectedPageChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(oldPage As NavigationPageBase, page As NavigationPageBase)
            Me.OldPage = oldPage : Me.Page = page
        End Sub
        Public ReadOnly Property OldPage As NavigationPageBase
        Public ReadOnly Property Page As NavigationPageBase
    End Class
    Public Delegate Sub SelectedPageChangingEventHandler(sender As Object, e As SelectedPageChangingEventArgs)
    Public Class SelectedPageChangedEventArgs
        Inherits EventArgs
        Public Sub New(oldPage As NavigationPageBase, page As NavigationPageBase)
            Me.OldPage = oldPage : Me.Page = page
        End Sub
        Public ReadOnly Property OldPage As NavigationPageBase
        Public ReadOnly Property Page As NavigationPageBase
    End Class
    Public Delegate Sub SelectedPageChangedEventHandler(sender As Object, e As SelectedPageChangedEventArgs)

    Public Class NavigationPageBase
        Inherits Panel
        Public Property Caption As String = ""
        Public Property Image As Image
    End Class

    Public Class NavigationPage
        Inherits NavigationPageBase
        Public ReadOnly Property Properties As New Object
    End Class

    Public Class TransitionAnimationProperties
        Public Property FrameCount As Integer
        Public Property FrameInterval As Integer
    End Class

    ''' <summary>Shows one page at a time.</summary>
    Public Class NavigationFrame
        Inherits Panel
        Implements ISupportInitialize
        Private _selected As NavigationPageBase
        Public ReadOnly Property Pages As New XtraEditors.Controls.NotifyingCollection(Of NavigationPageBase)
        Public Property AllowTransitionAnimation As DefaultBoolean
        Public ReadOnly Property TransitionAnimationProperties As New TransitionAnimationProperties
        Public Event SelectedPageChanging As SelectedPageChangingEventHandler
        Public Event SelectedPageChanged As SelectedPageChangedEventHandler
        Public Sub New()
            AddHandler Pages.Changed, Sub()
                                          For Each p In Pages
                                              If p.Parent IsNot Me Then Controls.Add(p)
                                              p.Dock = DockStyle.Fill
                                              p.Visible = p Is _selected
                                          Next
                                          If _selected Is Nothing OrElse Not Pages.Contains(_selected) Then SelectedPage = Pages.FirstOrDefault()
                                      End Sub
        End Sub
        Public Property SelectedPage As NavigationPageBase
            Get
                Return _selected
            End Get
            Set(value As NavigationPageBase)
                If value Is _selected Then Return
                Dim e As New SelectedPageChangingEventArgs(_selected, value)
                RaiseEvent SelectedPageChanging(Me, e)
                If e.Cancel Then Return
                Dim old = _selected
                _selected = value
                For Each p In Pages
                    p.Visible = p Is value
                Next
                RaiseEvent SelectedPageChanged(Me, New SelectedPageChangedEventArgs(old, value))
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class TileBarDropDownOptions
        Public Property BeakColor As Color
    End Class

    Public Class TileBarItem
        Public ReadOnly Property Elements As New XtraEditors.TileItemElementCollection
        Public ReadOnly Property AppearanceItem As New XtraEditors.TileItemAppearances
        Public ReadOnly Property DropDownOptions As New TileBarDropDownOptions
        Public Property ItemSize As TileBarItemSize
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property AllowGlyphSkinning As DefaultBoolean
        Public Property Image As Image
        Public Property Text As String
            Get
                Return If(Elements.Count > 0, Elements(0).Text, "")
            End Get
            Set(value As String)
                If Elements.Count = 0 Then Elements.Add(New XtraEditors.TileItemElement())
                Elements(0).Text = value
            End Set
        End Property
        Public Event ItemClick As XtraEditors.TileItemClickEventHandler
        Friend Owner As TileBar
        Public Sub OnItemClick()
            RaiseEvent ItemClick(Me, New XtraEditors.TileItemEventArgs(Me))
            Owner?.RaiseItemClick(Me)
        End Sub
    End Class

    Public Class TileBarGroup
        Public ReadOnly Property Items As New XtraEditors.Controls.NotifyingCollection(Of TileBarItem)
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Tag As Object
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>Each tile a button; clicking one raises its ItemClick and the bar's.</summary>
    Public Class TileBar
        Inherits FlowLayoutPanel
        Public ReadOnly Property Groups As New XtraEditors.Controls.NotifyingCollection(Of TileBarGroup)
        Public ReadOnly Property AppearanceItem As New XtraEditors.TileItemAppearances
        Public ReadOnly Property DropDownOptions As New TileBarDropDownOptions
        Public Property AllowDrag As Boolean
        Public Property AllowSelectedItem As Boolean
        Public Property AllowSelectedItemBorder As Boolean
        Public Property HorizontalContentAlignment As HorzAlignment
        Public Property VerticalContentAlignment As VertAlignment
        Public Property ItemBorderVisibility As XtraEditors.TileItemBorderVisibility
        Public Property ItemImageAlignment As XtraEditors.TileItemContentAlignment
        Public Property ItemPadding As System.Windows.Forms.Padding
        Public Property MaxId As Integer
        Public Property Orientation As Orientation
        Public Property ScrollMode As XtraEditors.TileControlScrollMode
        Public Property ShowGroupText As Boolean = True
        Public Property WideTileWidth As Integer = 150
        Public Property SelectedItem As TileBarItem
        Public Event ItemClick As XtraEditors.TileItemClickEventHandler
        Public Sub New()
            AddHandler Groups.Changed, Sub() Rebuild()
        End Sub
        Friend Sub RaiseItemClick(item As TileBarItem)
            If AllowSelectedItem Then SelectedItem = item
            RaiseEvent ItemClick(Me, New XtraEditors.TileItemEventArgs(item))
        End Sub
        Private Sub Rebuild()
            Controls.Clear()
            For Each g In Groups
                RemoveHandler g.Items.Changed, AddressOf Rebuild
                AddHandler g.Items.Changed, AddressOf Rebuild
                For Each it In g.Items.Where(Function(x) x.Visible)
                    it.Owner = Me
                    Dim item = it
                    Dim b As New Button With {.Text = String.Join(vbCrLf, it.Elements.Select(Function(e) e.Text)), .Image = If(it.Image, it.Elements.Select(Function(e) e.Image).FirstOrDefault(Function(i) i IsNot Nothing)),
                        .Size = New Size(If(it.ItemSize = TileBarItemSize.Wide, WideTileWidth, 80), 80), .TextImageRelation = TextImageRelation.ImageAboveText, .Enabled = it.Enabled}
                    If Not it.AppearanceItem.Normal.BackColor.IsEmpty Then b.BackColor = it.AppearanceItem.Normal.BackColor
                    AddHandler b.Click, Sub() item.OnItemClick()
                    Controls.Add(b)
                Next
            Next
        End Sub
        Private Sub Rebuild(sender As Object, e As EventArgs)
            Rebuild()
        End Sub
    End Class
End Namespace
