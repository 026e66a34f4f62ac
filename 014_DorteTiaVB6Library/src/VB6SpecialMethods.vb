' Holds the module-level runtime helpers that VB6-style calling code relies on. InitializeLibrary
' stores the caller's assembly, process, forms, info and help settings once, under a lock, in
' shared fields that later helpers such as ClientInfo_DirectoryPath and ClientInfo_Title read, so
' it must run before them. An AssemblyResolve handler searches other loaded assemblies for
' embedded .dll resources and caches every answer by short name. Reads and writes of default
' members share one recursive scheme: variants are unwrapped, arrays take as many leading
' arguments as their rank and pass the rest to the element, and other objects use the member found
' by GetDefaultMemberInfo, cached per thread and per type.
Imports System.Reflection
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Public Module VB6SpecialMethods

    Public Function ConditionalBreak(ByVal level As Integer) As Boolean
        Return level < WarningLevel AndAlso False
    End Function

    Friend WarningLevel As Integer = DebugHelpers.ConditionalBreakLevel

    ''' <summary>
    ''' The Client fields are written only by InitializeLibrary_Core, on the first call outside
    ''' design mode. Until then they stay Nothing, and ClientHelpFile stays empty.
    ''' </summary>
    Friend ClientAssembly As Assembly
    Friend ClientProcess As Process
    Friend ClientOpenForms As FormCollection
    Friend ClientInfo As ApplicationServices.AssemblyInfo
    Friend ClientHelpFile As String = ""
    Friend ClientHelpContextID As Integer
    Public ClientApplication As Object

    ' ensure thread-safety of multiple InitializeClientXXX calls
    Private initializeLock As New Object()

    <Obsolete("Please change the generated code to call the InitializeLibrary method instead. (Arguments ""assembly"", ""process"" and ""unattendedApp"" must be dropped to abide by the new syntax.)")>
    Public Sub InitializeVB6Library(ByVal assembly As Assembly, ByVal process As Process, ByVal openForms As FormCollection, ByVal info As ApplicationServices.AssemblyInfo, ByVal helpFile As String, ByVal helpContextID As Integer, ByVal unattendedApp As Boolean, ByVal uniqueId As Int64)
        ' Forwards the explicit assembly and process and drops unattendedApp, which no longer has
        ' any effect.
        InitializeLibrary(assembly, process, openForms, info, helpFile, helpContextID, uniqueId)
    End Sub

    ''' <summary>
    ''' Initializes the VB6Library and assigns the client assembly/process values.
    ''' </summary>
    Public Sub InitializeLibrary(
            ByVal openForms As Object, ByVal info As ApplicationServices.AssemblyInfo, ByVal helpFile As String, ByVal helpContextID As Integer, ByVal uniqueId As Int64)
        ' Assembly.GetCallingAssembly is evaluated here, in the public entry point, so it names
        ' the program that called InitializeLibrary rather than this library. The overload below
        ' then receives that assembly explicitly.
        InitializeLibrary(Assembly.GetCallingAssembly(), Process.GetCurrentProcess(), openForms, info, helpFile, helpContextID, uniqueId)
    End Sub

    Public Sub InitializeLibrary(
            ByVal assembly As Assembly, ByVal process As Process, ByVal openForms As Object, ByVal info As ApplicationServices.AssemblyInfo, ByVal helpFile As String, ByVal helpContextID As Integer, ByVal uniqueId As Int64)
        ' Serializes concurrent initializations, so only one thread can see ClientAssembly as
        ' Nothing and fill the shared fields.
        SyncLock initializeLock
            InitializeLibrary_Core(assembly, process, openForms, info, helpFile, helpContextID, uniqueId)
        End SyncLock
    End Sub

    Private Sub InitializeLibrary_Core(
            ByVal assembly As Assembly, ByVal process As Process, ByVal openForms As Object, ByVal info As ApplicationServices.AssemblyInfo, ByVal helpFile As String, ByVal helpContextID As Integer, ByVal uniqueId As Int64)
        ' The resolve handler is attached before the design-mode check, so embedded assemblies can
        ' be found in design mode too. It is attached only while ClientAssembly is still unset.
        If ClientAssembly Is Nothing Then AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AppDomain_AssemblyResolve
        If Not IsDesignMode Then
            ' checking for ClientAssembly.Esiste() is not sufficient (with multi-threaded tasks it may not exist yet, but it will soon)
            If ClientAssembly IsNot Nothing Then
                ' Only the first initialization wins. Later calls, even with different arguments,
                ' leave the stored client values untouched.
                Return
            End If
            Dim initialize As New LibraryInitializer()
            initialize.SetId(assembly, GetType(VB6Utils), uniqueId)

            ' ClientAssembly is what marks the library as initialized, so the calls that follow
            ' can rely on it being set.
            ClientAssembly = assembly
            ClientProcess = process
            ' TryCast leaves ClientOpenForms as Nothing when openForms is not a FormCollection. In
            ' that case m_Forms6 is not created below.
            ClientOpenForms = TryCast(openForms, FormCollection)
            ClientInfo = info
            ClientHelpFile = helpFile
            ClientHelpContextID = helpContextID

            ParseClientAssembly()
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf VB6Errors.UnhandledExceptionHandler

            If ClientOpenForms IsNot Nothing Then
                m_Forms6 = New VB6Forms(ClientOpenForms)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a short assembly name to the result of resolving it. A failed lookup is stored as
    ''' Nothing, so the same name is not searched again.
    ''' </summary>
    Private ResolvedAssemblies As New StringDictionary(Of Assembly)

    Private Function AppDomain_AssemblyResolve(ByVal sender As Object, ByVal e As System.ResolveEventArgs) As Assembly
        Dim name = e.Name
        ' "DorteTia.Foo, Version=..., Culture=..." becomes "Foo", the cache key and the name
        ' searched for.
        Dim shortName = name.Split(","c)(0)
        ' Every occurrence of the prefix is removed, not just a leading one.
        shortName = shortName.Replace("DorteTia.", "")

        Dim result As Assembly = Nothing
        ' A single lock covers the cache check, the search and the insert, so two threads asking
        ' for the same name cannot both search and both call Add.
        SyncLock ResolvedAssemblies
        ' TryGetValue also succeeds for a cached Nothing, so a name that failed once returns
        ' Nothing straight away.
        If ResolvedAssemblies.TryGetValue(shortName, result) Then
            Return result
        End If

        For Each loadedAssembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim assemblyName = loadedAssembly.GetName().FullName

            ' The match is case-insensitive and the bare "System" alternative is not anchored. Any
            ' full name containing "system", or starting with "Microsoft.", or containing
            ' "__TempAsm" plus a digit, is skipped without reading its resources.
            If Regex.IsMatch(assemblyName, "(mscorlib|System|^System\.|^Microsoft\.|__TempAsm\d)", RegexOptions.IgnoreCase) Then
                Continue For
            End If

            ' An exception while listing resources or loading one is swallowed. Only that assembly
            ' is abandoned, and the outer loop goes on to the next one.
            Try
                For Each manifestName In loadedAssembly.GetManifestResourceNames()
                    If IsDllFile(manifestName) Then
                        ' "App.Resources.Foo.dll" splits so that the name before the extension,
                        ' "Foo" or a dotted tail such as "Foo.Bar", is compared with the short name.
                        Dim parts = manifestName.Split("."c)
                        ' Everything before the last dot is kept, so "App.Resources.Foo.dll" gives
                        ' "App.Resources.Foo". Math.Max keeps the count non-negative.
                        Dim baseName = String.Join(".", parts, 0, Math.Max(parts.Length - 1, 0))
                        ' This takes three tries. Short name "Foo" matches "App.Resources.Foo.dll"
                        ' through parts(Length-2) = "Foo". Short name "Foo.Bar" matches
                        ' "App.Foo.Bar.dll" through baseName ending in ".Foo.Bar". A resource
                        ' literally named "Foo.dll" matches through baseName = "Foo".
                        If parts.Length >= 2 AndAlso (EqualStrings(parts(parts.Length - 2), shortName) OrElse EqualStrings(baseName, shortName) OrElse baseName.EndsWith("." & shortName, StringComparison.OrdinalIgnoreCase)) Then
                            result = AssemblyLoader.LoadFromManifestResources(loadedAssembly, manifestName)

                            DebugHelpers.Trace(1, "AssemblyResolve: " & e.Name & " -> " & manifestName)
                            ' Exit For leaves only the resource loop of the current assembly. The
                            ' outer loop keeps iterating over the remaining assemblies.
                            Exit For
                        End If
                    End If
                Next

            Catch ex As Exception
            End Try
        Next

        If result Is Nothing Then
            DebugHelpers.Trace(1, "AssemblyResolve: " & e.Name & " ->  (failed)")
        End If
        ' The result is cached even when it is Nothing, which is what makes failed names cheap to
        ' ask for again.
        ResolvedAssemblies.Add(shortName, result)
        Return result
        End SyncLock
    End Function

    Public Function InitializeFormChaining6(ByVal ParamArray arguments() As String) As Boolean
        ' Delegates to VB6HiddenStartupForm.Run and passes the startup arguments through
        ' unchanged.
        Return VB6HiddenStartupForm.Run(arguments)
    End Function

    Public Function InvokeMethod6(ByVal obj As Object, ByVal methodName As String, ByVal ParamArray arguments() As Object) As Object
        ' The lookup is by name over public and non-public instance methods. An overloaded name
        ' makes GetMethod throw AmbiguousMatchException, and a Nothing obj throws before the
        ' lookup.
        Dim method = obj.GetType().GetMethod(methodName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        If method IsNot Nothing Then
            ' Arguments are passed as the array itself, so ByRef parameters of the target write
            ' their results back into arguments.
            Return method.Invoke(obj, arguments)
        End If
        ' A missing method is not an error here. The caller just gets Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Emulates auto-instancing: the caller's variable is filled with a new T on first use and
    ''' reused afterwards. For value types the Nothing test is false, so the value comes back
    ''' unchanged.
    ''' </summary>
    Public Function AutoNew6(Of T As New)(ByRef Obj As T) As T
        If Obj Is Nothing Then
            Obj = New T
        End If
        Return Obj
    End Function

    ''' <summary>
    ''' Returns its argument as a function result. The callee then receives a value instead of the
    ''' caller's variable, so a ByRef write inside the callee cannot reach that variable.
    ''' </summary>
    Public Function ByVal6(Of T)(ByVal Obj As T) As T
        Return Obj
    End Function

    Public Sub SetNothing6(Of T)(ByRef Obj As T)
        ' A variable that is already Nothing is left alone, which is also what makes unused
        ' optional arguments in the overloads below harmless.
        If Obj Is Nothing Then Exit Sub

        ' if Obj is IDisposable, invoke the Dispose() method
        Dim disp = TryCast(Obj, IDisposable)
        ' Dispose runs before any COM release, so an object that is both gets disposed first.
        If disp IsNot Nothing Then disp.Dispose()

        ' if Obj is a ComObj, release it
        If Marshal.IsComObject(Obj) Then
            ' release until it reaches 0 or less
            Do
            Loop While Marshal.ReleaseComObject(Obj) > 0
        End If

        ' The caller's variable is cleared only after Dispose and the COM release have run. If
        ' either of them throws, the variable keeps its reference.
        Obj = Nothing
    End Sub
    ''' <summary>
    ''' Each multi-argument overload clears its references one by one, in argument order, through
    ''' the generic version with T = Object.
    ''' </summary>
    Public Sub SetNothing6(ByRef Obj1 As Object, ByRef Obj2 As Object)
        SetNothing6(Obj1)
        SetNothing6(Obj2)
    End Sub
    Public Sub SetNothing6(ByRef Obj1 As Object, ByRef Obj2 As Object, ByRef Obj3 As Object)
        SetNothing6(Obj1)
        SetNothing6(Obj2)
        SetNothing6(Obj3)
    End Sub
    Public Sub SetNothing6(ByRef Obj1 As Object, ByRef Obj2 As Object, ByRef Obj3 As Object, ByRef Obj4 As Object)
        SetNothing6(Obj1)
        SetNothing6(Obj2)
        SetNothing6(Obj3)
        SetNothing6(Obj4)
    End Sub
    Public Sub SetNothing6(ByRef Obj1 As Object, ByRef Obj2 As Object, ByRef Obj3 As Object, ByRef Obj4 As Object, ByRef Obj5 As Object)
        SetNothing6(Obj1)
        SetNothing6(Obj2)
        SetNothing6(Obj3)
        SetNothing6(Obj4)
        SetNothing6(Obj5)
    End Sub
    ''' <summary>
    ''' Obj7 to Obj20 default to Nothing, so a call with 6 to 20 variables clears exactly the ones
    ''' passed.
    ''' </summary>
    Public Sub SetNothing6(ByRef Obj1 As Object, ByRef Obj2 As Object, ByRef Obj3 As Object, ByRef Obj4 As Object, ByRef Obj5 As Object, ByRef Obj6 As Object, _
        Optional ByRef Obj7 As Object = Nothing, Optional ByRef Obj8 As Object = Nothing, Optional ByRef Obj9 As Object = Nothing, Optional ByRef Obj10 As Object = Nothing, _
        Optional ByRef Obj11 As Object = Nothing, Optional ByRef Obj12 As Object = Nothing, Optional ByRef Obj13 As Object = Nothing, Optional ByRef Obj14 As Object = Nothing, _
        Optional ByRef Obj15 As Object = Nothing, Optional ByRef Obj16 As Object = Nothing, Optional ByRef Obj17 As Object = Nothing, Optional ByRef Obj18 As Object = Nothing, _
        Optional ByRef Obj19 As Object = Nothing, Optional ByRef Obj20 As Object = Nothing)
        SetNothing6(Obj1)
        SetNothing6(Obj2)
        SetNothing6(Obj3)
        SetNothing6(Obj4)
        SetNothing6(Obj5)
        SetNothing6(Obj6)
        SetNothing6(Obj7)
        SetNothing6(Obj8)
        SetNothing6(Obj9)
        SetNothing6(Obj10)
        SetNothing6(Obj11)
        SetNothing6(Obj12)
        SetNothing6(Obj13)
        SetNothing6(Obj14)
        SetNothing6(Obj15)
        SetNothing6(Obj16)
        SetNothing6(Obj17)
        SetNothing6(Obj18)
        SetNothing6(Obj19)
        SetNothing6(Obj20)
    End Sub

    Public Function IsTypeOf6(ByVal obj As Object, ByVal type As Type) As Boolean
        ' A Nothing reference, or an empty VB6Variant that unwraps to one, never matches any type.
        If obj Is Nothing Then Return False
        Dim objectType = obj.GetType()
        If objectType Is GetType(VB6Variant) Then
            ' VB6Variant wrappers are unwrapped recursively, so the test applies to the value they
            ' hold.
            Return IsTypeOf6(DirectCast(obj, VB6Variant).Value, type)
        End If

        If type Is GetType(Object) Then
            ' Testing against Object is true only for reference types other than String. For
            ' example, a boxed Integer or a String gives False, while a Form gives True.
            If objectType Is GetType(String) OrElse objectType.IsValueType Then
                Return False
            End If
            Return True
        End If

        ' Derived types count only for Control, Form, VB6Form, VB6MdiForm and interfaces. For
        ' those, a TextBox tested against Control gives True.
        If type Is GetType(Control) OrElse type Is GetType(Form) OrElse type Is GetType(VB6Form) OrElse type Is GetType(VB6MdiForm) OrElse type.IsInterface Then
            Return type.IsAssignableFrom(objectType)

        Else
            ' Any other target needs the exact runtime type, so an instance of a subclass tested
            ' against its base class gives False.
            Return objectType Is type
        End If
    End Function

    Public Function GetDefaultMember6(Of T)(ByVal obj As Object, ByVal ParamArray args As Object()) As Object
        If obj IsNot Nothing AndAlso TypeOf obj Is VB6Variant Then
            ' An empty VB6Variant is turned into the default value of the requested T. Numeric
            ' types get a boxed Integer 0, not a value of T itself.
            If DirectCast(obj, VB6Variant).IsEmpty Then
                Select Case GetType(T)
                    Case GetType(String), GetType(StringBuilder6)
                        Return ""
                    Case GetType(Byte), GetType(SByte), GetType(Short), GetType(Integer), GetType(Long), GetType(UShort), GetType(UInteger), GetType(ULong), GetType(Single), GetType(Double), GetType(Decimal)
                        Return 0
                    Case GetType(Char)
                        Return ControlChars.NullChar
                    Case GetType(Boolean)
                        Return False
                    Case GetType(Date)
                        ' This date is day zero of OLE Automation dates, the value an empty
                        ' Variant reads as when used as a Date.
                        Return New Date(1899, 12, 30)
                End Select

            End If
        End If
        ' Any other T, and any non-empty value, goes through the untyped resolution below.
        Return GetDefaultMember6(obj, args)
    End Function
    Public Function GetDefaultMember6(ByVal obj As Object, ByVal ParamArray args As Object()) As Object
        ' Primitive and missing values are their own default member, so they return unchanged and
        ' the arguments are ignored.
        If IsPrimitiveType(obj) OrElse IsMissing6(obj) Then
            Return obj

        ElseIf TypeOf obj Is VB6Variant Then
            Dim variantValue = CType(obj, VB6Variant)
            ' The same arguments are applied to the value inside the variant, so indexing through
            ' a variant behaves like indexing its content.
            Return GetDefaultMember6(variantValue.Value, args)

        ElseIf TypeOf obj Is IVB6FixedString Then
            Return DirectCast(obj, IVB6FixedString).Value

        ElseIf obj.GetType().Name.StartsWith("VB6FixedString_") AndAlso obj.GetType().GetProperty("Value") IsNot Nothing Then
            Return obj.GetType().InvokeMember("Value", BindingFlags.GetProperty, Nothing, obj, Nothing)

        ElseIf TypeOf obj Is Image Then
            Return GetPictureHandle6(CType(obj, Image))

        ElseIf TypeOf obj Is Array Then
            ' With no arguments the whole array is the result, passed through CloneArray6.
            If args Is Nothing OrElse args.Length = 0 Then
                Return CloneArray6(obj)
            Else
                ' force default member as we're accessing an array item
                Dim realArray = DirectCast(obj, Array)
                Dim otherIndices As Object() = Nothing
                ' Take a 2-D array with args (1, 2, "k"). GetIndicesArray gives indices {1, 2} and
                ' leaves {"k"}, so the element at [1, 2] gets its own default member read with
                ' "k".
                Dim item = realArray.GetValue(GetIndicesArray(args, realArray.Rank, otherIndices))
                Return GetDefaultMember6(item, otherIndices)
            End If

        ElseIf TypeOf obj Is IVB6Array Then
            If args Is Nothing OrElse args.Length = 0 Then
                Return CloneArray6(obj)
            Else
                ' force default member as we're accessing an array item
                Dim realArray = DirectCast(obj, IVB6Array)
                Dim otherIndices As Object() = Nothing
                Dim item = realArray.GetValue(GetIndicesArray(args, realArray.Rank, otherIndices))
                Return GetDefaultMember6(item, otherIndices)
            End If
        End If

        ' Other objects use their resolved default member. When there is none, the object itself
        ' is the value.
        Dim mi = GetDefaultMemberInfo(obj)
        Dim value As Object

        If mi Is Nothing Then
            value = obj
        ElseIf TypeOf mi Is FieldInfo Then
            value = DirectCast(mi, FieldInfo).GetValue(obj)
        ElseIf TypeOf mi Is PropertyInfo Then
            Dim pi = DirectCast(mi, PropertyInfo)
            ' if this call has no argument it may try to access the property itself
            If (args Is Nothing OrElse args.Length = 0) AndAlso pi.GetIndexParameters().Length > 0 Then
                ' A parameterized property called with no arguments stands for the object itself,
                ' for example a collection whose default is Item(index). It is returned as is.
                Return obj
            End If
            value = pi.GetValue(obj, args)
        ElseIf TypeOf mi Is MethodInfo Then
            Dim mt = DirectCast(mi, MethodInfo)
            ' The same rule applies to a default method that requires parameters: with no
            ' arguments the object itself is returned.
            If (args Is Nothing OrElse args.Length = 0) AndAlso mt.GetParameters().Length > 0 Then
                Return obj
            End If
            value = mt.Invoke(obj, args)
        Else
            Return obj
        End If

        If TypeOf value Is Drawing.Color Then
            ' Color values become OLE color integers, the form VB6-style code expects from a
            ' default member.
            value = ToOleColor6(CType(value, Color))
        ElseIf TypeOf value Is Array Then
            value = CloneArray6(value)
        End If

        Return value
    End Function

    Friend Function GetDefaultMemberIfObject(ByVal value As Object) As Object
        value = GetVB6VariantValue(value)
        ' Variants are unwrapped first. Only non-array objects are replaced by their default
        ' member, so numbers, strings and arrays pass through.
        If value IsNot Nothing AndAlso IsObject6(value) AndAlso Not IsArray6(value) Then
            value = GetDefaultMember6(value)
        End If
        Return value
    End Function

    Public Sub SetDefaultMember6(ByVal obj As Object, ByVal index As Object, ByVal value As Object)
        ' These fixed-index overloads take obj ByVal. If the core replaces obj rather than
        ' modifying it, the caller's variable does not change; only the ParamArray overload below
        ' passes obj ByRef.
        SetDefaultMember6_Core(obj, New Object() {index}, value)
    End Sub
    Public Sub SetDefaultMember6(ByVal obj As Object, ByVal index As Object, ByVal index2 As Object, ByVal value As Object)
        SetDefaultMember6_Core(obj, New Object() {index, index2}, value)
    End Sub
    Public Sub SetDefaultMember6(ByVal obj As Object, ByVal index As Object, ByVal index2 As Object, ByVal index3 As Object, ByVal value As Object)
        SetDefaultMember6_Core(obj, New Object() {index, index2, index3}, value)
    End Sub
    Public Sub SetDefaultMember6(ByRef obj As Object, ByVal ParamArray args As Object())
        ' When the target is Nothing or an array and there are several arguments, the list may be
        ' an array literal rather than indices plus a value.
        If obj Is Nothing OrElse IsArray(obj) Then
            ' special case: it's an array assingment (CFI source code)
            If args.Length > 1 Then
                Dim allSameType As Boolean = True
                ' the last argument may be an array or a multi dimensional array
                For i As Integer = 0 To args.Length - 1
                    ' The scan stops at the first non-final argument that is Nothing or
                    ' non-numeric, and allSameType stays True in that case. For example ("a", "b",
                    ' "c") stops at "a" and becomes a three-element array.
                    If i < args.Length - 1 AndAlso (args(i) Is Nothing OrElse Not IsNumeric(args(i))) Then
                        Exit For
                    End If

                    ' A final argument of a different type, as in (1, "x"), clears allSameType.
                    ' The call then falls through to an indexed assignment of "x" at index 1.
                    If args(i) Is Nothing OrElse args(i).GetType() IsNot args(0).GetType() Then
                        allSameType = False
                        Exit For
                    End If
                Next
                If allSameType Then
                    ' The whole argument list, value included, becomes the new array stored in the
                    ' caller's variable.
                    obj = CloneArray6(Of Object)(args, False)
                    Return
                End If
            End If
        End If

        ' A single argument is a plain assignment to the default member, with no index.
        If args.Length = 1 Then
            SetDefaultMember6_Core(obj, New Object() {}, args(0))
        Else
            'select the last argument as value
            Dim value As Object = args(args.Length - 1)
            'resize the array to remove the value
            ReDim Preserve args(args.Length - 2)
            'call the default member of the new indexes as value
            SetDefaultMember6_Core(obj, args, value)
        End If
    End Sub
    Private Sub SetDefaultMember6_Core(ByRef obj As Object, ByVal args As Object(), ByVal value As Object)
        ' The value is passed through CloneArray6 before any branch below stores it.
        value = CloneArray6(value)
        If IsPrimitiveType(obj) Then
            ' A primitive target cannot hold a default member, so the caller's reference is simply
            ' replaced by the value.
            obj = value
            Return

        ElseIf TypeOf obj Is VB6Variant Then
            Dim variantValue = DirectCast(obj, VB6Variant)
            If IsPrimitiveType(variantValue.Value) Then
                ' A variant holding a primitive is replaced by a new variant, so the caller's
                ' variable is rebound rather than the old wrapper being changed.
                obj = New VB6Variant(value)
            Else
                ' Otherwise the value is appended after the indices and the assignment recurses
                ' into the wrapped object.
                ReDim Preserve args(args.Length)
                args(args.Length - 1) = value
                SetDefaultMember6(variantValue.Value, args)
            End If

        ElseIf TypeOf obj Is Array Then
            If args Is Nothing OrElse args.Length = 0 Then
                obj = value
                Return
            End If
            'force default member as we're accessing an array item
            Dim realArray = DirectCast(obj, Array)
            Dim otherIndices As Object() = Nothing
            Dim ind = GetIndicesArray(args, realArray.Rank, otherIndices)
            If otherIndices.Length = 0 Then
                ' The value is converted to the element type before storing, because values coming
                ' through default members may have lost their type, for example Double instead of
                ' Integer.
                value = ConvertValue(value, realArray.GetType().GetElementType())
                Dim item = realArray.GetValue(ind)
                ' array item can contain an object on which to set default member
                If item IsNot Nothing AndAlso IsObject6(item) Then
                    SetDefaultMember6(realArray.GetValue(ind), New Object() {value})
                Else
                    realArray.SetValue(value, ind)
                End If
            Else
                ' Take arr(2)(3) = v on a 1-D array. ind is {2} and otherIndices is {3}, so
                ' element 2 receives SetDefaultMember6 with {3, v}.
                ReDim Preserve otherIndices(otherIndices.Length)
                otherIndices(otherIndices.Length - 1) = value
                SetDefaultMember6(realArray.GetValue(ind), otherIndices)
            End If
            Return

        ElseIf TypeOf obj Is IVB6Array Then
            If args Is Nothing OrElse args.Length = 0 Then
                obj = value
                Return
            End If
            'force default member as we're accessing an array item
            Dim realArray = DirectCast(obj, IVB6Array)
            Dim otherIndices As Object() = Nothing
            Dim ind = GetIndicesArray(args, realArray.Rank, otherIndices)
            If otherIndices.Length = 0 Then
                ' GetElementType is Nothing for non-array types implementing IVB6Array. In that
                ' case the value is stored without conversion.
                If realArray.GetType().GetElementType() IsNot Nothing Then value = ConvertValue(value, realArray.GetType().GetElementType())
                If IsObject6(realArray.GetValue(ind)) Then
                    SetDefaultMember6(realArray.GetValue(ind), New Object() {value})
                Else
                    realArray.SetValue(value, ind)
                End If
            Else
                ReDim Preserve otherIndices(otherIndices.Length)
                otherIndices(otherIndices.Length - 1) = value
                SetDefaultMember6(realArray.GetValue(ind), otherIndices)
            End If
            Return
        End If

        Dim mi = GetDefaultMemberInfo(obj)

        If mi Is Nothing Then
            obj = value

        ElseIf TypeOf mi Is PropertyInfo Then
            Dim pi = DirectCast(mi, PropertyInfo)
            Dim indexParamsCount As Integer = pi.GetIndexParameters().Length
            ' The property is used directly only when the number of indices supplied equals its
            ' number of index parameters.
            If indexParamsCount = args.Length Then
                If pi.CanWrite Then
                    value = ConvertValue(value, pi.PropertyType)
                    pi.SetValue(obj, value, args)
                Else
                    ' old object, modified in place: force default member
                    SetDefaultMember6(pi.GetValue(obj, args), New Object() {value})
                End If
            ElseIf indexParamsCount = 0 Then
                ' this is a tricky situation, as it happens with VBA.Collection
                ' we have an indexed assignment (obj(i) = Value)
                ' but the only property available has no argument
                ' we are forced to assume that that property returns an object that provides the default indexed member

                ' access the current default member
                Dim currentValue = pi.GetValue(obj, Nothing)

                ' assign the new default member with the new index
                ReDim Preserve args(args.Length)
                args(args.Length - 1) = value
                SetDefaultMember6(currentValue, args)
            Else
                ' Any other mismatch between the indices supplied and the property's parameters is
                ' rejected.
                Throw New ArgumentException("Unsupported syntax")
            End If
            Return

        ElseIf TypeOf mi Is FieldInfo Then
            Dim fi = DirectCast(mi, FieldInfo)
            ' Fields take no index, so any indices in args are ignored here.
            value = ConvertValue(value, fi.FieldType)
            fi.SetValue(obj, value)
            Return

        ElseIf TypeOf mi Is MethodInfo Then
            ' A default method has no setter, so assigning to it is an error rather than a silent
            ' no-op.
            Throw New ArgumentException("Default member for type " & obj.GetType().FullName & " is a method and can't be assigned")
        End If

        obj = value
    End Sub

    ''' <summary>
    ''' Because of the way default members are handled, after converting an array to an indexable object we have potentially lost the target type (numbers are converted to Double!)
    ''' </summary>
    Private Function ConvertValue(ByVal value As Object, ByVal type As Type) As Object
        ' The checks run in order, so an Integer headed for Color becomes a color before the
        ' generic IConvertible branch can try ChangeType.
        If TypeOf value Is Integer AndAlso type Is GetType(Color) Then
            value = FromOleColor6(value)
        ElseIf TypeOf value Is Date AndAlso type Is GetType(Double) Then
            value = DateToDouble6(value)
        ElseIf TypeOf value Is Double AndAlso type Is GetType(Date) Then
            value = DoubleToDate6(value)
        ElseIf TypeOf value Is String AndAlso type Is GetType(Byte()) Then
            value = StringToByteArray6(value)
        ElseIf TypeOf value Is Byte() AndAlso type Is GetType(String) Then
            value = ByteArrayToString6(value)
        ElseIf TypeOf value Is IConvertible Then
            ' ChangeType throws on values that cannot be converted, for example FormatException
            ' for a non-numeric string going to Integer. Values that are not IConvertible come
            ' back unchanged.
            value = Convert.ChangeType(value, type)
        End If
        Return value
    End Function

    Private Function GetIndicesArray(ByVal args As Object(), ByVal numargs As Integer, ByRef otherIndices As Object()) As Integer()
        ' The leading numargs arguments, normally the array's rank, become integer indices.
        ' Positions with no argument stay 0, so args (3) for rank 2 gives {3, 0}.
        Dim ind(numargs - 1) As Integer
        If args.Length > numargs Then
            otherIndices = New Object(args.Length - numargs - 1) {}
        Else
            otherIndices = New Object(-1) {}
        End If
        For j As Integer = 0 To args.Length - 1
            If j < numargs Then
                ' CInt rounds to even, so an index of 2.5 becomes 2 and "3" becomes 3.
                ind(j) = CInt(args(j))
            Else
                ' Arguments beyond the rank are handed back for the element's own default member,
                ' so rank 1 with (4, "k") leaves {"k"}.
                otherIndices(j - numargs) = args(j)
            End If
        Next
        Return ind
    End Function

    <ThreadStatic>
    Friend DefaultMemberInfos As New Dictionary(Of Type, MemberInfo)
    Friend Function GetDefaultMemberInfo(ByVal obj As Object) As MemberInfo
        If DefaultMemberInfos Is Nothing Then DefaultMemberInfos = New Dictionary(Of Type, MemberInfo)
        Dim objectType As Type = obj.GetType()
        Dim defMember As MemberInfo = Nothing
        ' A generic COM wrapper exposes no usable default member through reflection, so it is
        ' rejected explicitly.
        If objectType.FullName = "System.__ComObject" Then
            Throw New ArgumentException("Default member discovery for System.__ComObject objects isn't supported.")
        End If
        If Not DefaultMemberInfos.TryGetValue(objectType, defMember) Then
            ' A type with no default member is cached as Nothing too, so the lookup below runs
            ' once per type on each thread.
            defMember = GetDefaultMemberInfo(objectType)
            DefaultMemberInfos.Add(objectType, defMember)
        End If
        Return defMember
    End Function

    Private Function GetDefaultMemberInfo(ByVal type As Type) As MemberInfo
        ' Sources are tried in priority order: VB6ObjectAttribute, DefaultMemberAttribute,
        ' DefaultPropertyAttribute, then dispatch ID 0. The first source that yields something
        ' decides.
        Dim attr = GetCustomAttribute(Of VB6ObjectAttribute)(type)
        If attr IsNot Nothing AndAlso String.IsNullOrEmpty(attr.DefaultMember) = False Then
            ' The first member with the attribute's name is taken. A name that matches no member
            ' makes the (0) index throw.
            Return type.GetMember(attr.DefaultMember)(0)
        End If
        Dim defMember = type.GetDefaultMembers()
        If defMember IsNot Nothing AndAlso defMember.Length > 0 Then
            Return defMember(0)
        End If
        Dim defProperty = GetCustomAttribute(Of DefaultPropertyAttribute)(type)
        If defProperty IsNot Nothing Then
            Return type.GetProperty(defProperty.Name)
        End If
        ' take dispatch ID=0 if it's a class with late binding
        Dim dispAtt As DispIdAttribute = Nothing
        ' Properties are searched before methods, so a property with DispId 0 takes precedence
        ' over a method with the same ID.
        For Each member As MemberInfo In type.GetProperties()
            If TryGetCustomAttribute(member, dispAtt) AndAlso dispAtt.Value = 0 Then
                Return member
            End If
        Next
        For Each member As MemberInfo In type.GetMethods()
            If TryGetCustomAttribute(member, dispAtt) AndAlso dispAtt.Value = 0 Then
                Return member
            End If
        Next
        Return Nothing
    End Function

    Public Function GetParamArray6(Of T As Class)(ByVal ParamArray args() As T) As T()
        Dim empty As T = Nothing

        ' Trailing Nothing entries are trimmed, so ("a", Nothing, Nothing) becomes a one-element
        ' array. If every entry is Nothing, no match is found and the array keeps its length.
        For i As Integer = args.Length - 1 To 0 Step -1
            If args(i) IsNot empty Then
                ReDim Preserve args(i)
                Exit For
            End If
        Next
        Return args
    End Function

    Public Sub SetParamArray6(Of T)(ByVal args() As T, _
                               Optional ByRef arg0 As T = Nothing, Optional ByRef arg1 As T = Nothing, Optional ByRef arg2 As T = Nothing, Optional ByRef arg3 As T = Nothing, Optional ByRef arg4 As T = Nothing, _
                               Optional ByRef arg5 As T = Nothing, Optional ByRef arg6 As T = Nothing, Optional ByRef arg7 As T = Nothing, Optional ByRef arg8 As T = Nothing, Optional ByRef arg9 As T = Nothing, _
                               Optional ByRef arg10 As T = Nothing, Optional ByRef arg11 As T = Nothing, Optional ByRef arg12 As T = Nothing, Optional ByRef arg13 As T = Nothing, Optional ByRef arg14 As T = Nothing, _
                               Optional ByRef arg15 As T = Nothing, Optional ByRef arg16 As T = Nothing, Optional ByRef arg17 As T = Nothing, Optional ByRef arg18 As T = Nothing, Optional ByRef arg19 As T = Nothing)
        Dim empty As T = Nothing
        ' Elements are copied into the ByRef variables by position. Variables beyond args.Length
        ' keep their values, and elements beyond the twentieth are ignored.
        For i As Integer = 0 To args.Length - 1
            Select Case i
                Case 0
                    arg0 = args(i)
                Case 1
                    arg1 = args(i)
                Case 2
                    arg2 = args(i)
                Case 3
                    arg3 = args(i)
                Case 4
                    arg4 = args(i)
                Case 5
                    arg5 = args(i)
                Case 6
                    arg6 = args(i)
                Case 7
                    arg7 = args(i)
                Case 8
                    arg8 = args(i)
                Case 9
                    arg9 = args(i)
                Case 10
                    arg10 = args(i)
                Case 11
                    arg11 = args(i)
                Case 12
                    arg12 = args(i)
                Case 13
                    arg13 = args(i)
                Case 14
                    arg14 = args(i)
                Case 15
                    arg15 = args(i)
                Case 16
                    arg16 = args(i)
                Case 17
                    arg17 = args(i)
                Case 18
                    arg18 = args(i)
                Case 19
                    arg19 = args(i)
            End Select
        Next
    End Sub

    <ThreadStatic>
    Private m_KeepAliveObjects6 As List(Of Object)

    Public ReadOnly Property KeepAliveObjects6() As List(Of Object)
        Get
            If m_KeepAliveObjects6 Is Nothing Then m_KeepAliveObjects6 = New List(Of Object)()
            Return m_KeepAliveObjects6
        End Get
    End Property

    Public Function GetReturnLabel6(ByVal returnStack As Stack(Of Integer)) As Integer
        ' An empty stack means a Return with no matching GoSub. Err.Raise throws error 3 there, so
        ' Pop is not reached.
        If returnStack.Count = 0 Then
            Err.Raise(3, , "Return without Gosub")
        End If
        Return returnStack.Pop()
    End Function

    Public Sub SetAsForegroundWindow(ByVal hWnd As Integer)
        APIWrappers.ForceForegroundWindow(hWnd)
    End Sub

    Public Sub SetAsForegroundWindow(ByVal form As Form)
        APIWrappers.ForceForegroundWindow(form.Handle.ToInt32())
    End Sub

    Friend Function ClientInfo_DirectoryPath() As String
        If ClientInfo IsNot Nothing Then Return ClientInfo.DirectoryPath
        ' Without ClientInfo, this falls back to the folder of the client assembly, which needs
        ' InitializeLibrary to have run first.
        Return System.IO.Path.GetDirectoryName(ClientAssembly.Location)
    End Function

    Friend Function ClientInfo_Title() As String
        If ClientInfo IsNot Nothing Then Return ClientInfo.Title
        ' Without ClientInfo, the title comes from the client assembly's AssemblyTitleAttribute,
        ' or "" when it has none.
        Dim attr = GetCustomAttribute(Of AssemblyTitleAttribute)(ClientAssembly)
        If attr IsNot Nothing Then
            Return attr.Title
        End If
        Return ""
    End Function

End Module
