' Stand-in for DevExpress.XtraLayout (DevExpress is not to be had): a LayoutControl places the
' controls of its items. Items with a designer size keep their place in their group; items added in
' code are stacked top-down (or side by side for Flow, or in the cells of a Table group). Captions are
' drawn left of (or above) their control.
Namespace DevExpress.XtraLayout.Utils
    Public Enum LayoutVisibility
        Always
        Never
        OnlyInRuntime
    End Enum
    Public Enum InsertType
        Left
        Top
        Right
        Bottom
    End Enum
    Public Enum LayoutMode
        Regular
        Flow
        Table
    End Enum
    Public Structure Padding
        Public Left, Top, Right, Bottom As Integer
        Public Sub New(all As Integer)
            Left = all : Top = all : Right = all : Bottom = all
        End Sub
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom
        End Sub
    End Structure
End Namespace

Namespace DevExpress.XtraLayout
    Public Enum SizeConstraintsType
        [Default]
        Custom
    End Enum

    Public Class ColumnDefinition
        Public Sub New()
        End Sub
        Public Sub New(owner As LayoutGroup)
        End Sub
        Public Sub New(owner As LayoutGroup, width As Double, sizeType As SizeType)
            Me.Width = width : Me.SizeType = sizeType
        End Sub
        Public Property Width As Double = 50
        Public Property SizeType As SizeType = SizeType.Percent
    End Class
    Public Class RowDefinition
        Public Sub New()
        End Sub
        Public Sub New(owner As LayoutGroup)
        End Sub
        Public Sub New(owner As LayoutGroup, height As Double, sizeType As SizeType)
            Me.Height = height : Me.SizeType = sizeType
        End Sub
        Public Property Height As Double = 26
        Public Property SizeType As SizeType = SizeType.AutoSize
    End Class
    Public Class OptionsTableLayoutGroup
        Public ReadOnly Property ColumnDefinitions As New List(Of ColumnDefinition)
        Public ReadOnly Property RowDefinitions As New List(Of RowDefinition)
    End Class
    Public Class OptionsTableLayoutItem
        Public Property RowIndex As Integer
        Public Property ColumnIndex As Integer
        Public Property ColumnSpan As Integer = 1
    End Class
    Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle?
    End Class

    Public Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize
        Private _visibility As LayoutVisibility
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property CustomizationFormText As String = ""
        Public Property Location As Point
        Public Property Size As Size
        Public Property MinSize As Size
        Public Property MaxSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True
        Public Property TextLocation As Locations
        Public Property AllowHotTrack As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
        Public Property Padding As Utils.Padding = New Utils.Padding(5)
        Public Property Spacing As Utils.Padding
        Public Property Tag As Object
        Public ReadOnly Property AppearanceItemCaption As New AppearanceObject
        Public ReadOnly Property OptionsTableLayoutItem As New OptionsTableLayoutItem
        Public Property Parent As LayoutGroup
        Friend Bounds As Rectangle
        Public Property Visibility As LayoutVisibility
            Get
                Return _visibility
            End Get
            Set(value As LayoutVisibility)
                _visibility = value
                Owner?.PerformLayout()
            End Set
        End Property
        Public ReadOnly Property Owner As LayoutControl
            Get
                Dim g = Parent
                Dim it As BaseLayoutItem = Me
                While it.Parent IsNot Nothing
                    it = it.Parent
                End While
                Return TryCast(it, LayoutControlGroup)?.OwnerControl
            End Get
        End Property
        Public Property Width As Integer
            Get
                Return Size.Width
            End Get
            Set(value As Integer)
                Size = New Size(value, Size.Height)
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return Size.Height
            End Get
            Set(value As Integer)
                Size = New Size(Size.Width, value)
            End Set
        End Property
        Public ReadOnly Property IsHidden As Boolean
            Get
                Return _visibility = LayoutVisibility.Never
            End Get
        End Property
        ''' <summary>Moves this item next to target in target's group.</summary>
        Public Function Move(target As BaseLayoutItem, type As InsertType) As Boolean
            If target Is Nothing OrElse target.Parent Is Nothing Then Return False
            Parent?.Items.Remove(Me)
            Dim g = target.Parent
            Dim i = g.Items.IndexOf(target)
            g.Items.Insert(If(type = InsertType.Top OrElse type = InsertType.Left, i, i + 1), Me)
            Parent = g
            If type = InsertType.Left OrElse type = InsertType.Right Then SideBySide = target
            Owner?.PerformLayout()
            Return True
        End Function
        Friend SideBySide As BaseLayoutItem
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Private _control As Control
        Public Property ControlAlignment As ContentAlignment = ContentAlignment.TopLeft
        Public Property ContentVisible As Boolean = True
        Friend FillsItem As Boolean
        Public Property Enabled As Boolean
            Get
                Return Control Is Nothing OrElse Control.Enabled
            End Get
            Set(value As Boolean)
                If Control IsNot Nothing Then Control.Enabled = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(owner As LayoutControl, control As Control)
            Me.Control = control
            owner.Root.AddItem(Me)
        End Sub
        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                ' The layout places the control itself; a docked control fills its item instead.
                If value IsNot Nothing AndAlso value.Dock <> DockStyle.None Then
                    FillsItem = True
                    value.Dock = DockStyle.None
                End If
                Dim o = Owner
                If value IsNot Nothing AndAlso o IsNot Nothing AndAlso value.Parent IsNot o Then o.Controls.Add(value)
            End Set
        End Property
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem
        Public Sub New()
            TextVisible = False
        End Sub
    End Class


    Public Class LayoutItemCollection
        Inherits List(Of BaseLayoutItem)
        Private ReadOnly group As LayoutGroup
        Friend Sub New(group As LayoutGroup)
            Me.group = group
        End Sub
        Public Overloads Sub AddRange(items As BaseLayoutItem())
            For Each it In items
                it.Parent = group
            Next
            MyBase.AddRange(items)
        End Sub
        Public Overloads Sub Add(item As BaseLayoutItem)
            item.Parent = group
            MyBase.Add(item)
        End Sub
    End Class

    Public MustInherit Class LayoutGroup
        Inherits BaseLayoutItem
        Public ReadOnly Property Items As LayoutItemCollection
        Public Property LayoutMode As LayoutMode
        Public ReadOnly Property OptionsTableLayoutGroup As New OptionsTableLayoutGroup
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DefaultBoolean
        Public Property ExpandButtonVisible As Boolean
        Public Property AllowCustomizeChildren As Boolean = True
        Public Property Expanded As Boolean = True
        Public Property FlowDirection As FlowDirection = FlowDirection.LeftToRight
        Public Sub New()
            Items = New LayoutItemCollection(Me)
        End Sub
        Public Function AddItem() As LayoutControlItem
            Return AddItem("", Nothing)
        End Function
        Public Function AddItem(text As String) As LayoutControlItem
            Return AddItem(text, Nothing)
        End Function
        Public Function AddItem(text As String, control As Control) As LayoutControlItem
            Dim it As New LayoutControlItem With {.Text = text}
            Items.Add(it)
            it.Control = control
            Owner?.PerformLayout()
            Return it
        End Function
        Public Function AddItem(item As BaseLayoutItem) As BaseLayoutItem
            Items.Add(item)
            Dim ci = TryCast(item, LayoutControlItem)
            If ci IsNot Nothing Then ci.Control = ci.Control
            Owner?.PerformLayout()
            Return item
        End Function
        Public Function AddItem(text As String, control As Control, baseItem As BaseLayoutItem, type As InsertType) As LayoutControlItem
            Dim it = AddItem(text, control)
            it.Move(baseItem, type)
            Return it
        End Function
        Public Function AddGroup() As LayoutControlGroup
            Return AddGroup("")
        End Function
        Public Function AddGroup(text As String) As LayoutControlGroup
            Dim g As New LayoutControlGroup With {.Text = text}
            Items.Add(g)
            Return g
        End Function
        Public Function AddGroup(group As LayoutGroup) As LayoutGroup
            Items.Add(group)
            ' The controls of a group's items go to the layout control that the group joins.
            For Each ci In LayoutControl.AllItems(group).OfType(Of LayoutControlItem)()
                ci.Control = ci.Control
            Next
            Owner?.PerformLayout()
            Return group
        End Function
        Public Function AddTabbedGroup() As TabbedControlGroup
            Dim g As New TabbedControlGroup()
            Items.Add(g)
            Return g
        End Function
        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits LayoutGroup
        Friend OwnerControl As LayoutControl
    End Class

    Public Class TabbedGroup
        Inherits LayoutGroup
        Public Property SelectedTabPageIndex As Integer
        Public ReadOnly Property TabPages As New List(Of LayoutControlGroup)
        Public ReadOnly Property SelectedTabPage As LayoutControlGroup
            Get
                Return If(SelectedTabPageIndex >= 0 AndAlso SelectedTabPageIndex < TabPages.Count, TabPages(SelectedTabPageIndex), Nothing)
            End Get
        End Property
        Public Function AddTabPage() As LayoutControlGroup
            Return AddTabPage("")
        End Function
        Public Function AddTabPage(text As String) As LayoutControlGroup
            Dim g As New LayoutControlGroup With {.Text = text}
            TabPages.Add(g)
            Items.Add(g)
            Return g
        End Function
    End Class

    Public Class TabbedControlGroup
        Inherits TabbedGroup
    End Class

    ''' <summary>Places the controls of Root's items; draws their captions.</summary>
    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize, XtraEditors.IStyleController
        Private _root As LayoutControlGroup
        Public Property AllowCustomization As Boolean = True
        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel
        Public ReadOnly Property Appearance As New AppearanceObject Implements XtraEditors.IStyleController.Appearance
        Public Sub New()
            Root = New LayoutControlGroup With {.Name = "Root", .GroupBordersVisible = False}
            AutoScroll = True
            DoubleBuffered = True
        End Sub
        Public Property Root As LayoutControlGroup
            Get
                Return _root
            End Get
            Set(value As LayoutControlGroup)
                _root = value
                If value IsNot Nothing Then value.OwnerControl = Me
                PerformLayout()
            End Set
        End Property
        Public Function AddItem() As LayoutControlItem
            Return Root.AddItem()
        End Function
        Public Function AddItem(text As String) As LayoutControlItem
            Return Root.AddItem(text)
        End Function
        Public Function AddItem(text As String, control As Control) As LayoutControlItem
            Return Root.AddItem(text, control)
        End Function
        Public Function AddGroup(text As String) As LayoutControlGroup
            Return Root.AddGroup(text)
        End Function
        Public Function GetItemByControl(control As Control) As LayoutControlItem
            Return AllItems(Root).OfType(Of LayoutControlItem)().FirstOrDefault(Function(i) i.Control Is control)
        End Function
        Public ReadOnly Property Items As List(Of BaseLayoutItem)
            Get
                Return AllItems(Root).ToList()
            End Get
        End Property
        Friend Shared Iterator Function AllItems(g As LayoutGroup) As IEnumerable(Of BaseLayoutItem)
            If g Is Nothing Then Return
            For Each it In g.Items
                Yield it
                If TypeOf it Is LayoutGroup Then
                    For Each sub1 In AllItems(DirectCast(it, LayoutGroup))
                        Yield sub1
                    Next
                End If
            Next
        End Function
        Public Sub BeginUpdate()
            SuspendLayout()
        End Sub
        Public Sub EndUpdate()
            ResumeLayout(True)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If _root Is Nothing Then Return
            Dim h = Arrange(_root, New Rectangle(0, 0, ClientSize.Width, ClientSize.Height))
            AutoScrollMinSize = New Size(0, h)
            Invalidate()
        End Sub

        Private Function CaptionWidth(it As LayoutControlItem) As Integer
            If Not it.TextVisible OrElse String.IsNullOrEmpty(it.Text) Then Return 0
            If it.TextSize.Width > 0 Then Return it.TextSize.Width + 4
            Return TextRenderer.MeasureText(it.Text, Font).Width + 4
        End Function

        ''' <summary>Places one item in r; returns the height it took.</summary>
        Private Function Place(it As BaseLayoutItem, r As Rectangle, Optional fill As Boolean = False) As Integer
            it.Bounds = r
            If TypeOf it Is LayoutGroup Then
                Dim g = DirectCast(it, LayoutGroup)
                Dim top = If(g.GroupBordersVisible AndAlso g.Text <> "" AndAlso g IsNot _root, Font.Height + 4, 0)
                Return top + Arrange(g, New Rectangle(r.X, r.Y + top, r.Width, r.Height - top))
            End If
            Dim ci = TryCast(it, LayoutControlItem)
            If ci Is Nothing OrElse ci.Control Is Nothing Then Return If(it.Size.Height > 0, it.Size.Height, 10)
            ci.Control.Visible = Not ci.IsHidden AndAlso ci.ContentVisible
            Dim cw = If(ci.TextLocation = Locations.Top, 0, CaptionWidth(ci))
            Dim ch = If(ci.TextLocation = Locations.Top AndAlso ci.TextVisible AndAlso ci.Text <> "", Font.Height + 2, 0)
            Dim controlHeight = If(r.Height > 0 AndAlso (fill OrElse ci.Size.Height > 0), r.Height - ch - 4, ci.Control.Height)
            ci.Control.SetBounds(r.X + cw + 2, r.Y + ch + 2, Math.Max(10, r.Width - cw - 4), Math.Max(10, controlHeight))
            Return Math.Max(10, controlHeight) + ch + 4
        End Function

        ''' <summary>Places a group's items in r; returns the height used.</summary>
        Private Function Arrange(g As LayoutGroup, r As Rectangle) As Integer
            Dim items = g.Items.Where(Function(i) Not i.IsHidden).ToList()
            For Each hidden In g.Items.OfType(Of LayoutControlItem)().Where(Function(i) i.IsHidden AndAlso i.Control IsNot Nothing)
                hidden.Control.Visible = False
            Next
            If TypeOf g Is TabbedGroup Then
                Dim sel = DirectCast(g, TabbedGroup).SelectedTabPage
                items = If(sel Is Nothing, items.Take(1).ToList(), New List(Of BaseLayoutItem) From {sel})
            End If
            If items.Count = 0 Then Return 0
            If items.All(Function(i) i.Size.Width > 0 AndAlso i.Size.Height > 0) AndAlso g.LayoutMode = LayoutMode.Regular Then
                Dim sx = If(g.Size.Width > 0 AndAlso r.Width > 0, r.Width / g.Size.Width, 1.0)
                Dim bottom = 0
                For Each it In items
                    Place(it, New Rectangle(r.X + CInt(it.Location.X * sx), r.Y + it.Location.Y, CInt(it.Size.Width * sx), it.Size.Height))
                    bottom = Math.Max(bottom, it.Location.Y + it.Size.Height)
                Next
                Return bottom
            End If
            If g.LayoutMode = LayoutMode.Table AndAlso g.OptionsTableLayoutGroup.ColumnDefinitions.Count > 0 Then
                Dim cols = g.OptionsTableLayoutGroup.ColumnDefinitions
                Dim total = cols.Sum(Function(c) c.Width)
                Dim rowTops As New Dictionary(Of Integer, Integer)
                Dim y = r.Y
                For Each row In items.GroupBy(Function(i) i.OptionsTableLayoutItem.RowIndex).OrderBy(Function(x) x.Key)
                    Dim rowHeight = 0
                    For Each it In row
                        Dim c = Math.Min(it.OptionsTableLayoutItem.ColumnIndex, cols.Count - 1)
                        Dim x = r.X + CInt(r.Width * cols.Take(c).Sum(Function(d) d.Width) / total)
                        Dim w = CInt(r.Width * cols.Skip(c).Take(it.OptionsTableLayoutItem.ColumnSpan).Sum(Function(d) d.Width) / total)
                        rowHeight = Math.Max(rowHeight, Place(it, New Rectangle(x, y, w, 0)))
                    Next
                    y += rowHeight
                Next
                Return y - r.Y
            End If
            If g.LayoutMode = LayoutMode.Flow Then
                Dim x = If(g.FlowDirection = FlowDirection.RightToLeft, r.Right, r.X), hmax = 0
                For Each it In items
                    Dim w = If(it.Size.Width > 0, it.Size.Width, r.Width \ items.Count) + it.Spacing.Left
                    If g.FlowDirection = FlowDirection.RightToLeft Then x -= w
                    hmax = Math.Max(hmax, Place(it, New Rectangle(x + it.Spacing.Left, r.Y, w - it.Spacing.Left, 0)))
                    If g.FlowDirection <> FlowDirection.RightToLeft Then x += w
                Next
                Return hmax
            End If
            Dim yy = r.Y
            Dim k = 0
            While k < items.Count
                Dim rowItems As New List(Of BaseLayoutItem) From {items(k)}
                While k + 1 < items.Count AndAlso items(k + 1).SideBySide IsNot Nothing AndAlso rowItems.Contains(items(k + 1).SideBySide)
                    k += 1
                    rowItems.Add(items(k))
                End While
                Dim w = r.Width \ rowItems.Count, hmax = 0
                For i = 0 To rowItems.Count - 1
                    hmax = Math.Max(hmax, Place(rowItems(i), New Rectangle(r.X + i * w, yy, w, 0)))
                Next
                yy += hmax
                k += 1
            End While
            If items.Count = 1 AndAlso r.Height > yy - r.Y AndAlso TypeOf items(0) Is LayoutControlItem Then
                Dim ci = DirectCast(items(0), LayoutControlItem)
                If ci.Control IsNot Nothing AndAlso ci.FillsItem Then Place(ci, New Rectangle(r.X, r.Y, r.Width, r.Height), True)
            End If
            Return yy - r.Y
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each it In AllItems(_root)
                Dim ci = TryCast(it, LayoutControlItem)
                If ci IsNot Nothing AndAlso ci.Control IsNot Nothing AndAlso ci.Control.Visible AndAlso ci.TextVisible AndAlso ci.Text <> "" Then
                    Dim b = ci.Bounds
                    Dim textRect = If(ci.TextLocation = Locations.Top, New Rectangle(b.X + 2, b.Y, b.Width, Font.Height + 2), New Rectangle(b.X + 2, ci.Control.Top, CaptionWidth(ci), ci.Control.Height))
                    textRect.Offset(AutoScrollPosition)
                    TextRenderer.DrawText(e.Graphics, ci.Text, If(ci.AppearanceItemCaption.Font, Font), textRect, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
                ElseIf TypeOf it Is LayoutGroup AndAlso DirectCast(it, LayoutGroup).GroupBordersVisible AndAlso it.Text <> "" Then
                    TextRenderer.DrawText(e.Graphics, it.Text, New Font(Font, FontStyle.Bold), New Point(it.Bounds.X + 2, it.Bounds.Y + 2), ForeColor)
                End If
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraDataLayout
    ''' <summary>A LayoutControl that makes an item with a text editor for each field of DataSource.</summary>
    Public Class DataLayoutControl
        Inherits XtraLayout.LayoutControl
        Public Property DataSource As Object
        Public Property DataMember As String
        Public Sub RetrieveFields()
            Dim rows = Data.DataHelper.GetRows(DataSource)
            For Each n In Data.DataHelper.GetFieldNames(DataSource, rows)
                Dim ed As New XtraEditors.TextEdit()
                If DataSource IsNot Nothing Then ed.DataBindings.Add("EditValue", DataSource, n, True)
                AddItem(n, ed)
            Next
        End Sub
    End Class
End Namespace
