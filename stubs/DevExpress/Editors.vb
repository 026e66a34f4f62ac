' Stand-in for DevExpress.XtraEditors.Repository (DevExpress is not to be had): the settings objects
' behind each editor of EditorControls.vb ("Properties"). A change that shows on screen tells the
' owning editor, which updates its Windows Forms control.

Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Friend Owner As BaseEdit
        Private _readOnly, _enabled As Boolean
        Public Sub New()
            _enabled = True
        End Sub
        Public Property Name As String
        Public Property Tag As Object
        Public Property AutoHeight As Boolean = True
        Public Property AllowMouseWheel As Boolean = True
        Public Property AllowDrop As Boolean
        Public Property ExportMode As Integer
        Public Property NullText As String = ""
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property EditFormat As New FormatInfo
        Public Property BorderStyle As BorderStyles
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                Changed()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Changed()
            End Set
        End Property
        Public Event EditValueChanged As EventHandler
        Friend Sub RaiseEditValueChanged(sender As Object)
            RaiseEvent EditValueChanged(sender, EventArgs.Empty)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Changed()
        End Sub
        ''' <summary>Tells the owning editor that something it shows has changed.</summary>
        Protected Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.ApplyProperties()
        End Sub
        ''' <summary>The text this item shows for a value (used by editors and grid cells).</summary>
        Public Overridable Function GetDisplayText(value As Object) As String
            Return DisplayFormat.GetDisplayText(value)
        End Function
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Private _maxLength As Integer
        Private _passwordChar As Char
        Public ReadOnly Property Mask As New MaskProperties
        Public Property AllowNullInput As DefaultBoolean = DefaultBoolean.Default
        Public Property ValidateOnEnterKey As Boolean
        Public Property MaxLength As Integer
            Get
                Return _maxLength
            End Get
            Set(value As Integer)
                _maxLength = value
                Changed()
            End Set
        End Property
        Public Property PasswordChar As Char
            Get
                Return _passwordChar
            End Get
            Set(value As Char)
                _passwordChar = value
                Changed()
            End Set
        End Property
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
        Public Property ScrollBars As ScrollBars = ScrollBars.Vertical
        Public Property WordWrap As Boolean = True
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Private _style As TextEditStyles
        Public ReadOnly Property Buttons As New EditorButtonCollection
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler
        Public Sub New()
            AddHandler Buttons.Changed, Sub() Changed()
            Buttons.Add(New EditorButton())
        End Sub
        Public Property TextEditStyle As TextEditStyles
            Get
                Return _style
            End Get
            Set(value As TextEditStyles)
                _style = value
                Changed()
            End Set
        End Property
        Friend Sub RaiseButtonClick(sender As Object, b As EditorButton)
            RaiseEvent ButtonPressed(sender, New ButtonPressedEventArgs(b))
            RaiseEvent ButtonClick(sender, New ButtonPressedEventArgs(b))
        End Sub
    End Class

    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemButtonEdit
        Public Property Caption As String
    End Class

    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit
        Public Property PopupSizeable As Boolean = True
        Public Sub New()
            Buttons(0).Kind = ButtonPredefines.Combo
        End Sub
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemPopupBase
        Private _sorted As Boolean
        Public ReadOnly Property Items As New ComboBoxItemCollection
        Public Property DropDownRows As Integer = 7
        Public Sub New()
            AddHandler Items.Changed, Sub() Changed()
        End Sub
        Public Property Sorted As Boolean
            Get
                Return _sorted
            End Get
            Set(value As Boolean)
                _sorted = value
                Changed()
            End Set
        End Property
    End Class

    Public Class RepositoryItemCheckedComboBoxEdit
        Inherits RepositoryItemPopupBase
        Public ReadOnly Property Items As New ComboBoxItemCollection
        Public Property DataSource As Object
        Public Property DisplayMember As String
        Public Property ValueMember As String
    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemPopupBase
        Public Property CalendarTimeProperties As New RepositoryItemTimeEdit
        Public Property MinValue As DateTime = DateTime.MinValue
        Public Property MaxValue As DateTime = DateTime.MaxValue
    End Class

    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemButtonEdit
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit
        Private _min, _max As Decimal
        Private _float As Boolean = True
        Public Property Increment As Decimal = 1D
        Public Property MinValue As Decimal
            Get
                Return _min
            End Get
            Set(value As Decimal)
                _min = value
                Changed()
            End Set
        End Property
        Public Property MaxValue As Decimal
            Get
                Return _max
            End Get
            Set(value As Decimal)
                _max = value
                Changed()
            End Set
        End Property
        Public Property IsFloatValue As Boolean
            Get
                Return _float
            End Get
            Set(value As Boolean)
                _float = value
                Changed()
            End Set
        End Property
    End Class

    Public MustInherit Class RepositoryItemLookUpEditBase
        Inherits RepositoryItemPopupBase
        Private _dataSource As Object
        Private _display, _value As String
        Public Property DropDownRows As Integer = 7
        Public Property AcceptEditorTextAsNewValue As DefaultBoolean
        Public Property BestFitMode As BestFitMode
        Public Property KeyMember As String
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Changed()
            End Set
        End Property
        Public Property DisplayMember As String
            Get
                Return _display
            End Get
            Set(value As String)
                _display = value
                Changed()
            End Set
        End Property
        Public Property ValueMember As String
            Get
                Return _value
            End Get
            Set(value As String)
                _value = value
                Changed()
            End Set
        End Property
        ''' <summary>The rows of DataSource.</summary>
        Public Function GetRows() As IList
            Return Data.DataHelper.GetRows(DataSource)
        End Function
        Public Function GetRowValue(row As Object) As Object
            If String.IsNullOrEmpty(ValueMember) Then Return row
            Return Data.DataHelper.GetField(row, ValueMember)
        End Function
        Public Function GetRowDisplay(row As Object) As String
            If String.IsNullOrEmpty(DisplayMember) Then Return If(row, "").ToString()
            Return If(Data.DataHelper.GetField(row, DisplayMember), "").ToString()
        End Function
        ''' <summary>The row whose ValueMember value equals value.</summary>
        Public Function GetRowByKeyValue(value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            For Each r In GetRows()
                If CriteriaOperator.Compare(GetRowValue(r), value) = 0 Then Return r
            Next
            Return Nothing
        End Function
        Public Overrides Function GetDisplayText(value As Object) As String
            Dim r = GetRowByKeyValue(value)
            If r Is Nothing Then Return If(value Is Nothing OrElse TypeOf value Is DBNull, NullText, value.ToString())
            Return GetRowDisplay(r)
        End Function
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemLookUpEditBase
        Public ReadOnly Property Columns As New LookUpColumnInfoCollection
        Public Property ShowFooter As Boolean = True
        Public Property SearchMode As Integer
        ''' <summary>One column for each field of the data source.</summary>
        Public Sub PopulateColumns()
            Columns.Clear()
            Dim rows = GetRows()
            For Each n In Data.DataHelper.GetFieldNames(DataSource, rows)
                Columns.Add(New LookUpColumnInfo(n))
            Next
        End Sub
    End Class

    Public Class RepositoryItemGridLookUpEdit
        Inherits RepositoryItemLookUpEditBase
        Public Property PopupView As XtraGrid.Views.Grid.GridView = New XtraGrid.Views.Grid.GridView()
        Public Property View As XtraGrid.Views.Grid.GridView
            Get
                Return PopupView
            End Get
            Set(value As XtraGrid.Views.Grid.GridView)
                PopupView = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Private _caption As String = ""
        Public Property GlyphAlignment As HorzAlignment
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Changed()
            End Set
        End Property
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Private _columns As Integer
        Public ReadOnly Property Items As New RadioGroupItemCollection
        Public Sub New()
            AddHandler Items.Changed, Sub() Changed()
        End Sub
        Public Property Columns As Integer
            Get
                Return _columns
            End Get
            Set(value As Integer)
                _columns = value
                Changed()
            End Set
        End Property
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Private _min, _max, _step As Integer
        Public Sub New()
            _max = 100 : _step = 10
        End Sub
        Public Property PercentView As Boolean = True
        Public Property Minimum As Integer
            Get
                Return _min
            End Get
            Set(value As Integer)
                _min = value
                Changed()
            End Set
        End Property
        Public Property Maximum As Integer
            Get
                Return _max
            End Get
            Set(value As Integer)
                _max = value
                Changed()
            End Set
        End Property
        Public Property [Step] As Integer
            Get
                Return _step
            End Get
            Set(value As Integer)
                _step = value
                Changed()
            End Set
        End Property
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Private _sizeMode As PictureSizeMode
        Public Property ShowCameraMenuItem As CameraMenuItemVisibility
        Public Property SizeMode As PictureSizeMode
            Get
                Return _sizeMode
            End Get
            Set(value As PictureSizeMode)
                _sizeMode = value
                Changed()
            End Set
        End Property
    End Class




End Namespace
