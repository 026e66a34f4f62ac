' Stand-in for the DevExpress.XtraEditors controls (DevExpress is not to be had): each editor is a
' Windows Forms control holding one inner control; EditValue is what that control holds.
Namespace DevExpress.XtraEditors
    ''' <summary>Shows the ToolTip text that the controls are given.</summary>
    Friend Module ToolTips
        Private tip As ToolTip
        Friend Sub SetTip(c As Control, text As String)
            If tip Is Nothing Then tip = New ToolTip()
            tip.SetToolTip(c, text)
        End Sub
    End Module

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public ReadOnly Property Appearance As New AppearanceObject
        ''' <summary>An MDI child whose control holds the focus counts as focused: when its parent is
        ''' activated, Mono hands the focus back by making the child the parent's active control
        ''' again, which then validates that control anew (a refusing Validating looped on its own
        ''' message box); on .NET the activation validates nothing.</summary>
        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return MyBase.Focused OrElse (IsMdiChild AndAlso ContainsFocus)
            End Get
        End Property
    End Class

    Public Class XtraUserControl
        Inherits UserControl
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public ReadOnly Property Appearance As New AppearanceObject
    End Class

    Public Interface IStyleController
        ReadOnly Property Appearance As AppearanceObject
    End Interface

    Public Class StyleController
        Inherits Component
        Implements IStyleController
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject Implements IStyleController.Appearance
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public Property BorderStyle As BorderStyles
    End Class

    Public Class BaseButton
        Inherits Button
        Private _tip As String
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public Property StyleController As IStyleController
        Public Property ToolTipTitle As String
        Public Property ToolTipIconType As ToolTipIconType
        Public Property ToolTipAnchor As ToolTipAnchor
        Public Property ToolTip As String
            Get
                Return _tip
            End Get
            Set(value As String)
                _tip = value
                SetTip(Me, value)
            End Set
        End Property
        Public Property Glyph As Image
            Get
                Return Image
            End Get
            Set(value As Image)
                Image = value
            End Set
        End Property
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Appearance.ApplyTo(Me)
        End Sub
    End Class

    Public Class SimpleButtonImageOptions
        Private ReadOnly owner As SimpleButton
        Friend Sub New(b As SimpleButton)
            owner = b
        End Sub
        Public Property Image As Image
            Get
                Return owner.Image
            End Get
            Set(value As Image)
                owner.Image = value
            End Set
        End Property
        Public Property Location As Integer
    End Class

    Public Class SimpleButton
        Inherits BaseButton
        Public ReadOnly Property ImageOptions As SimpleButtonImageOptions
        Public Sub New()
            ImageOptions = New SimpleButtonImageOptions(Me)
        End Sub
    End Class

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Class LabelControl
        Inherits Label
        Private _tip As String
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property AllowHtmlString As Boolean
        Public Property AutoSizeInLayoutControl As Boolean = True
        Private _autoSizeMode As LabelAutoSizeMode
        Public Property StyleController As IStyleController
        ''' <summary>Horizontal grows the label to its text; Vertical wraps the text within its width.</summary>
        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _autoSizeMode = value
                AutoSize = value = LabelAutoSizeMode.Horizontal OrElse value = LabelAutoSizeMode.Vertical
                If value = LabelAutoSizeMode.Vertical Then MaximumSize = New Size(Math.Max(1, Width), 0)
            End Set
        End Property
        Public Property ToolTipTitle As String
        Public Property ToolTipIconType As ToolTipIconType
        Public Property ToolTipAnchor As ToolTipAnchor
        Public Property ToolTip As String
            Get
                Return _tip
            End Get
            Set(value As String)
                _tip = value
                SetTip(Me, value)
            End Set
        End Property
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Appearance.ApplyTo(Me)
            Select Case Appearance.TextOptions.HAlignment
                Case HorzAlignment.Center : TextAlign = ContentAlignment.MiddleCenter
                Case HorzAlignment.Far : TextAlign = ContentAlignment.MiddleRight
            End Select
        End Sub
    End Class

    Public Class HyperlinkLabelControl
        Inherits LabelControl
        Public Sub New()
            ForeColor = Color.Blue
            Cursor = Cursors.Hand
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public Shadows Property BorderStyle As BorderStyles
    End Class



    Public Class VScrollBar
        Inherits System.Windows.Forms.VScrollBar
    End Class

    Public Class HScrollBar
        Inherits System.Windows.Forms.HScrollBar
    End Class

    Public Class ListBoxControl
        Inherits ListBox
    End Class


    ''' <summary>Base of the editors: one inner Windows Forms control, EditValue and Properties.</summary>
    Public Class BaseEdit
        Inherits Control
        Protected Friend ReadOnly Inner As Control
        Private ReadOnly _props As RepositoryItem
        Private _value As Object
        Private _tip As String
        Private _pushed As Boolean
        Protected Updating As Boolean
        Public Event EditValueChanged As EventHandler
        Public Event ParseEditValue As ConvertEditValueEventHandler
        Public Property StyleController As IStyleController
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public Property ToolTipTitle As String
        Public Property ToolTipIconType As ToolTipIconType
        Public Property ToolTipAnchor As ToolTipAnchor
        Public Property ErrorText As String
        Public Property AutoSizeInLayoutControl As Boolean = True
        Public Property BorderStyle As BorderStyles
            Get
                Return _props.BorderStyle
            End Get
            Set(value As BorderStyles)
                _props.BorderStyle = value
                ApplyProperties()
            End Set
        End Property

        Public Sub New()
            _props = CreateRepositoryItem()
            _props.Owner = Me
            Inner = CreateInner()
            Inner.Dock = DockStyle.Fill
            Controls.Add(Inner)
            AddHandler Inner.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Inner.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler Inner.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler Inner.PreviewKeyDown, Sub(s, e) OnPreviewKeyDown(e)
            AddHandler Inner.Click, Sub(s, e) OnClick(e)
            AddHandler Inner.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Inner.MouseEnter, Sub(s, e) OnMouseEnter(e)
            AddHandler Inner.MouseLeave, Sub(s, e) OnMouseLeave(e)
            AddHandler Inner.TextChanged, Sub(s, e) OnTextChanged(e)
            AddHandler Inner.LostFocus, Sub(s, e) OnLostFocus(e)
            AddHandler Inner.GotFocus, Sub(s, e) OnGotFocus(e)
            ' The editors may stand on a transparent background (a radio group on its panel).
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            AddHandler DataBindings.CollectionChanged, AddressOf BindingAdded
            Size = New Size(100, 20)
            ApplyProperties()
        End Sub

        Private Sub BindingAdded(sender As Object, e As CollectionChangeEventArgs)
            If e.Action <> CollectionChangeAction.Add Then Return
            Dim b = DirectCast(e.Element, Binding)
            AddHandler b.Parse, AddressOf ParseEmptyValue
            AddHandler b.Format, Sub() _pushed = True
            Dim bs = TryCast(b.DataSource, BindingSource)
            If bs IsNot Nothing AndAlso Not FollowingAddNew.TryGetValue(bs, Nothing) Then
                FollowingAddNew.Add(bs, Nothing)
                Dim adding = False
                AddHandler bs.AddingNew, Sub() adding = True
                AddHandler bs.ListChanged, Sub(s2, e2)
                                               If Not adding OrElse e2.ListChangedType <> ListChangedType.ItemAdded Then Return
                                               adding = False
                                               bs.Position = e2.NewIndex
                                           End Sub
            End If
        End Sub

        ''' <summary>The binding sources whose AddNew makes the new item current, as .NET's does (its
        ''' bound editors then show the new item; Mono's AddNew leaves the position where it was).</summary>
        Private Shared ReadOnly FollowingAddNew As New Runtime.CompilerServices.ConditionalWeakTable(Of BindingSource, Object)

        ''' <summary>A value the code sets reaches the bound row, as on .NET, where the binding
        ''' manager's EndCurrentEdit first pulls each changed control's value (Mono's pulls none,
        ''' so an AddNew row kept what the code put into its editors out). A value the binding
        ''' itself shows (its Format comes just before) is not written back.</summary>
        Private Sub WriteSetValue(changed As Boolean)
            Dim pushed = _pushed
            _pushed = False
            If pushed OrElse Not changed Then Return
            For Each b As Binding In DataBindings
                If b.DataSourceUpdateMode <> DataSourceUpdateMode.Never Then b.WriteValue()
            Next
        End Sub

        ''' <summary>An empty editor writes null to a bound property of a reference or Nullable
        ''' type (as .NET's binding takes an empty EditValue); Mono's binding would hand it DBNull,
        ''' which such a property refuses, and so cancel the editor's Validating.</summary>
        Private Shared Sub ParseEmptyValue(sender As Object, e As ConvertEventArgs)
            If (e.Value Is Nothing OrElse TypeOf e.Value Is DBNull) AndAlso e.DesiredType IsNot Nothing AndAlso
               (Not e.DesiredType.IsValueType OrElse Nullable.GetUnderlyingType(e.DesiredType) IsNot Nothing) Then e.Value = Nothing
        End Sub

        Protected Overridable Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItem()
        End Function

        Protected Overridable Function CreateInner() As Control
            Return New TextBox()
        End Function

        Public ReadOnly Property Properties As RepositoryItem
            Get
                Return _props
            End Get
        End Property

        ''' <summary>Pushes the settings in Properties onto the inner control.</summary>
        Protected Friend Overridable Sub ApplyProperties()
            If Inner Is Nothing Then Return
            Inner.Enabled = _props.Enabled
            _props.Appearance.ApplyTo(Inner)
        End Sub

        Public Overridable Property [ReadOnly] As Boolean
            Get
                Return _props.ReadOnly
            End Get
            Set(value As Boolean)
                _props.ReadOnly = value
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                Dim changed = Not Object.Equals(value, _value)
                SetEditValue(value, True)
                WriteSetValue(changed)
            End Set
        End Property

        ''' <summary>Stores a new value; showIt puts it into the inner control (else the value came from it).</summary>
        Protected Sub SetEditValue(value As Object, showIt As Boolean)
            If Object.Equals(value, _value) Then Return
            _value = value
            If showIt Then
                Updating = True
                Try
                    ShowValue(_value)
                Finally
                    Updating = False
                End Try
            End If
            OnEditValueChanged()
        End Sub

        ''' <summary>A value the user entered, passed through ParseEditValue.</summary>
        Protected Sub UserValue(value As Object)
            If Updating Then Return
            Dim e As New ConvertEditValueEventArgs(value)
            RaiseEvent ParseEditValue(Me, e)
            SetEditValue(e.Value, e.Handled)
        End Sub

        Protected Overridable Sub OnEditValueChanged()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            _props.RaiseEditValueChanged(Me)
        End Sub

        Protected Overridable Sub ShowValue(value As Object)
            Inner.Text = _props.GetDisplayText(value)
        End Sub

        Public Overrides Property Text As String
            Get
                Return Inner.Text
            End Get
            Set(value As String)
                Dim changed = value <> Inner.Text
                Inner.Text = value
                WriteSetValue(changed)
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _tip
            End Get
            Set(value As String)
                _tip = value
                SetTip(Inner, value)
            End Set
        End Property

        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return Inner.Focused
            End Get
        End Property

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If Not Inner.Focused Then Inner.Focus()
        End Sub

        Public Overridable Sub SelectAll()
            Dim tb = TryCast(Inner, TextBoxBase)
            If tb IsNot Nothing Then tb.SelectAll()
        End Sub


        Public Overridable Sub Reset()
            EditValue = Nothing
        End Sub
    End Class

    Public Class TextEdit
        Inherits BaseEdit
        Public Sub New()
            AddHandler Inner.TextChanged, Sub() If Not Updating Then UserValue(ParseText(Inner.Text))
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemTextEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemTextEdit)
            End Get
        End Property
        ''' <summary>Numeric masks give numbers; other text stays text.</summary>
        Protected Overridable Function ParseText(t As String) As Object
            If Properties.Mask.MaskType = MaskType.Numeric Then
                Dim d As Decimal
                If Decimal.TryParse(t, d) Then Return d
                Return Nothing
            End If
            Return t
        End Function
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim tb = TryCast(Inner, TextBox)
            If tb Is Nothing Then Return
            tb.ReadOnly = Properties.ReadOnly OrElse (TypeOf Properties Is RepositoryItemButtonEdit AndAlso DirectCast(Properties, RepositoryItemButtonEdit).TextEditStyle <> TextEditStyles.Standard)
            tb.MaxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
            tb.PasswordChar = Properties.PasswordChar
            If Properties.BorderStyle = BorderStyles.NoBorder Then tb.BorderStyle = Windows.Forms.BorderStyle.None
        End Sub
        Public Property SelectionStart As Integer
            Get
                Return If(TryCast(Inner, TextBox)?.SelectionStart, 0)
            End Get
            Set(value As Integer)
                Dim tb = TryCast(Inner, TextBox)
                If tb IsNot Nothing Then tb.SelectionStart = value
            End Set
        End Property
        Public Property SelectionLength As Integer
            Get
                Return If(TryCast(Inner, TextBox)?.SelectionLength, 0)
            End Get
            Set(value As Integer)
                Dim tb = TryCast(Inner, TextBox)
                If tb IsNot Nothing Then tb.SelectionLength = value
            End Set
        End Property
        Public Property SelectedText As String
            Get
                Return If(TryCast(Inner, TextBox)?.SelectedText, "")
            End Get
            Set(value As String)
                Dim tb = TryCast(Inner, TextBox)
                If tb IsNot Nothing Then tb.SelectedText = value
            End Set
        End Property
    End Class

    Public Class MemoEdit
        Inherits TextEdit
        Protected Overrides Function CreateInner() As Control
            Return New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True}
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemMemoEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim tb = TryCast(Inner, TextBox)
            If tb Is Nothing Then Return
            tb.ScrollBars = Properties.ScrollBars
            tb.WordWrap = Properties.WordWrap
        End Sub
        Public ReadOnly Property Lines As String()
            Get
                Return DirectCast(Inner, TextBox).Lines
            End Get
        End Property
    End Class

    ''' <summary>A text editor with buttons on its right that raise ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits TextEdit
        Private ReadOnly buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Right, .AutoSize = True, .WrapContents = False, .Margin = Padding.Empty}
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler
        Public Sub New()
            Controls.Add(buttonPanel)
            ApplyProperties()
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemButtonEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemButtonEdit)
            End Get
        End Property
        Protected Overridable ReadOnly Property ShowsOwnDropDown As Boolean
            Get
                Return False
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            If buttonPanel Is Nothing Then Return
            buttonPanel.Controls.Clear()
            For Each b In Properties.Buttons
                If Not b.Visible Then Continue For
                If ShowsOwnDropDown AndAlso (b.Kind = ButtonPredefines.Combo OrElse b.Kind = ButtonPredefines.DropDown) Then Continue For
                Dim eb = b
                Dim btn As New Button With {.Text = b.Face(), .Image = b.Image, .Enabled = b.Enabled, .Width = If(b.Width > 0, b.Width, 22), .Margin = Padding.Empty, .Dock = DockStyle.Right}
                AddHandler btn.Click, Sub() PerformClick(eb)
                buttonPanel.Controls.Add(btn)
            Next
        End Sub
        Public Sub PerformClick(button As EditorButton)
            RaiseEvent ButtonPressed(Me, New ButtonPressedEventArgs(button))
            RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(button))
            Properties.RaiseButtonClick(Me, button)
            button.RaiseClick(Me)
        End Sub
    End Class

    Public Class HyperLinkEdit
        Inherits ButtonEdit
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemHyperLinkEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemHyperLinkEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemHyperLinkEdit)
            End Get
        End Property
    End Class

    Public Class PopupBaseEdit
        Inherits ButtonEdit
        Public Event Popup As EventHandler
        Public Event Closed As EventHandler
        Protected Overrides ReadOnly Property ShowsOwnDropDown As Boolean
            Get
                Return TypeOf Inner Is ComboBox OrElse TypeOf Inner Is DateTimePicker
            End Get
        End Property
        Public Overridable Sub ShowPopup()
            Dim cb = TryCast(Inner, ComboBox)
            If cb IsNot Nothing Then cb.DroppedDown = True
            RaiseEvent Popup(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A ComboBox listing Properties.Items.</summary>
    Public Class ComboBoxEdit
        Inherits PopupBaseEdit
        Private textChangedByPick As Boolean
        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler
        Public Sub New()
            Dim cb = DirectCast(Inner, ComboBox)
            AddHandler cb.SelectedIndexChanged, Sub()
                                                    If Not Updating Then UserValue(cb.SelectedItem)
                                                    ' A pick raises TextChanged, also where the inner combo raised none (a
                                                    ' drop-down list, or the pick of the item already shown).
                                                    If Not textChangedByPick Then MyBase.OnTextChanged(EventArgs.Empty)
                                                    textChangedByPick = False
                                                    RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                                                    RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
                                                End Sub
        End Sub
        Protected Overrides Function CreateInner() As Control
            Return New ComboBox()
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemComboBox()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemComboBox)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim cb = TryCast(Inner, ComboBox)
            If cb Is Nothing OrElse Properties Is Nothing Then Return
            Dim p = TryCast(MyBase.Properties, RepositoryItemComboBox)
            If p Is Nothing Then Return
            cb.DropDownStyle = If(p.TextEditStyle = TextEditStyles.Standard AndAlso Not p.ReadOnly, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            cb.MaxDropDownItems = Math.Max(1, p.DropDownRows)
            If Not cb.Items.Cast(Of Object)().SequenceEqual(p.Items) Then
                Updating = True
                cb.Items.Clear()
                cb.Items.AddRange(p.Items.ToArray())
                Updating = False
            End If
            cb.Sorted = p.Sorted
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            Dim cb = DirectCast(Inner, ComboBox)
            Dim i = If(value Is Nothing, -1, cb.Items.IndexOf(value))
            If i >= 0 Then
                cb.SelectedIndex = i
            ElseIf cb.DropDownStyle = ComboBoxStyle.DropDownList Then
                cb.SelectedIndex = -1
            Else
                cb.Text = If(value, "").ToString()
            End If
        End Sub
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            textChangedByPick = True
            MyBase.OnTextChanged(e)
        End Sub
        Public Property SelectedIndex As Integer
            Get
                Return DirectCast(Inner, ComboBox).SelectedIndex
            End Get
            Set(value As Integer)
                DirectCast(Inner, ComboBox).SelectedIndex = value
            End Set
        End Property
        Public Property SelectedItem As Object
            Get
                Return DirectCast(Inner, ComboBox).SelectedItem
            End Get
            Set(value As Object)
                DirectCast(Inner, ComboBox).SelectedItem = value
            End Set
        End Property
    End Class


    ''' <summary>A drop-down list of the rows of Properties.DataSource; EditValue is the ValueMember of the chosen row.</summary>
    Public Class LookUpEditBase
        Inherits PopupBaseEdit
        Private rows As IList = New ArrayList()
        Public Sub New()
            Dim cb = DirectCast(Inner, ComboBox)
            cb.DropDownStyle = ComboBoxStyle.DropDownList
            AddHandler cb.SelectedIndexChanged, Sub()
                                                    If cb.SelectedIndex >= 0 AndAlso cb.SelectedIndex < rows.Count Then
                                                        UserValue(LookUpProperties.GetRowValue(rows(cb.SelectedIndex)))
                                                    End If
                                                End Sub
        End Sub
        Protected Overrides Function CreateInner() As Control
            Return New ComboBox()
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemLookUpEdit()
        End Function
        Private ReadOnly Property LookUpProperties As RepositoryItemLookUpEditBase
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemLookUpEditBase)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim cb = TryCast(Inner, ComboBox)
            Dim p = TryCast(MyBase.Properties, RepositoryItemLookUpEditBase)
            If cb Is Nothing OrElse p Is Nothing Then Return
            cb.Enabled = p.Enabled AndAlso Not p.ReadOnly
            Updating = True
            rows = p.GetRows()
            cb.Items.Clear()
            For Each r In rows
                cb.Items.Add(p.GetRowDisplay(r))
            Next
            Updating = False
            ShowValue(EditValue)
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            Dim cb = DirectCast(Inner, ComboBox)
            Dim p = LookUpProperties
            Updating = True
            cb.SelectedIndex = -1
            For i = 0 To rows.Count - 1
                If CriteriaOperator.Compare(p.GetRowValue(rows(i)), value) = 0 AndAlso value IsNot Nothing AndAlso Not TypeOf value Is DBNull Then
                    cb.SelectedIndex = i
                    Exit For
                End If
            Next
            Updating = False
        End Sub
        Public Property ItemIndex As Integer
            Get
                Return DirectCast(Inner, ComboBox).SelectedIndex
            End Get
            Set(value As Integer)
                DirectCast(Inner, ComboBox).SelectedIndex = value
            End Set
        End Property
        Public Function GetSelectedDataRow() As Object
            Dim i = ItemIndex
            Return If(i >= 0 AndAlso i < rows.Count, rows(i), Nothing)
        End Function
        Public ReadOnly Property SelectedItem As Object
            Get
                Return GetSelectedDataRow()
            End Get
        End Property
    End Class

    Public Class LookUpEdit
        Inherits LookUpEditBase
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property
    End Class

    Public Class GridLookUpEdit
        Inherits LookUpEditBase
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemGridLookUpEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemGridLookUpEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemGridLookUpEdit)
            End Get
        End Property
    End Class

    Public Class CheckedComboBoxEdit
        Inherits PopupBaseEdit
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemCheckedComboBoxEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemCheckedComboBoxEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemCheckedComboBoxEdit)
            End Get
        End Property
    End Class

    ''' <summary>A DateTimePicker; an empty EditValue shows the picker unchecked.</summary>
    Public Class DateEdit
        Inherits PopupBaseEdit
        Public Sub New()
            Dim dp = DirectCast(Inner, DateTimePicker)
            AddHandler dp.ValueChanged, Sub() UserValue(If(dp.Checked, CObj(dp.Value), Nothing))
        End Sub
        Protected Overrides Function CreateInner() As Control
            Return New DateTimePicker With {.ShowCheckBox = True, .Checked = False, .Format = DateTimePickerFormat.Short}
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemDateEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemDateEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemDateEdit)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim dp = TryCast(Inner, DateTimePicker)
            Dim p = TryCast(MyBase.Properties, RepositoryItemDateEdit)
            If dp Is Nothing OrElse p Is Nothing Then Return
            dp.Enabled = p.Enabled AndAlso Not p.ReadOnly
            Dim fmt = If(p.DisplayFormat.FormatString <> "", p.DisplayFormat.FormatString, p.Mask.EditMask)
            If fmt <> "" Then
                dp.Format = DateTimePickerFormat.Custom
                dp.CustomFormat = If(fmt.Length = 1, Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetAllDateTimePatterns(fmt(0)).FirstOrDefault(), fmt)
            End If
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            Dim dp = DirectCast(Inner, DateTimePicker)
            If TypeOf value Is DateTime AndAlso DirectCast(value, DateTime) >= dp.MinDate AndAlso DirectCast(value, DateTime) <= dp.MaxDate Then
                dp.Value = DirectCast(value, DateTime)
                dp.Checked = True
            Else
                dp.Checked = False
            End If
        End Sub
        ''' <summary>The date shown, empty when there is none; a date's text (in any form the
        ''' culture reads) sets the date, other text empties it.</summary>
        Public Overrides Property Text As String
            Get
                Return If(TypeOf EditValue Is DateTime, Inner.Text, "")
            End Get
            Set(value As String)
                Dim d As DateTime
                EditValue = If(DateTime.TryParse(value, d), CObj(d), Nothing)
            End Set
        End Property
        Public Property DateTime As DateTime
            Get
                Return If(TypeOf EditValue Is DateTime, DirectCast(EditValue, DateTime), DateTime.MinValue)
            End Get
            Set(value As DateTime)
                EditValue = value
            End Set
        End Property
    End Class


    ''' <summary>A NumericUpDown; Value and EditValue are its number.</summary>
    Public Class SpinEdit
        Inherits ButtonEdit
        Public Sub New()
            Dim nu = DirectCast(Inner, NumericUpDown)
            AddHandler nu.ValueChanged, Sub() UserValue(nu.Value)
            EditValue = 0D
        End Sub
        Protected Overrides Function CreateInner() As Control
            Return New NumericUpDown With {.Minimum = Decimal.MinValue, .Maximum = Decimal.MaxValue}
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemSpinEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemSpinEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemSpinEdit)
            End Get
        End Property
        Protected Overrides ReadOnly Property ShowsOwnDropDown As Boolean
            Get
                Return True
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim nu = TryCast(Inner, NumericUpDown)
            Dim p = TryCast(MyBase.Properties, RepositoryItemSpinEdit)
            If nu Is Nothing OrElse p Is Nothing Then Return
            nu.ReadOnly = p.ReadOnly
            If p.MinValue <> 0 OrElse p.MaxValue <> 0 Then
                nu.Minimum = p.MinValue
                nu.Maximum = p.MaxValue
            End If
            nu.DecimalPlaces = If(p.IsFloatValue AndAlso Not p.Mask.EditMask.ToLowerInvariant().EndsWith("0"), 2, 0)
            nu.Increment = p.Increment
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            Dim nu = DirectCast(Inner, NumericUpDown)
            Dim d As Decimal
            If value IsNot Nothing AndAlso Decimal.TryParse(value.ToString(), d) Then nu.Value = Math.Min(nu.Maximum, Math.Max(nu.Minimum, d))
        End Sub
        Public Property Value As Decimal
            Get
                Return DirectCast(Inner, NumericUpDown).Value
            End Get
            Set(value As Decimal)
                EditValue = value
            End Set
        End Property
    End Class

    ''' <summary>A CheckBox; EditValue is True or False.</summary>
    Public Class CheckEdit
        Inherits BaseEdit
        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler
        Public Sub New()
            Dim cb = DirectCast(Inner, CheckBox)
            AddHandler cb.CheckedChanged, Sub()
                                              UserValue(cb.Checked)
                                              RaiseEvent CheckedChanged(Me, EventArgs.Empty)
                                          End Sub
            AddHandler cb.CheckStateChanged, Sub() RaiseEvent CheckStateChanged(Me, EventArgs.Empty)
            EditValue = False
        End Sub
        Protected Overrides Function CreateInner() As Control
            Return New CheckBox()
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemCheckEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemCheckEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemCheckEdit)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim cb = TryCast(Inner, CheckBox)
            Dim p = TryCast(MyBase.Properties, RepositoryItemCheckEdit)
            If cb Is Nothing OrElse p Is Nothing Then Return
            cb.Text = p.Caption
            cb.AutoCheck = Not p.ReadOnly
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            DirectCast(Inner, CheckBox).Checked = value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso CBool(value)
        End Sub
        Public Property Checked As Boolean
            Get
                Return DirectCast(Inner, CheckBox).Checked
            End Get
            Set(value As Boolean)
                EditValue = value
            End Set
        End Property
        Public Property CheckState As CheckState
            Get
                Return DirectCast(Inner, CheckBox).CheckState
            End Get
            Set(value As CheckState)
                EditValue = (value = CheckState.Checked)
            End Set
        End Property
        Public Overrides Property Text As String
            Get
                Return Properties.Caption
            End Get
            Set(value As String)
                Properties.Caption = value
            End Set
        End Property
    End Class


    ''' <summary>Radio buttons for Properties.Items; EditValue is the chosen item's Value.</summary>
    Public Class RadioGroup
        Inherits BaseEdit
        Private ReadOnly buttons As New List(Of RadioButton)
        Public Event SelectedIndexChanged As EventHandler
        Protected Overrides Function CreateInner() As Control
            Return New TableLayoutPanel()
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemRadioGroup()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemRadioGroup
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemRadioGroup)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim panel = TryCast(Inner, TableLayoutPanel)
            Dim p = TryCast(MyBase.Properties, RepositoryItemRadioGroup)
            If panel Is Nothing OrElse p Is Nothing OrElse buttons Is Nothing Then Return
            panel.Controls.Clear()
            buttons.Clear()
            panel.ColumnCount = If(p.Columns > 0, p.Columns, Math.Max(1, p.Items.Count))
            For Each it In p.Items
                Dim rb As New RadioButton With {.Text = it.Description, .Enabled = it.Enabled AndAlso Not p.ReadOnly, .AutoSize = True}
                AddHandler rb.CheckedChanged, Sub(s, e)
                                                  If DirectCast(s, RadioButton).Checked Then
                                                      UserValue(Properties.Items(buttons.IndexOf(DirectCast(s, RadioButton))).Value)
                                                      RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                                                  End If
                                              End Sub
                buttons.Add(rb)
                panel.Controls.Add(rb)
            Next
            ShowValue(EditValue)
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            If buttons Is Nothing Then Return
            For i = 0 To buttons.Count - 1
                buttons(i).Checked = Object.Equals(Properties.Items(i).Value, value)
            Next
        End Sub
        Public Property SelectedIndex As Integer
            Get
                Return buttons.FindIndex(Function(b) b.Checked)
            End Get
            Set(value As Integer)
                EditValue = If(value >= 0 AndAlso value < Properties.Items.Count, Properties.Items(value).Value, Nothing)
            End Set
        End Property
        Public Overrides Property Text As String
            Get
                Dim i = SelectedIndex
                Return If(i >= 0, Properties.Items(i).Description, "")
            End Get
            Set(value As String)
            End Set
        End Property
    End Class

    ''' <summary>A ProgressBar; Position and EditValue are its value.</summary>
    Public Class ProgressBarControl
        Inherits BaseEdit
        Public Property ShowProgressInTaskBar As Boolean
        Protected Overrides Function CreateInner() As Control
            Return New ProgressBar()
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemProgressBar()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemProgressBar
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemProgressBar)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim pb = TryCast(Inner, ProgressBar)
            Dim p = TryCast(MyBase.Properties, RepositoryItemProgressBar)
            If pb Is Nothing OrElse p Is Nothing Then Return
            pb.Minimum = Math.Min(p.Minimum, p.Maximum)
            pb.Maximum = p.Maximum
            pb.Step = p.Step
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            Dim pb = DirectCast(Inner, ProgressBar)
            Dim i As Integer
            If value IsNot Nothing AndAlso Integer.TryParse(value.ToString(), i) Then pb.Value = Math.Min(pb.Maximum, Math.Max(pb.Minimum, i))
        End Sub
        Public Property Position As Integer
            Get
                Return DirectCast(Inner, ProgressBar).Value
            End Get
            Set(value As Integer)
                EditValue = value
            End Set
        End Property
        Public Sub Increment(value As Integer)
            Position = Math.Min(Properties.Maximum, Position + value)
        End Sub
        Public Sub PerformStep()
            Increment(Properties.Step)
        End Sub
    End Class


    ''' <summary>A PictureBox; EditValue is an Image or the bytes of one.</summary>
    Public Class PictureEdit
        Inherits BaseEdit
        Protected Overrides Function CreateInner() As Control
            Return New PictureBox()
        End Function
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPictureEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemPictureEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemPictureEdit)
            End Get
        End Property
        Protected Friend Overrides Sub ApplyProperties()
            MyBase.ApplyProperties()
            Dim pb = TryCast(Inner, PictureBox)
            Dim p = TryCast(MyBase.Properties, RepositoryItemPictureEdit)
            If pb Is Nothing OrElse p Is Nothing Then Return
            Select Case p.SizeMode
                Case PictureSizeMode.Zoom, PictureSizeMode.Squeeze : pb.SizeMode = PictureBoxSizeMode.Zoom
                Case PictureSizeMode.Stretch, PictureSizeMode.StretchHorizontal, PictureSizeMode.StretchVertical : pb.SizeMode = PictureBoxSizeMode.StretchImage
                Case Else : pb.SizeMode = PictureBoxSizeMode.Normal
            End Select
        End Sub
        Protected Overrides Sub ShowValue(value As Object)
            Dim pb = DirectCast(Inner, PictureBox)
            If TypeOf value Is Image Then
                pb.Image = DirectCast(value, Image)
            ElseIf TypeOf value Is Byte() Then
                pb.Image = Image.FromStream(New IO.MemoryStream(DirectCast(value, Byte())))
            Else
                pb.Image = Nothing
            End If
        End Sub
        Public Property Image As Image
            Get
                Return DirectCast(Inner, PictureBox).Image
            End Get
            Set(value As Image)
                EditValue = value
            End Set
        End Property
    End Class

    ''' <summary>A CheckedListBox over Items, or over the rows of DataSource (CheckMember holds the check).</summary>
    Public Class CheckedListBoxControl
        Inherits Control
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Private ReadOnly box As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .IntegralHeight = False}
        Private _dataSource As Object
        Private syncing As Boolean
        Public ReadOnly Property Items As New NotifyingCollection(Of CheckedListBoxItem)
        Public Property DisplayMember As String
        Public Property ValueMember As String
        Public Property CheckMember As String
        Public Event ItemCheck As Controls.ItemCheckEventHandler
        Public Event GetItemEnabled As GetItemEnabledEventHandler
        Public Event SelectedIndexChanged As EventHandler
        Public Sub New()
            Controls.Add(box)
            Size = New Size(120, 95)
            AddHandler Items.Changed, Sub() Rebuild()
            AddHandler box.ItemCheck, AddressOf OnBoxItemCheck
            AddHandler box.SelectedIndexChanged, Sub() RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            AddHandler box.MouseEnter, Sub(s, e) OnMouseEnter(e)
        End Sub
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                If value Is Nothing Then Items.Clear() : Return
                syncing = True
                Items.Clear()
                For Each r In Data.DataHelper.GetRows(value)
                    Dim it As New CheckedListBoxItem(If(String.IsNullOrEmpty(ValueMember), r, Data.DataHelper.GetField(r, ValueMember)),
                                                     If(String.IsNullOrEmpty(DisplayMember), r.ToString(), CStr(If(Data.DataHelper.GetField(r, DisplayMember), ""))))
                    it.Tag = r
                    If Not String.IsNullOrEmpty(CheckMember) Then it.Checked = CBool(If(Data.DataHelper.GetField(r, CheckMember), False))
                    Items.Add(it)
                Next
                syncing = False
                Rebuild()
            End Set
        End Property
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If _dataSource IsNot Nothing Then DataSource = _dataSource
        End Sub
        Private Sub Rebuild()
            If syncing Then Return
            syncing = True
            box.Items.Clear()
            For i = 0 To Items.Count - 1
                box.Items.Add(Items(i), Items(i).CheckState)
            Next
            syncing = False
        End Sub
        Private Sub OnBoxItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs)
            If syncing Then Return
            Dim ge As New GetItemEnabledEventArgs(e.Index, Items(e.Index).Value)
            RaiseEvent GetItemEnabled(Me, ge)
            If Not ge.Enabled OrElse Not Items(e.Index).Enabled Then e.NewValue = e.CurrentValue : Return
            Items(e.Index).CheckState = e.NewValue
            If Items(e.Index).Tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(CheckMember) Then
                Data.DataHelper.SetField(Items(e.Index).Tag, CheckMember, e.NewValue = CheckState.Checked)
            End If
            BeginInvokeSafe(e.Index, e.NewValue)
        End Sub
        ''' <summary>ItemCheck is raised once the item holds its new state.</summary>
        Private Sub BeginInvokeSafe(index As Integer, state As CheckState)
            RaiseEvent ItemCheck(Me, New Controls.ItemCheckEventArgs(index, state))
        End Sub
        Public Function GetItemChecked(index As Integer) As Boolean
            Return Items(index).Checked
        End Function
        Public Sub SetItemChecked(index As Integer, value As Boolean)
            box.SetItemChecked(index, value)
        End Sub
        Public ReadOnly Property CheckedItems As List(Of CheckedListBoxItem)
            Get
                Return Items.Where(Function(i) i.Checked).ToList()
            End Get
        End Property
        Public Property SelectedIndex As Integer
            Get
                Return box.SelectedIndex
            End Get
            Set(value As Integer)
                box.SelectedIndex = value
            End Set
        End Property
        Public Function CalcBestSize() As Size
            Return New Size(Width, box.ItemHeight * Math.Max(1, Items.Count) + 6)
        End Function
    End Class
End Namespace
