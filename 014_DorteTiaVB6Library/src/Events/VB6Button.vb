' Presents a WinForms ToolStrip as VB6-style Buttons and ButtonMenus collections, with 1-based
' indices, keys and event dispatch. VB6Buttons.Add asks the parent toolbar for a ToolStripItem of
' the requested style, places it in the strip's Items, wraps it in a VB6Button, and then fills the
' lookup tables and hooks item events. Remove and Clear unhook events before the base collection
' drops the wrappers. VB6Button maps Value, MixedState, Image and geometry onto its item and owns
' a VB6ButtonMenus backed by a drop-down button's DropDownItems. Menu events are registered on the
' toolbar that owns the button.
Option Strict On
Option Explicit On

Imports System.Windows.Forms


Namespace Events

  ''' <summary>
  ''' Routes intercepted button events back to user handlers, as either a single control or a member
  ''' of a control array.
  ''' </summary>
  Public Class VB6ButtonEventDispatcher : Inherits VB6EventDispatcherBase

#Region " Delegates "

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal button As VB6Button)
    ''' <summary>
    ''' args(0) must be the VB6Button. A negative index selects the single-control handler; any
    ''' other index goes to ArrayEventHandler, which also receives the index. A handler whose type
    ''' does not match the chosen delegate fails the cast.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
      Dim button As VB6Button = CType(args(0), VB6Button)
      If index < 0 Then
        CType(handler, VB6ButtonEventHandler).Invoke(button)
      Else
        CType(handler, ArrayEventHandler).Invoke(index, button)
      End If
    End Sub

#End Region

    ''' <summary>
    ''' Forwards the event to the interceptor, which decides the index and then calls Dispatch.
    ''' </summary>
    Public Sub EventHandler(ByVal button As VB6Button)
      Me.Interceptor.DispatchEvent(button)
    End Sub
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal button As VB6Button)
      VB6Utils.DispatchEvent(sender, eventName, button)
    End Sub
  End Class

End Namespace


''' <summary>
''' The base collection is built with base index 1, so Item, Index and the Add/Insert positions are
''' 1-based.
''' </summary>
<VB6Object("MSComctlLib.Buttons", DefaultMember:="Item")> _
Public Class VB6Buttons
  Inherits VB6ControlItemCollectionBase(Of VB6Toolbar, VB6Button, ToolStripItemCollection, ToolStripItem)

#Region " Constructor "

  Friend Sub New(ByVal toolbar As VB6Toolbar)
    MyBase.New(toolbar, toolbar.ToolStrip.Items, 1)
  End Sub

#End Region

  ''' <summary>
  ''' An index of -1 appends the button. Any other index is 1-based. The image defaults to 0 and is
  ''' converted before use.
  ''' </summary>
  Public Overloads Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, _
            Optional ByVal text As String = Nothing, _
            Optional ByVal style As MSComctlLib.ButtonStyleConstants = MSComctlLib.ButtonStyleConstants.tbrDefault, _
            Optional ByVal image As Object = 0) As VB6Button
    OnAddItem(index, key)
    ' Assigns the toolbar's ImageList to itself, so its setter runs again before the new item is
    ' created.
    Me.ParentControl.ImageList = Me.ParentControl.ImageList
    image = VB6Utils.ConvertImageListIndex(image, True)
    ' The item's concrete ToolStripItem type is chosen here from style. Setting Style later does
    ' not replace the item.
    Dim item As ToolStripItem = Me.ParentControl.CreateToolStripItem(style)
    If index = -1 Then
      MyBase.Collection.Add(item)
    Else
      ' Converts the 1-based position to the strip's 0-based one: Add(3) inserts at strip position
      ' 2.
      MyBase.Collection.Insert(index - Me.BaseIndex, item)
    End If
    Dim button As New VB6Button(item, Me)
    ' Caption and Key are set only when supplied. Key goes through ChangeItemKey, so the key is
    ' stored as the collection returns it.
    If text IsNot Nothing Then button.Caption = text
    If key IsNot Nothing Then button.Key = key
    ' A Nothing image is skipped, so the item keeps no image.
    If image IsNot Nothing Then
      button.Image = image
    End If
    button.Style = style
    ' Bottom alignment stacks the image above centred text. Every other alignment places the text
    ' to the right of the image.
    If Me.ParentControl.TextAlignment = MSComctlLib.ToolbarTextAlignConstants.tbrTextAlignBottom Then
      item.TextImageRelation = TextImageRelation.ImageAboveText
      item.TextAlign = Drawing.ContentAlignment.BottomCenter
    Else
      item.TextImageRelation = TextImageRelation.ImageBeforeText
      item.TextAlign = Drawing.ContentAlignment.MiddleRight
    End If
    If style <> MSComctlLib.ButtonStyleConstants.tbrSeparator Then
      ' Else we get an ArgumentException...
      item.Width = VB6Utils.ToPixelX(Me.ParentControl, Me.ParentControl.ButtonWidth, True)
    End If
    ' Receives the caller's index (-1 or 1-based), and runs only after the item is already in the
    ' strip.
    UpdateTables(index, item, button)
    If Me.ParentControl.ImageList IsNot Nothing Then
      If Me.ParentControl.ImageList.UseMaskColor Then
        item.ImageTransparentColor = Me.ParentControl.ImageList.MaskColor
      End If
    End If
    ' Hooked last, so the handlers see a fully configured button.
    Me.ParentControl.RegisterItemEvents(button, True)
    Return button
  End Function
  ''' <summary>
  ''' Wraps an item that is already in the strip: it is neither inserted nor styled, and its caption
  ''' is not set. The wrapper is appended to the tables.
  ''' </summary>
  Friend Overloads Function Add(ByVal item As ToolStripItem) As VB6Button
    Dim button As New VB6Button(item, Me)
    UpdateTables(-1, item, button)
    If Me.ParentControl.ImageList IsNot Nothing Then
      If Me.ParentControl.ImageList.UseMaskColor Then
        item.ImageTransparentColor = Me.ParentControl.ImageList.MaskColor
      End If
    End If
    Me.ParentControl.RegisterItemEvents(button, True)
    Return button
  End Function
  ''' <summary>
  ''' Every wrapper's events are unhooked while the wrappers are still listed, because the base
  ''' Clear removes them.
  ''' </summary>
  Public Overrides Sub Clear()
    For Each button As VB6Button In Me.ItemList
      Me.ParentControl.RegisterItemEvents(button, False)
    Next
    MyBase.Clear()
  End Sub
  Public Overrides Sub Remove(ByVal indexOrKey As Object)
    ' The button is looked up before the base Remove runs, while indexOrKey still resolves to it.
    Dim button As VB6Button = MyBase.FindItem(indexOrKey, False)
    Me.ParentControl.RegisterItemEvents(button, False)
    MyBase.Remove(indexOrKey)
  End Sub

  ''' <summary>
  ''' Maps a strip item back to its wrapper. An item not in ItemTable yields Nothing.
  ''' </summary>
  Friend Function GetButtonFromToolStripItem(ByVal item As ToolStripItem) As VB6Button
    Dim button As VB6Button = Nothing
    Me.ItemTable.TryGetValue(item, button)
    Return button
  End Function

  ' Implicit conversion
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Buttons
    Return VB6Variant.ConvertToType(Of VB6Buttons)(var)
  End Operator
  Public Shared Widening Operator CType(ByVal obj As VB6Buttons) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6Buttons)(obj)
  End Operator

End Class


''' <summary>
''' Wraps one ToolStripItem as a VB6 toolbar button.
''' </summary>
<VB6Object("MSComctlLib.Button", DefaultMember:="Caption", IgnoreMembers:="NumButtonMenus|ToolTipText", _
            DefaultPropertyValues:="ForeColor=&H80000012")>
Public Class VB6Button
  Inherits VB6ControlItemBase(Of VB6Buttons, ToolStripItem)

#Region " Constructor "

  Friend Sub New(item As ToolStripItem, collection As VB6Buttons)
    MyBase.New(item, collection)
    ' Only an item whose exact type is ToolStripDropDownButton gets its menus eagerly. Other
    ' buttons create them lazily in ButtonMenus.
    If item.GetType Is GetType(ToolStripDropDownButton) Then
      m_ButtonMenus = New VB6ButtonMenus(Me)
    End If
    item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
  End Sub

#End Region

#Region " Key/Index "

  Private m_Key As String = ""
  Public Overrides Property Key() As String
    Get
      Return m_Key
    End Get
    Set(ByVal value As String)
      ' Stores whatever ChangeItemKey returns, rather than the raw value.
      m_Key = MyBase.Collection.ChangeItemKey(Me, value)
    End Set
  End Property
  Public Overrides ReadOnly Property Index() As Short
    Get
      ' Recomputed from the collection on each read, so it follows inserts and removals.
      Return MyBase.Collection.GetItemIndex(Me)
    End Get
  End Property

#End Region

#Region " Style / Value "

  ''' <summary>
  ''' Only recorded here. Value's group logic and ButtonMenus.Add read it, but the item's type stays
  ''' as Add created it.
  ''' </summary>
  Private m_Style As MSComctlLib.ButtonStyleConstants
  Public Property Style() As MSComctlLib.ButtonStyleConstants
    Get
      Return m_Style
    End Get
    Set(ByVal value As MSComctlLib.ButtonStyleConstants)
      m_Style = value
    End Set
  End Property
  Public Property Value() As MSComctlLib.ValueConstants
    Get 'Style = tbrCheck, tbrCheckGroup
      ' An item that is not a ToolStripButton always reads as tbrUnpressed.
      Dim button As ToolStripButton = TryCast(Me.Object, ToolStripButton)
      Dim checked As Integer = If((button IsNot Nothing AndAlso button.Checked), 1, 0)
      Return Functions.IIF(Of MSComctlLib.ValueConstants)(checked <> 0, MSComctlLib.ValueConstants.tbrPressed, MSComctlLib.ValueConstants.tbrUnpressed)
    End Get
    Set(ByVal value As MSComctlLib.ValueConstants)
      Dim button As ToolStripButton = TryCast(Me.Object, ToolStripButton)
      ' Setting the value on an item that is not a ToolStripButton is silently ignored.
      If button Is Nothing Then Return
      button.Checked = value = MSComctlLib.ValueConstants.tbrPressed
      ' Pressing a tbrButtonGroup button releases its contiguous group neighbours, scanning left
      ' and then right until a button of another style. If buttons 2–5 form a group, pressing 4
      ' releases 3 and 2, stops at 1, then releases 5. Releasing does not re-enter this branch,
      ' because only tbrPressed triggers it.
      If Me.Style = MSComctlLib.ButtonStyleConstants.tbrButtonGroup AndAlso value = MSComctlLib.ValueConstants.tbrPressed Then
        Dim buttont As VB6Button
        For i As Integer = Me.Index - 1 To 1 Step -1
          buttont = Me.Collection(i)
          If buttont.Style <> MSComctlLib.ButtonStyleConstants.tbrButtonGroup Then Exit For
          buttont.Value = MSComctlLib.ValueConstants.tbrUnpressed
        Next
        For i As Integer = Me.Index + 1 To Me.Collection.Count
          buttont = Me.Collection(i)
          If buttont.Style <> MSComctlLib.ButtonStyleConstants.tbrButtonGroup Then Exit For
          buttont.Value = MSComctlLib.ValueConstants.tbrUnpressed
        Next
      End If
    End Set
  End Property

#End Region

#Region " Text/Description/Key/Tooltiptext"

  Public Property Caption() As String
    Get
      Return Me.Object.Text
    End Get
    Set(ByVal value As String)
      ' The value passes through FixNullString0 before it reaches the item's Text.
      Me.Object.Text = VB6Support.FixNullString0(value)
    End Set
  End Property
  ''' <summary>
  ''' Held only by this wrapper. Nothing in the item uses it.
  ''' </summary>
  Private m_Description As String = ""
  Public Property Description() As String
    Get
      Return m_Description
    End Get
    Set(ByVal value As String)
      m_Description = value
    End Set
  End Property

#End Region

#Region " Enabled / Visible / Left / Top / Width / Height "

  Public Property Enabled() As Boolean
    Get
      Return Me.Object.Enabled
    End Get
    Set(ByVal value As Boolean)
      Me.Object.Enabled = value
    End Set
  End Property
  Public Property MixedState() As Boolean
    Get
      Dim button As ToolStripButton = TryCast(Me.Object, ToolStripButton)
      ' True only for a ToolStripButton whose CheckState is Indeterminate.
      If button IsNot Nothing AndAlso button.CheckState = CheckState.Indeterminate Then Return True
      Return False
    End Get
    Set(ByVal value As Boolean)
      Dim button As ToolStripButton = TryCast(Me.Object, ToolStripButton)
      If button IsNot Nothing Then
        If value Then
          button.CheckState = CheckState.Indeterminate
        Else
          ' Clearing mixed state restores Checked or Unchecked from the button's Checked flag.
          button.CheckState = Functions.IIF(button.Checked, CheckState.Checked, CheckState.Unchecked)
        End If
      End If
    End Set
  End Property
  Public Shadows Property Tag() As Object
    Get
      Return Me.Object.Tag
    End Get
    Set(ByVal value As Object)
      Me.Object.Tag = value
    End Set
  End Property
  Public Shadows Property ToolTipText() As String
    Get
      Return Me.Object.ToolTipText
    End Get
    Set(ByVal value As String)
      Me.Object.ToolTipText = value
    End Set
  End Property
  Public Shadows Property Visible() As Boolean
    Get
      Return Me.Object.Visible
    End Get
    Set(ByVal value As Boolean)
      Me.Object.Visible = value
    End Set
  End Property
  ''' <summary>
  ''' Adds up the converted Width of every earlier button. For index 3 that is Width(1) + Width(2).
  ''' Writing the property raises the read-only error.
  ''' </summary>
  Public Shadows Property Left() As Single
    Get
      Dim result As Single = 0
      For i As Integer = 1 To Me.Index - 1
        result += Me.Collection.Item(i).Width
      Next
      Return result
    End Get
    Set(ByVal value As Single)
      VB6Errors.ReadOnlyProperty(Nothing)
    End Set
  End Property
  Public Shadows Property Top() As Single
    Get
      ' Returns a fixed value whatever the button's position, and assignment raises the read-only
      ' error.
      Return 30.04735F
    End Get
    Set(value As Single)
      VB6Errors.ReadOnlyProperty(Nothing)
    End Set
  End Property
  Public ReadOnly Property Width() As Single
    Get
      ' Converts the item's pixel width into the toolbar's units. Height below does the same
      ' vertically.
      Return VB6Utils.FromPixelX(Me.Collection.ParentControl, Me.Object.Width, True)
    End Get
  End Property
  Public ReadOnly Property Height() As Single
    Get
      Return VB6Utils.FromPixelY(Me.Collection.ParentControl, Me.Object.Height, True, False)
    End Get
  End Property

#End Region

#Region " ImageIndex/ImageKey/ButtonMenus "

  Public Property Image() As Object
    Get
      ' The item's 0-based ImageIndex is reported as 1-based: ImageIndex 0 reads as 1. With no
      ' index set, the key is returned instead.
      If Me.Object.ImageIndex >= 0 Then
        Return Me.Object.ImageIndex + 1 'Companion index
      Else
        Return Me.Object.ImageKey
      End If
    End Get
    Set(ByVal value As Object)
      ' The value is checked against the toolbar's ImageList, except while the toolbar is
      ' initializing. A string sets ImageKey. A number sets ImageIndex one lower, so 1 becomes 0
      ' and 0 becomes -1.
      VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.ImageList, value, Not Me.Collection.ParentControl.ObjectIsInitializing)
      If TypeOf value Is String Then
        Me.Object.ImageKey = CStr(value)
      Else
        Me.Object.ImageIndex = CInt(value) - 1 'Companion index 
      End If
    End Set
  End Property
  Public Property ImageKey() As String
    Get
      Return Me.Object.ImageKey
    End Get
    Set(ByVal value As String)
      Me.Object.ImageKey = value
    End Set
  End Property
  Private m_ButtonMenus As VB6ButtonMenus
  ''' <summary>
  ''' Created on first use when the constructor did not create it. For a button that is not a
  ''' drop-down, the backing item collection is Nothing.
  ''' </summary>
  Public ReadOnly Property ButtonMenus() As VB6ButtonMenus
    Get
      If m_ButtonMenus Is Nothing Then
        m_ButtonMenus = New VB6ButtonMenus(Me)
      End If
      Return m_ButtonMenus
    End Get
  End Property

#End Region

  ' Implicit conversion
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Button
    Return VB6Variant.ConvertToType(Of VB6Button)(var)
  End Operator
  Public Shared Widening Operator CType(ByVal obj As VB6Button) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6Button)(obj)
  End Operator


End Class


''' <summary>
''' Menu entries of one drop-down button, with 1-based positions.
''' </summary>
<VB6Object("MSComctlLib.ButtonMenus", DefaultMember:="Item")> _
Public Class VB6ButtonMenus
  Inherits VB6ControlItemCollectionBase(Of VB6Button, VB6ButtonMenu, ToolStripItemCollection, ToolStripMenuItem)


  Friend Sub New(ByVal control As VB6Button)
    MyBase.New(control, GetObjectDropDownItems(control.Object), 1)
  End Sub
  ''' <summary>
  ''' Returns Nothing for any item that is not a ToolStripDropDownButton.
  ''' </summary>
  Private Shared Function GetObjectDropDownItems(ByVal obj As Object) As ToolStripItemCollection
    Dim dropdownbutton As ToolStripDropDownButton = TryCast(obj, ToolStripDropDownButton)
    If dropdownbutton IsNot Nothing Then
      Return dropdownbutton.DropDownItems
    Else
      Return Nothing
    End If
  End Function

#Region " Members "

  Public Overloads Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, _
            Optional ByVal text As String = Nothing) As VB6ButtonMenu
    ' Tests the recorded Style, not the item's type, and throws for any style other than
    ' tbrDropdown.
    If Me.ParentControl.Style <> MSComctlLib.ButtonStyleConstants.tbrDropdown Then Throw New ArgumentException("Parent element isn't a dropdown button")
    OnAddItem(index, key)
    Dim item As New ToolStripMenuItem()
    If index = -1 Then
      MyBase.Collection.Add(item)
    Else
      ' Converts the 1-based position as in VB6Buttons.Add: Add(2) inserts at position 1 of
      ' DropDownItems.
      MyBase.Collection.Insert(index - Me.BaseIndex, item)
    End If
    Dim menu As New VB6ButtonMenu(item, Me)
    If text IsNot Nothing Then menu.Text = text
    If key IsNot Nothing Then menu.Key = key
    UpdateTables(index, item, menu)
    ' Menu events are hooked on the toolbar that owns the button, reached through the button's
    ' collection.
    Me.ParentControl.Collection.ParentControl.RegisterItemEvents(menu, True)
    Return menu
  End Function
  ''' <summary>
  ''' Wraps an entry already in DropDownItems, without inserting it, and appends it to the tables.
  ''' </summary>
  Friend Overloads Sub Add(ByVal item As ToolStripMenuItem)
    Dim menu As New VB6ButtonMenu(item, Me)
    UpdateTables(-1, item, menu)
    Me.ParentControl.Collection.ParentControl.RegisterItemEvents(menu, True)
  End Sub
  Public Overrides Sub Clear()
    ' Each menu's events are unhooked on the toolbar before the base Clear drops the wrappers.
    For Each buttonmenu As VB6ButtonMenu In Me.ItemList
      Me.ParentControl.Collection.ParentControl.RegisterItemEvents(buttonmenu, False)
    Next
    MyBase.Clear()
  End Sub
  Public Overrides Sub Remove(ByVal indexOrKey As Object)
    ' The entry is found before the base Remove runs, so its events can still be unhooked.
    Dim buttonmenu As VB6ButtonMenu = MyBase.FindItem(indexOrKey, False)
    Me.ParentControl.Collection.ParentControl.RegisterItemEvents(buttonmenu, False)
    MyBase.Remove(indexOrKey)
  End Sub

#End Region


  ' Implicit conversion
  Public Shared Widening Operator CType(var As VB6Variant) As VB6ButtonMenus
    Return VB6Variant.ConvertToType(Of VB6ButtonMenus)(var)
  End Operator
  Public Shared Widening Operator CType(obj As VB6ButtonMenus) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6ButtonMenus)(obj)
  End Operator

End Class


''' <summary>
''' Wraps one ToolStripMenuItem of a drop-down button.
''' </summary>
<VB6Object("MSComctlLib.ButtonMenu", DefaultMember:="Text")> _
Public Class VB6ButtonMenu
  Inherits VB6ControlItemBase(Of VB6ButtonMenus, ToolStripMenuItem)

  Friend Sub New(item As ToolStripMenuItem, collection As VB6ButtonMenus)
    MyBase.New(item, collection)
    item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
  End Sub

#Region " Index/Key "

  Private m_Key As String = ""
  Public Overrides Property Key() As String
    Get
      Return m_Key
    End Get
    Set(ByVal value As String)
      ' Stores whatever ChangeItemKey returns, as Button.Key does.
      m_Key = MyBase.Collection.ChangeItemKey(Me, value)
    End Set
  End Property
  Public Overrides ReadOnly Property Index() As Short
    Get
      Return MyBase.Collection.GetItemIndex(Me)
    End Get
  End Property

#End Region

#Region " Text / Tag "

  Public Shadows Property Text() As String
    Get
      Return Me.Object.Text
    End Get
    Set(value As String)
      ' Uses FixNullString, whereas Button.Caption uses FixNullString0.
      Me.Object.Text = Functions.FixNullString(value)
    End Set
  End Property
  Public Shadows Property Tag() As Object
    Get
      Return Me.Object.Tag
    End Get
    Set(value As Object)
      Me.Object.Tag = value
    End Set
  End Property

#End Region


  Public Shadows Property Enabled() As Boolean
    Get
      Return Me.Object.Enabled
    End Get
    Set(ByVal value As Boolean)
      Me.Object.Enabled = value
    End Set
  End Property
  Public Shadows Property Visible() As Boolean
    Get
      ' Maps to Available, because ToolStripItem.Visible reads false whenever the drop-down is
      ' closed.
      Return Me.Object.Available
    End Get
    Set(ByVal value As Boolean)
      Me.Object.Available = value
    End Set
  End Property
  ''' <summary>
  ''' The button whose drop-down holds this menu entry.
  ''' </summary>
  Public ReadOnly Property Parent() As VB6Button
    Get
      Return Me.Collection.ParentControl
    End Get
  End Property

  ' Implicit conversion
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ButtonMenu
    Return VB6Variant.ConvertToType(Of VB6ButtonMenu)(var)
  End Operator
  Public Shared Widening Operator CType(ByVal obj As VB6ButtonMenu) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6ButtonMenu)(obj)
  End Operator

End Class
