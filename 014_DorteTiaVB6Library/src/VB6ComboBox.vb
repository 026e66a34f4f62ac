' Makes the WinForms ComboBox behave like the VB6 ComboBox. Each list entry is a ListBoxItem
' holding a string and an ItemData integer; entries are edited through AddItem, RemoveItem, List,
' ItemData and Clear, and NewIndex records the last insertion. The VB6 Change, Click, Scroll and
' DropDown events are raised from overrides of the base class's handlers. The shared flags
' IgnoreChangeEvent, IgnoreClickEvent and InsideListIndexSetter hold back events that changes made
' from code would otherwise raise, and OnTextChanged clears IgnoreChangeEvent after each use.
' Position, font, mouse, focus, data-binding, help and drag members convert VB6 units and meanings
' by delegating to VB6Utils and VB6EventDispatcher.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Reflection
Imports DorteTia.VB6Library.Events

''' <summary>
''' Implements the essential functionality of the VB6 ComboBox control.
''' </summary>
<VB6Object("VB.ComboBox", DefaultMember:="Text", IgnoreMembers:="List|ItemData", TranslateProperties:="Locked=Locked6")> _
    <ToolboxItem(True), DefaultEvent("Change")> _
Public Class VB6ComboBox
    Inherits ComboBox
    Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

#Region "Fields"

    ''' <summary>
    ''' Wraps one list entry so a string and its ItemData integer travel together through the base
    ''' Items collection. The ComboBox shows ToString, which returns only Value.
    ''' </summary>
    Private Class ListBoxItem
        Inherits Object
        ''' <summary>
        ''' The displayed text. AddItem stores it after passing it through Functions.FixNullString.
        ''' </summary>
        Public Value As String
        ''' <summary>
        ''' Starts at 0 for a new item and is changed only through the ItemData property.
        ''' </summary>
        Public ItemData As Integer
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

    ''' <summary>
    ''' Holds the raw persisted string last assigned to ItemDataValues. The live list can differ
    ''' after later edits.
    ''' </summary>
    Private m_ItemDataValues As String = ""

    ''' <summary>
    ''' When True, SetDropDownStyle forces DropDownList whatever Style says.
    ''' </summary>
    Private m_Locked As Boolean = False
    Private m_Style As VBRUN.ComboBoxConstants = VBRUN.ComboBoxConstants.vbComboDropdown
    ''' <summary>
    ''' True only while the ListIndex setter runs. The Text override checks it and drops any
    ''' assignment that reaches it during that time.
    ''' </summary>
    Private InsideListIndexSetter As Boolean
    ''' <summary>
    ''' A one-shot flag: once OnTextChanged has run, it sets the flag back to False, so at most one
    ''' TextChanged is kept from raising Change.
    ''' </summary>
    Private IgnoreChangeEvent As Boolean
    ''' <summary>
    ''' Index of the last item inserted by AddItem, or -1 after Clear, RemoveItem or a
    ''' persisted-list load.
    ''' </summary>
    Private m_NewIndex As Short = -1
    Private pendingClickEvent As Boolean = False
    ''' <summary>
    ''' Set by the Text setter when code picks a different list value, so the SelectedIndexChanged
    ''' that follows raises no Click. OnSelectedIndexChanged clears it.
    ''' </summary>
    Private IgnoreClickEvent As Boolean
    ''' <summary>
    ''' The TopIndex seen at the last CheckScroll. Scroll is raised only when TopIndex differs from
    ''' it.
    ''' </summary>
    Private saveTopIndex As Integer = 0

    ''' <summary>
    ''' Watches the dropped list's window so scroll and wheel messages there can raise Scroll.
    ''' SubclassListArea creates it and Dispose releases it.
    ''' </summary>
    Private WithEvents ListBoxSubclasser As WindowSubclasser

    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    Private m_MouseIcon As Drawing.Icon
    ''' <summary>
    ''' Set in OnEnter and cleared in OnGotFocus or OnLeave. While it is set, the next OnLostFocus
    ''' raises nothing and clears it.
    ''' </summary>
    Private IgnoreLostFocus As Boolean

    Private m_DataChanged As Boolean = False
    Private m_DataField As String = ""
    Private m_DataFormat As VB6StdDataFormat
    Private m_DataMember As String = ""
    Private m_DataSource As Object = Nothing
    Private m_DataFormatValues As String = ""
    ''' <summary>
    ''' The IVB6DataSource resolved from DataSource and DataMember. When it is not Nothing,
    ''' selection changes and Leave push the value to it.
    ''' </summary>
    Private m_RealDataSource As IVB6DataSource = Nothing

    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer

    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Private m_DragIcon As Drawing.Bitmap = Nothing
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

#End Region

#Region "Control Properties & General Methods"

    ''' <summary>
    ''' Rebuilds list entries from a coded string of alternating text and ItemData values. For
    ''' example, a decoded array ("A","5","B","7") adds A with ItemData 5 and B with ItemData 7.
    ''' </summary>
    <DefaultValue("")> _
  <Browsable(False)> _
<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
Public Property ItemDataValues() As String
        Get
            Return m_ItemDataValues
        End Get
        Set(ByVal value As String)
            m_ItemDataValues = value
            ' A Nothing value is stored but adds no items.
            If value Is Nothing Then Exit Property
            ' Adds ItemData values stored as String (persistence)
            Dim arr() As String = Functions.CodeStringToArray(value)
            Dim i As Integer
            ' Steps by two because each entry takes one text slot and one ItemData slot. With an
            ' odd count, the last read of i + 1 fails inside the Try, so that item is added with
            ' ItemData 0.
            For i = 0 To arr.Length - 1 Step 2
                AddItem(arr(i))
                Try
                    ' A value that won't convert to Integer is swallowed, and the item keeps
                    ' ItemData 0.
                    ItemData(NewIndex) = CInt(arr(i + 1))
                Catch ex As Exception
                End Try
            Next
            ' Entries loaded from persistence don't count as a NewIndex, so it is reset after the
            ' loop.
            m_NewIndex = -1
        End Set
    End Property

    Public Overloads Property Name() As String _
        Implements IVB6Component.Name
        Get
            ' Passes straight through to the base Name so that IVB6Component callers and WinForms
            ' see the same value.
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Index of a VB6 control or component.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The control-array index is worked out by VB6Utils from this control; nothing is
            ' stored here.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property Container() As Object _
        Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ' Reparents the control through VB6Utils instead of assigning Parent directly.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Specifies the VB6Form that contains the VB6Control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            ' Resolved by VB6Utils, so it can differ from the WinForms Parent shadowed here.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As ComboBox
        Get
            ' Through this ComboBox-typed reference, callers reach the base members this class
            ' shadows or overloads, such as the pixel Left and Width and the base Items
            ' collection.
            Return Me
        End Get
    End Property

#End Region

#Region "Style properties"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Appearance() As VB6AppearanceConstants
        Get
            ' Only FlatStyle.Flat reads as Flat. Every other FlatStyle value, including Popup or
            ' System set directly, reads as ThreeD.
            If FlatStyle = System.Windows.Forms.FlatStyle.Flat Then Return VB6AppearanceConstants.Flat
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            Select Case Value
                Case VB6AppearanceConstants.Flat
                    FlatStyle = System.Windows.Forms.FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD
                    FlatStyle = System.Windows.Forms.FlatStyle.Standard
                Case Else
                    ' Any value other than Flat or ThreeD raises the VB6 invalid-property-value
                    ' error, and FlatStyle stays as it was.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal Value As Boolean)
            m_Locked = Value
            ' The field is stored first because SetDropDownStyle reads Locked. Unlocking therefore
            ' restores the style chosen by Style.
            SetDropDownStyle()
        End Set
    End Property

    ''' <summary>
    ''' The class attribute maps the VB6 Locked property onto this name. It is the designer-visible
    ''' alias that forwards to Locked.
    ''' </summary>
    <Localizable(True)> _
    <Category("Behavior")> _
    <DefaultValue(False)> _
    <RefreshProperties(RefreshProperties.All)> _
    Public Property Locked6() As Boolean
        Get
            Return Locked
        End Get
        Set(ByVal Value As Boolean)
            Locked = Value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the behavior of a VB6Control.
    ''' </summary>
    <Category("Appearance")> _
   <DefaultValue(GetType(VBRUN.ComboBoxConstants), "0")> _
   <RefreshProperties(RefreshProperties.All)> _
   Public Property Style() As VBRUN.ComboBoxConstants
        Get
            Return m_Style
        End Get
        Set(ByVal Value As VBRUN.ComboBoxConstants)
            ' Stored even when the value is invalid; only SetDropDownStyle reports the error.
            m_Style = Value
            SetDropDownStyle()
        End Set
    End Property

    ''' <summary>
    ''' The single place where DropDownStyle is chosen, so Locked and Style must both go through it.
    ''' A locked combo always becomes DropDownList so the user can't type.
    ''' </summary>
    Private Sub SetDropDownStyle()
        If Locked Then
            DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Else
            Select Case Style
                Case VBRUN.ComboBoxConstants.vbComboDropdown
                    DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
                Case VBRUN.ComboBoxConstants.vbComboSimple
                    DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
                Case VBRUN.ComboBoxConstants.vbComboDropdownList
                    DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
                Case Else
                    ' Reached only when the combo isn't Locked and Style holds an unknown value.
                    ' DropDownStyle is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End If
    End Sub

#End Region

#Region "List properties, events & methods"

    ''' <summary>
    ''' Returns a reference to the object that contains the data that are displayed in the list portion of the ComboBox control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Items() As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            ' Shadows the base member only to hide it from the designer. The collection returned
            ' is the base one, whose entries are expected to be ListBoxItem objects.
            Return MyBase.Items
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets an element of the list portion of a ComboBox control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Default Public Property List(ByVal index As Short) As String
        Get
            ' An out-of-range index, including -1, returns an empty string as in VB6 and raises no
            ' error.
            If index >= 0 AndAlso index < MyBase.Items.Count Then
                Return DirectCast(MyBase.Items(index), ListBoxItem).Value
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' The ListBoxItem is edited in place, which the base control doesn't notice.
            ' RefreshItem redraws the entry, and the flag keeps that redraw from raising Change.
            Try
                IgnoreChangeEvent = True
                ' Writing at the index just past the end appends. For example, with three items,
                ' List(3) = "x" adds "x" and sets NewIndex to 3.
                If index = ListCount Then
                    AddItem(Value)
                ElseIf index >= 0 AndAlso index < MyBase.Items.Count Then
                    DirectCast(MyBase.Items(index), ListBoxItem).Value = Value
                    MyBase.RefreshItem(index)
                ElseIf index <> -1 Then
                    VB6Errors.InvalidPropertyArrayIndex(Nothing)
                End If
            Finally
                IgnoreChangeEvent = False
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Returns the number of items in a ComboBox control's list portion.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property ListCount() As Integer
        Get
            Return MyBase.Items.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets the index of the currently selected item in the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property ListIndex() As Integer
        Get
            ' Returns -1 when nothing is selected, straight from SelectedIndex.
            Return MyBase.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            Try
                ' Both flags stay set while the base selection changes, so Text assignments
                ' arriving at the override are dropped and no Change is raised. The Finally block
                ' clears them even if SelectedIndex throws.
                InsideListIndexSetter = True
                IgnoreChangeEvent = True
                MyBase.SelectedIndex = value
                ' when the control is not visible, sets the Text to the SelectedItem
                If Visible = False Then
                    ' Setting ListIndex to -1 leaves SelectedItem as Nothing, so a hidden combo's
                    ' text becomes empty.
                    If Me.SelectedItem IsNot Nothing Then
                        MyBase.Text = VB6Support.FixNullString0(Me.SelectedItem)
                    Else
                        MyBase.Text = ""
                    End If
                End If
            Finally
                IgnoreChangeEvent = False
                InsideListIndexSetter = False
            End Try
        End Set
    End Property

    Public Overloads Sub Clear()
        ' The flag keeps the emptying of Text from raising Change. Items are removed before Text
        ' is cleared, so the base control has no selection left to restore.
        IgnoreChangeEvent = True
        Items.Clear()
        Text = ""
        m_NewIndex = -1
        IgnoreChangeEvent = False
    End Sub

    ''' <summary>
    ''' Without an index, the item is appended. With an index, the item is inserted there and later
    ''' items shift up by one. Either way NewIndex ends up as the new item's position.
    ''' </summary>
    Public Sub AddItem(ByVal item As String, _
        Optional ByVal index As Short = -1)

        Dim newItem As New ListBoxItem
        ' A Nothing argument is turned into a usable string before it is stored.
        newItem.Value = Functions.FixNullString(item)
        Try
            IgnoreChangeEvent = True
            If index < 0 Then
                ' Wraps the position into the signed 16-bit range of NewIndex. For example,
                ' position 40000 gives 40000 Mod 65536 = 40000, which is above 32767, so 40000 -
                ' 65536 = -25536.
                Dim pos As Integer = Items.Add(newItem) Mod 65536
                If pos > 32767 Then pos -= 65536
                m_NewIndex = CShort(pos)
            Else
                ' Insert validates the index itself, so an index past ListCount throws from the
                ' collection.
                Items.Insert(index, newItem)
                m_NewIndex = index
            End If
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub

    Public Sub RemoveItem(ByVal index As Short)
        Try
            IgnoreChangeEvent = True
            ' RemoveAt throws for a bad index, but the Finally still clears the flag. NewIndex is
            ' reset only when the removal succeeds.
            Items.RemoveAt(index)
        Finally
            IgnoreChangeEvent = False
        End Try
        m_NewIndex = -1
    End Sub

    ''' <summary>
    ''' Returns the index of the item most recently added to the ComboBox's list control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property NewIndex() As Short
        Get
            Return m_NewIndex
        End Get
    End Property

    Public Property ItemData(ByVal index As Short) As Integer
        Get
            ' The cast assumes the entry was added through AddItem. A bad index throws from the
            ' Items indexer.
            Return DirectCast(Items(index), ListBoxItem).ItemData
        End Get
        Set(ByVal value As Integer)
            DirectCast(Items(index), ListBoxItem).ItemData = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property TopIndex() As Short
        Get
            ' The visible top of the list is read only while the list is dropped down. Otherwise
            ' it reports 0, which CheckScroll compares against.
            If DroppedDown = False Then Return 0
            Dim m As New Message
            m.HWnd = Handle
            m.Msg = 347
            ' The message goes straight to DefWndProc, so WndProc overrides in this class are
            ' bypassed. The numeric result is narrowed to Short.
            DefWndProc(m)
            Return CShort(m.Result)
        End Get
        Set(ByVal value As Short)
            ' Ignored while the list is closed, so assignments made then are lost.
            If DroppedDown = False Then Exit Property
            Dim m As New Message
            m.HWnd = Handle
            m.Msg = 348
            m.WParam = New IntPtr(value)
            DefWndProc(m)
        End Set
    End Property

#End Region

#Region "Custom Text"

    ''' <summary>
    ''' Specifies the object to be associated with the ComboBox control.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' Text assignments that arrive while ListIndex is being set are dropped, so ListIndex
            ' alone decides the text.
            If InsideListIndexSetter Then Exit Property
            ' A Nothing value is turned into a string here, so the comparisons below always have a
            ' string to work with.
            Value = VB6Support.FixNullString0(Value)
            ' Set the flag on to prevent spurious Click event when
            ' a different item is being typed into the Text property
            ' (but not when user types in simple combo)
            If Value <> "" AndAlso Not Functions.IsAnyOf(Value, MyBase.Text) _
                AndAlso ValueIsInList(Value) Then
                ' if we get here then we are almost sure that the value
                ' change doesn't come from the Click code of the ListBox.
                ' If Text property is changed inside a ListBox's event procedure,
                ' don't ignore the next Click event
                Dim mtd As MethodBase = New StackFrame(1).GetMethod()
                ' Click is suppressed unless the immediate caller is declared in ComboBox itself.
                ' So a selection made by assigning Text from user code raises no Click, while an
                ' assignment made by the base control does.
                IgnoreClickEvent = Not (mtd IsNot Nothing AndAlso _
                    mtd.DeclaringType Is GetType(ComboBox))
                ' Suppresses the Change that the coming base Text assignment would raise.
                ' OnTextChanged clears the flag again.
                IgnoreChangeEvent = True
            Else
                ' In dropdown-list style, any other assignment cancels a Click suppression that is
                ' still pending.
                If IgnoreClickEvent AndAlso Style = VBRUN.ComboBoxConstants.vbComboDropdownList _
                    Then IgnoreClickEvent = False
            End If
            MyBase.Text = Value
            ' special checks when combo is in 2-1/2 style
            If Style = VBRUN.ComboBoxConstants.vbComboDropdownList _
                AndAlso Not Functions.EqualStrings(MyBase.Text, Value) Then
                ' calling it outside the ReadOnly property results in cleaner
                ' exception call stack
                VB6Errors.ReadOnlyProperty("'Text' property is readonly")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Scans every entry with a case-insensitive comparison, so "abc" matches an entry "ABC". The
    ''' loop variable is typed ListBoxItem, so entries are expected to come from AddItem.
    ''' </summary>
    Private Function ValueIsInList(ByVal value As String) As Boolean
        Dim item As ListBoxItem
        For Each item In MyBase.Items
            If String.Compare(item.Value, value, True) = 0 Then Return True
        Next
        Return False
    End Function

#End Region

#Region "VB6Change and VB6Click events"

    Public Event Change As VB6EventHandler

    ''' <summary>
    ''' The base handlers run first. DataChanged is set on every text change, even a suppressed one.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ' to be able to enable the bound DataSource.EndCurrentEdit
        DataChanged = True
        ' Dropdown-list combos never raise Change, because their text changes only by selection.
        If IgnoreChangeEvent = False AndAlso Style <> VBRUN.ComboBoxConstants.vbComboDropdownList Then
            VB6EventDispatcher.Raise(Me, "Change")
        End If
        ' Clearing the flag here is what makes each suppression last for one TextChanged only.
        IgnoreChangeEvent = False
    End Sub

    Public Event Click As VB6EventHandler

    ' the following code is to avoid firing a spurious Click event
    ' after the user presses the ESC key
    Protected Overrides Sub OnDropDownClosed(ByVal e As System.EventArgs)
        MyBase.OnDropDownClosed(e)
        pendingClickEvent = True
    End Sub

    Public Event Scroll As VB6EventHandler

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        ' Text changes made while the base SelectedIndexChanged handlers run raise no Change.
        IgnoreChangeEvent = True
        MyBase.OnSelectedIndexChanged(e)
        IgnoreChangeEvent = False
        ' if the Text property has been changed inside the Click event
        ' then ignore a spurious SelectedIndexChanged event
        If IgnoreClickEvent = False Then VB6EventDispatcher.Raise(Me, "Click")
        ' Both flags are reset after every selection change, so a suppression never carries over
        ' to a later selection.
        IgnoreClickEvent = False
        pendingClickEvent = False
        CheckScroll()
        ' to be able to enable the bound DataSource.EndCurrentEdit
        DataChanged = True
        ' Each selection change marks the control dirty and, when it is bound, pushes the value to
        ' the data source at once instead of waiting for Leave.
        If Not RealDataSource Is Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

    ''' <summary>
    ''' Reads TopIndex, which is 0 while the list is closed. For example, if the saved value is 3
    ''' and the list has closed, the reading is 0, so Scroll is raised once and 0 is saved.
    ''' </summary>
    Private Sub CheckScroll()
        If saveTopIndex <> TopIndex Then
            saveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    Private Sub SubclassListArea()
        ' The list area's window can change between drop-downs, so its handle is read again each
        ' time the list opens.
        Dim handleListArea As IntPtr = APIWrappers.GetComboBoxListAreaHandle(Handle)
        If ListBoxSubclasser IsNot Nothing Then
            ' is it the same handle? (watch it getting disposed...)
            If ListBoxSubclasser.Handle.Equals(handleListArea) Then Exit Sub
            ' otherwise get rid of the old subclasser
            ListBoxSubclasser.Dispose()
        End If
        ' only if handle is valid start watching its messages
        If handleListArea.Equals(IntPtr.Zero) = False Then ListBoxSubclasser = New WindowSubclasser(handleListArea)
    End Sub

    Private Sub ListBoxSubclasser_CallBackProc(ByRef m As System.Windows.Forms.Message) Handles ListBoxSubclasser.CallBackProc
        Const WM_VSCROLL As Integer = &H115
        Const WM_MOUSEWHEEL As Integer = &H20A
        ' Only vertical scroll and mouse-wheel messages on the list area trigger a scroll check.
        ' All other messages pass without action.
        If m.Msg = WM_VSCROLL OrElse m.Msg = WM_MOUSEWHEEL Then CheckScroll()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The subclasser is released before the base disposal destroys the control's windows.
        If ListBoxSubclasser IsNot Nothing Then ListBoxSubclasser.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "VB6DropDown event"

    Public Event DropDown As VB6EventHandler

    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        MyBase.OnDropDown(e)
        Try
            ' The list-area subclasser is set up on each drop-down, before the VB6 DropDown event
            ' is raised.
            SubclassListArea()
        Catch ex As TypeLoadException
            ' no GetComboBoxInfo on this platform (Mono): the list area can't be watched
        End Try
        VB6EventDispatcher.Raise(Me, "DropDown")
    End Sub

#End Region

#Region "Old VB6 properties"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelLength() As Integer
        Get
            Return SelectionLength
        End Get
        Set(ByVal Value As Integer)
            ' Passes straight through to SelectionLength, so VB6 code and WinForms see the same
            ' selection.
            SelectionLength = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelStart() As Integer
        Get
            Return SelectionStart
        End Get
        Set(ByVal Value As Integer)
            ' Moving the start also collapses the selection to a caret at that position.
            SelectionStart = Value
            SelectionLength = 0
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelText() As String
        Get
            Return SelectedText
        End Get
        Set(ByVal Value As String)
            ' A Nothing value is converted first. The assignment replaces the current selection.
            SelectedText = Functions.FixNullString(Value)
        End Set
    End Property

#End Region

#Region "Position and size properties"

    Public Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The WinForms CancelEventArgs is handed on to VB6Utils, which raises the VB6 Validate
        ' event after the base handlers.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Left() As Single
        Get
            ' VB6Utils converts between pixels and VB6 units. The third argument is False for
            ' positions and True for sizes.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Arguments left at Single.MinValue mean "keep the current value". Those values are read back
    ''' in VB6 units and converted to pixels together with the others, so SetBounds moves the
    ''' control in one step.
    ''' </summary>
    Public Overloads Sub Move( _
        ByVal left As Single, _
        Optional ByVal top As Single = Single.MinValue, _
        Optional ByVal width As Single = Single.MinValue, _
        Optional ByVal height As Single = Single.MinValue)

        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), _
                VB6Utils.ToPixelY(Me, top, False, False), _
                VB6Utils.ToPixelX(Me, width, True), _
                VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region "Font properties"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontName() As String
        Get
            Return Font.Name
        End Get
        Set(ByVal Value As String)
            ' A Font is immutable, so a new one is built that keeps the current size and style. No
            ' font is built when the name is unchanged.
            If Value <> FontName Then Font = New Font(Value, Font.Size, Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Rebuilt only when the size actually changes, keeping the current name and style.
            If Value <> FontSize Then Font = New Font(Font.Name, Value, Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' VB6Utils changes just this style flag on the current font and leaves the other flags
            ' alone.
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Underline, Value)
        End Set
    End Property

#End Region

#Region "MousePointer and MouseIcon properties"

    ''' <summary>
    ''' Returns/sets the type of mouse pointer displayed when over part of an object.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(VBRUN.MousePointerConstants), "0")> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As VBRUN.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer together with the current MouseIcon
            ' before the field is stored.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Shadows Property MouseIcon() As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' The cursor is rebuilt from the current MousePointer and the new icon.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

#End Region

#Region "Mouse and keyboard events"

    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' Raised after the base handlers. This and the mouse and key overrides below all call the
        ' base first and then the VB6 dispatch.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' VB6Utils converts the WinForms mouse arguments for the VB6 MouseDown handlers.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>
    ''' Specifies the text that appears in a ToolTip when the mouse pointer moves over a control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String
        Get
            ' The tooltip is stored and read through VB6Utils, not in a field on this control.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    Public Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' KeyPress handlers are reached through VB6Utils with the original arguments.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

#End Region

#Region "Focus-related members"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            ' Read through VB6Utils and returned as a VB6 Integer handle value.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    Public Overloads Sub SetFocus()
        Focus()
        ' After receiving focus, the whole text is selected.
        SelectAll()
    End Sub

    Public Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
        ' Reaching GotFocus cancels the pending skip set in OnEnter.
        IgnoreLostFocus = False
    End Sub

    Public Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        ' Skips exactly one LostFocus when the flag is set, and clears the flag so the next one is
        ' raised.
        If IgnoreLostFocus Then
            IgnoreLostFocus = False
            Exit Sub
        End If
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ' workaround to avoid spurious LostFocus/GotFocus pair of events
    ' when focus passes from one VB6Control to a child control
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        ' Set before the base Enter handlers run, so a LostFocus arriving before the matching
        ' GotFocus is swallowed.
        IgnoreLostFocus = True
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        ' Leaving the control cancels any pending skip, so the real LostFocus is raised.
        IgnoreLostFocus = False
        MyBase.OnLeave(e)
    End Sub

#End Region

#Region "BiDi properties"

    <Browsable(True)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Category("Appearance")> _
   <Localizable(True)> _
   <DefaultValue(False)> _
   Public Shadows Property RightToLeft() As Boolean
        Get
            ' Stored as a Boolean through VB6Utils instead of the WinForms RightToLeft
            ' enumeration.
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetRightToLeft(Me, Value)
        End Set
    End Property

#End Region

#Region "Implement IVB6BoundControl"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean _
        Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal Value As Boolean)
            ' OnTextChanged and OnSelectedIndexChanged set it to True, and BoundValue restores it
            ' when a bound update fails.
            m_DataChanged = Value
        End Set
    End Property

    <Category("Data")> _
    <DefaultValue("")> _
    Public Property DataField() As String _
        Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            ' Nothing is stored as a string, and VB6Utils is told to bind the new field.
            m_DataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat _
        Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing unless Nothing is
            ' assigned again afterwards.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            m_DataFormat = Value
        End Set
    End Property

    <DefaultValue("")> _
    <Category("Data")> _
    Public Property DataMember() As String _
        Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal Value As String)
            ' Both this setter and DataSource's pass the current pair to VB6Utils, so whichever is
            ' assigned second resolves against the other's value.
            m_DataMember = VB6Support.FixNullString0(Value)
            ' set the object that implements IVB6DataSource interface
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <DefaultValue(GetType(Object), Nothing)> _
    <Category("Data")> _
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(DataSourceConverter))> _
    Public Property DataSource() As Object _
        Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As Object)
            m_DataSource = Value
            ' set the object that implements IVB6DataSource interface
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <DefaultValue("")> _
    <Browsable(False)> _
    Public Property DataFormatValues() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' VB6Utils applies the persisted format string, and its return value is what gets
            ' stored.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    Private Property RealDataSource() As IVB6DataSource _
        Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    Private Property BoundValue() As Object _
        Implements IVB6BoundControl.BoundValue
        Get
            ' The bound value is the displayed text, whether it was typed or picked from the list.
            Return Text
        End Get
        Set(ByVal value As Object)
            ' Assigning Text marks the control as changed. If the conversion or assignment fails,
            ' the previous DataChanged is restored and the error is shown in a VB6-style message
            ' box instead of being thrown.
            Dim saveDataChanged As Boolean = DataChanged
            Try
                Text = VB6Utils.ValueToBoundProperty(Of String)(value)
            Catch ex As Exception
                DataChanged = saveDataChanged
                VB6Methods.MsgBox6(ex.Message, MsgBoxStyle.Critical, Nothing)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Leaving the control pushes its value to the bound source when one is resolved.
    ''' </summary>
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        If Not RealDataSource Is Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

#End Region

#Region "Help-related members"

    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' use the default implementation in VB6
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ' default implementation of the modern HelpProvider property
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base help handling runs only when VB6Utils reports that it showed no help.
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) = False Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "Support for OLE Dragging"

    <Category("Behavior")> _
    <DefaultValue(GetType(VBRUN.OLEDragConstants), "0")> _
    <Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal Value As VBRUN.OLEDragConstants)
            ' The setter doesn't assign m_OLEDragMode itself. The field and the mouse-move handler
            ' are handed to VB6Utils.SetOLEDragMode.
            VB6Utils.SetOLEDragMode(Me, Value, m_OLEDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    Public Sub OLEDrag()
        ' Starts an OLE drag through VB6Utils, with no extra data object supplied here.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    <Category("Behavior")> _
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    <Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            m_OLEDropMode = Value
            ' Drops are accepted for any mode except vbOLEDropNone.
            AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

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
        ' DragLeave supplies no drag data, so placeholder arguments with no data, zero coordinates
        ' and all effects are built to reuse the same path with the vbLeave state.
        Dim e2 As DragEventArgs = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(e2, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Only plain text is offered as the accepted format for VB6 drag-over processing.
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, DataFormats.Text, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)

        ' Drops are ignored in design mode.
        If VB6Utils.IsDesignMode Then Exit Sub
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            ' In automatic mode, dropped text replaces the current selection, and drops without
            ' text are ignored. In manual mode the drop is forwarded as the VB6 OLEDragDrop event.
            If e.Data.GetDataPresent(DataFormats.Text, True) = True Then
                SelectedText = CStr(e.Data.GetData(DataFormats.Text, True))
            End If
        Else
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Called on mouse moves so VB6Utils can start a drag when the mode is automatic.
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) _
        Implements IVB6DragDropSource.OLEStart
        ' Only a non-empty selection is offered, as text, with move or copy allowed. Otherwise
        ' data and effects are left as they came in.
        If SelectedText.Length > 0 Then
            data.SetData(SelectedText, VBRUN.ClipBoardConstants.vbCFText)
            effects = VBRUN.DragDropEffectsConstants.vbDropEffectMove Or VBRUN.DragDropEffectsConstants.vbDropEffectCopy
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) _
        Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) _
        Implements IVB6DragDropSource.OLECompleteDrag
        ' delete text if changed to another control
        If effects = VBRUN.DragDropEffectsConstants.vbDropEffectMove Then SelectedText = ""
    End Sub

#End Region

#Region "Support for manual/automatic dragging"

    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Drawing.Bitmap _
        Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            m_DragIcon = Value
        End Set
    End Property

    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Property DragMode() As VBRUN.DragModeConstants _
        Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            ' Like OLEDragMode, the field and the mouse-move handler are handed to VB6Utils, which
            ' decides how they are used.
            VB6Utils.SetDragMode(Me, Value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Event DragDrop As VB6DragDropEventHandler _
        Implements IClassicDragDrop.DragDrop

    Public Event DragOver As VB6DragOverEventHandler _
        Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Lets VB6Utils start a classic VB6 drag on mouse move, with no drag icon passed here.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

    ' enable implicit conversions to/from Variant
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ComboBox
        ' Converts a VB6Variant into this control through VB6Variant.ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6ComboBox)(var)
    End Operator

    ' enable implicit conversions to/from Variant
    Public Shared Widening Operator CType(ByVal obj As VB6ComboBox) As VB6Variant
        ' Wraps this control in a VB6Variant through VB6Variant.ConvertFromType.
        Return VB6Variant.ConvertFromType(Of VB6ComboBox)(obj)
    End Operator

End Class
