Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


#Region "VB6ControlArray"

'''<summary>Defines a control array.</summary>
'''<seealso cref="VB6ControlCollection"/>
Public Class VB6ControlArray(Of T As IVB6Component)
    Implements IEnumerable(Of T)

    ''' <summary>
    ''' Keyed by Short index, so enumeration, LBound and UBound follow index order rather than
    ''' load order. Indices outside the Short range fail in CShort with an OverflowException.
    ''' </summary>
    Protected Controls As New SortedDictionary(Of Short, T)          ' the controls IN THIS CONTROL ARRAY
    ''' <summary>
    ''' Holds the indices passed to the constructor. Unload refuses any of them, so only
    ''' elements created by Load can be removed.
    ''' </summary>
    Protected DesignTimeControlIndices As New List(Of Short)         ' to track (and reject unload events)
    ''' <summary>
    ''' This is the template for Load. New elements copy its properties, and its parent, owner
    ''' or shape container decides where they go.
    ''' </summary>
    Protected FirstElement As T                                      ' (index 0 or LBound)
    Private m_Parent As Object

    ' used to initialize the control array (constructor) and to load new controls
    Public Sub New(ParamArray items() As T)
        For Each comp In items
            Me.Controls.Add(comp.Index, comp)
            Me.DesignTimeControlIndices.Add(comp.Index)                   ' add index to list of control loaded at design time
            RegisterEvents(comp)
        Next
        ' LBound returns the smallest key, so FirstElement is the lowest-indexed control and
        ' not necessarily items(0). With no items, LBound fails on an empty key array.
        Me.FirstElement = Me.Controls(Me.LBound())                       ' get the first control
        Me.m_Name = VB6Utils.GetControlName(Me.FirstElement)             ' get its name
    End Sub


    Public ReadOnly Property Parent As Object
        Get
            ' This is read from the first element at each call, so it follows that element if
            ' it moves.
            Return Me.FirstElement.Parent
        End Get
    End Property

    Private m_Name As String                                                            ' the array's name (without index), which -- inexplicably! -- can be differente that the names of the embedded cotntrols!
    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal aStringValue As String)
            Me.m_Name = aStringValue
        End Set
    End Property

    '''<summary>Gets the number of controls in this control array.</summary>
    Public ReadOnly Property Count() As Short
        Get
            Return CShort(Me.Controls.Count)
        End Get
    End Property

    '''<summary>Gets the control with the specified index.</summary>
    Public Overloads Function Item(ByVal index As Integer) As T
        Dim ctrl As T = Nothing
        ' CShort overflows for indices outside -32768 to 32767. A missing index raises VB
        ' error 340.
        If Me.Controls.TryGetValue(CShort(index), ctrl) Then Return ctrl

        ' throw an exception (VB6 style) if the control at this specific index doesn't exist
        Err.Raise(340, Nothing, $"Control array element '{index}' doesn't exist")
        ' This line is reached only if Err.Raise does not throw.
        Return Nothing
    End Function

    '''<summary>Gets the control with the specified index.</summary>
    Public Overloads Function Item(ByVal index As Object) As T
        ' The Object index is converted to Short and then widened to the Integer overload. A
        ' non-numeric string throws InvalidCastException.
        Return Item(CShort(index))
    End Function

    '''<summary>Gets the control with the specified index.</summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Default Public ReadOnly Property _Default(ByVal index As Integer) As T
        Get
            Return Item(index)
        End Get
    End Property

    '''<summary>Gets the control with the specified index.</summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Default Public ReadOnly Property _Default(ByVal index As Object) As T
        Get
            Return Item(CShort(index))
        End Get
    End Property


#Region "IEnumerable(Of T) Members"

    ''' <summary>
    ''' Keys come out of the SortedDictionary in ascending order. For indices {2, 5, 9}, LBound
    ''' is 2 and UBound is 9. Each call copies all keys.
    ''' </summary>
    Public Function LBound() As Short
        Dim keys(Me.Controls.Count - 1) As Short
        Me.Controls.Keys.CopyTo(keys, 0)
        Return keys(0)
    End Function

    Public Function UBound() As Short
        Dim keys(Me.Controls.Count - 1) As Short
        Me.Controls.Keys.CopyTo(keys, 0)
        Return keys(keys.Length - 1)
    End Function

    '''<summary>Gets an enumerator that iterates through the list (in the form of a list of controls).</summary>
    Public Function GetEnumerator2() As IEnumerator
        Return Me.GetEnumerator
    End Function
    Private Function GetEnumerator4() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.GetEnumerator2
    End Function

    '''<summary>Gets an enumerator that iterates through the list (in the form of a list of controls).</summary>
    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return Me.Controls.Values.GetEnumerator()
    End Function

#End Region

    '''<summary>Loads a new control in this control array.</summary>
    Public Sub Load(ByVal index As Integer)
        ' Error 360 applies to any used index, including design-time ones.
        If Me.Controls.ContainsKey(CShort(index)) Then Err.Raise(360, Nothing, "Object already loaded")       ' guard code
        Dim thisComp As T

        ' if the component is a container sharing the parent's ComponentsNET collection...
        Dim ctor = GetType(T).GetConstructor({GetType(IContainer)})              ' detect container (contains IContainer constructor)
        If ctor IsNot Nothing Then

            ' create a new instance of the specific control ()
            Dim parentContainer = VB6Utils.GetComponentContainer(Me.FirstElement)
            thisComp = CType(Activator.CreateInstance(GetType(T), parentContainer.ComponentsNET), T)

        Else

            ' create a new instance of the specific control ()
            ctor = GetType(T).GetConstructor(New Type() {})
            ' Only a parameterless constructor is accepted here.
            If ctor Is Nothing Then Throw New Exception("Unable to find the constructor")
            thisComp = CType(Activator.CreateInstance(GetType(T)), T)

        End If
        ' Name format is the array name plus the index padded to three digits: "Command1" with
        ' index 7 gives "Command1_007", and -5 gives "Command1_-005".
        ' VB6ControlCollection.Item(name, index) strips the last four characters to match
        ' these names.
        thisComp.Name = $"{Me.Name}_{index:000}"                       ' assign it the same name of this control array plus the index
        ' The element is registered before properties are copied. If a later step throws, the
        ' element stays in the array under this index.
        Me.Controls.Add(CShort(index), thisComp)                       ' add it to the control array
        RegisterEvents(thisComp)                                   ' register its events within the control array

        ' Property copying and the move into a parent happen between BeginInit and EndInit on
        ' ISupportInitialize components.
        If TypeOf thisComp Is ISupportInitialize Then CType(thisComp, ISupportInitialize).BeginInit()

        ' special code for menu
        If TypeOf Me.FirstElement Is VB6Menu Then
            Dim currentMenu = TryCast(Me.FirstElement, VB6Menu)
            Dim newMenu = TryCast(thisComp, ToolStripMenuItem)
            Dim lastMenuItemIndex As Integer = -1

            ' check which DropDown must receive this item
            Dim dropdown = currentMenu.Owner
            ' If the first element has no Owner but is shown through a separator, the
            ' separator's dropdown receives the new item.
            If dropdown Is Nothing AndAlso currentMenu.Separator IsNot Nothing Then
                dropdown = currentMenu.Separator.Owner
            End If

            ' search for the last menu index of this array element
            For i As Integer = 0 To dropdown.Items.Count - 1
                Dim toolItem = dropdown.Items(i)
                Dim itemAsMenu = TryCast(toolItem, VB6Menu)
                ' An element shown as a separator is a ToolStripSeparator whose Tag holds the
                ' VB6Menu, so it still counts as a member of this array.
                If TypeOf toolItem Is ToolStripSeparator Then itemAsMenu = TryCast(toolItem.Tag, VB6Menu)
                If itemAsMenu Is Nothing OrElse Not Functions.EqualStrings(VB6Utils.GetControlName(itemAsMenu), Me.Name) Then
                    ' this item doesn't belong to this array (we've already found the item!)
                    If lastMenuItemIndex >= 0 Then Exit For
                ElseIf itemAsMenu.Index > index Then
                    ' we've found the first menu with a greater control index
                    Exit For
                Else
                    ' save the index of this menu item
                    lastMenuItemIndex = i
                End If
            Next
            If lastMenuItemIndex >= 0 Then
                dropdown.Items.Insert(lastMenuItemIndex + 1, newMenu)
            Else
                ' No element of this array was found in the dropdown, so append at the end.
                dropdown.Items.Add(newMenu)
            End If

            VB6Utils.CopyProperties(Me.FirstElement, thisComp, "*nonbrowsable*")

        Else

            ' special code for MSComm
            Dim copier = TryCast(thisComp, IVB6CopyProperties)
            If copier IsNot Nothing Then
                copier.CopyFrom(Me.FirstElement)                         ' copy structural properties to the first array element
            Else
                VB6Utils.CopyProperties(Me.FirstElement, thisComp, "*nonbrowsable*")      ' copy properties from the first array element
            End If

            ' if the component is a control, add it to the parent's Controls collection
            If TypeOf thisComp Is Control Then
                Dim newControl = TryCast(thisComp, Control)
                Dim parentControl = TryCast(Me.FirstElement, Control)
                ' The new control joins the first element's parent. Here the first element
                ' must be a Control with a parent.
                parentControl.Parent.Controls.Add(newControl)                           ' add new control to parent's Controls collection

                ' if the component is a PowerPacks shape, add it to the parent's Shapes collection
            ElseIf Functions.IsDefinedInCAPowerPack(Me.FirstElement.GetType.FullName) Then
                LoadControlPP(thisComp)
            End If
            ' Loaded elements start hidden, as in VB6. The caller must set Visible to show
            ' them.
            Functions.SetProperty(thisComp, "Visible", False)

            ' Containers copy ScaleWidth and ScaleHeight from the first element, or 0 when it
            ' cannot be read.
            If TypeOf Me.FirstElement Is IVB6ControlContainer Then
                Functions.SetProperty(thisComp, "ScaleWidth", Functions.GetProperty(Me.FirstElement, "ScaleWidth", 0.0F))
                Functions.SetProperty(thisComp, "ScaleHeight", Functions.GetProperty(Me.FirstElement, "ScaleHeight", 0.0F))
            End If

        End If

        If TypeOf thisComp Is ISupportInitialize Then CType(thisComp, ISupportInitialize).EndInit()

        ' check if this is a lightweight control (we need to force a repaint)
        Dim lwc = TryCast(thisComp, VB6LightweightControl)
        If TypeOf thisComp Is VB6LightweightControl Then
            ' Me.Parent must implement IVB6ComponentContainer, or this CType throws.
            Dim container = CType(Me.Parent, IVB6ComponentContainer)
            container.LightweightControls = Nothing         ' triggers repainting
            container.Invalidate()
        End If

    End Sub

    ' called by Load to add a shape to the parent container's Shapes collection
    Private Sub LoadControlPP(ByVal thisComp As Object)
        ' A shape is added only when the first element sits in a shape container. Otherwise
        ' Load leaves it outside any container without an error.
        Dim shape = TryCast(Me.FirstElement, PowerPacks.Shape)
        If shape Is Nothing Then Exit Sub
        Dim container = shape.Parent
        If container Is Nothing Then Exit Sub
        container.Shapes.Add(TryCast(thisComp, PowerPacks.Shape))
    End Sub

    '''<summary>Unloads the specified control in this control array.</summary>
    Public Sub Unload(ByVal index As Integer)
        ' Item raises error 340 for a missing index before the design-time check runs.
        Dim thisComp = Me.Item(index)

        ' raise an exception if the control was loaded at design time
        If Me.DesignTimeControlIndices.Contains(CShort(index)) Then
            Err.Raise(362, Nothing, "Can't unload controls loaded at design time")
        End If
        ' The element leaves the array before it is detached from its parent, menu or
        ' container.
        Me.Controls.Remove(CShort(index))                  ' remove the control from this array
        UnregisterEvents(thisComp)

        If TypeOf thisComp Is Control Then
            Dim ctrl = CType(CObj(thisComp), Control)
            ctrl.Parent.Controls.Remove(ctrl)                              ' remove the control from the parent's Controls collection
            ' The form is refreshed only when the removed control had children.
            If ctrl.HasChildren Then
                Dim form = ctrl.FindForm
                If form IsNot Nothing Then form.Refresh()
            End If
            ctrl.Dispose()

        ElseIf TypeOf thisComp Is VB6Menu Then
            Dim menu = CType(CObj(thisComp), VB6Menu)
            If menu.Separator IsNot Nothing Then
                ' An element shown as a separator is removed through the separator's owner,
                ' not through the menu item.
                menu.Separator.Owner.Items.Remove(menu.Separator)          ' remove the single menu separator
            Else
                menu.Owner.Items.Remove(menu)                              ' remove the menu item from the parent's Controls collection
            End If

        ElseIf Functions.IsDefinedInCAPowerPack(TryCast(thisComp, Component).GetType.FullName) Then
            UnloadControlPP(thisComp)

        Else
            ' support MSComm & Co.
            Dim comp = TryCast(thisComp, Component)
            Dim thisCompCAV6 = TryCast(thisComp, IVB6HasParentForm)
            ' Exceptions from Container.Remove are swallowed, so the unload still continues.
            Try
                If comp.Container IsNot Nothing Then comp.Container.Remove(comp)
            Catch ex As Exception
                ' not hosted by a Window Forms
            End Try

            ' remove lightweight control from parent form and repaint it
            Dim lwc = TryCast(thisComp, VB6LightweightControl)
            ' A lightweight control is removed from both form collections before the form
            ' repaints, so it is not drawn again.
            If lwc IsNot Nothing AndAlso thisCompCAV6 IsNot Nothing AndAlso thisCompCAV6.ParentForm IsNot Nothing Then
                thisCompCAV6.ParentForm.LightweightControls.Remove(lwc)
                thisCompCAV6.ParentForm.Components6.Remove(lwc)
                thisCompCAV6.ParentForm.Invalidate()
            End If
            ' The back-reference is cleared for every IVB6HasParentForm component, lightweight
            ' or not.
            If thisCompCAV6 IsNot Nothing Then thisCompCAV6.ParentForm = Nothing
        End If

    End Sub

    ' called by Unload to remove a shape from the parent container's Shapes collection
    Private Sub UnloadControlPP(ByVal thisComp As Object)
        Dim shape = TryCast(Me.FirstElement, PowerPacks.Shape)
        If shape Is Nothing Then Exit Sub
        Dim container = shape.Parent
        If container Is Nothing Then Exit Sub
        container.Shapes.Remove(TryCast(thisComp, PowerPacks.Shape))
    End Sub

    Public Function Contains(control As T) As Boolean
        ' A negative Index means the control belongs to no array. A different object stored
        ' under the same index also returns False.
        If control.Index >= 0 Then
            Dim ctrl2 As T = Nothing
            If Me.Controls.TryGetValue(control.Index, ctrl2) AndAlso ctrl2.Equals(control) Then
                Return True
            End If
        End If
        Return False
    End Function


#Region "Events"

    '''<summary>Raised when any control in this control array receives focus.</summary>
    Public Event Enter As Events.VB6ByrefShortEventHandler

    '''<summary>Raised when any control in this control array loses focus.</summary>
    Public Event Leave As Events.VB6ByrefShortEventHandler

    ''' <summary>
    ''' Only Control elements raise Enter and Leave. Other components register no handlers.
    ''' </summary>
    Private Sub RegisterEvents(ctrl As T)
        Dim tctrl = TryCast(ctrl, Control)
        If tctrl IsNot Nothing Then
            AddHandler tctrl.Enter, AddressOf Control_Enter
            AddHandler tctrl.Leave, AddressOf Control_Leave
        End If
    End Sub

    Private Sub UnregisterEvents(ctrl As T)
        Dim tctrl = TryCast(ctrl, Control)
        If tctrl IsNot Nothing Then
            ' RemoveHandler with the same AddressOf targets detaches the handlers added in
            ' RegisterEvents.
            RemoveHandler tctrl.Enter, AddressOf Control_Enter
            RemoveHandler tctrl.Leave, AddressOf Control_Leave
        End If
    End Sub

    Private Sub Control_Enter(sender As Object, e As EventArgs)
        Dim ctrl = TryCast(sender, IVB6Control)
        ' The event passes the sender's own Index property, not the dictionary key.
        If ctrl IsNot Nothing Then RaiseEvent Enter(ctrl.Index)
    End Sub

    Private Sub Control_Leave(sender As Object, e As EventArgs)
        Dim ctrl = TryCast(sender, IVB6Control)
        If ctrl IsNot Nothing Then RaiseEvent Leave(ctrl.Index)
    End Sub

#End Region

    Public Shared Widening Operator CType(var As VB6Variant) As VB6ControlArray(Of T)
        Return VB6Variant.ConvertToType(Of VB6ControlArray(Of T))(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6ControlArray(Of T)) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ControlArray(Of T))(obj)
    End Operator

End Class

'''<summary>Gets a control array in Visual C#.</summary>
Public Class VB6ControlArrayCS(Of T As IVB6Component)
    Inherits VB6ControlArray(Of T)

    ''' <summary>
    ''' This is the same array with an Integer-keyed default Item for callers that cannot use
    ''' the _Default property.
    ''' </summary>
    Public Sub New(ParamArray items() As T)
        MyBase.New(items)
    End Sub

    '''<summary>Gets the control with the specified index.</summary>
    Default Shadows ReadOnly Property Item(ByVal index As Integer) As T
        Get
            Return MyBase.Item(index)
        End Get
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Default Shadows ReadOnly Property Item(ByVal index As Object) As T
        Get
            ' The Object index becomes Short, then widens to the Integer overload.
            Return Item(CShort(index))
        End Get
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Shadows Function _Default(ByVal index As Object) As T
        Return Item(index)
    End Function
End Class

#End Region


#Region "VB6ControlCollection"

'''<summary>Represents the 'Controls' collection of a Form or a control container (Frame, PictureBox, SSTab, etc.).</summary>
'''<seealso cref="VB6ControlArray"/>
Public Class VB6ControlCollection
    Implements IEnumerable(Of Object)
    ''' <summary>
    ''' Nothing is cached. Count, Item and enumeration each rebuild the flattened list, so
    ''' positions can shift after any Load, Unload, Add or Remove.
    ''' </summary>
    Friend ReadOnly Parent As Control

    Friend Sub New(ByVal parentControl As Control)
        Me.Parent = parentControl
    End Sub

    Friend Function GetControls() As List(Of Object)
        Return GetControls(Me.Parent)
    End Function

    ''' <summary>
    ''' Builds a flat list: each control is followed by the controls found inside it, then the
    ''' form's Components6, then the flattened menu items.
    ''' </summary>
    Private Function GetControls(ByVal parentControl As Control) As List(Of Object)
        ' ListView, StatusStrip and ToolStrip controls named "<name>_Control" are skipped when
        ' the parent also holds a control named "<name>". For example, "ListView1_Control" is
        ' skipped when "ListView1" exists.
        Dim controls As New List(Of Object)

        ' add regular controls
        For Each ctrl As Control In parentControl.Controls
            ' skip statusbar than can reside inside another control (PictureBox, ...)
            If TypeOf ctrl Is StatusStrip OrElse TypeOf ctrl Is ListView OrElse TypeOf ctrl Is ToolStrip Then
                ' skip special cases of controls (ListView, TabControl with StatusStrip & Toolstrip) designed at run-time (controls whose names end with "_Control")
                If ctrl.Name.Length > 8 AndAlso ctrl.Name.EndsWith("_Control") AndAlso
                parentControl.Controls(ctrl.Name.Remove(ctrl.Name.Length - 8)) IsNot Nothing Then Continue For
            End If
            Dim isShapeContainer = Functions.IsPPShapeContainer(ctrl)

            ' add this control unless it's a MdiClient, TabPage or PowerPacks.ShapeContainer
            If TypeOf ctrl IsNot MdiClient AndAlso TypeOf ctrl IsNot TabPage AndAlso Not isShapeContainer Then
                ' MdiClient, TabPage and ShapeContainer are not listed themselves, but their
                ' contents may be.
                controls.Add(ctrl)
            End If
            If TypeOf ctrl Is VB6SSTab Then
                ' special case for SSTab, there are 2 collections of controls to be returned:
                ' - one with the tabpages (used in Controls enumerator)
                ' - the other with the child controls (used when in design mode)
                For Each tabPage As TabPage In CType(ctrl, VB6SSTab).OriginalTabPages
                    ' An SSTab contributes the controls of every original tab page,
                    ' recursively.
                    controls.AddRange(GetControls(tabPage))
                Next
            ElseIf TypeOf ctrl Is IVB6HasChildControls Then
                Dim childControls = CType(ctrl, IVB6HasChildControls).GetContainedControls()
                ' A Nothing result from GetContainedControls adds nothing.
                If childControls IsNot Nothing Then controls.AddRange(childControls)
            Else
                If isShapeContainer Then
                    ' special case for PowerPacks.ShapeContainer: add the controls inside it
                    Dim shapes As IList = CType(Functions.GetProperty(ctrl, "Shapes", Nothing), IList)
                    For Each shape In shapes
                        controls.Add(shape)
                    Next
                ElseIf TypeOf ctrl Is IVB6ControlContainer AndAlso TypeOf ctrl IsNot VB6UserControl Then
                    ' special case for Frame, PictureBox, ...: search and add recursively all controls that they contain
                    controls.AddRange(GetControls(ctrl))
                ElseIf ctrl.HasChildren AndAlso Not ctrl.GetType.FullName.StartsWith("DorteTia.") Then
                    ' special case for other controls: search and add recursively all child controls that they contain
                    ' (in the CA4VB implementation, no controls have child controls, but this case may happen in the future)
                    controls.AddRange(GetControls(ctrl))
                ElseIf TypeOf ctrl Is VB6MainMenu AndAlso TypeOf parentControl Is UserControl Then
                    ' special case for MenuStrip in a UserControl (the menu items must be added to the Controls collection)
                    controls.AddRange(GetMenuItems(CType(ctrl, VB6MainMenu)))
                    ' The MenuStrip entry added above is replaced by its flattened items.
                    controls.Remove(ctrl)
                End If
            End If
        Next

        ' if it's a VB6Form, add also the Components that must be initialized in the InitializeComponent method
        Dim form = TryCast(parentControl, VB6Form)
        If form IsNot Nothing Then
            ' add Components preserved by the XML persistence
            For Each comp In form.Components6
                ' Non-visual components come after all controls in index order.
                controls.Add(comp)
            Next

            ' add the menu items of the MainMenuStrip, too
            Dim menuStrip = TryCast(form.MainMenuStrip, VB6MainMenu)
            If menuStrip IsNot Nothing Then
                ' remove all menu items, and then the main menu
                controls.Remove(menuStrip)
                ' The main menu strip itself is dropped and replaced by its items, depth
                ' first. For example: File, Open, Exit, Edit.
                controls.AddRange(GetMenuItems(menuStrip))
            End If
        End If

        Return controls
    End Function

    ''' <summary>
    ''' Pre-order walk: each item comes before its own subitems.
    ''' </summary>
    Private Function GetMenuItems(ByVal mainMenu As VB6MainMenu) As List(Of Object)
        Dim items As New List(Of Object)
        For Each menu In mainMenu.Items
            items.Add(menu)
            If TypeOf menu Is VB6Menu Then
                items.AddRange(GetMenuItems(CType(menu, VB6Menu)))
            End If
        Next
        Return items
    End Function

    Private Function GetMenuItems(ByVal subMenu As VB6Menu) As List(Of Object)
        Dim items As New List(Of Object)
        For Each menu In subMenu.DropDownItems
            items.Add(menu)
            If TypeOf menu Is VB6Menu Then
                items.AddRange(GetMenuItems(CType(menu, VB6Menu)))
            End If
        Next
        Return items
    End Function

    ' finds a control by name
    Private Function GetControlByName(ByVal name As String) As Object
        ' The first match in the flattened list wins. Controls match on Control.Name and other
        ' components on IVB6Component.Name. Anything else never matches.
        For Each comp In GetControls()
            If TypeOf comp Is Control Then
                If CType(comp, Control).Name <> name Then Continue For
                Return comp
            ElseIf TypeOf comp Is IVB6Component Then
                If CType(comp, IVB6Component).Name = name Then Return comp
            End If
        Next
        Return Nothing
    End Function

    '''<summary>Gets an enumerator that iterates through the list (in the form of a list of controls).</summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator1()
    End Function

    '''<summary>Gets an enumerator that iterates through the list (in the form of a list of controls).</summary>
    Private Function GetEnumerator1() As IEnumerator(Of Object) Implements IEnumerable(Of Object).GetEnumerator
        Return GetControls.GetEnumerator
    End Function

#Region "Public members"

    '''<summary>Gets the number of controls in the collection.</summary>
    Public ReadOnly Property Count As Integer
        Get
            ' The count includes nested controls, components and menu items.
            Return GetControls().Count
        End Get
    End Property

    '''<summary>Adds a Control to the collection.</summary>
    ''' <param name="ctrl">Control to be added to the collection.</param>
    Public Sub Add(ctrl As Control)
        ' The control goes straight into the parent's Controls. It then appears in this
        ' collection according to GetControls' rules.
        Me.Parent.Controls.Add(ctrl)
    End Sub

    '''<summary>Adds a Control to the collection.</summary>
    '''<param name="typeName">Class or ProgID of the Control.</param>
    '''<param name="name">Name of the Control.</param>
    '''<param name="container">Container of the new Control (if null, the caller, or the parent form).</param>
    Public Function Add(ByVal typeName As String, ByVal name As String, Optional ByVal container As Control = Nothing) As Component
        ' returns the .NET type of the object
        Dim aType = Functions.ConvertTypeNameToNetType(typeName, Nothing, False)

        ' checks
        If aType Is Nothing Then
            ' Error 711 means the type name could not be resolved.
            Err.Raise(711, Description:=$"Invalid class string.{vbCrLf}Looking for object with ProgID:{typeName}")
        ElseIf GetControlByName(name) IsNot Nothing Then
            ' Error 727: names must be unique across the whole flattened list, nested
            ' containers included.
            Err.Raise(727, Description:=$"There is already a control with the name '{name}'")
        End If

        ' instantiates the component
        Dim comp As IVB6Component = TryCast(Activator.CreateInstance(aType, False), IVB6Component)
        Dim ctrl As Control = TryCast(comp, Control)

        ' if this is an InitializeComponent method call, fires the BeginInit method
        If TypeOf comp Is ISupportInitialize Then CType(comp, ISupportInitialize).BeginInit()

        ' sets the name of the component
        comp.Name = name

        If ctrl Is Nothing Then
            ' non-visual components (such as MSComm, etc.)
            If TypeOf comp Is IVB6HasParentForm Then
                Dim hasParentForm = CType(comp, IVB6HasParentForm)
                ' ParentForm becomes Nothing when the parent does not implement
                ' IVB6ComponentContainer.
                hasParentForm.ParentForm = TryCast(Me.Parent, IVB6ComponentContainer)
            End If

        Else
            ' visual components (control, menus, etc.)
            ctrl.Visible = False
            ' With no container given, the control goes to this collection's parent.
            If container Is Nothing Then
                Me.Parent.Controls.Add(ctrl)
            Else
                container.Controls.Add(ctrl)
            End If

        End If

        ' if this is an InitializeComponent method call, fires the EndInit method
        If TypeOf comp Is ISupportInitialize Then CType(comp, ISupportInitialize).EndInit()

        ' if this is a lightweight control, repaint the form
        If TypeOf comp Is VB6LightweightControl Then CType(comp, IVB6HasParentForm).ParentForm.Invalidate()

        Return CType(comp, Component)
    End Function

    '''<summary>Removes the element with the specified name at the specified index index from the Controls collection.</summary>
    '''<param name="index">Index of the element to be removed.</param>
    '''<remarks>When a control is removed from a Form, the associated class is not moved from the <c>Controls</c> collection 
    '''to the <c>Components</c> collection, and must be deleted with this method. 
    '''Consider also that, in .NET and in CA4VB, when a control is removed from a Form the class is actually discarded.</remarks>
    Public Sub Remove(ByVal index As Integer)
        ' Index is a position in the flattened list, as in Item(Integer).
        RemoveComponent(CType(Me.Item(index), Component))
    End Sub

    '''<summary>Removes the element with the specified name from the Controls collection. (This is the exact name, such 
    ''' as "Command1_0", and not the name of the control array, such as "Command1".)</summary>
    '''<param name="name">Name of the element to be removed.</param>
    '''<remarks>When a control is removed from a Form, the associated class is not moved from the <c>Controls</c> collection 
    '''to the <c>Components</c> collection, and must be deleted with this method. 
    '''Consider also that, in .NET and in CA4VB, when a control is removed from a Form the class is actually discarded.</remarks>
    Public Sub Remove(ByVal name As String)
        ' The name must be the exact element name. An unknown name raises error 730.
        RemoveComponent(CType(Me.Item(name), Component))
    End Sub

    ' implementation
    Private Sub RemoveComponent(ByVal comp As Component)

        ' detect whether this is a Control or a simple Component
        Dim ctrl = TryCast(comp, Control)
        If ctrl IsNot Nothing Then
            ' get the parent form before removing the control
            Dim parentForm = ctrl.FindForm()
            ' FindForm must run before removal, because a detached control no longer finds its
            ' form.
            ctrl.Parent.Controls.Remove(ctrl)
            If ctrl.HasChildren AndAlso parentForm IsNot Nothing Then parentForm.Refresh()
        ElseIf TypeOf comp Is IVB6HasParentForm Then
            Dim parentForm = CType(comp, IVB6HasParentForm).ParentForm
            ' Non-visual components are dropped from the form's Components6. ParentForm must
            ' be set.
            parentForm.Components6.Remove(comp)
            If TypeOf comp Is VB6LightweightControl Then parentForm.Invalidate()        ' repaint the form 
        End If

    End Sub

    '''<summary>Gets the control with the specified index or name.</summary>
    '''<param name="index">Index or name of the Control to retrieve.</param>
    ''' <returns>The control with the specified index or name</returns>
    <DispId(0UI)>
    Default Public ReadOnly Property Item(ByVal index As Object) As Object
        Get
            ' Strings look up by name. Any other value goes through CInt, so 2.5 becomes 2 by
            ' banker's rounding.
            If TypeOf index Is String Then Return Item(CStr(index))
            Return Item(CInt(index))
        End Get
    End Property

    '''<summary>Gets the control with the specified index.</summary>
    '''<param name="index">Index of the Control to retrieve.</param>
    ''' <returns>The control with the specified index or name</returns>
    <DispId(0UI)>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Object
        Get
            ' Index is a zero-based position in the flattened list, not a control-array index.
            ' Outside 0 to Count-1 the List indexer throws ArgumentOutOfRangeException.
            Return Me.GetControls()(index)
        End Get
    End Property

    '''<summary>Gets the control with the specified name.</summary>
    ''' <param name="name">Name of the Control to retrieve.</param>
    ''' <returns>The control with the specified index or name</returns>
    <DispId(0UI)>
    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Dim comp As Object = GetControlByName(name)
            ' An unknown name raises error 730.
            If comp Is Nothing Then Err.Raise(730, Description:=$"Control '{name}' not found")
            Return comp
        End Get
    End Property

    '''<summary>Gets the IVB6Control control with the specified name and index.</summary>
    ''' <param name="name">Name of the control.</param>
    ''' <param name="index">Index of the Control to retrieve.</param>
    ''' <returns>The control with the specified index or name</returns>
    <DispId(0UI)>
    Default Public ReadOnly Property Item(ByVal name As String, ByVal index As Integer) As Object
        Get
            ' A negative index raises error 344 before any search.
            If index < 0 Then Err.Raise(344, Description:="Must specify index for object array")
            For Each comp In GetControls()
                ' 1. match if the name minus its last 4 characters equals the array name
                ' 2. check index
                Dim ctrl = TryCast(comp, IVB6Control)
                ' Drop the last four characters before comparing, so "Command1_007" matches
                ' array name "Command1". This only lines up with suffixes of exactly four
                ' characters, such as the ones Load makes for indices 0 to 999.
                If ctrl IsNot Nothing AndAlso ctrl.Index = index AndAlso
                ctrl.Name.Length > 4 AndAlso Functions.EqualStrings(ctrl.Name.Remove(ctrl.Name.Length - 4), name) Then Return ctrl
            Next
            ' Reached when no element matches both the name and the index.
            Err.Raise(340, Description:=$"Control array element '{name}' doesn't exist")
            Return Nothing
        End Get
    End Property

#End Region

    Public Shared Widening Operator CType(var As VB6Variant) As VB6ControlCollection
        Return VB6Variant.ConvertToType(Of VB6ControlCollection)(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6ControlCollection) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ControlCollection)(obj)
    End Operator

End Class

#End Region


#Region "VB6DataBinding Collections"

''' <summary>
''' Item is the default member, so VB6-style indexing by position or property name works.
''' </summary>
<VB6Object("VBRUN.DataBindings", DefaultMember:="Item")>
Public Class VB6DataBindings
    Implements IEnumerable

    Private dataBindings As New List(Of VB6DataBinding)
    Public ReadOnly Property Count As Integer
        Get
            Return dataBindings.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(index As Object) As VB6DataBinding
        Get
            If TypeOf index Is String Then Return Item(CStr(index))
            Return Item(CInt(index))
        End Get
    End Property
    Default Public ReadOnly Property Item(index As Integer) As VB6DataBinding
        Get
            Return dataBindings(index)
        End Get
    End Property
    Default Public ReadOnly Property Item(key As String) As VB6DataBinding
        Get
            For Each thisDb In dataBindings
                ' Keys match case-insensitively through ToLower, and the first match wins. A
                ' missing key goes to VB6Errors.InvalidProcedureCall.
                If thisDb.PropertyName.ToLower() = key.ToLower() Then Return thisDb
            Next
            VB6Errors.InvalidProcedureCall(Nothing)
            Return Nothing
        End Get
    End Property
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return dataBindings.GetEnumerator()
    End Function

    '''<summary>Performs a widening conversion from the Variant data type to this class.</summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataBindings
        Return VB6Variant.ConvertToType(Of VB6DataBindings)(var)
    End Operator

    '''<summary>Performs a Widening conversion from the Visual Basic value to a Variant.</summary>
    ''' <returns>The converted Variant.</returns>
    Public Shared Widening Operator CType(ByVal obj As VB6DataBindings) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataBindings)(obj)
    End Operator
End Class

<VB6Object("VBRUN.DataBinding", DefaultMember:="DataField")>
Public Class VB6DataBinding
    Private m_DataChanged As Boolean
    Public Property DataChanged As Boolean
        Get
            Return m_DataChanged
        End Get
        Set(value As Boolean)
            m_DataChanged = value
        End Set
    End Property
    Private m_DataField As String
    Public Property DataField As String
        Get
            Return m_DataField
        End Get
        Set(value As String)
            m_DataField = value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat
    Public Property DataFormat As VB6StdDataFormat
        Get
            Return m_DataFormat
        End Get
        Set(value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property
    Private m_DataMember As String
    Public Property DataMember As String
        Get
            Return m_DataMember
        End Get
        Set(value As String)
            m_DataMember = value
        End Set
    End Property
    Private m_DataSource As Object
    Public Property DataSource As Object
        Get
            Return m_DataSource
        End Get
        Set(value As Object)
            m_DataSource = value
        End Set
    End Property
    Private ReadOnly m_IsBindable As Boolean
    Public ReadOnly Property IsBindable As Boolean
        Get
            Return m_IsBindable
        End Get
    End Property
    Private ReadOnly m_IsDataSource As Boolean
    Public ReadOnly Property IsDataSource As Boolean
        Get
            Return m_IsDataSource
        End Get
    End Property
    Private m_PropertyName As String
    Public Property PropertyName As String
        Get
            Return m_PropertyName
        End Get
        Set(value As String)
            m_PropertyName = value
        End Set
    End Property

    '''<summary>Performs a widening conversion from the Variant data type to this class.</summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataBinding
        Return VB6Variant.ConvertToType(Of VB6DataBinding)(var)
    End Operator

    '''<summary>Performs a Widening conversion from the Visual Basic value to a Variant.</summary>
    ''' <returns>The converted Variant.</returns>
    Public Shared Widening Operator CType(ByVal obj As VB6DataBinding) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataBinding)(obj)
    End Operator
End Class

<VB6Object("VBRUN.DataMembers")>
Public Class VB6DataMembers
    Inherits List(Of VB6DataMember)

    ''' <summary>
    ''' Wraps the string as the Name of a new VB6DataMember. Duplicates are not checked.
    ''' </summary>
    Public Overloads Sub Add(dataMember As String)
        Dim newDataMember As New VB6DataMember With {
            .Name = dataMember
        }
        ' This resolves to the VB6DataMember overload, which appends to the list.
        Me.Add(newDataMember)
    End Sub

    Public Overloads Sub Add(dataMember As VB6DataMember)
        MyBase.Add(dataMember)
    End Sub

    '''<summary>Performs a widening conversion from the Variant data type to this class.</summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataMembers
        Return VB6Variant.ConvertToType(Of VB6DataMembers)(var)
    End Operator

    '''<summary>Performs a Widening conversion from the Visual Basic value to a Variant.</summary>
    ''' <returns>The converted Variant.</returns>
    Public Shared Widening Operator CType(ByVal obj As VB6DataMembers) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataMembers)(obj)
    End Operator

End Class

#End Region
