' Models one component of a VB form or control tree: its name, VB type name, its loaded property
' bag and its child components, along with the .NET type it maps to. Containment is linked both
' ways, down through Components and up through Container. Parent and GetTopmostContainer walk
' upward, while GetChildComponents and GetChildComponent walk downward. Properties are read with
' typed defaults through GetPropertyValue, which Index, Persistable and the Left/Top handling rely
' on. Reflection over NetType answers designer questions such as events, BeginInit and
' serialization, and MoveChildComponentsToContainer removes one level of nesting while shifting
' coordinates.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.Internal

Public Class VBComponent

    Public Name As String
    Public TypeName As String
    Public Symbol As VBSymbol
    ''' <summary>
    ''' Values keyed by property name; SetProperty replaces a key by removing it and then adding it
    ''' again.
    ''' </summary>
    Public Properties As New KeyValuePairList(Of String, Object)
    Public Components As New List(Of VBComponent)

    Public DeltaLeft As Integer = 0
    Public DeltaTop As Integer = 0
    Public ExcludedProperties As New List(Of String)
    Public CompanionComponent As VBComponent

    Private m_NetType As Type = Nothing
    Private m_NetTypeName As String
    Private m_NetWrapperType As Type
    Private m_Container As VBComponent

    Public Sub New()
    End Sub

    Public Sub New(name As String, typeName As String)
        Me.Name = name
        Me.TypeName = typeName
    End Sub

    Public Sub New(name As String, netType As Type, container As VBComponent)
        Me.Name = name
        Me.NetType = netType
        Me.m_Container = container
    End Sub

    ''' <summary>
    ''' Persistable here, and the two behavior checks below, compare the stored value with "1", and
    ''' a missing property counts as "0".
    ''' </summary>
    Public ReadOnly Property IsPersistable As Boolean
        Get
            Return Me.GetPropertyValue("Persistable", "0") = "1"
        End Get
    End Property

    Public Function IsDataSourceClass() As Boolean
        Return Me.GetPropertyValue("DataSourceBehavior", "0") = "1"
    End Function

    Public Function IsSimpleBoundClass() As Boolean
        Return Me.GetPropertyValue("DataBindingBehavior", "0") = "1"
    End Function

    ''' <summary>
    ''' -1 when there is no Index property; the naming and lookup code below treats that as not
    ''' being a control array member.
    ''' </summary>
    Public ReadOnly Property Index As Integer
        Get
            Return Me.GetPropertyValue("Index", -1)
        End Get
    End Property

    Public ReadOnly Property NameAndIndex() As String
        Get
            If Index < 0 Then Return Name
            ' The §0 and §1 placeholders take Name and Index, giving a form such as "Text1(3)".
            Return OutputCode.FormatCode("§0(§1)", Name, Index)
        End Get
    End Property

    ''' <summary>
    ''' A control array member gets Name plus an underscore and an index padded to three digits:
    ''' Index 7 gives "Text1_007", and Index 1234 gives "Text1_1234". Otherwise the symbol's NetName
    ''' is used, with "_Placeholder" appended for placeholder types, or the bare Name when there is
    ''' no symbol. The result is then renamed if it is a reserved word or a type name.
    ''' </summary>
    Public ReadOnly Property NetName() As String
        Get
            Dim rtn = Name
            If Index <> -1 Then
                rtn += String.Format("_{0:000}", Index)
            ElseIf Symbol IsNot Nothing Then
                rtn = Symbol.NetName
                If Me.NetType Is GetType(DorteTia.VB6Library.VB6Placeholder) Then
                    rtn += "_Placeholder"
                End If
            End If
            rtn = TranslateHelpers.RenameIfReserved(rtn)
            rtn = TranslateHelpers.RenameIfTypeName(rtn)
            Return rtn
        End Get
    End Property

    Public Property NetType() As Type
        Get
            Return Me.m_NetType
        End Get
        Set(value As Type)
            Me.m_NetType = value
        End Set
    End Property

    ''' <summary>
    ''' Precedence: an explicitly set name, then NetType's full name, then the VB TypeName.
    ''' </summary>
    Public Property NetTypeName() As String
        Get
            If Me.m_NetTypeName IsNot Nothing Then Return Me.m_NetTypeName
            If NetType IsNot Nothing Then Return NetType.FullName
            Return Me.TypeName
        End Get
        Set(value As String)
            Me.m_NetTypeName = value
        End Set
    End Property

    Public Property NetWrapperType() As Type
        Get
            ' Falls back to NetType when no wrapper type has been set.
            Return If(Me.m_NetWrapperType, NetType)
        End Get
        Set(value As Type)
            Me.m_NetWrapperType = value
        End Set
    End Property

    Public Property Container() As VBComponent
        Get
            Return Me.m_Container
        End Get
        Set(value As VBComponent)
            Me.m_Container = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the outermost ancestor rather than the direct container: when A contains B and B
    ''' contains C, C.Parent is A. A component with no container gets Nothing.
    ''' </summary>
    Public ReadOnly Property Parent() As VBComponent
        Get
            Dim rtn As VBComponent = Container

            While rtn IsNot Nothing AndAlso rtn.Container IsNot Nothing
                rtn = rtn.Container
            End While

            Return rtn
        End Get
    End Property

    Public ReadOnly Property ExposesEvents() As Boolean
        Get
            If NetType Is Nothing Then Return False
            Dim events() As EventInfo = NetType.GetEvents()
            Return events IsNot Nothing AndAlso events.Length > 0
        End Get
    End Property

    Public ReadOnly Property IsControl() As Boolean
        Get
            ' IsAssignableFrom returns False for a Nothing argument, so a component without a
            ' NetType is not a control.
            If GetType(System.Windows.Forms.Control).IsAssignableFrom(NetType) Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True for .NET button controls, for a component with no NetType, and for a user control whose
    ''' project item reports that it renders as a push button.
    ''' </summary>
    Public Function IsPushButtonControl() As Boolean
        If NetType IsNot Nothing AndAlso GetType(System.Windows.Forms.IButtonControl).IsAssignableFrom(NetType) Then Return True
        If NetType Is Nothing OrElse
            (NetType Is GetType(VB6UserControl) AndAlso
            Symbol IsNot Nothing AndAlso
            Symbol.TypeSymbol IsNot Nothing AndAlso
            Symbol.TypeSymbol.GetProjectItem() IsNot Nothing AndAlso
            Symbol.TypeSymbol.GetProjectItem().RendersAsPushButtonControl()) Then
            Return True
        End If
        Return False
    End Function

    Public Function IsLineControl() As Boolean
        Return IsAnyOf(TypeName, "VB.Line")
    End Function

    ''' <summary>
    ''' Parent already yields the root, so this loop runs at most once, and a root component returns
    ''' itself.
    ''' </summary>
    Public Function GetTopmostContainer() As VBComponent
        Dim rtn As VBComponent = Me

        While rtn.Parent IsNot Nothing
            rtn = rtn.Parent
        End While

        Return rtn
    End Function

    Public Function GetMenuComponent() As VBComponent
        For Each comp As VBComponent In Me.Components
            If comp.NetType Is GetType(VB6MainMenu) Then Return comp
        Next
        Return Nothing
    End Function

    Public ReadOnly Property IsMenuItem() As Boolean
        Get
            Return Me.TypeName = "VB.Menu"
        End Get
    End Property

    Public ReadOnly Property RequiresBeginInit() As Boolean
        Get
            Return GetType(ISupportInitialize).IsAssignableFrom(NetType)
        End Get
    End Property

    Public ReadOnly Property RequiresSuspendLayout() As Boolean
        Get
            ' Only components that have children need it, and menu items never do.
            If Components.Count <= 0 OrElse IsMenuItem Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' NetType must be set. A property is serialized when a public writable one exists and
    ''' DesignerSerializationVisibility doesn't mark it Hidden.
    ''' </summary>
    Public Function MustSerializeProperty(propName As String) As Boolean
        Dim propInfo As PropertyInfo = NetType.GetProperty(propName)
        If propInfo Is Nothing OrElse propInfo.CanWrite = False Then Return False
        Dim attr = GetCustomAttribute(Of DesignerSerializationVisibilityAttribute)(propInfo)
        If attr IsNot Nothing AndAlso attr.Visibility = DesignerSerializationVisibility.Hidden Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The root form gets "Me", while any nested component, and any menu even at the root, gets
    ''' "Me." followed by its NetName.
    ''' </summary>
    Public Function GetNetName() As String
        If TranslateHelpers.UseCSharp Then Return GetNetNameCS()
        If Me.Parent IsNot Nothing OrElse Me.NetType Is GetType(VB6MainMenu) OrElse Me.NetType Is GetType(VB6Menu) Then
            Return "Me." & NetName
        End If
        Return "Me"
    End Function

    Private Function GetNetNameCS() As String
        If Me.Parent IsNot Nothing OrElse Me.NetType Is GetType(VB6MainMenu) OrElse Me.NetType Is GetType(VB6Menu) Then
            Return "this." & NetName
        End If
        Return "this"
    End Function

    Public Function GetChildComponent(childName As String, Optional recurse As Boolean = False) As VBComponent

        Dim name As String = childName
        Dim index As Integer = -1

        ' Splits a trailing "(n)"; "Option1(2)" gives Option1 and 2. Without that suffix the index
        ' stays -1, so only children that are not array members match.
        Dim match As Match = Regex.Match(name, "^(?<name>.+?)\((?<index>\d+)\)$")
        If match.Success Then
            name = match.Groups("name").Value
            index = CInt(match.Groups("index").Value)
        End If

        ' Non-recursive lookup checks direct children only; recursive lookup checks all
        ' descendants depth first, excluding this component itself.
        If Not recurse Then
            For Each childComp As VBComponent In Components
                If EqualStrings(childComp.Name, name) AndAlso childComp.Index = index Then Return childComp
            Next
        Else
            For Each childComp As VBComponent In GetChildComponents(False)
                If EqualStrings(childComp.Name, name) AndAlso childComp.Index = index Then Return childComp
            Next
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Pre-order: each component comes before its own descendants.
    ''' </summary>
    Public Function GetChildComponents(includeSelf As Boolean) As List(Of VBComponent)

        Dim arrList As New List(Of VBComponent)

        If includeSelf Then arrList.Add(Me)

        Dim component As VBComponent
        For Each component In Components
            arrList.AddRange(component.GetChildComponents(True))
        Next


        Return arrList

    End Function

    Public Function GetPropertyValue(Of T)(propName As String, defaultValue As T) As T
        Dim propValue As Object = Nothing
        If Properties.TryGetValue(propName, propValue) Then
            Return CType(propValue, T)
        End If
        Return defaultValue
    End Function

    Public Sub RenameProperty(oldName As String, newName As String)
        If Properties.ContainsKey(oldName) Then
            Properties.Add(newName, Me.Properties(oldName))
            Properties.Remove(oldName)
        End If
    End Sub

    Public Function RemoveProperty(propName As String) As Boolean
        If Properties.ContainsKey(propName) Then
            Properties.Remove(propName)
            Return True
        End If
        Return False
    End Function

    Public Sub RemoveProperties(propList As IEnumerable)
        For Each propName As String In propList
            RemoveProperty(propName)
        Next
    End Sub

    ''' <summary>
    ''' Removing first turns an existing key into a replacement.
    ''' </summary>
    Public Sub SetProperty(name As String, newValue As Object)
        If Properties.ContainsKey(name) Then Properties.Remove(name)
        Properties.Add(name, newValue)
    End Sub

    ''' <summary>
    ''' Looks at one level of the type chain at a time, using only properties declared at that
    ''' level, so a property redeclared in a derived type resolves to the most derived one instead
    ''' of matching several.
    ''' </summary>
    Public Function GetPropertyInfo(propName As String) As PropertyInfo

        Dim propType As Type = NetType
        If propType Is Nothing Then Return Nothing

        Do
            Dim propInfo = propType.GetProperty(propName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If propInfo IsNot Nothing Then Return propInfo
            propType = propType.BaseType
        Loop While propType IsNot Nothing

        Return Nothing

    End Function

    Public Function GetPropertyType(propName As String) As Type

        Dim propType As Type = NetType
        If propType Is Nothing Then Return Nothing

        ' For the default user-control type, property types come from the user control's own
        ' symbols: the type symbol when there is one, otherwise this component's symbol. The
        ' symbol's NetType is preferred, then its TypeName is converted, and names not found there
        ' fall through to reflection.
        If propType Is ExternalObjectsHelpers.DefaultUserControlType AndAlso Symbol.TypeSymbol IsNot Nothing Then
            Dim propSymbol As VBSymbol = Symbol.TypeSymbol.Symbols(propName)
            If propSymbol IsNot Nothing Then
                If propSymbol.NetType IsNot Nothing Then Return propSymbol.NetType
                Return Functions.ConvertTypeNameToNetType(propSymbol.TypeName)
            End If
        ElseIf propType Is ExternalObjectsHelpers.DefaultUserControlType AndAlso Symbol.TypeSymbol Is Nothing Then
            Dim propSymbol As VBSymbol = Symbol.Symbols(propName)
            If propSymbol IsNot Nothing Then
                If propSymbol.NetType IsNot Nothing Then Return propSymbol.NetType
                Return Functions.ConvertTypeNameToNetType(propSymbol.TypeName)
            End If
        End If

        Dim propInfo As PropertyInfo = GetPropertyInfo(propName)
        If propInfo IsNot Nothing Then Return propInfo.PropertyType

        Return Nothing

    End Function

    ''' <summary>
    ''' Read from the VB6BinaryPropertyAttribute on the resolved property; Nothing when the property
    ''' or the attribute is missing.
    ''' </summary>
    Public Function GetPropertyFormat(propName As String) As VB6BinaryFormat
        Dim propInfo As PropertyInfo = GetPropertyInfo(propName)
        If propInfo IsNot Nothing Then
            Dim attr = GetCustomAttribute(Of VB6BinaryPropertyAttribute)(propInfo)
            If attr IsNot Nothing Then Return attr.BinaryFormat
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Moves the children into this component's direct container. Each child is offset by this component's
    ''' Left and Top, so its position is kept: a child at Left 30 inside a component at Left 120
    ''' becomes 150. Parent must not be Nothing.
    ''' </summary>
    Public Sub MoveChildComponentsToContainer()

        ' Failures while finding the outermost parent's project item are ignored; the children
        ' still move but are not added to ForemostComponents.
        Dim containerItem As VBProjectItem = Nothing
        Try
            If Parent IsNot Nothing Then containerItem = Parent.Symbol.GetProjectItem()
        Catch ex As Exception
            ' Suppress
        End Try

        Dim parentLeft As Single = Me.GetPropertyValue("Left", CSng(0))
        Dim parentTop As Single = Me.GetPropertyValue("Top", CSng(0))

        ' Walks backward so RemoveAt doesn't shift the indices still to visit; as a result, the
        ' children are appended to the container in reverse order.
        For index As Integer = Me.Components.Count - 1 To 0 Step -1
            Dim component As VBComponent = Me.Components(index)
            Me.Components.RemoveAt(index)

            Me.Container.Components.Add(component)
            component.Container = Me.Container

            ' Lines have two endpoints instead of Left/Top, and both endpoints get the same shift.
            If component.TypeName <> "VB.Line" Then
                component.SetProperty("Left", component.GetPropertyValue("Left", CSng(0)) + parentLeft)
                component.SetProperty("Top", component.GetPropertyValue("Top", CSng(0)) + parentTop)
            Else
                component.SetProperty("X1", component.GetPropertyValue("X1", CSng(0)) + parentLeft)
                component.SetProperty("Y1", component.GetPropertyValue("Y1", CSng(0)) + parentTop)
                component.SetProperty("X2", component.GetPropertyValue("X2", CSng(0)) + parentLeft)
                component.SetProperty("Y2", component.GetPropertyValue("Y2", CSng(0)) + parentTop)
            End If

            ' The project item is the outermost parent's, not the direct container's.
            If containerItem IsNot Nothing Then containerItem.ForemostComponents.Add(component)
        Next
    End Sub

    Public Shared Function GetNetControlName(ctrlRef As String) As String
        Return VB6Utils.GetNetControlName(ctrlRef)
    End Function

    ''' <summary>
    ''' Checks the 1-based keys Images.ListImage1.Key through the NumListImages count and returns
    ''' the position of the first key that IsAnyOf matches, as a string: a match at ListImage3 gives
    ''' "3". An empty string means no match, no image list, or an empty key.
    ''' </summary>
    Public Shared Function GetImageIndex(imageListComp As VBComponent, imageKey As String) As String
        If imageListComp Is Nothing OrElse String.IsNullOrEmpty(imageKey) Then Return ""

        Dim numListImages As Integer = imageListComp.GetPropertyValue("Images.NumListImages", 0)

        For index As Integer = 1 To numListImages
            Dim propName As String = OutputCode.FormatString("Images.ListImage§0.Key", index)
            Dim k As String = imageListComp.GetPropertyValue(propName, "")
            If IsAnyOf(k, imageKey) Then
                Return CStr(index)
            End If
        Next

        Return ""
    End Function

End Class
