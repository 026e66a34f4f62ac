' Turns a migrated VB6 project item into C# source text. For a DataEnvironment it emits a lazily
' created DefInstance and fields for connections, commands and recordsets, plus a constructor that
' builds them and methods that run each command. GenerateClassFooterCS writes everything after the
' class body: constructors, Dispose and finalizer code, ISerializable, data-binding and event
' members. It then closes the class and namespace and post-processes the whole CodeBuilder. The
' smaller helpers return text that those two routines insert, and all output passes through
' EmitCode or OutputCode with §-marked templates whose §0, §1… slots take the following arguments.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

    ''' <summary>
    ''' When set, arrays among pending locals get a default value instead of being left
    ''' uninitialized (see GeneratePendingLocalSymbolsCS).
    ''' </summary>
    Public ConvertOnErrorResumeNextToLambdas As Boolean
    Public ReadOnly ProjectItem As VBProjectItem
    Public ReadOnly Project As VBProject
    Public ReadOnly Converter As ExpressionConverter
    ''' <summary>
    ''' Length of ClassCodeBuilder where this class's code starts; the footer truncates back to it
    ''' when the item renders only as an interface.
    ''' </summary>
    Protected ClassCodeIndex As Int32
    ''' <summary>
    ''' Accumulated output for the item; the footer rewrites its whole content in a final pass, so
    ''' anything emitted after that pass skips it.
    ''' </summary>
    Protected CodeBuilder As StringBuilder
    ''' <summary>
    ''' Read by the footer to decide whether the generated constructor calls Class_Initialize_VB6.
    ''' </summary>
    Protected HasClassInitialize As Boolean

#Region "DataEnvironment C# code generation"

    ' helper method to generate the base code for a data environment
    Private Sub GenerateDataEnvironmentHeaderCS()

        ' DataEnvironments are always rendered with a DefInstance, as if they were "PublicCreatable"
        Dim ADOPrefix As String = Functions.IIF(Not TranslateHelpers.UsesADOLibrary(), "ADODB.", "DorteTia.ADOLibrary.ADO")

        ' DefInstance creates the instance on first read and returns the same object afterwards;
        ' §0 is the component's .NET name in all four places.
        EmitCode("#region DefInstance§n§n§tprivate static §0 m_DefInstance;§n§n§tpublic static §0 DefInstance§n§t{§n§t§tget§n§t§t{§n§t§t§tif (m_DefInstance == null)§n§t§t§t§tm_DefInstance = new §0();§n§t§t§treturn m_DefInstance;§n§t§t}§n§t}§n§n#endregion§n", ProjectItem.Component.NetName)

        ' First pass over the child components: binary-looking property values are moved into the
        ' item's resource bytes before any code refers to them.
        For Each childComponent As VBComponent In ProjectItem.Component.Components
            ' pick out the binary properties
            Dim Strs As New StringDictionary(Of String)
            ' Only names are collected here and swapped in the next loop, so
            ' ReplaceBinaryProperty, which receives the component, runs after this enumeration of
            ' its Properties has ended.
            For Each kvp As KeyValuePair(Of String, Object) In childComponent.Properties
                If kvp.Value Is Nothing Then Continue For
                Dim StringValue As String = kvp.Value.ToString()
                ' A value counts as binary when its text starts with a backspace or tab character;
                ' null values are skipped before ToString.
                If Not Functions.StartsWithAnyOf(StringValue, vbBack, vbTab) Then Continue For
                Dim key As String = kvp.Key
                ' Key and value are the same, so each resource is named after its property.
                Strs.Add(key, key)
            Next
            ' swap binary into a resource file, with the property name as a named resource
            For Each kvp As KeyValuePair(Of String, String) In Strs
                Dim propertyName As String = kvp.Key
                Dim resourceName As String = kvp.Value
                ' When the swap fails, a debugger break is taken only if ConditionalBreak(1)
                ' allows it; otherwise generation carries on with the next property.
                If Not ResourceUtils.ReplaceBinaryProperty(childComponent, propertyName, ProjectItem.ResourceFileBytes, VB6BinaryFormat.None, resourceName) AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop
            Next
        Next

        ' ConnectionCode collects statements for the constructor body.
        Dim ConnectionCode As New StringBuilder
        ' Holds the private command field declarations, emitted right after the public connection
        ' and recordset fields.
        Dim CommandCode As New StringBuilder
        ' Holds the public command methods, emitted after the constructor.
        Dim ParameterSetupCode As New StringBuilder

        EmitCode("§n#region Public Connection and Recordset variables§n§n")
        OutputCode.AppendCode(CommandCode, "§n// Private Command variables§n")
        OutputCode.AppendCode(ParameterSetupCode, "§n// public Command methods§n§n")
        ' Second pass: each child is either a Connection or a Recordset (a command); other type
        ' names produce nothing.
        For Each oConnection As VBComponent In ProjectItem.Component.Components
            Dim connectionName As String = oConnection.Name
            If oConnection.TypeName = "Connection" Then
                ' With the two ADOPrefix values this declares either "ADODB.Connection" or
                ' "DorteTia.ADOLibrary.ADOConnection".
                EmitCode("public §1Connection §0;§n", connectionName, ADOPrefix)
                ' Connection creation goes into the constructor, followed by wiring for any event
                ' handlers the symbol has.
                OutputCode.AppendCode(ConnectionCode, "§t// The §0 connection§n", connectionName)
                OutputCode.AppendCode(ConnectionCode, "§t§0 = CreateConnection(§1, §2);§n", connectionName, TranslateHelpersCS.EmbedInQuotesCS(connectionName, False), TranslateHelpersCS.EmbedInQuotesCS(oConnection.GetPropertyValue(Of String)("ConnectionSource", ""), False))
                ' The connection's event handlers are attached right after it is created, inside
                ' the same constructor body.
                OutputCode.AppendCode(ConnectionCode, GetEventHandlersInitializationCS(connectionName, oConnection.Symbol))
            ElseIf oConnection.TypeName = "Recordset" Then
                ' IsRSReturning decides whether a public rs<name> recordset field exists and which
                ' ExecuteCommand overload the method calls.
                Dim RSReturning As Boolean = oConnection.GetPropertyValue(Of Boolean)("IsRSReturning", False)
                Dim ParameterString As String = ""

                ' Every command gets a private m_<name> field, whether or not it returns a
                ' recordset.
                OutputCode.AppendCode(CommandCode, "private §1Command m_§0;§n", connectionName, ADOPrefix)
                OutputCode.AppendCode(ConnectionCode, "§t// The §0 command§n", connectionName)
                ' Missing design properties fall back to CommandType 1, CommandTimeout -1 and
                ' Prepared false; the Boolean is lower-cased to read as a C# literal.
                OutputCode.AppendCode(ConnectionCode, "§tm_§0 = CreateCommand(§1, §2, §3, §4, §5);§n", connectionName, _
                                      TranslateHelpersCS.EmbedInQuotesCS(connectionName, False), _
                                      TranslateHelpersCS.EmbedInQuotesCS(oConnection.GetPropertyValue(Of String)("CommandText", ""), False), _
                                      oConnection.GetPropertyValue(Of Int32)("CommandType", 1), _
                                      oConnection.GetPropertyValue(Of Int32)("CommandTimeout", -1), _
                                      oConnection.GetPropertyValue(Of Boolean)("Prepared", False).ToString().ToLower())

                ' A copy of the symbol's parameters is built so return-value entries can be
                ' dropped from the method signature without touching the symbol.
                Dim Parameters As New VBSymbolCollection
                Parameters.AddRange(oConnection.Symbol.Parameters)
                ' detect any "RETURN_VALUE" parameters and remove them...
                Dim index As Int32 = 0
                ' The index tracks the position in the shrinking copy and assumes Parameter
                ' components appear in the same order as the symbol's parameters. Example:
                ' directions 1, 4, 1 remove entry 1 once, leaving the first and third.
                For Each oParam As VBComponent In oConnection.Components
                    If oParam.TypeName <> "Parameter" Then Continue For
                    If oParam.GetPropertyValue(Of Int32)("Direction", -1) = 4 Then
                        Parameters.RemoveAt(index)
                    Else
                        index += 1
                    End If
                Next
                ' The signature lists only the remaining parameters, with any "@" stripped from
                ' the converted text.
                OutputCode.AppendCode(ParameterSetupCode, "public void §0(§1)§n{§n", connectionName, ConvertSymbolList(Parameters, "").Replace("@", ""))

                For Each oParam As VBComponent In oConnection.Components
                    If oParam.TypeName <> "Parameter" Then Continue For
                    ' The user name falls back to the real name when the component has none, and
                    ' is what the command's Parameters collection is indexed by.
                    Dim RealName As String = oParam.GetPropertyValue(Of String)("RealName", "")
                    Dim UserName As String = oParam.GetPropertyValue(Of String)("UserName", RealName)
                    Dim Direction As Int32 = oParam.GetPropertyValue(Of Int32)("Direction", -1)
                    ' CreateParameter is emitted for every parameter, including direction 4, so
                    ' the runtime command keeps its return-value slot even though the method
                    ' signature omits it.
                    OutputCode.AppendCode(ConnectionCode, "§tCreateParameter(m_§0, §1, §2, §3, §4, §5, §6);§n", _
                                          connectionName, _
                                          TranslateHelpers.EmbedInQuotes(UserName, False), oParam.GetPropertyValue(Of Int32)("DataType", -1), _
                                          Direction, oParam.GetPropertyValue(Of Int32)("Size", -1), _
                                          oParam.GetPropertyValue(Of Int32)("Precision", -1), oParam.GetPropertyValue(Of Int32)("Scale", -1))

                    ' Direction 4 parameters get no value assignment and no argument in the
                    ' parameterless overload.
                    If Direction <> 4 Then
                        OutputCode.AppendCode(ParameterSetupCode, _
                                              "§tm_§0.Parameters[§1].Value = §2;§n", _
                                              connectionName, _
                                              TranslateHelpersCS.EmbedInQuotesCS(UserName, False), TranslateHelpersCS.RenameIfReservedCS(UserName, False).Replace("@", ""))

                        ' this generates the arguments for the parameterless overload
                        Dim ParamValue As String = oParam.GetPropertyValue(Of String)("ParamValue", "")
                        ' HostType defaults to 8 when absent; a String host type gets its
                        ' design-time value quoted, others get "0" when empty.
                        Dim HostDataType As String = TranslateHelpers.HostDataTypeToVB6DataType(oParam.GetPropertyValue(Of Int32)("HostType", 8))
                        ' Example: values "abc" (String) and "" (numeric) build ParameterString
                        ' "\"abc\", 0".
                        If HostDataType = "String" Then
                            ParamValue = TranslateHelpersCS.EmbedInQuotesCS(ParamValue, False)
                        ElseIf ParamValue.Length = 0 Then
                            ParamValue = "0"
                        End If
                        If ParameterString.Length > 0 Then ParameterString &= ", "
                        ParameterString &= ParamValue
                    End If
                Next
                ' The recordset field and its CreateRecordset call exist only for row-returning
                ' commands; CommandCursorLocation defaults to 3 when unset.
                If RSReturning Then
                    EmitCode("public §1Recordset rs§0;§n", connectionName, ADOPrefix)
                    OutputCode.AppendCode(ConnectionCode, "§trs§0 = CreateRecordset(§1, m_§0, §2, §3, §4, §5);§n", _
                                          connectionName, TranslateHelpersCS.EmbedInQuotesCS(connectionName, False), _
                                          oConnection.GetPropertyValue(Of Int32)("CommandCursorLocation", 3), _
                                          oConnection.GetPropertyValue(Of Int32)("Locktype", -1), _
                                          oConnection.GetPropertyValue(Of Int32)("MaxRecords", -1), _
                                          oConnection.GetPropertyValue(Of Int32)("CacheSize", -1))
                    ' The symbol name is prefixed with "rs" only while the event wiring is
                    ' generated, so handlers bind to the rs field, then the two characters are
                    ' stripped again; the restore must follow the call.
                    oConnection.Symbol.Name = "rs" & oConnection.Symbol.Name
                    OutputCode.AppendCode(ConnectionCode, GetEventHandlersInitializationCS("rs" & connectionName, oConnection.Symbol))
                    oConnection.Symbol.Name = oConnection.Symbol.Name.Substring(2)
                End If
                ' The active connection name goes into the call unquoted, so it refers to the
                ' connection field of that name.
                Dim activeConnectionName As String = oConnection.GetPropertyValue(Of String)("ActiveConnectionName", "")
                If Not RSReturning Then
                    ' Commands that do not return recordsets are just a function call...
                    OutputCode.AppendCode(ParameterSetupCode, "§tExecuteCommand(m_§0, §1);§n", connectionName, activeConnectionName)
                Else
                    OutputCode.AppendCode(ParameterSetupCode, "§tExecuteCommand(m_§0, §1, rs§0);§n", connectionName, activeConnectionName)
                End If
                OutputCode.AppendCode(ParameterSetupCode, "}§n§n")
                ' A parameterless overload forwarding the design-time values is added only when at
                ' least one non-return parameter exists.
                If ParameterString.Length > 0 Then
                    OutputCode.AppendCode(ParameterSetupCode, "public void §0()§n{§n§t§0(§1);§n}§n§n", connectionName, ParameterString)
                End If
            End If
        Next
        ' Emission order: command fields, then the constructor built from ConnectionCode, then the
        ' command methods, all inside the region opened above.
        EmitCode(CommandCode.ToString())

        EmitCode("§npublic §0()§n{§n", ProjectItem.GetNetClassName())
        EmitCode(ConnectionCode.ToString())
        ' DataEnvironment_Initialize_VB6 is called last in the constructor, after every
        ' connection, command and recordset has been created.
        If ProjectItem.IsMethodDefined("DataEnvironment_Initialize") Then
            EmitCode("§tDataEnvironment_Initialize_VB6();§n")
        End If
        EmitCode("}§n§n")
        EmitCode(ParameterSetupCode.ToString())
        EmitCode("§n#endregion§n§n")

    End Sub

#End Region

    ''' <summary>
    ''' Emits the closing members of the class in a fixed order, then the interface code if any, the
    ''' namespace end, and finally runs the return-variable and ignore-error passes over the whole
    ''' buffer.
    ''' </summary>
    Private Sub GenerateClassFooterCS()

        ' Only classes get this default constructor; DataEnvironments get theirs from
        ' GenerateDataEnvironmentHeaderCS.
        If ProjectItem.Kind = ProjectItemKind.Class Then
            EmitCode("#region Constructor§n§n")
            ' PublicNotCreatable maps to a protected internal constructor, so the type cannot be
            ' created from outside its assembly.
            If ProjectItem.GetInstancingProperty() = "PublicNotCreatable" Then
                EmitCode("// A default constructor with internal scope to prevent instantiation from outside the assembly§nprotected internal §0()§n", ProjectItem.GetNetClassName())
            Else
                EmitCode("// A public default constructor§npublic §0()§n", ProjectItem.GetNetClassName())
            End If
            EmitCode("{§n")
            If HasClassInitialize Then
                EmitCode("§tClass_Initialize_VB6();§n")
            End If
            ' The handler name is built from the item kind, e.g. kind Class gives
            ' "Class_InitProperties", and is called only if defined.
            Dim InitPropertiesName As String = ProjectItem.Kind.ToString() & "_InitProperties"
            If ProjectItem.IsMethodDefined(InitPropertiesName) Then
                EmitCode("§t§0();§n", InitPropertiesName)
            End If
            EmitCode("§t// Add initialization code here§n")
            EmitCode("}§n§n#endregion§n§n")
        End If

        ' possibly emit the class constructor and destructor
        If Project.RenderAsDll AndAlso (ProjectItem.Kind = ProjectItemKind.Class OrElse ProjectItem.Kind = ProjectItemKind.DataEnvironment) Then
            ' Static constructor code is added only when the project renders as a DLL and the item
            ' is a class or DataEnvironment.
            EmitCode(GetStaticConstructorCode(ProjectItem))
        End If

        If ProjectItem.Symbol.TestModifiers(SymbolModifiers.Disposable) Then
            Dim DisposeCode As String = GenerateCleanupCodeCS()
            ' DataEnvironments and MTS classes override a base Dispose(bool) and always call the
            ' base in finally.
            If ProjectItem.Kind = ProjectItemKind.DataEnvironment OrElse ProjectItem.IsMtsClass Then
                EmitCode("protected override void Dispose(bool disposing)§n{§n§ttry§n§t{§n§0§t}§n§tfinally§n§t{§t§tbase.Dispose(disposing);§n§t}§n}§n§n", DisposeCode)
            Else
                ' create a Dispose... method
                If ProjectItem.Kind = ProjectItemKind.Class AndAlso ProjectItem.SubTerminateName Is Nothing Then
                    EmitCode("public virtual void Dispose()§n{§n§0}§n§n", DisposeCode)

                ElseIf ProjectItem.Kind = ProjectItemKind.Class Then
                    ' With a terminate handler, the class gets a finalizer calling Dispose(false)
                    ' that rethrows only when VB6Config.IgnoreExceptionsInFinalizers is off, plus
                    ' the usual Dispose/Dispose(bool) pair.
                    EmitCode("~§1()§n{§n§ttry§n§t{§n§t§tDispose(false);§n§t}§tcatch (Exception ex)§n§t{§n§t§tif (!VB6Config.IgnoreExceptionsInFinalizers)§n§t§t§tthrow ex;§n§t§t// ignore errors that might be caused by the finalization of objects that are already finalized§n§t}§n}§n§n", ProjectItem.SubTerminateName, ProjectItem.GetNetClassName())
                    EmitCode("public void Dispose()§n{§n§tDispose(true);§n§tGC.SuppressFinalize(this);§n}§n§n")
                    EmitCode("protected virtual void Dispose(bool disposing)§n{§n§0}§n§n", DisposeCode)

                ElseIf ProjectItem.IsForm OrElse ProjectItem.RendersAsUserControl() Then
                    ' Forms and user controls get the cleanup as ClearDisposableFields instead of
                    ' a Dispose method.
                    EmitCode("// Dispose of all IDisposable class fields§nprivate void ClearDisposableFields()§n{§n§0}§n§n", DisposeCode)
                End If
            End If
        End If

        ' If class is "Persistable" then we emit the ISerializable members
        If ProjectItem.IsSerializable Then
            EmitCode("#region ISerializable members§n§n")
            ' SimplifyNamespace supplies the prefix placed before each serialization type name.
            EmitCode("void §0ISerializable.GetObjectData(§0SerializationInfo info, §0StreamingContext context)§n{§n", SimplifyNamespace("System.Runtime.Serialization"))
            EmitCode("§tVB6PropertyBag propBag = new VB6PropertyBag();§n")
            ' Saving works only through a <Kind>_WriteProperties handler; without one a warning
            ' remark is emitted and nothing is added to info.
            Dim WritePropertiesName As String = ProjectItem.Kind.ToString() & "_WriteProperties"
            If ProjectItem.IsMethodDefined(WritePropertiesName) Then
                EmitCode("§t§0_WriteProperties(ref propBag);§n", ProjectItem.Kind.ToString())
                EmitCode("§tinfo.AddValue(""Contents"", propBag.Contents);§n")
            Else
                EmitCode(VBWarning.GetRemarkText(Nothing, VB6WarningID.NoPropertyBagMethodFound, 1))
            End If
            EmitCode("}§n§n")
            ' The deserialization constructor runs InitProperties before ReadProperties, so
            ' defaults are set first and then overwritten by stored values.
            EmitCode("private §1(§0SerializationInfo info, §0StreamingContext context)§n{§n", SimplifyNamespace("System.Runtime.Serialization"), ProjectItem.GetNetClassName())
            EmitCode("§tVB6PropertyBag propBag = new VB6PropertyBag();§n")
            Dim InitPropertiesName As String = ProjectItem.Kind.ToString() & "_InitProperties"
            If ProjectItem.IsMethodDefined(InitPropertiesName) Then
                EmitCode("§t§0();§n", InitPropertiesName)
            End If
            Dim ReadPropertiesName As String = ProjectItem.Kind.ToString() & "_ReadProperties"
            If ProjectItem.IsMethodDefined(ReadPropertiesName) Then
                EmitCode("§tpropBag.Contents = info.GetValue(""Contents"", typeof(object));§n")
                EmitCode("§t§0_ReadProperties(ref propBag);§n", ProjectItem.Kind.ToString())
            Else
                EmitCode(VBWarning.GetRemarkText(Nothing, VB6WarningID.NoReadPropertiesMethodFound, 1))
            End If
            EmitCode("}§n§n")
            EmitCode("#endregion§n§n")
        End If

        ' If any Variant conversions were needed, add the implicit conversion operators now.
        EmitCode(GenerateVariantConversionOperators(ProjectItem.Symbol))

        If ProjectItem.Component.IsDataSourceClass() Then
            Dim cs As String
            EmitCode("#region IVB6DataSourceClass members§n§n")
            EmitCode("public void GetDataMember(ref string dataMember, ref object data)§n{§n")
            ' cs holds <Kind>_GetDataMember and is reused by both members below.
            cs = ProjectItem.Kind.ToString() & "_GetDataMember"
            If ProjectItem.IsMethodDefined(cs) Then
                EmitCode("§t§0(ref dataMember, ref data);§n", cs)
            Else
                EmitCode("§t// Insert code that returns the Data source here§n")
            End If
            EmitCode("}§n§n")
            EmitCode("public void DataMemberChanged(string dataMember)§n{§n")
            If ProjectItem.IsMethodDefined(cs) Then
                ' DataMemberChanged calls the same GetDataMember handler with null references for
                ' both arguments.
                EmitCode("§tstring nullStr = null;§n§tobject nullObj = null;§n")
                EmitCode("§t§0(ref nullStr, ref nullObj);§n", cs)
            Else
                EmitCode("§t// Insert code that notifies that DataMember has changed and recreates bound data.§n")
            End If
            EmitCode("}§n§nprivate VB6DataMembers m_DataMembers = new VB6DataMembers();§npublic VB6DataMembers DataMembers§n{§n§tget§n§t{§t§treturn m_DataMembers;§n§t}§n}§n§n")
            EmitCode("#endregion§n§n")
        End If

        If ProjectItem.Component.IsSimpleBoundClass() Then
            EmitCode("#region IVB6SimpleBoundClass members§n§n")
            EmitCode("public event BoundPropertyChangedEventHandler BoundPropertyChanged;§n§npublic virtual bool CanPropertyChange(string propertyName)§n{§n§t// Changing a bound property is always allowed§n§treturn true;§n}§n§npublic virtual void PropertyChanged(string propertyName)§n{§n§tif (BoundPropertyChanged != null)§n§t§tBoundPropertyChanged(this, new BoundPropertyChangedEventArgs(propertyName));§n}§n§n")
            EmitCode("#endregion§n§n")
        End If

        ' if the project item has bound properties, then emit an IVB6BoundControl implementation
        If ProjectItem.BindableProperties.Count > 0 Then
            ' The included template has %GetBoundValue% and %SetBoundValue% slots; without a
            ' DataField property they become "return null;" and a no-op.
            Dim BoundControlCode As String = ResourceUtils.GetManifestResourceFile("IVB6BoundControlCS.incl")
            Dim getCS As String = "§t§treturn null;"
            Dim setCS As String = "§t§t// nothing to do"
            Dim DataType As String = "string"
            If ProjectItem.DataFieldProperty.Length > 0 Then
                ' Example: DataFieldProperty "Text" of type string fills the getter as "return
                ' VB6Utils.BoundPropertyToValue(this.Text, typeof(string));".
                getCS = "§t§treturn VB6Utils.BoundPropertyToValue(this.§0, typeof(§1));"
                setCS = "§t§tthis.§0 = VB6Utils.ValueToBoundProperty<§1>(value);"
                ' Any failure while resolving the field's type is swallowed, leaving DataType as
                ' "string".
                Try
                    Dim DataFieldSymbol As VBSymbol = ProjectItem.FindSymbol(ProjectItem.DataFieldProperty, Nothing, False, Nothing, "")
                    If DataFieldSymbol IsNot Nothing Then DataType = ConvertSymbolTypeCS(DataFieldSymbol, False, False, False, False)
                Catch ex As Exception
                End Try
            End If
            BoundControlCode = BoundControlCode.Replace("%GetBoundValue%", OutputCode.FormatCode(getCS, ProjectItem.DataFieldProperty, DataType))
            BoundControlCode = BoundControlCode.Replace("%SetBoundValue%", OutputCode.FormatCode(setCS, ProjectItem.DataFieldProperty, DataType))
            ' Fully qualified System.ComponentModel names in the template are shortened to
            ' whatever SimplifyNamespace returns.
            BoundControlCode = BoundControlCode.Replace("System.ComponentModel.", SimplifyNamespace("System.ComponentModel"))
            EmitCode(BoundControlCode)
        End If

        If ProjectItem.RendersAsPushButtonControl() Then
            Dim ButtonString As String = ResourceUtils.GetManifestResourceFile("IButtonControlCS.incl")
            EmitCode(ButtonString)
        End If

        If ProjectItem.GenerateEventDispatchers() Then
            ' delegates and dispatcher methods for firing all events
            For Each kvp As KeyValuePair(Of String, VBSymbolCollection) In ProjectItem.EventDelegates
                ' One delegate plus dispatcher is emitted for each entry in EventDelegates, keyed
                ' by event name.
                EmitCode(GenerateDelegateAndDispatcherCS(kvp.Key, kvp.Value))
            Next
        End If

        If ProjectItem.Kind = ProjectItemKind.DataEnvironment Then
            ' §0 is passed empty and unused; §1 is the DataEnvironment's .NET name and §2 the
            ' nested class name DesignTimeInstance.
            EmitCode("§n// this class offers support for DataEnvironment used as design-time data sources§n§npublic class §2: System.ComponentModel.Component, IVB6DataEnvironmentInstance§n{§n§tpublic IVB6DataEnvironment GetDataEnvironment()§n{§n§t§treturn §1.DefInstance;§n§t}§n}§n§n", "", ProjectItem.Symbol.NetName, "DesignTimeInstance")
        End If
        ' Indentation drops one level before the class's closing brace.
        CodeIndentLevel -= 1
        EmitCode("§n}§n")

        If ProjectItem.GeneratesInterface() Then
            If ProjectItem.RenderMode = ClassRenderMode.Interface Then
                ' remove all previous code for this class
                ClassCodeBuilder.Length = ClassCodeIndex
            End If
            EmitCode("§n§0}§n§n", InterfaceCode.ToString())
        End If

        EmitCode("§n}  // end of namespace block§n§n")

        ' These passes work on the complete text, so they must run after the namespace is closed;
        ' the buffer is then replaced with the result.
        Dim code As String = PurgeReturnVariableCS(CodeBuilder.ToString())
        code = MergeIgnoreErrorCallsCS(code)
        CodeBuilder.Length = 0
        CodeBuilder.Append(code)

    End Sub

    ''' <summary>
    ''' Returns declarations for the procedure's local symbols not yet generated, skipping For Each
    ''' loop variables and Static locals.
    ''' </summary>
    Private Function GeneratePendingLocalSymbolsCS(parentSymbol As VBSymbol) As String
        Dim code As String = ""
        Dim varLines As String

        Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(parentSymbol)
        ' output any pending local declarations
        For Each S As VBSymbol In parentSymbol.GetLocalSymbols(False)
            ' Non-const locals are recorded via AddGeneratedVariable below, so repeated calls for
            ' the same procedure don't redeclare them.
            If procInfo.IsLocalVariableGenerated(S, True) Then Continue For
            ' skip variables that were already created in the For Each statement
            If ForEachExclusiveVariables.Contains(S.Name.ToLower()) Then Continue For
            ' Normally, we don't generate static vars here
            If S.TestModifiers(SymbolModifiers.Static) Then Continue For
            varLines = Nothing
            If S.Kind = SymbolKind.Const Then
                ' Constants are prepared for conversion and emitted with a "const" prefix and no
                ' default-value logic.
                PrepareConstForConversion(S)
                varLines = ConvertSymbolCS(S, "§tconst ", False) & OutputCode.FormatCode(";§n")
            Else
                varLines = ConvertSymbolCS(S, "§t", False)
                Dim defaultValue As String = S.GetDefaultValueCS(varLines, False, Converter)
                ' Arrays are left unassigned unless ConvertOnErrorResumeNextToLambdas is set, in
                ' which case they fall through to the default-value branch.
                If S.IsArray() AndAlso Not ConvertOnErrorResumeNextToLambdas Then
                    ' uninitialized arrays don't need to be created
                ElseIf varLines.Contains(" = new ") Then
                    ' already initialized, so it is never initialized twice
                ElseIf Not S.IsArray() AndAlso S.EvalTypeSymbol(ProjectItem).Kind = SymbolKind.Type Then
                    Dim initArgument As String = Functions.IIF(S.IsUDTRequiringInitialization(ProjectItem, False), "true", "")
                    ' The type name is the first token after the leading tab marker. Example:
                    ' "§tMyPoint pt" becomes "§tMyPoint pt = new MyPoint(true)" when the UDT needs
                    ' initialization, otherwise "new MyPoint()".
                    Dim parseVar As Match = Regex.Match(varLines, "^§t(?<type>\S+)")
                    defaultValue = OutputCode.FormatCode("new §0(§1)", parseVar.Groups("type").Value, initArgument)
                    varLines = varLines & " = " & defaultValue
                ElseIf defaultValue.Length > 0 Then
                    varLines &= " = " & defaultValue
                End If
                varLines &= OutputCode.FormatCode(";§n")
                procInfo.AddGeneratedVariable(S)

            End If
            ' Any unused-member warning is placed before the declaration it refers to.
            code &= GetUnusedMemberWarning(S, varLines, True, MigrationMode.Off)
            code &= varLines

        Next

        Return code

    End Function

    ''' <summary>
    ''' Builds the body shared by the Dispose variants: a call to the converted terminate handler,
    ''' followed by SetNothing lines for disposable fields.
    ''' </summary>
    Protected Friend Overridable Function GenerateCleanupCodeCS() As String

        Dim code As New StringBuilder

        Const indentation As String = "§t§t§t"
        If ProjectItem.SubTerminateName IsNot Nothing Then
            Dim terminateName As String = ProjectItem.SubTerminateName
            ' User controls always call UserControl_Terminate, whatever SubTerminateName holds.
            If ProjectItem.RendersAsUserControl() Then terminateName = "UserControl_Terminate"
            ' Casing is normalized, e.g. "class_terminate" becomes "Class_Terminate", and the
            ' emitted call is Class_Terminate_VB6().
            terminateName = Regex.Replace(terminateName, "class", "Class", RegexOptions.IgnoreCase)
            terminateName = Regex.Replace(terminateName, "terminate", "Terminate", RegexOptions.IgnoreCase)
            OutputCode.AppendCode(code, indentation & "§0_VB6();§n", terminateName)
        End If

        ' create code to set all disposable object variables to null.
        OutputCode.AppendCode(code, GenerateSetNothingCodeCS(ProjectItem.Symbol, 2))

        Return code.ToString()

    End Function

    ''' <summary>
    ''' Emits one SetNothing(ref field) line per disposable child of the symbol, indented with
    ''' indentLevel real tab characters; none yields an empty string.
    ''' </summary>
    Private Function GenerateSetNothingCodeCS(symbol As VBSymbol, Optional indentLevel As Int32 = 0) As String

        Dim code As New StringBuilder()

        Dim children As VBSymbol() = symbol.GetDisposableChildren(False)
        For i As Int32 = 0 To children.Length - 1
            Dim child As VBSymbol = children(i)
            Dim disposeName As String = child.NetName
            OutputCode.AppendCode(code, "§0§h.SetNothing(ref §1);§n", New String(ControlChars.Tab, indentLevel), disposeName)
        Next

        Return code.ToString()
    End Function

    ''' <summary>
    ''' generates C# code to set the Description text for a type or member
    ''' </summary>
    ''' <param name="memberName"></param>
    ''' <returns></returns>
    Private Function GenerateDescriptionTextCS(memberName As String) As String

        ' get the VB_Description attribute
        Dim attrName As String = "VB_Description"
        ' Member descriptions are stored under "<member>.VB_Description", e.g.
        ' "Caption.VB_Description"; an empty name reads the type's own description.
        If memberName.Length > 0 Then attrName = memberName & "." & attrName
        Dim code As String = ""

        Dim Description As String = Nothing
        ' Returns an empty string when the attribute is absent.
        If ProjectItem.Attributes.TryGetValue(attrName, Description) Then
            ' replace "\r" or "\n" with spaces
            Description = Regex.Replace(Description, "\\r|\\n", " ")
            code = OutputCode.FormatCode("/// <summary>§n/// §0§n/// </summary>§n", Description)
            ' User controls also get a Description attribute carrying the same text as the XML
            ' summary.
            If ProjectItem.RendersAsUserControl() Then
                code &= OutputCode.FormatCode("[§0Description(§1)] §n", SimplifyNamespace("System.ComponentModel"), TranslateHelpers.EmbedInQuotes(Description, False))
            End If
        End If
        Return code

    End Function

End Class
