' VB6WLCombo lets code written for a VB6 windowless combo box run on a Windows Forms ComboBox.
' Each list entry is a private ListBoxItem holding a string and an integer ItemData, and VB6
' members such as List, AddItem, NewIndex, ListIndex and Text are built on top of the base Items
' collection. Two private flags, IgnoreChangeEvent and IgnoreClickEvent, are set by the setters
' before they change base state; the overridden handlers then skip or raise the VB6 Change and
' Click events and reset the flag. Style and Locked together choose the underlying DropDownStyle.
' Scroll is detected by subclassing the drop-down list window each time it opens, and bound data
' is pushed to the real data source on selection change and on Leave.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DorteTia.VB6Library.Events

''' <summary>
''' The VB6Object attribute names Text as the default member and pairs the VB6 Locked property with
''' the designer-visible Locked6 alias declared further down.
''' </summary>
<ToolboxItem(False)> _
<VB6Object("MSWLess.WLCombo", DefaultMember:="Text", _
           IgnoreMembers:="List|ItemData|ListCount", _
           TranslateProperties:="Locked=Locked6")> _
<DefaultEvent("Change")> _
Public Class VB6WLCombo
    Inherits ComboBox
    Implements IVB6Control
    Implements IVB6BoundControl
    Implements IVB6DragDropSource
    Implements IClassicDragDrop

    ''' <summary>
    ''' Every entry in the base Items collection is expected to be one of these objects, because
    ''' List, ItemData and ValueIsInList cast items to ListBoxItem. An entry added straight through
    ''' Items with another type fails those casts.
    ''' </summary>
    Private Class ListBoxItem
        Public Value As String
        Public ItemData As Integer

        ''' <summary>
        ''' Returning Value makes the ComboBox display and match the item's string rather than the
        ''' type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

#Region "(Internal) ItemDataValues property (UPG support, not visible in VB6)"

    ''' <summary>
    ''' This field keeps the raw encoded string exactly as it was assigned, so the getter returns it
    ''' unchanged. The items themselves are added to the list only once, by the setter.
    ''' </summary>
    Private m_ItemDataValues As String = ""

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    <Browsable(False)> _
    <DefaultValue("")> _
    Public Property ItemDataValues() As String
        Get
            Return m_ItemDataValues
        End Get
        Set(ByVal value As String)
            ' The string is stored before the Nothing check, so assigning Nothing clears the
            ' stored value but adds no items.
            m_ItemDataValues = value
            If value Is Nothing Then
                Return
            End If
            ' The decoded array is read as alternating pairs of item text and ItemData. For
            ' example, {"A","5","B","x"} adds A with ItemData 5 and then B; CInt("x") throws, the
            ' exception is swallowed, and B keeps ItemData 0. Items are appended to whatever is
            ' already in the list.
            Dim range() As String = Functions.CodeStringToArray(value)

            ' Add each item.
            For i As Integer = 0 To range.Length - 1 Step 2
                ' AddItem sets NewIndex, and the next line relies on that to address the item it
                ' just added.
                AddItem(range(i))

                ' Add its ItemData value (if any).
                Try
                    ' When the array has an odd length, range(i + 1) on the last pass is out of
                    ' bounds. That exception lands in the same Catch, and the last item keeps
                    ' ItemData 0.
                    ItemData(NewIndex) = CInt(range(i + 1))
                Catch ex As Exception
                    ' In case ItemDataValues is invalid.
                End Try
            Next

            ' Don't leave the control with a non-negative NewIndex.
            m_NewIndex = -1
        End Set
    End Property

#End Region

    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ' VB6 names/aliases
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The index within a VB6-style control array is computed by VB6Utils from this
            ' control; the property holds no stored value.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Container() As Object Implements IVB6Control.Container
        Get
            ' Container reads and writes go through VB6Utils, so moving the control to another
            ' container is handled there and not by assigning Parent.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property [NetObject]() As ComboBox
        Get
            Return Me
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Appearance() As MSWLess.AppearanceConstants
        Get
            ' Only FlatStyle.Flat reads back as wlFlat. Every other FlatStyle, including Popup and
            ' System, reads as wl3D.
            If Me.FlatStyle = FlatStyle.Flat Then
                Return MSWLess.AppearanceConstants.wlFlat
            Else
                Return MSWLess.AppearanceConstants.wl3D
            End If
        End Get
        Set(ByVal value As MSWLess.AppearanceConstants)
            ' Any value other than the two known constants is reported through
            ' VB6Errors.InvalidPropertyValue, and FlatStyle is left unchanged.
            Select Case value
                Case MSWLess.AppearanceConstants.wlFlat
                    Me.FlatStyle = FlatStyle.Flat
                Case MSWLess.AppearanceConstants.wl3D
                    Me.FlatStyle = FlatStyle.Standard
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.", False)> _
    <Browsable(False)> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    '
    ' ====================== FROM VB6 TYPELIB =================================
    '

    ' DEFAULT VALUE: False
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal value As Boolean)
            m_Locked = value
            ' Locked and Style both feed SetDropDownStyle, so the resulting DropDownStyle is the
            ' same whichever of the two is set first.
            SetDropDownStyle()
        End Set
    End Property
    Private m_Locked As Boolean = False

    ' add this code if the Name was declared as an alias
    <RefreshProperties(RefreshProperties.All)> _
    <DefaultValue(False)> <Localizable(True)> <Category("Behavior")> _
    Public Property Locked6() As Boolean
        Get
            ' This is the designer-visible counterpart of the hidden Locked property. It delegates
            ' to Locked, so both share m_Locked and the same DropDownStyle update.
            Return Locked
        End Get
        Set(ByVal value As Boolean)
            Locked = value
        End Set
    End Property

    ' DEFAULT VALUE: StyleComboConstants.wlDropdownCombo
    <RefreshProperties(RefreshProperties.All)> _
    <DefaultValue(GetType(MSWLess.StyleComboConstants), "0")> <Category("Appearance")> _
    Public Property Style() As MSWLess.StyleComboConstants
        Get
            Return m_Style
        End Get
        Set(ByVal value As MSWLess.StyleComboConstants)
            m_Style = value
            ' Setting the field first matters, because SetDropDownStyle reads Style back through
            ' the property.
            SetDropDownStyle()
        End Set
    End Property
    Private m_Style As MSWLess.StyleComboConstants = MSWLess.StyleComboConstants.wlDropdownCombo

    ''' <summary>
    ''' Locked takes priority over Style. For example, Style wlDropdownCombo with Locked True gives
    ''' DropDownList, which stops typing; setting Locked back to False restores DropDown.
    ''' </summary>
    Private Sub SetDropDownStyle()
        If Locked Then
            DropDownStyle = ComboBoxStyle.DropDownList
            Return
        End If
        Select Case Style
            Case MSWLess.StyleComboConstants.wlDropdownCombo
                DropDownStyle = ComboBoxStyle.DropDown
            Case MSWLess.StyleComboConstants.wlSimpleCombo
                DropDownStyle = ComboBoxStyle.Simple
            Case MSWLess.StyleComboConstants.wlDropdownList
                DropDownStyle = ComboBoxStyle.DropDownList
            Case Else
                ' The field already holds the unknown value when this error is reported, because
                ' the setters assign before calling here.
                VB6Errors.InvalidPropertyValue(Nothing)
        End Select
    End Sub

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Items() As ComboBox.ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Default Public Property [List](ByVal index As Short) As String
        Get
            ' An out-of-range index, including -1, returns an empty string instead of throwing, in
            ' the VB6 style.
            If index >= 0 AndAlso index < MyBase.Items.Count Then
                Return DirectCast(MyBase.Items(index), ListBoxItem).Value
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            Try
                ' The flag is raised so that text changes caused by editing the list don't raise a
                ' VB6 Change event; Finally clears it even if the assignment throws.
                IgnoreChangeEvent = True
                ' Writing one past the end appends. With three items, List(3) = "x" adds a fourth
                ' item and sets NewIndex to 3, and List(1) = "x" replaces the second item's text
                ' in place.
                If index = ListCount Then
                    AddItem(value)
                ElseIf index >= 0 AndAlso index < MyBase.Items.Count Then
                    DirectCast(MyBase.Items(index), ListBoxItem).Value = value
                    ' Changing Value on the ListBoxItem does not notify the ComboBox, so
                    ' RefreshItem is needed for the new text to show.
                    MyBase.RefreshItem(index)
                ElseIf index <> -1 Then
                    VB6Errors.InvalidPropertyArrayIndex(Nothing)
                End If
            Finally
                IgnoreChangeEvent = False
            End Try
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property ListCount() As Integer
        Get
            Return MyBase.Items.Count
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ListIndex() As Integer
        Get
            Return MyBase.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            Try
                ' InsideListIndexSetter makes the overridden Text setter return early. Text
                ' updates made by the base class while it changes the selection therefore skip the
                ' Click and Change logic there.
                InsideListIndexSetter = True
                IgnoreChangeEvent = True
                MyBase.SelectedIndex = value
                ' When the control is hidden, the Text is copied from the selected item here
                ' through MyBase.Text, which goes straight to the base property and not through
                ' this class's override. With no selection, such as ListIndex = -1, the text is
                ' cleared.
                If Not MyBase.Visible Then
                    If MyBase.SelectedItem IsNot Nothing Then
                        MyBase.Text = VB6Support.FixNullString0(MyBase.SelectedItem)
                    Else
                        MyBase.Text = ""
                    End If
                End If
            Finally
                ' Both flags are reset in Finally, so an invalid index that makes SelectedIndex
                ' throw does not leave Text or Change suppressed.
                IgnoreChangeEvent = False
                InsideListIndexSetter = False
            End Try
        End Set
    End Property
    Private InsideListIndexSetter As Boolean

    Public Overloads Sub Clear()
        ' The flag suppresses Change for the text reset. Unlike the other list methods there is no
        ' Try/Finally here, so the flag stays set if Items.Clear throws.
        IgnoreChangeEvent = True
        MyBase.Items.Clear()
        Me.Text = ""
        m_NewIndex = -1
        IgnoreChangeEvent = False
    End Sub

    Public Sub AddItem(ByVal item As String, Optional ByVal index As Short = -1)
        Dim lbItem As New ListBoxItem
        ' The item text goes through Functions.FixNullString before it is stored.
        lbItem.Value = Functions.FixNullString(item)
        Try
            IgnoreChangeEvent = True
            If index < 0 Then
                ' Items.Add returns an Integer, but NewIndex is a Short, so the result is wrapped
                ' into the signed 16-bit range. For example, 40000 Mod 65536 = 40000, which is
                ' above 32767, so it becomes 40000 - 65536 = -25536; values up to 32767 pass
                ' through unchanged.
                Dim addItemResult As Integer = MyBase.Items.Add(lbItem) Mod &H10000
                If addItemResult > &H7FFF Then addItemResult -= &H10000
                m_NewIndex = CShort(addItemResult)
            Else
                ' An explicit index inserts before the existing item at that position. An index
                ' greater than the count makes Insert throw, and NewIndex then keeps its old
                ' value.
                MyBase.Items.Insert(index, lbItem)
                m_NewIndex = index
            End If
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub

    Public Sub RemoveItem(ByVal index As Short)
        Try
            IgnoreChangeEvent = True
            ' An out-of-range index makes RemoveAt throw. Finally still clears the flag, but the
            ' NewIndex reset after the Try block is then skipped.
            MyBase.Items.RemoveAt(index)
        Finally
            IgnoreChangeEvent = False
        End Try
        m_NewIndex = -1
    End Sub

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property [NewIndex]() As Short
        Get
            Return m_NewIndex
        End Get
    End Property
    ''' <summary>
    ''' -1 means no item was recently added. AddItem sets it, while Clear, RemoveItem and the
    ''' ItemDataValues setter reset it.
    ''' </summary>
    Private m_NewIndex As Short = -1

    Public Property [ItemData](ByVal index As Short) As Integer
        Get
            ' Unlike List, ItemData does not check the index, so an out-of-range index throws from
            ' the Items indexer.
            Return DirectCast(MyBase.Items(index), ListBoxItem).ItemData
        End Get
        Set(ByVal value As Integer)
            DirectCast(MyBase.Items(index), ListBoxItem).ItemData = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TopIndex() As Short
        Get
            ' While the control is hidden the getter returns 0 and the setter does nothing,
            ' without sending any window message.
            If Not MyBase.Visible Then Return 0
            Dim msg As Message = Nothing
            msg.HWnd = MyBase.Handle
            msg.Msg = &H15B
            ' The message goes straight to the default window procedure, and its result is taken
            ' as the index. It is then narrowed to Short by
            ' VB6Utils.GetConvertIndexIntegerToShort.
            MyBase.DefWndProc(msg)
            Return VB6Utils.GetConvertIndexIntegerToShort(msg.Result.ToInt32, True)
        End Get
        Set(ByVal value As Short)
            If Not MyBase.Visible Then Return
            Dim msg As Message = Nothing
            msg.HWnd = MyBase.Handle
            msg.Msg = &H15C
            msg.WParam = New IntPtr(value)
            MyBase.DefWndProc(msg)
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            value = VB6Support.FixNullString0(value)

            ' While ListIndex is being set, any text the base class pushes is dropped. Even so,
            ' VB6Support.FixNullString0 has already been applied to the value.
            If InsideListIndexSetter Then Return

            ' This branch runs only for a non-empty value that Functions.IsAnyOf does not match
            ' against the current text and that matches a list item ignoring case. For example,
            ' with items "Red" and "Blue" and the text empty, setting "red" enters this branch.
            If value <> "" AndAlso Not Functions.IsAnyOf(value, MyBase.Text) AndAlso ValueIsInList(value) Then
                ' VB6 doesn't fire the Click event if the new text coincides with an item.
                ' This check can be skipped for Enter events, since they can only set the
                ' value to an item in the list.
                Dim callerMethod As System.Reflection.MethodBase = New StackFrame(1).GetMethod()
                ' The method one frame up is checked. If it is declared on ComboBox, the base
                ' class set the text itself and Click is allowed. For any other caller, such as
                ' user code, IgnoreClickEvent is set so that the selection change that follows
                ' raises no Click.
                Dim fromDesigner As Boolean = _
                    Not (callerMethod IsNot Nothing AndAlso callerMethod.DeclaringType Is GetType(ComboBox))
                IgnoreClickEvent = fromDesigner
                ' Matching a list item also suppresses Change. OnTextChanged or
                ' OnSelectedIndexChanged resets the flag.
                IgnoreChangeEvent = True
            ElseIf IgnoreClickEvent AndAlso Me.Style = MSWLess.StyleComboConstants.wlDropdownList Then
                IgnoreClickEvent = False
            End If

            MyBase.Text = value
            ' A DropdownList only accepts text that matches an item. When the base Text does not
            ' equal the requested value afterwards, Functions.EqualStrings catches the mismatch
            ' and VB6Errors.ReadOnlyProperty is called.
            If Me.Style = MSWLess.StyleComboConstants.wlDropdownList AndAlso Not Functions.EqualStrings(MyBase.Text, value) Then
                ' In VB6, the Text property of a DropdownList is readonly, and accepts only
                ' values in the list. Any attempt to set a value not in list fails silently.
                VB6Errors.ReadOnlyProperty("'Text' property is readonly")
            End If
        End Set
    End Property

    Private Function ValueIsInList(ByVal value As String) As Boolean
        For Each lbItem As ListBoxItem In MyBase.Items
            ' The match ignores case, because the third argument of String.Compare is True. An
            ' empty list always returns False.
            If String.Compare(lbItem.Value, value, True) = 0 Then Return True
        Next
        Return False
    End Function

    Public Event Change As VB6EventHandler

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ' DataChanged is set on every text change, even a suppressed one, so the data binding sees
        ' any edit.
        Me.DataChanged = True
        ' DropdownList controls never raise Change from here. Their Text only changes through
        ' selection, which raises Click instead.
        If Not IgnoreChangeEvent AndAlso Me.Style <> MSWLess.StyleComboConstants.wlDropdownList Then
            VB6EventDispatcher.Raise(Me, "Change")
        End If
        ' Resetting here means each suppression covers only one TextChanged notification.
        IgnoreChangeEvent = False
    End Sub
    Private IgnoreChangeEvent As Boolean

    Public Event Click As VB6EventHandler

    ' necessary because .NET fires the SelectedIndexChanged event when
    ' a drop-down list is closed after selecting the same item, while
    ' VB6 just raises a Click event.
    Protected Overrides Sub OnDropDownClosed(ByVal e As System.EventArgs)
        MyBase.OnDropDownClosed(e)
        pendingClickEvent = True
    End Sub

    Public Event Scroll As VB6EventHandler

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        ' In VB, setting ListIndex won't fire a Change event
        IgnoreChangeEvent = True
        MyBase.OnSelectedIndexChanged(e)
        IgnoreChangeEvent = False

        ' IgnoreClickEvent is set by the Text setter when the new text matches an item. It
        ' suppresses exactly one Click and is consumed on the next line.
        If Not IgnoreClickEvent Then VB6EventDispatcher.Raise(Me, "Click")
        IgnoreClickEvent = False
        pendingClickEvent = False
        Me.DataChanged = True

        ' Every selection change also writes the new value to the bound data source, if one is
        ' attached.
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    Private Sub CheckScroll()
        ' saveTopIndex starts at 0. The Scroll event is raised only when the top index differs
        ' from the last value seen, so repeated scroll messages without movement raise nothing.
        If saveTopIndex <> TopIndex Then
            saveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    ''' <summary>
    ''' The list window is subclassed to receive its scroll and wheel messages, which are raised
    ''' through CallBackProc.
    ''' </summary>
    Private WithEvents ListBoxSubclasser As WindowSubclasser
    Private IgnoreClickEvent As Boolean
    Private pendingClickEvent As Boolean = False
    Private saveTopIndex As Integer = 0

    Private Sub SubclassListArea()
        ' find the handle of the list child window
        Dim listHWnd As IntPtr = APIWrappers.GetComboBoxListAreaHandle(Me.Handle)
        ' An existing subclasser for the same window is kept, so opening the list repeatedly does
        ' not stack subclassers.
        If ListBoxSubclasser IsNot Nothing Then
            ' check whether the previous subclass belongs to the same ListBox
            If ListBoxSubclasser.Handle.Equals(listHWnd) Then Exit Sub
            ' if not, release the subclasser so we can subclass the new listbox of the control
            ListBoxSubclasser.Dispose()
        End If

        ' create a new subclasser if a list box exists
        If listHWnd.Equals(IntPtr.Zero) Then Return
        ' No subclasser is created when there is no list window (a zero handle).
        ListBoxSubclasser = New WindowSubclasser(listHWnd)
    End Sub

    ''' <summary>
    ''' Only the two messages named below trigger a Scroll check. All other messages are ignored
    ''' here.
    ''' </summary>
    Private Sub ListBoxSubclasser_CallBackProc(ByRef m As System.Windows.Forms.Message) Handles ListBoxSubclasser.CallBackProc
        Select Case m.Msg
            Case &H115, &H20A
                ' WM_VSCROLL or WM_MOUSEWHEEL
                CheckScroll()
        End Select
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The subclasser is released before the base disposal destroys the window it is attached
        ' to.
        If ListBoxSubclasser IsNot Nothing Then ListBoxSubclasser.Dispose()
        MyBase.Dispose(disposing)
    End Sub


    Public Event DropDown As VB6EventHandler

    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        MyBase.OnDropDown(e)
        VB6EventDispatcher.Raise(Me, "DropDown")
        ' Subclassing happens after the DropDown event is raised, so the list window exists by
        ' this point.
        SubclassListArea()
    End Sub

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property SelLength() As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(ByVal value As Integer)
            MyBase.SelectionLength = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property SelStart() As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(ByVal value As Integer)
            MyBase.SelectionStart = value
            ' Setting SelStart collapses the selection to a caret at that position, so a SelLength
            ' set earlier does not carry over.
            MyBase.SelectionLength = 0
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property SelText() As String
        Get
            Return MyBase.SelectedText
        End Get
        Set(ByVal value As String)
            ' The text goes through Functions.FixNullString before it replaces the current
            ' selection.
            MyBase.SelectedText = Functions.FixNullString(value)
        End Set
    End Property


    Public Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The VB6 Validate event is raised through VB6Utils with the same CancelEventArgs, so a
        ' cancel made by the handler reaches the Windows Forms validation.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Left() As Single
        Get
            ' Positions are converted between pixels and VB6 units by VB6Utils. The third argument
            ' is False for Left and Top and True for Width and Height, and Move passes the same
            ' flags.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
                              Optional ByVal width As Single = Single.MinValue, _
                              Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an argument as omitted; that argument falls back to the current
        ' value in VB6 units before conversion.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four bounds are applied in one SetBounds call, so the control moves and resizes in a
        ' single step.
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' A new Font is built only when the name actually changes. It keeps the current size
            ' and style.
            If value <> FontName Then MyBase.Font = New System.Drawing.Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            ' The size is compared first so that setting the same size does not replace the Font
            ' object.
            If value <> FontSize Then MyBase.Font = New System.Drawing.Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            ' Each style flag is toggled through VB6Utils.SetVB6FontStyle, while the getters read
            ' the matching flag from the current Font.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Browsable(False)> _
    <DefaultValue(GetType(MSWLess.MousePointerConstants), "0")> _
    Public Overloads Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSWLess.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer and the stored icon before the field is
            ' updated. MouseIcon does the same with the stored pointer and the new icon.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault

    <Browsable(False)> _
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Overloads Property MouseIcon() As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Icon)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Icon

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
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
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Overloads Sub SetFocus()
        MyBase.Focus()
        ' After focusing, all text is selected.
        MyBase.SelectAll()
    End Sub

    Public Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
        ' GotFocus clears the flag that Enter sets, so a LostFocus that follows a completed Enter
        ' and GotFocus is raised normally.
        IgnoreLostFocus = False
    End Sub

    Public Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        ' LostFocus is swallowed once only when Enter has run without a later GotFocus or Leave.
        ' The flag is then cleared, so the next LostFocus is raised.
        If IgnoreLostFocus Then
            IgnoreLostFocus = False
        Else
            VB6EventDispatcher.Raise(Me, "LostFocus")
        End If
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        IgnoreLostFocus = True
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        IgnoreLostFocus = False
        MyBase.OnLeave(e)
    End Sub

    Private IgnoreLostFocus As Boolean


    <DefaultValue(False)> _
    <Category("Appearance")> <Localizable(True)> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overloads Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Obsolete("The DataBindings property isn't supported and always returns Nothing.", False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    <Browsable(False)> _
    Public ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property
    Private m_DataChanged As Boolean = False

    <Category("Data")> _
    <DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            m_DataField = VB6Support.FixNullString0(value)
            ' VB6Utils.SetDataField is called after the field is stored, so it sees the new value.
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' The getter creates a default VB6StdDataFormat on first use, so it never returns
            ' Nothing, even after Nothing is assigned.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            m_DataFormat = Value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat

    '============ BEGIN REAL DATA BINDING IMPLEMENTATION ================

    <DefaultValue("")> _
    <Category("Data")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = VB6Support.FixNullString0(value)
            ' DataMember and DataSource each recompute the real data source from both current
            ' values together with the m_RealDataSource field. Setting them in either order gives
            ' the same result.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    <DefaultValue(GetType(Object), Nothing)> _
    <Category("Data")> _
    <TypeConverter(GetType(DataSourceConverter))> _
    <Editor(GetType(DataSourceEditor), GetType(UITypeEditor))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataSource As Object = Nothing

    <DefaultValue("")> _
    <Browsable(False)> _
    Public Property DataFormatValues() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' The value returned by VB6Utils.SetDataFormatValues is what gets stored, not the raw
            ' input.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property
    Private m_RealDataSource As IVB6DataSource = Nothing

    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' The bound value is always the control's Text, whichever style is in use.
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            ' Setting Text can set DataChanged through OnTextChanged before a failure. The saved
            ' flag is restored in that case, so a failed load from the data source does not mark
            ' the control as edited.
            Dim saveDataChanged As Boolean = Me.DataChanged
            Try
                Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
            Catch ex As Exception
                Me.DataChanged = saveDataChanged
                ' Conversion or assignment errors are shown in a critical message box and not
                ' rethrown to the binding code.
                VB6Methods.MsgBox6(ex.Message, MsgBoxStyle.Critical, Nothing)
            End Try
        End Set
    End Property

    Private Sub BoundPropertyChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles Me.Leave
        If Me.RealDataSource IsNot Nothing Then
            Me.RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    '============ BEGIN STANDARD WHATSTHIS SUPPORT ================

    ' Use the HelpContext property to store the HTML help context value for this control.
    <DefaultValue(0)> <Category("Help")> <Localizable(True)> _
    Public Overloads Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <DefaultValue(0)> <Category("Help")> <Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    Public Overloads Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' The base help handling runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(hlpevent)
        End If
    End Sub

    '=========================================================================
    ' Nonstandard VB6 DragDrop support
    '=========================================================================

    <Category("Behavior")> <DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            ' The mode is stored by VB6Utils.SetOLEDragMode, which also receives Control_MouseMove
            ' to use for automatic drags; this setter does not assign the field itself.
            VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Me.Control_MouseMove)
        End Set
    End Property
    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> <Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, so Windows Forms delivers drag
            ' events to the overrides below.
            Me.AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no data, so an args object with no data and all effects allowed is
        ' built to pass through the same path as DragEnter and DragOver.
        Dim dea As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(dea, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, System.Windows.Forms.DataFormats.Text, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        ' Drops are ignored entirely at design time.
        If VB6Utils.IsDesignMode Then Return
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            If e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text, True) Then
                ' In automatic mode, dropped text replaces the current selection, or is inserted
                ' at the caret when nothing is selected. Data with no text format is ignored.
                Me.SelectedText = CStr(e.Data.GetData(System.Windows.Forms.DataFormats.Text, True))
            End If
        Else
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        ' A drag is offered only when some text is selected. Otherwise data and effects are left
        ' unchanged.
        If Me.SelectedText.Length > 0 Then
            data.SetData(Me.SelectedText, 1)
            effects = DragDropEffects.Copy Or DragDropEffects.Move
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        ' move the data off the source control
        If effects = DragDropEffects.Move Then Me.SelectedText = ""
    End Sub

#Region "VB6.DragIcon property added manually in order to allow serialization"

    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    <Category("DragDrop")> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As Bitmap = Nothing

#End Region


#Region "VB6.DragMode property"

    <Category("DragDrop")> <DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' The new mode is stored by VB6Utils.SetDragMode, which also receives
            ' Control_MouseMoveDD to use when dragging starts automatically.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Me.Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

#End Region


    '=========================================================================
    ' VB6.DragDrop supports
    '=========================================================================

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    '=========================================================================
    ' VB6 COMPATIBILITY FUNCTIONS
    '=========================================================================

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WLCombo
        ' Both conversions go through VB6Variant's generic helpers, so the VB6 Variant rules for
        ' objects apply in each direction.
        Return VB6Variant.ConvertToType(Of VB6WLCombo)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6WLCombo) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6WLCombo)(obj)
    End Operator

End Class
