' Emits the closing part of a generated Visual Basic class or module, and builds text snippets for
' locals, doc comments and structure members. GenerateClassFooter appends its regions in a fixed
' order: constructor, static-constructor code, dispose and finalize members, serialization
' members, Variant operators, data-binding interface members, button support, event dispatchers
' and a design-time helper class. It then lowers CodeIndentLevel and closes the type and any
' interface. GenerateCleanupCode and GenerateSetNothingCode build the body placed inside the
' dispose members. Every method first checks TranslateHelpers.UseCSharp and hands off to its CS
' counterpart, so the Visual Basic branch runs only when that flag is false; all of them read the
' shared ProjectItem.
Imports System.Text
Imports System.Text.RegularExpressions

#Region "CodeGenerator"
Partial Public Class CodeGenerator
  ' this class manages the generation of code in a format suitable for VS.NET IDE

#Region "Fields"
#End Region

#Region "Methods"
  ''' <summary>
  ''' Must run after the class body has been emitted, because it decrements CodeIndentLevel and
  ''' writes the closing End line; the regions below appear in the generated file in the same order
  ''' as the EmitCode calls.
  ''' </summary>
  Private Sub GenerateClassFooter()
    If TranslateHelpers.UseCSharp Then
      GenerateClassFooterCS()
      Return
    End If

  ' sts is scratch text that is reused for several different generated method names further down.
  Dim code, className, constructorName,  cleanupCode, sts As String

    ' Items of kind Module and classes rendered as modules get no instance constructor, since a
    ' Visual Basic module cannot declare Sub New for instances.
    If ProjectItem.Kind = ProjectItemKind.Class AndAlso ProjectItem.RenderMode <> ClassRenderMode.Module Then
      ' add the constructor
      EmitCode("#Region ""Constructor""§n§n")

      ' Only the exact instancing value "PublicNotCreatable" yields a Protected Friend
      ' constructor; every other value, including an empty one, yields a Public constructor.
      If ProjectItem.GetInstancingProperty() = "PublicNotCreatable" Then
        EmitCode("'A default constructor with Friend scope to prevent instantiation from outside the assembly§n" & _
                 "Protected Friend Sub New()§n")
      Else
        EmitCode("'A public default constructor§n" & _
                 "Public Sub New()§n")
      End If

      ' The generated constructor calls Class_Initialize_VB6 first and then the _InitProperties
      ' method, so property initialization sees whatever state the initialize handler has set.
      If HasClassInitialize Then
        EmitCode("§tClass_Initialize_VB6()§n")
      End If
      ' The method name is built from the enum name, so Kind Class gives "Class_InitProperties";
      ' the call is emitted only when IsMethodDefined finds the method, so the constructor never
      ' references a missing member.
      constructorName = ProjectItem.Kind.ToString() & "_InitProperties"
      If ProjectItem.IsMethodDefined(constructorName) Then
        EmitCode("§t§0()§n", constructorName)
      End If

      EmitCode("§t' Add initialization code here§n")
      EmitCode("End Sub§n§n" & _
               "#End Region§n§n")
    End If

    ' In DLL projects, only classes and DataEnvironments get the text returned by
    ' GetStaticConstructorCode.
    If Project.RenderAsDll Then
      If ProjectItem.Kind = ProjectItemKind.Class OrElse ProjectItem.Kind = ProjectItemKind.DataEnvironment Then
        EmitCode(GetStaticConstructorCode(ProjectItem))
      End If
    End If

    ' generate the code that disposes of the class
    If ProjectItem.Symbol.TestModifiers(SymbolModifiers.Disposable) Then
      ' The cleanup text is computed once and fills the §0 slot of whichever dispose shape is
      ' chosen. The branches are tested in order and are exclusive; a disposable item that matches
      ' none of them gets no dispose member.
      cleanupCode = GenerateCleanupCode()
      ' The cleanup runs inside Try and MyBase.Dispose runs in Finally, so the base class is
      ' disposed even when the cleanup throws.
      If ProjectItem.Kind = ProjectItemKind.DataEnvironment OrElse ProjectItem.IsMtsClass Then
        EmitCode("Protected Overrides Sub Dispose(ByVal disposing As Boolean)§n" & _
                 "§tTry§n" & _
                 "§0§tFinally§n" & _
                 "§t§tMyBase.Dispose(disposing)§n" & _
                 "§tEnd Try§n" & _
                 "End Sub§n§n", cleanupCode)
      ElseIf ProjectItem.Kind = ProjectItemKind.Class AndAlso ProjectItem.SubTerminateName Is Nothing Then
        ' A class without a terminate handler gets a single Overridable Dispose, so generated
        ' derived classes can extend it.
        EmitCode("Public Overridable Sub Dispose() Implements System.IDisposable.Dispose§n" & _
               "§0End Sub§n§n", cleanupCode)
      ElseIf ProjectItem.Kind = ProjectItemKind.Class Then
        ' A class with a terminate handler gets the full dispose pattern: a finalizer that calls
        ' Dispose(False) and swallows exceptions only when VB6Config.IgnoreExceptionsInFinalizers
        ' is true.
        EmitCode("Protected Overrides Sub Finalize()§n" & _
                 "§tTry§n" & _
                 "§t§tDispose(False)§n" & _
                 "§tCatch ex As Exception When VB6Config.IgnoreExceptionsInFinalizers§n" & _
                 "§t§t' ignore errors that might be caused by the finalization of objects that are already finalized§n" & _
                 "§tEnd Try§n" & _
                 "End Sub§n§n", ProjectItem.SubTerminateName)

        ' Dispose(True) is followed by GC.SuppressFinalize, so after an explicit Dispose the
        ' finalizer does not run the cleanup a second time.
        EmitCode("Public Sub Dispose() Implements System.IDisposable.Dispose§n" & _
                 "§tDispose(True)§n" & _
                 "§tGC.SuppressFinalize(Me)§n" & _
                 "End Sub§n§n")

        ' The cleanup text, which includes the terminate call, goes into Dispose(disposing), so
        ' both the explicit path and the finalizer path reach it.
        EmitCode("Protected Overridable Sub Dispose(ByVal disposing As Boolean)§n" & _
                 "§0End Sub§n§n", cleanupCode)
      ElseIf ProjectItem.IsForm OrElse ProjectItem.RendersAsUserControl() Then
        ' Forms and user controls get only a ClearDisposableFields method holding the cleanup
        ' text, not an IDisposable implementation.
        EmitCode("' Dispose of all IDisposable class fields§n" & _
                 "Private Sub ClearDisposableFields()§n" & _
                 "§0End Sub§n§n", cleanupCode)
      End If
    End If

    ' Serializable items round-trip through a VB6PropertyBag whose Contents is stored in the
    ' SerializationInfo under the key "Contents"; the same key is used on both sides.
    If ProjectItem.IsSerializable Then
      EmitCode("#Region ""ISerializable members""§n§n")
      ' The single SimplifyNamespace result fills all three §0 slots, so the three Serialization
      ' type names are qualified the same way.
      EmitCode("Private Sub GetObjectData(ByVal info As §0SerializationInfo, ByVal context As §0StreamingContext) Implements §0ISerializable.GetObjectData§n", _
               SimplifyNamespace("System.Runtime.Serialization"))
      EmitCode("§tDim propBag As New VB6PropertyBag§n")
      ' When no _WriteProperties method exists, a warning remark replaces the body, and the
      ' generated GetObjectData adds nothing to info.
      If ProjectItem.IsMethodDefined(ProjectItem.Kind.ToString() & "_WriteProperties") Then
        EmitCode("§t§0_WriteProperties(propBag)§n", ProjectItem.Kind.ToString())
        EmitCode("§tinfo.AddValue(""Contents"", propBag.Contents)§n")
      Else
        EmitCode(VBWarning.GetRemarkText(Nothing, VB6Library.VB6WarningID.NoCodeAddedForSerialization, 1))
      End If
      EmitCode("End Sub§n§n")

      ' Private Sub New(info, context) is the constructor the serialization framework calls when
      ' it deserializes an ISerializable type.
      EmitCode("Private Sub New(ByVal info As §0SerializationInfo, ByVal context As §0StreamingContext)§n", _
               SimplifyNamespace("System.Runtime.Serialization"))
      EmitCode("§tDim propBag As New VB6PropertyBag§n")

      ' init properties, if there is an init Prop method
      sts = ProjectItem.Kind.ToString() & "_InitProperties"
      ' _InitProperties is called before _ReadProperties, so defaults are set first and the stored
      ' values then overwrite them.
      If ProjectItem.IsMethodDefined(sts) Then
        EmitCode("§t§0()§n", sts)
      End If

      ' read properties
      If ProjectItem.IsMethodDefined(ProjectItem.Kind.ToString() & "_ReadProperties") Then
        ' Contents is read back only when _ReadProperties exists; otherwise a deserialization
        ' warning remark is emitted and the bag is left unused.
        EmitCode("§tpropBag.Contents = info.GetValue(""Contents"", GetType(Object))§n")
        EmitCode("§t§0_ReadProperties(propBag)§n", ProjectItem.Kind.ToString())
      Else
        EmitCode(VBWarning.GetRemarkText(Nothing, VB6Library.VB6WarningID.NoCodeAddedForDeserialization, 1))
      End If
      EmitCode("End Sub§n§n")
      EmitCode("#End Region§n§n")
    End If

    ' generate Variant conversion Operators
    EmitCode(GenerateVariantConversionOperators(ProjectItem.Symbol))

    ' generate the GetDataMember() method of the IVB6DataSourceClass interface, if needed
    If ProjectItem.Component.IsDataSourceClass() Then
      ' At this point sts holds "<Kind>_GetDataMember"; both IVB6DataSourceClass members below
      ' test for that same method.
      EmitCode("#Region ""IVB6DataSourceClass members""§n§n")
      EmitCode("Protected Sub DataSource_GetDataMember(ByRef dataMember As String, ByRef data As Object) Implements IVB6DataSourceClass.GetDataMember§n")
      sts = ProjectItem.Kind.ToString() & "_GetDataMember"
      If ProjectItem.IsMethodDefined(sts) Then
        EmitCode("§t§0(dataMember, data)§n", sts)
      Else
        EmitCode("§t' Insert code that returns the Data source here§n")
      End If
      EmitCode("End Sub§n§n")

      EmitCode("Protected Sub DataMemberChanged(ByVal dataMember As String) Implements IVB6DataSourceClass.DataMemberChanged§n")
      ' DataMemberChanged reuses the GetDataMember method and calls it with Nothing for both
      ' arguments, rather than calling a separate method.
      If ProjectItem.IsMethodDefined(sts) Then
        EmitCode("§t§0(Nothing, Nothing)§n", sts)
      Else
        EmitCode("§t' Insert code that notifies that DataMember has changed and recreates bound data.§n")
      End If
      ' The m_DataMembers field is created with the instance and backs the read-only DataMembers
      ' property that the interface requires.
      EmitCode("End Sub§n§n" & _
               "Private m_DataMembers As New VB6DataMembers§n" & _
               "Protected ReadOnly Property DataMembers() As VB6DataMembers Implements IVB6DataSourceClass.DataMembers§n" & _
               "§tGet§n" & _
               "§t§tReturn m_DataMembers§n" & _
               "§tEnd Get§n" & _
               "End Property§n§n")
      EmitCode("#End Region§n§n")
    End If

    ' generate the members of the IVB6SimpleBoundClass interface, if needed
    If ProjectItem.Component.IsSimpleBoundClass() Then
      EmitCode("#Region ""IVB6SimpleBoundClass members""§n§n")
      ' The IVB6SimpleBoundClass members are fixed text: CanPropertyChange always returns True,
      ' and PropertyChanged raises BoundPropertyChanged with the property name.
      EmitCode("Public Event BoundPropertyChanged As BoundPropertyChangedEventHandler Implements IVB6SimpleBoundClass.BoundPropertyChanged§n§n" & _
               "Protected Overridable Function CanPropertyChange(ByVal propertyName As String) As Boolean Implements IVB6SimpleBoundClass.CanPropertyChange§n" & _
               "§t' Changing a bound property is always allowed§n" & _
               "§tReturn True§n" & _
               "End Function§n§n" & _
               "Protected Overridable Sub PropertyChanged(Byval propertyName As String) Implements IVB6SimpleBoundClass.PropertyChanged§n" & _
               "§tRaiseEvent BoundPropertyChanged(Me, New BoundPropertyChangedEventArgs(propertyName))§n" & _
               "End Sub§n§n")
      EmitCode("#End Region§n§n")
    End If

    ' generate GetBoundValue() and SetBoundValue() methods for IVB6BoundControl interface
    If ProjectItem.BindableProperties.Count > 0 Then
      ' td fills both GetType(...) and Of ... in the templates; it stays "String" when there is no
      ' DataField property, when the lookup returns Nothing, or when the lookup throws.
      Dim td As String = "String"  ' default type

      ' The embedded template contains the %GetBoundValue% and %SetBoundValue% markers that are
      ' replaced below.
      code = ResourceUtils.GetManifestResourceFile("IVB6BoundControl.incl")

      ' convert type of data property
      Dim getValue As String = "§t§tReturn Nothing"
      Dim setValue As String = "§t§t' Nothing to do"
      ' Without a DataField property, the generated getter returns Nothing and the setter body is
      ' only a comment.
      If ProjectItem.DataFieldProperty.Length > 0 Then
        ' read DataField property into `data` object
        getValue = "§t§tReturn VB6Utils.BoundPropertyToValue(Me.§0, GetType(§1))"

        ' set the value of the DataField property from `data` object
        setValue = "§t§tMe.§0 = VB6Utils.ValueToBoundProperty(Of §1)(value)"
        ' Any exception from the symbol lookup or the type conversion is swallowed, so generation
        ' goes on with td set to "String".
        Try
          Dim sym As VBSymbol = ProjectItem.FindSymbol(ProjectItem.DataFieldProperty, Nothing, False, Nothing, "")
          If sym IsNot Nothing Then
            td = ConvertSymbolType(sym, False, False, False)
          End If
        Catch
        End Try
      End If
      ' For example, DataFieldProperty "Text" with td "String" gives the getter line "Return
      ' VB6Utils.BoundPropertyToValue(Me.Text, GetType(String))".
      code = code.Replace("%GetBoundValue%", OutputCode.FormatCode(getValue, ProjectItem.DataFieldProperty, td))
      code = code.Replace("%SetBoundValue%", OutputCode.FormatCode(setValue, ProjectItem.DataFieldProperty, td))
      ' Fully qualified System.ComponentModel references in the template are rewritten through
      ' SimplifyNamespace, matching the rest of the output.
      code = code.Replace("System.ComponentModel.", SimplifyNamespace("System.ComponentModel"))
      EmitCode(code)
    End If

    ' generate IButtonControl implementation
    If ProjectItem.RendersAsPushButtonControl() Then
      ' Push-button items get the IButtonControl template emitted unchanged.
      Dim buttonCode As String = ResourceUtils.GetManifestResourceFile("IButtonControl.incl")
      EmitCode(buttonCode)
    End If

    ' generate custom event dispatchers, if needed
    If ProjectItem.GenerateEventDispatchers() Then
      ' One delegate and dispatcher is generated per EventDelegates entry, from its key name and
      ' its symbol collection.
      For Each Entry As KeyValuePair(Of String, VBSymbolCollection) In ProjectItem.EventDelegates
        EmitCode(GenerateDelegateAndDispatcher(Entry.Key, Entry.Value))
      Next
    End If

    ' This helper class is emitted before the closing End line, so it is nested inside the
    ' generated class. §0 is empty, §1 is the item's NetName and §2 is the class name, so
    ' GetDataEnvironment returns NetName.DefInstance.
    If ProjectItem.Kind = ProjectItemKind.DataEnvironment Then
      ' generate a class that exposes the designtime instance of the DataEnvironment
      EmitCode("§n" & _
               "' this class offers support for DataEnvironment used as design-time data sources§n" & _
               "§nPublic Class §2§n" & _
               "§tInherits System.ComponentModel.Component§n" & _
               "§tImplements IVB6DataEnvironmentInstance§n§n" & _
               "§tPublic Function GetDataEnvironment() As IVB6DataEnvironment Implements IVB6DataEnvironmentInstance.GetDataEnvironment§n" & _
               "§t§tReturn §1.DefInstance§n" & _
               "§tEnd Function§n" & _
               "End Class§n§n", _
               "", ProjectItem.Symbol.NetName, _
               "DesignTimeInstance")
    End If

    ' close class/module struct/namespace
    CodeIndentLevel -= 1
    ' CodeIndentLevel has already been lowered, so the End line sits at the outer level; IIf
    ' returns Object, which is then stored in the String variable.
    className = IIf(ProjectItem.Kind = ProjectItemKind.Module _
                      OrElse ProjectItem.RenderMode = ClassRenderMode.Module, _
                    "Module", "Class")
    EmitCode("§nEnd §0§n", className)

    ' close external interface
    If ProjectItem.GeneratesInterface() Then
      ' can overwrite the module code now
      If ProjectItem.RenderMode = ClassRenderMode.Interface Then ClassCodeBuilder.Length = ClassCodeIndex
      ' When the item renders as an interface, the line above cuts ClassCodeBuilder back to
      ' ClassCodeIndex and discards the class text emitted after that point; the accumulated
      ' InterfaceCode and End Interface then follow.
      EmitCode("§n§0End Interface§n§n", InterfaceCode.ToString())
    End If
  End Sub

  ''' <summary>
  ''' Returns one declaration line, ending in vbCrLf, for each local of parentSymbol that the
  ''' procedure has not already generated, each line possibly preceded by an unused-member warning;
  ''' the result is an empty string when there are none.
  ''' </summary>
  Private Function GeneratePendingLocalSymbols(ByVal parentSymbol As VBSymbol) As String
    If TranslateHelpers.UseCSharp Then Return GeneratePendingLocalSymbolsCS(parentSymbol)

  Dim builder As String = ""
    Dim procedure As VBProcedure = ProjectItem.GetProcInfo(parentSymbol)
  Dim sts As String

    For Each symbol As VBSymbol In parentSymbol.GetLocalSymbols(False)
      ' Locals that the procedure reports as already generated are skipped, so the same
      ' declaration is not emitted twice.
      If procedure.IsLocalVariableGenerated(symbol, True) Then Continue For
      sts = Nothing

    ' Constants pass through PrepareConstForConversion before ConvertSymbol renders them with the
    ' tab-indented "Const " prefix.
    If symbol.Kind = SymbolKind.Const Then
      ' simply convert to constant
        PrepareConstForConversion(symbol)
        sts = ConvertSymbol(symbol, "§tConst ") & vbCrLf
    Else
        ' generate dim statements
        Dim dim2 As String = IIf(symbol.TestModifiers(SymbolModifiers.Static), "§tStatic ", "§tDim ")

        ' The initializer is chosen from the converted text itself: arrays get none; text ending
        ' in " As String" or " As StringBuilder6" (any case) gets = "" so the string starts empty
        ' rather than Nothing; text ending exactly " As Object" (case-sensitive) gets = Nothing.
        sts = ConvertSymbol(symbol, dim2)
        If symbol.IsArray Then
          ' no initialization for arrays

        ElseIf Regex.IsMatch(sts, " As (String|StringBuilder6)$", RegexOptions.IgnoreCase) Then
          ' limited local string
          sts &= " = """""

        ElseIf sts.EndsWith(" As Object") Then
          sts &= " = Nothing"
        End If

        sts &= vbCrLf
    End If

      ' Each warning is built with MigrationMode.Off and placed directly before the declaration it
      ' refers to.
      builder &= GetUnusedMemberWarning(symbol, sts, True, MigrationMode.Off) & sts
  Next

    Return builder
  End Function

  ''' <summary>
  ''' Builds the body placed in the dispose members: the terminate call comes first at three tabs,
  ''' then the SetNothing6 line at two tabs. The result is empty when there is neither a terminate
  ''' handler nor a disposable child.
  ''' </summary>
  Private Function GenerateCleanupCode() As String
    If TranslateHelpers.UseCSharp Then Return GenerateCleanupCodeCS()

    Dim builder As New StringBuilder

    ' generate code that invokes the VB6 Terminate procedure, if any
    ' (this code is added at the first position)
    If ProjectItem.SubTerminateName IsNot Nothing Then
      Dim methodName As String = ProjectItem.SubTerminateName
      ' User controls always call UserControl_Terminate_VB6, whatever name SubTerminateName holds;
      ' for example, "Class_Terminate" in a class yields "Class_Terminate_VB6()".
      If ProjectItem.RendersAsUserControl() Then methodName = "UserControl_Terminate"
      OutputCode.AppendCode(builder, "§t§t§t§0_VB6()§n", methodName)
    End If

    ' generate SetNothing calls
    OutputCode.AppendCode(builder, GenerateSetNothingCode(ProjectItem.Symbol, 2))

    Return builder.ToString()
  End Function

  ''' <summary>
  ''' Collects every disposable child into a single SetNothing6 call and returns an empty string
  ''' when there are none. With children a and b and indentLevel 2, it returns two tabs,
  ''' "SetNothing6(a, b)" and a newline; with indentLevel 0, it returns "SetNothing6(a, b): " for
  ''' inline use.
  ''' </summary>
  Private Function GenerateSetNothingCode(ByVal symbol As VBSymbol, Optional ByVal indentLevel As Integer = 0) As String
    If TranslateHelpers.UseCSharp Then Return GenerateSetNothingCodeCS(symbol, indentLevel)

  Dim declCode As StringBuilder = New StringBuilder
  Dim setCode As String = ""

    For Each child As VBSymbol In symbol.GetDisposableChildren(False)
      If declCode.Length > 0 Then declCode.Append(", ")
      declCode.AppendFormat(child.NetName)
    Next

    If declCode.Length > 0 Then
      setCode = OutputCode.FormatCode("SetNothing6(§0)", declCode.ToString())

      If indentLevel = 0 Then
        setCode &= ": "
      Else
        setCode = OutputCode.FormatCode("§0§1§n", _
                              New String(ControlChars.Tab, indentLevel), setCode)
      End If
    End If

    Return setCode
  End Function

  ''' <summary>
  ''' Builds an XML summary from the item's attributes, looking up "member.VB_Description" or, for
  ''' an empty memberName, the item-level "VB_Description"; it returns an empty string when the
  ''' attribute is absent.
  ''' </summary>
  Private Function GenerateDescriptionText(ByVal memberName As String) As String
  ' This information is stored in the VB_Description attribute of the member
    If TranslateHelpers.UseCSharp Then Return GenerateDescriptionTextCS(memberName)

  Dim code As String = "VB_Description"
  Dim strLiteral As String = Nothing
  Dim builder As String = ""

    If memberName.Length > 0 Then
      code = memberName & "." & code
    End If

  ' retrieve description
    If ProjectItem.Attributes.TryGetValue(code, strLiteral) Then
      ' replace escaped line breaks with spaces
      strLiteral = Regex.Replace(strLiteral, "\\\\r|\\\\n", " ")
      builder = OutputCode.FormatCode("''' <summary>§n" & _
                                      "''' §0§n" & _
                                      "''' </summary>§n", strLiteral)

      ' emit optional Description for .NET control
      If ProjectItem.RendersAsUserControl() Then
        ' User controls also get a System.ComponentModel Description attribute with the same text
        ' quoted by EmbedInQuotes; the trailing line continuation attaches it to the member
        ' declaration that follows.
        builder &= OutputCode.FormatCode("<§0Description(§1)> _§n", _
                                      SimplifyNamespace("System.ComponentModel"), _
                                      TranslateHelpers.EmbedInQuotes(strLiteral, False))
      End If
  End If

    Return builder
  End Function

  ''' <summary>
  ''' Returns the extra members of a generated structure, concatenated as initialization, wrapper
  ''' properties, file Get/Put, Dispose and Clone regions; each region is omitted when its text is
  ''' empty, so a structure needing none of them yields an empty string.
  ''' </summary>
  Private Function GenerateUDTInitialization(ByVal udtSymbol As VBSymbol) As String
    If TranslateHelpers.UseCSharp Then Return GenerateUDTInitializationCS(udtSymbol)

  Dim initCode As String = ""
  Dim csharpWrapper As String = ""
  Dim cloneCode As String = ""
  Dim attributeCode As String = ""
  Dim deepCloningCode As String = ""
  Dim readCode As String = ""
  Dim writeCode As String = ""

    ' get struct generation code
    Dim structDeclaration As String = ConvertSymbolType(udtSymbol, True, False, True)

    ' structDeclaration, the converted structure type, is reused in the Read method and in Clone.
    For Each child As VBSymbol In udtSymbol.Symbols
      Dim symName As String = child.NetName

      ' Scalars have a negative rank and arrays a positive one; arrays flagged IsUnitializedArray,
      ' and any child whose rank is 0, take neither branch and get no initialization.
      If child.ArrayRank() < 0 Then
        ' The scalar cases are tested in order and only the first match adds initialization code;
        ' a child that matches none is left with its default value.
        If child.IsUDTRequiringInitialization(Me.ProjectItem, False) Then
          ' initialize member only if it is structure that requires initialization and it can be initialized
          ' when the the instance var is declared
          initCode &= OutputCode.FormatCode("§t§t§0 = New §1(True)§n", symName, ConvertSymbolType(child, False, True, False))

        ElseIf child.TestModifiers(SymbolModifiers.UseSystemString) Then
          ' System-string storage lives in m_<name>, filled with an empty buffer of the fixed
          ' size; the wrapper property's getter truncates at the first null character and its
          ' setter truncates the value to that size.
          initCode &= OutputCode.FormatCode("§t§tm_§0 = VB6FixedString.GetEmptyBuffer(§1)§n", symName, child.FixedStringSize)

          ' generate C#-style properties that wrap the actual storage field
          csharpWrapper &= OutputCode.FormatCode("§n" & _
                                                 "§tPublic Property §0() As String§n" & _
                                                 "§t§tGet§n" & _
                                                 "§t§t§tReturn VB6FixedString.Truncate(m_§0, §1, ControlChars.NullChar)§n" & _
                                                 "§t§tEnd Get§n" & _
                                                 "§t§tSet(ByVal value As String)§n" & _
                                                 "§t§t§tm_§0 = VB6FixedString.Truncate(value, §1)§n" & _
                                                 "§t§tEnd Set§n" & _
                                                 "§tEnd Property§n", _
                                                 child.NetName, _
                                                 child.FixedStringSize)

        ElseIf child.IsFixedString AndAlso child.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) Then
          ' The NN form is constructed without arguments, while the other fixed-string form takes
          ' the size as its constructor argument.
          initCode &= OutputCode.FormatCode("§t§t§0 = New §1()§n", _
                             symName, ConvertSymbolType(child, False, True, False))
        ElseIf child.IsFixedString Then
          initCode &= OutputCode.FormatCode("§t§t§0 = New §1(§2)§n", _
                              symName, ConvertSymbolType(child, False, True, False), child.FixedStringSize)

        ElseIf child.IsAutoInstancing() AndAlso Not child.GetBooleanPragma("autonew", False) Then
          ' this trick (call ctor explicitly) works only because Autoinstancing forbids passing the default instance as ByRef arg
          initCode &= OutputCode.FormatCode("§t§t§0 = New §1§n", symName, ConvertSymbolType(child, False, True, False))

        ElseIf child.IsVB6Variant Then
          ' Variants need to be initialized as empty variants
          initCode &= OutputCode.FormatCode("§t§t§0 = VB6Variant.Empty§n", symName)

        End If

      ElseIf child.ArrayRank() > 0 AndAlso Not child.IsUnitializedArray Then
        ' Array members use New type(indices) when they use VB6Array, a create-array call for NN
        ' fixed strings, and a ReDim with the converted bounds otherwise.
        If child.TestModifiers(SymbolModifiers.UseVB6Array) Then
          initCode &= OutputCode.FormatCode("§t§t§0 = New §1(§2)§n", symName, ConvertSymbolType(child, False, True, False), ConvertIndices(child, True, Nothing))

        ElseIf child.IsFixedString AndAlso child.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) Then
          initCode &= OutputCode.FormatCode("§t§t§0§1§n", symName, GenerateCreateArrayCall(child))

        Else
          ' ReDim arrays
          initCode &= OutputCode.FormatCode("§t§tReDim §0(§1)§n", symName, ConvertIndices(child, False, Nothing))

        End If
      End If

      ' generate Clone() method calls (only UDTs and fixed-size strings need cloning)
      If child.IsArray Then
        ' deepCloningCode is overwritten by every array child, so only the warning for the last
        ' array remains and the DeepCloning constant appears once in Clone.
        cloneCode &= OutputCode.FormatCode("§t§tcopy.§0 = CloneArray6(§0, DeepCloning)§n", child.NetName)
        deepCloningCode = OutputCode.FormatCode("§0§t§tConst DeepCloning As Boolean = False§n", _
                                                VBWarning.GetRemarkText(child, VB6Library.VB6WarningID.MultiDimIsDeepCloning, 2))

      ElseIf child.IsUDTRequiringCloning(Me.ProjectItem) Then
        ' UDT members that need cloning and fixed-string members are copied through their own
        ' Clone method; all other members rely on the value copy made in Clone.
        cloneCode &= OutputCode.FormatCode("§t§tcopy.§0 = §0.Clone()§n", child.NetName)

      ElseIf child.IsFixedString() Then
        cloneCode &= OutputCode.FormatCode("§t§tcopy.§0 = §0.Clone()§n", child.NetName)
      End If

      ' maps to CType(VB6...)
      Dim valueAlias As String = If(child.FixedStringSize.Length > 0 AndAlso Not child.TestModifiers(SymbolModifiers.UseSystemString) AndAlso Not child.IsArray, ".Value", "")

      ' specifier and toCast add arguments to FileGet6 and FilePut6, and valueAlias adds .Value on
      ' writes of non-array fixed strings that do not use a system string. For a member Name of
      ' size 10 using NN, the read line is "FileGet6(Of VB6FixedString_10)(fileNumber,
      ' struct.Name, , , CObj(True))" and the write line is "FilePut6(Of
      ' VB6FixedString_10)(fileNumber, Me.Name.Value, , , CObj(True))".
      Dim specifier As String = ""
      Dim toCast As String = ""
      If child.IsArray AndAlso Not child.IsStaticArray() Then
        specifier = ", , True"
      End If

      If child.FixedStringSize.Length > 0 Then
        If specifier.Length = 0 Then specifier = ", , "
        specifier &= ", CObj(True)"

        If child.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) Then
          toCast = OutputCode.FormatCode("(Of §0_§1)", GetType(VB6Library.VB6FixedString).Name, child.FixedStringSize)
        End If
      End If
      readCode &= OutputCode.FormatCode("§t§t§tFileGet6§0(fileNumber, struct.§1§2)§n", toCast, symName, specifier)
      writeCode &= OutputCode.FormatCode("§t§tFilePut6§0(fileNumber, Me.§1§2§3)§n", toCast, symName, valueAlias, specifier)

    Next

    ' InitializeUDT is Public so an existing instance can be reinitialized, and New(True) is the
    ' way to get an initialized instance, because a Visual Basic structure cannot declare a
    ' parameterless constructor.
    If initCode.Length > 0 Then
      ' add constructor that accepts a dummy Boolean argument to disambiguate overloads
      initCode = OutputCode.FormatCode("§n#Region ""Initialization""§n§n" & _
                          "§n§tPublic Sub New(ByVal dummyArg As Boolean)§n" & _
                          "§t§tInitializeUDT()§n" & _
                          "§tEnd Sub§n§n" & _
                          "§tPublic Sub InitializeUDT()§n" & _
                          "§0§tEnd Sub§n§n" & _
                          "#End Region§n§n", initCode)
    End If

    If csharpWrapper.Length > 0 Then csharpWrapper = OutputCode.FormatCode("§n#Region ""Wrapper properties""§n§n" & _
                                                                           "§0§n#End Region§n§n", _
                                                                           csharpWrapper)

    ' generate Get/Put functions
    attributeCode = ""
    ' Read builds struct through New(True) when initialization code exists, so members are set up
    ' before FileGet6 fills them. A read past the end of the file calls FileSetEOF6 and still
    ' returns the partly filled struct.
    If udtSymbol.TestModifiers(SymbolModifiers.RequiresGetPutSupport) Then
      attributeCode = OutputCode.FormatCode("§n#Region ""IVB6FileGetPut interface""§n§n" & _
                                            "§tPublic Function Read(ByVal fileNumber As Integer, ByVal recordNumber As Long, ByVal arrayIsDynamic As Boolean, ByVal stringIsFixedLength As Boolean) As Object Implements DorteTia.VB6Library.IVB6FileGetPut.Read§n")

      If initCode.Length > 0 Then
        attributeCode &= OutputCode.FormatCode("§t§tDim struct As New §0(True)§n", structDeclaration)
      Else
        attributeCode &= OutputCode.FormatCode("§t§tDim struct As §0§n", structDeclaration)
      End If

      attributeCode &= OutputCode.FormatCode("§t§tTry§n" & _
                                             "§0§t§tCatch ex As §1EndOfStreamException§n" & _
                                             "§t§t§t' VB6 ignores attempts to read past the end of file§n" & _
                                             "§t§t§tFileSetEOF6(fileNumber)§n" & _
                                             "§t§tEnd Try§n" & _
                                             "§t§tReturn struct§n" & _
                                             "§tEnd Function§n§n", _
                                             readCode, SimplifyNamespace("System.IO"))

      attributeCode &= OutputCode.FormatCode("§tPublic Sub Write(ByVal fileNumber As Integer, ByVal recordNumber As Long, ByVal arrayIsDynamic As Boolean, ByVal stringIsFixedLength As Boolean) Implements DorteTia.VB6Library.IVB6FileGetPut.Write§n" & _
                                             "§0§tEnd Sub§n§n" & _
                                             "#End Region§n§n", _
                                             writeCode)
    End If

    ' generate SetNothing call for member structs that are disposable
    Dim disposeCode As String = GenerateSetNothingCode(udtSymbol, 2)
    ' The generated Dispose is Private and is reached only through the IDisposable interface.
    If disposeCode.Length > 0 Then
      disposeCode = OutputCode.FormatCode("#Region ""IDisposable interface""§n§n" & _
                                          "§tPrivate Sub Dispose() Implements System.IDisposable.Dispose§n" _
                       ) & disposeCode & OutputCode.FormatCode("§tEnd Sub§n§n" & _
                                                               "#End Region§n§n")
    End If

    ' Clone assigns Me to copy, which is a value copy for a structure, and then replaces array,
    ' UDT and fixed-string members with cloned ones. §2 places the DeepCloning constant before
    ' that, and the private Clone_ exposes Clone through ICloneable.
    If cloneCode.Length > 0 Then
      cloneCode = OutputCode.FormatCode("§n#Region ""Clone methods""§n§n" & _
                                        "§tPublic Function Clone() As §0§n" & _
                                        "§2§t§tDim copy As §0 = Me§n" & _
                                        "§1§t§tReturn copy§n" & _
                                        "§tEnd Function§n§n" & _
                                        "§tPrivate Function Clone_() As Object Implements System.ICloneable.Clone§n" & _
                                        "§t§tReturn Me.Clone()§n" & _
                                        "§tEnd Function§n§n" & _
                                        "#End Region§n§n", structDeclaration, cloneCode, deepCloningCode)
    End If

    Return initCode & csharpWrapper & attributeCode & disposeCode & cloneCode
  End Function

#End Region

End Class
#End Region
