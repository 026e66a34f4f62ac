' Holds a fixed catalog of English warning texts describing where a converted VB6 program can
' behave differently from the original. The texts cover translation limits (GoSub, On Error,
' ByRef, default members, property blocks) and runtime replacements for forms, controls, COM+
' objects and App/Screen members that ignore or reject certain values. Every member is a Public
' Const String, which is implicitly Shared, so callers read it as VB6WarningMessages.Name without
' an instance; nothing here holds state or needs a call order. Texts containing {0} or {1} are
' composite-format templates for String.Format, and the others take no arguments. Because Const
' values are copied into each consuming assembly at compile time, an edited text only appears
' after those callers are rebuilt.
Imports System.Windows.Forms

''' <summary>
''' This class contains the warning messages inserted in for Converted Projects
''' </summary>
Public Class VB6WarningMessages

    ''' <summary>
    ''' Formatting example: String.Format(ByrefArgumentInPropertyGet, "value") gives "Argument
    ''' 'value' was passed by reference in Property Get." The single quotes around {0} are literal
    ''' text, so the caller passes the bare name without quotes.
    ''' </summary>
    Public Const ByrefArgumentInPropertyGet As String = _
        "Argument '{0}' was passed by reference in Property Get."

    ''' <summary>
    ''' Companion to the Property Get text above and the Property Set text below. The three differ
    ''' only in the block keyword, so a caller can pick one by accessor kind and format it with the
    ''' same single argument.
    ''' </summary>
    Public Const ByrefArgumentInPropertyLet As String = _
        "Argument '{0}' was passed by reference in Property Let."

    Public Const ByrefArgumentInPropertySet As String = _
        "Argument '{0}' was passed by reference in Property Set."

    ''' <summary>
    ''' Takes no arguments. It tells the reader that when the Let and Set accessors of one property
    ''' were declared with different visibility, the merged property received the broader one.
    ''' </summary>
    Public Const DifferentScopeInPropertyLetSet As String = _
        "Property Let and Property Set blocks had different scope. Broader scope assumed."

    ''' <summary>
    ''' Needs two arguments in order: {0} is the parameter name now used and {1} the name it had in
    ''' the Property Set block. String.Format(text, "value", "newObj") yields "Argument 'value' was
    ''' originally named 'newObj' in Property Set block."
    ''' </summary>
    Public Const ArgumentWithDifferentNameInPropertySet As String = _
        "Argument '{0}' was originally named '{1}' in Property Set block."

    Public Const DefaultPropertyWithZeroArguments As String = _
        "Default properties with zero (nonoptional) arguments aren't supported."

    ''' <summary>
    ''' {0} receives the optional parameter's name. The text is for properties whose accessors gave
    ''' that parameter different default values, and it does not say which default was kept.
    ''' </summary>
    Public Const DifferentDefaultValuesInProperties As String = _
        "Property block had different values for '{0}' optional parameter."

    ''' <summary>
    ''' The single {0} is a label name. The text asks the reader to rewrite a single-line If as a
    ''' block, so it reads correctly only when emitted directly above that If statement.
    ''' </summary>
    Public Const GosubInsideSingleLineIf As String = _
        "Convert next statement into a multilined If...EndIf block, and ensure that label '{0}' immediately follows the Goto/Gosub statement."

    ''' <summary>
    ''' {0} is the form name whose default-instance reference, inside that same form's code, became
    ''' Me/this. The same wording reappears below as DefaultDataEnvironmentReferenceInSameClass for
    ''' DataEnvironment instances.
    ''' </summary>
    Public Const DefaultFormReferenceInSameForm As String = _
        "Reference to default form instance '{0}' was converted to Me/this keyword."

    ''' <summary>
    ''' {0} is the variable name. The text states the rule a size must meet to be understood: a
    ''' numeric literal or a constant with a numeric value, with no arithmetic in it.
    ''' </summary>
    Public Const UnknownFixedLengthStringSize As String = _
        "Unknown size for fixed-length string '{0}' variable: change variable declaration to use a numeric value or a constant that has a numeric value (no math operations allowed)."

    ''' <summary>
    ''' One argument, the variable whose WithEvents clause was dropped. The stated reason is that
    ''' .NET Font objects raise no events, so handlers tied to that variable have nothing to fire
    ''' them.
    ''' </summary>
    Public Const SuppressWithEventsWithFonts As String = _
        "The WithEvents clause has been dropped for '{0}' variable, because .NET Font objects don't expose any event."

    Public Const FontChangedEventHandlerNotInvoked As String = _
        "Handler for FontChanged event isn't invoked."

    ''' <summary>
    ''' Takes no arguments and refers to the following loop, so it belongs directly above a For Each
    ''' over a multidimensional array where visiting order matters.
    ''' </summary>
    Public Const ForEachOnMultidimArray As String = _
        "Insert a call to TransposeArray6 method if process order in following For Each loop is significant."

    ''' <summary>
    ''' Paired with GetFontWeight below: the setter maps weight to Bold using the thresholds 400 and
    ''' 700, and the getter reports only 400 or 700. Writing 300 sets Bold False and reads back as
    ''' 400; writing 900 sets Bold True and reads back as 700.
    ''' </summary>
    Public Const SetFontWeight As String = _
        "The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher."

    Public Const GetFontWeight As String = _
        "The Font.Weight property isn't supported. This method always returns 400 for regular fonts or 700 for bold fonts."

    ''' <summary>
    ''' Two arguments: {0} is the Declare name and {1} the method now called in its place. With
    ''' ("MyApi", "Helper.Run") the result is "References to the 'MyApi' Declare were replaced by
    ''' calls to the 'Helper.Run' method." followed by the advice to delete the Declare.
    ''' </summary>
    Public Const AliasedDeclare As String = _
        "References to the '{0}' Declare were replaced by calls to the '{1}' method. Check that this Declare is useless and then delete it."

    ''' <summary>
    ''' No arguments. It explains why IDisposable locals get no Try-Finally cleanup: an On Error or
    ''' GoSub statement in the same method blocks generating that block.
    ''' </summary>
    Public Const UnableToAutoDispose As String = _
        "An On Error or GoSub statement prevents from generating Try-Finally block that clears IDisposable local variables. "

    Public Const CreatedAliasedMethod As String = _
        "This overload of the '{0}' method was generated to support by-reference values passed to ParamArray parameter."

    ''' <summary>
    ''' No arguments. It names two ways out, moving the GoSub target into a method or rewriting the
    ''' loop as Do While, so it accompanies code that was left untranslated.
    ''' </summary>
    Public Const GosubInsideFor As String = _
        "GoSub/On Gosub statements inside For and For Each loops aren't supported. Convert target code into a method or convert the loop into a Do While block."

    ''' <summary>
    ''' {0} is the property name that could not be read from the VB6 project data. The text sends
    ''' the reader to an add-in run inside the VB6 IDE to obtain it.
    ''' </summary>
    Public Const UnreadableProperty As String = _
        "Unable to read the '{0}' property. Please run the VB Migration Partner Project Dumper add-in from inside Visual Basic 6."

    ''' <summary>
    ''' Placed inside a conditional-compilation branch whose code was left as it was; takes no
    ''' arguments.
    ''' </summary>
    Public Const IgnoredIfBlock As String = _
        "Code in current #If ,#ElseIf, or #Else block hasn't been upgraded."

    ''' <summary>
    ''' Same pattern as DefaultFormReferenceInSameForm, but for a DataEnvironment; {0} is the
    ''' instance name that became Me/this.
    ''' </summary>
    Public Const DefaultDataEnvironmentReferenceInSameClass As String = _
        "Reference to default DataEnvironment instance '{0}' was converted to Me/this keyword."

    ''' <summary>
    ''' {0} is the field turned into a property so that its class can implement an interface member,
    ''' which a plain field cannot do.
    ''' </summary>
    Public Const VariableTransformedIntoProperty As String = _
        "The '{0}' variable has been transformed into a property because it must implement an interface member."

    ''' <summary>
    ''' Uses {0} twice and {1} once; String.Format lets an index repeat, so two arguments suffice.
    ''' With ("Name", "IShape") the result is "The 'Name_Aliased' property was added because the
    ''' original property doesn't match the 'IShape.Name' interface member's signature."
    ''' </summary>
    Public Const AliasedPropertyAdded As String = _
        "The '{0}_Aliased' property was added because the original property doesn't match the '{1}.{0}' interface member's signature."

    ''' <summary>
    ''' Same two arguments as AliasedPropertyAdded, {0} the property and {1} the interface. This
    ''' variant is for the case where no aliased property was added and the reader must write a
    ''' ReadOnly or WriteOnly one.
    ''' </summary>
    Public Const AliasedPropertyRequired As String = _
        "The '{0}' property doesn't match the '{1}.{0}' interface member's signature. Please add a ReadOnly or WriteOnly private Property that implements the interface member correctly."

    Public Const UnableToExtractBinaryProperty As String = _
        "Unable to extract '{0}' binary property."

    ''' <summary>
    ''' General GoSub warning with no arguments, unlike GosubInsideFor and GosubInsideSingleLineIf,
    ''' which address specific placements.
    ''' </summary>
    Public Const GoSubKeyword As String = _
        "GoSub, On GoTo, and On GoSub keywords produce unmaintainable code. Please edit the original VB6 code to get rid of this keyword."

    Public Const AddinsNotSupported As String = _
        "Visual Basic 6 add-ins can't be converted, because the VBIDE object model isn't supported by .NET."

    ''' <summary>
    ''' {0} is the control type. The text states the control was replaced by a dummy variable so
    ''' that the generated code still compiles.
    ''' </summary>
    Public Const UnsupportedControl As String = _
        "Controls of type '{0}' aren't supported. This control was replaced by a dummy variable to make the VB.NET/C# compiler happy."

    ''' <summary>
    ''' This text and the next take no arguments and say the item became a UserControl; the
    ''' UserControl_ and UserDocument_ texts near the end describe what then works differently.
    ''' </summary>
    Public Const UnsupportedPropertyPage As String = _
        "PropertyPage items are converted to UserControls."

    Public Const UnsupportedUserDocument As String = _
        "UserDocument items are converted to UserControls."

    ''' <summary>
    ''' Two arguments in order: {0} is the designer's name and {1} its file name.
    ''' </summary>
    Public Const UnsupportedDesigner As String = _
        "Designer '{0}' can't be converted (file '{1}')."

    ''' <summary>
    ''' {0} is the expression text from a compile-time directive. Braces inside it are harmless,
    ''' because String.Format parses only the format string and never its arguments.
    ''' </summary>
    Public Const UnsupportedCompileTimeExpression As String = _
        "Unsupported compile-time expression: '{0}'."

    ''' <summary>
    ''' Refers to the next statement, which was turned into a comment; takes no arguments.
    ''' </summary>
    Public Const CommentedAsInvalid As String = _
        "Next statement was commented out because it would be invalid in .NET."

    Public Const AssignedParamArray As String = _
        "One or more elements of '{0}' ParamArray are modified, but changes are not propagated back to callers. Consider using the FixParamArray pragma to generate an aliased method."

    Public Const UnableToTranslateCurrentStatement As String = _
        "Unable to translate next statement. Please fix this code manually."

    ''' <summary>
    ''' No arguments. Assigning Nothing to a default form instance is kept because it yields a fresh
    ''' instance; assigning another object has no .NET equivalent.
    ''' </summary>
    Public Const AssignmentToDefaultFormInstance As String = _
        "VB.NET doesn't support assigning new objects to default form instances. Assigning Nothing causes a new instance to be created and has the same effect."

    ''' <summary>
    ''' {0} is the symbol whose default member couldn't be resolved for reading. The next text is
    ''' the assignment counterpart and names SetDefaultMember6 instead of GetDefaultMember6.
    ''' </summary>
    Public Const MissingGetDefaultMember As String = _
        "Unable to read default member of symbol '{0}'. Consider using the GetDefaultMember6 helper method."

    Public Const MissingSetDefaultMember As String = _
        "Unable to assign default member of symbol '{0}'. Consider using the SetDefaultMember6 helper method."

    Public Const AddressOfUsedInStandardMethod As String = _
        "AddressOf keyword can't be used in calls to standard (non-Declare) methods. (You can subclass a window by overriding its WndProc protected method.)"

    ''' <summary>
    ''' Two arguments: {0} is the API method and {1} the outer function receiving its result. The
    ''' text asks for the call to be split into two statements because the result string may come
    ''' back filled with spaces.
    ''' </summary>
    Public Const ApiImproperlyUsed As String = _
        "Using the '{0}' Windows API method as an argument to the '{1}' function might result in a string filled with spaces. Please split the next line in two statements."

    ''' <summary>
    ''' This text and the next two are generic, one each for properties, methods and events, and
    ''' take no arguments. The member-specific texts below spell out exact value rules instead.
    ''' </summary>
    Public Const UnsupportedProperty As String = _
       "Unsupported property. Assigning this property a nondefault value throws an exception."

    Public Const UnsupportedMethod As String = _
       "Unsupported method. Invoking this method throws an exception."

    Public Const UnsupportedEvent As String = _
       "Unsupported event. This event will be never raised."

    ''' <summary>
    ''' Placed above a statement that handles empty, null and missing optional arguments; takes no
    ''' arguments.
    ''' </summary>
    Public Const FixOptionalParams As String = _
        "Next statement accounts for empty, null, and missing optional parameters."

    ''' <summary>
    ''' {0} is a ByRef parameter. The stated rule is that its value reaches the caller only when the
    ''' method exits normally, not when it leaves through an unhandled exception.
    ''' </summary>
    Public Const ByrefVB6Variant As String = _
        "The value of ByRef parameter '{0}' won't be returned back to the caller if the method exits because of an unhandled exception."

    ''' <summary>
    ''' Refers to a DeepCloning constant in generated structure code, which should be True when the
    ''' structure holds arrays of arrays or arrays of ICloneable structures.
    ''' </summary>
    Public Const DeepCloningMayBeRequired As String = _
        "Change DeepCloning constant to True if the structure contains arrays of arrays or arrays of ICloneable structures."

    ''' <summary>
    ''' {0} is a conversion method and {1} the argument; only {1} is quoted. String.Format(text,
    ''' "CInt", "count") gives "Using the CInt conversion method on argument 'count' prevents
    ''' by-reference semantics."
    ''' </summary>
    Public Const ConversionPreventsByrefSemantics As String = _
        "Using the {0} conversion method on argument '{1}' prevents by-reference semantics."

    Public Const InnerObjectArrayAssumed As String = _
        "The '{0}' memeber is assumed to contain an array of standard (non VB6Variant) elements."

    ''' <summary>
    ''' No arguments. Fields of a user-defined type held in a VB6Variant can be read but not written
    ''' through that variable.
    ''' </summary>
    Public Const UdtAssignmentToVB6Variant As String = _
        "Fields in a user-defined type stored in a VB6Variant variable can't be written to."

    ''' <summary>
    ''' {0} is the name of the created resource file; unlike most texts here it is not wrapped in
    ''' quotes.
    ''' </summary>
    Public Const LocalizedResourceFile As String = _
        "Additional localized resource file {0} has been created. Include this file in current project and write plumbing code for using it."

    ''' <summary>
    ''' This text and the next read as placeholders telling the reader where to write serialization
    ''' and deserialization code; neither takes arguments.
    ''' </summary>
    Public Const ObjectSerializationCode As String = _
        "Insert the code that serializes the object here"

    Public Const ObjectDeserializationCode As String = _
        "Insert the code that deserializes the object here"

    ''' <summary>
    ''' No arguments. It ties both pooling and the invocation of Activate and Deactivate to the
    ''' Enabled property of the ObjectPooling attribute.
    ''' </summary>
    Public Const ObjectPooling As String = _
        "Change the value of the Enabled property of the ObjectPooling attribute to True if this COM+ object should be pooled or if the Activate and Deactivate methods be invoked."

    ''' <summary>
    ''' The Load6 and Unload6 replacements throw, so any converted call to them fails at runtime.
    ''' </summary>
    Public Const DataEnvironmentLoadUnload As String = _
        "Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception."

    ''' <summary>
    ''' First of the On Error texts, none of which take arguments. This one arises because ref/out
    ''' parameters can't be used inside lambda expressions, so Resume Next behaviour can't be
    ''' enforced there.
    ''' </summary>
    Public Const CantUseRefParamsInLambdas As String = _
        "Unable to enforce On Error Resume Next semantics: ref/out parameters prohibited in lambda expressions"

    ''' <summary>
    ''' Names a runtime switch, VB6Helpers.OnErrorResumeNext, which can be set to False to suspend
    ''' the emulated error handling temporarily.
    ''' </summary>
    Public Const OnErrorGotoZeroInsideLambda As String = _
        "On Error Goto 0/-1 statements aren't supported. Set VB6Helpers.OnErrorResumeNext=False to temporily disable error handling"

    ''' <summary>
    ''' Names VB6Helpers.IgnoreErrorExpr as the manual way to keep Resume Next behaviour around the
    ''' next statement.
    ''' </summary>
    Public Const NextStatementMightThrow As String = _
        "Unable to enforce On Error Resume Next semantics: manually insert a call to VB6Helpers.IgnoreErrorExpr method if necessary."

    ''' <summary>
    ''' This text and the next describe On Error output that compiles but behaves differently: a
    ''' try-catch that isn't equivalent, and Resume rewritten as goto.
    ''' </summary>
    Public Const TryCatchNotFunctionallyEquivalent As String = _
        "On Error Goto statement has been converted to a try-catch block that isn't functionally equivalent"

    Public Const ResumeStatementConvertedToGoto As String = _
        "The Resume keyword has been converted to a goto statement"

    Public Const UnsupportedResumeNext As String = _
        "The Resume and Resume Next keywords can't be converted"

    Public Const UnsupportedOnErrorGotoZero As String = _
        "On Error Goto 0/-1 statements aren't supported."

    Public Const DeclareForVisualBasicRuntime As String = _
        "Declare statements used to access the Visual Basic runtime aren't supported."

    ''' <summary>
    ''' {0} is the member name. UnusedMember covers members never referenced; UnusedMemberRecursive
    ''' covers members referenced only by other unused members. The two "Removed" texts further down
    ''' report the same cases after deletion.
    ''' </summary>
    Public Const UnusedMember As String = _
        "The '{0}' member isn't used anywhere in current application."

    Public Const UnusedMemberRecursive As String = _
        "The '{0}' member is referenced only by members that haven't found to be used in the current application."

    ''' <summary>
    ''' No arguments; UnreachableCodeRemoved further down is the counterpart used once such code has
    ''' been deleted.
    ''' </summary>
    Public Const UnreachableCode As String = _
        "Unreachable code detected."

    ''' <summary>
    ''' Two arguments: {0} the unmanaged method and {1} the .NET replacement. Because {1} is a
    ''' single argument after "member(s):", several members must be joined into one string before
    ''' formatting.
    ''' </summary>
    Public Const ReplaceableDeclare As String = _
        "You can replace calls to the '{0}' unmanaged method with the following .NET member(s): {1}."

    ''' <summary>
    ''' {0} is a method name. The text asks for deletion in the VB6 project followed by a new
    ''' migration run, rather than an edit to the converted output.
    ''' </summary>
    Public Const UnnecessaryTerminateMethod As String = _
        "This '{0}' method appears to be useless. Please delete it in the original project and restart migration."

    ''' <summary>
    ''' {0} is the parameter. ByVal is suggested because nothing in the method, nor in the methods
    ''' it is passed to, was found writing it.
    ''' </summary>
    Public Const UnassignedParameter As String = _
        "The '{0}' parameter is neither assigned in current method nor is passed to methods that modify it. Consider changing its declaration using the ByVal keyword."

    ''' <summary>
    ''' The doubled quotes are VB's escape for one quote character, so with "x" the text reads: The
    ''' 'x' symbol was defined without an explicit "As" clause.
    ''' </summary>
    Public Const MissingAs As String = _
        "The '{0}' symbol was defined without an explicit ""As"" clause."

    ''' <summary>
    ''' {0} is the variable concatenated inside a loop; the text proposes StringBuilder6 as its
    ''' declared type.
    ''' </summary>
    Public Const ConcatenationInLoop As String = _
        "String concatenation inside a loop. Consider declaring the '{0}' variable as a StringBuilder6 object."

    ''' <summary>
    ''' {0} is a count at the start of the sentence. String.Format(MergedIfs, 3) gives "3 nested
    ''' If...End If blocks have been merged."; any numeric argument works, since String.Format
    ''' formats it through its ToString.
    ''' </summary>
    Public Const MergedIfs As String = _
        "{0} nested If...End If blocks have been merged."

    Public Const UnableToUseTryCatch As String = _
        "Unable to use Try-Catch in current method."

    ''' <summary>
    ''' No arguments; reported when a Return appears in a method that contains no GoSub.
    ''' </summary>
    Public Const ReturnWithoutGoSubs As String = _
        "The VB6 code contains a Return but no GoSub has been found in current method."

    Public Const ImplicitlyDeclared As String = _
        "The '{0}' variable wasn't declared explicitly."

    ''' <summary>
    ''' {0} is a COM type library name. Compare UnreferencedTypeLib below, which reports a
    ''' referenced library that nothing uses.
    ''' </summary>
    Public Const ComTypeLib As String = _
        "Current project references the '{0}' COM type library."

    Public Const UnreachableCodeRemoved As String = _
        "Unreachable code removed."

    ''' <summary>
    ''' {0} is the member name; this pair mirrors UnusedMember and UnusedMemberRecursive above,
    ''' worded for a member already deleted.
    ''' </summary>
    Public Const UnusedMemberRemoved As String = _
        "The '{0}' member has been removed because it isn't used anywhere in current application."

    Public Const UnusedMemberRecursiveRemoved As String = _
        "The '{0}' member has been removed because it is referenced only by members that haven't found to be used in the current application."

    ''' <summary>
    ''' {0} is the method name. The method was left empty because each of its statements became a
    ''' class field initializer.
    ''' </summary>
    Public Const UnnecessaryInitializeMethod As String = _
        "The '{0}' method is empty because all its statements were rendered as class field initializers."

    Public Const GeneratedOverloads As String = _
        "This overload was generated to account for optional or ref/out parameters."

    ''' <summary>
    ''' {0} names a variable or member whose type was inferred, since no type was written for it.
    ''' </summary>
    Public Const GeneratedInferredType As String = _
        "The type of variable/member '{0}' has been inferred"

    Public Const UnreferencedTypeLib As String = _
        "The '{0}' type library is never used in current project. Consider deleting it from VB6 project references."

    ''' <summary>
    ''' SavePicture6 always writes BMP whatever the file name says; LoadPicture6, in the next text,
    ''' throws when any argument besides FileName is given.
    ''' </summary>
    Public Const SavePicture As String = _
        "The SavePicture method isn't fully supported. The SavePicture6 replacement method always saves the image in BMP format."

    Public Const LoadPicture As String = _
        "The LoadPicture method isn't fully supported. The LoadPicture6 replacement throws an exception if any argument other the FileName is provided."

    ''' <summary>
    ''' The angle-bracketed &lt;NNN&gt; is literal text, not a format item, so it survives
    ''' String.Format unchanged. The reader substitutes the resource ID: ID 101 becomes
    ''' My.Resources.str101.
    ''' </summary>
    Public Const LoadResString As String = _
        "If possible, replace the call to LoadResString method with a reference to a My.Resources.str<NNN> member, where NNN is the resource ID."

    ''' <summary>
    ''' Combines doubled quotes, which VB turns into single quote characters, with the literal
    ''' markers &lt;TYPE&gt;&lt;NNN&gt;. For an icon with ID 101 the text describes
    ''' My.Resources.ico101.
    ''' </summary>
    Public Const LoadResPicture As String = _
        "If possible, replace the call to LoadResPicture method with a reference to a My.Resources.<TYPE><NNN> member, where TYPE can be ""bmp"", ""cur"", or ""ico"" and NNN is the resource ID."

    Public Const LoadResData As String = _
        "If possible, replace the call to LoadResData method with a reference to a My.Resources member."

    ''' <summary>
    ''' No arguments. ThreadStatic can't go on a local Static variable, so the text asks for a
    ''' module field and a new migration run.
    ''' </summary>
    Public Const UnableToApplyThreadStatic As String = _
        "Unable to apply the ThreadStatic attribute to local static variables. Transform the variable into a module field and re-migrate."

    ''' <summary>
    ''' IMEStatus6 always returns 0. The text points to DefaultImeMode and the ImeMode enumeration
    ''' in System.Windows.Forms, the namespace imported at the top of this file.
    ''' </summary>
    Public Const IMEStatus As String = _
        "The IMEStatus function isn't supported. The IMEStatus6 replacement method always returns 0. In .NET, this functionality is replaced by the DefaultImeMode property of most controls and by the ImeMode enumeration, both in the System.Windows.Forms namespace."

    Public Const LeftB As String = _
        "The LeftB function isn't supported. The LeftB6 replacement method behaves like Left, except it takes the length in bytes instead of characters."

    ''' <summary>
    ''' LenB6 reports twice the character count for strings, so "abc" gives 6; for structures it
    ''' uses Marshal.SizeOf. The neighbouring LeftB6, MidB6, RightB6 and InputB6 texts state that
    ''' their lengths or start positions are counted in bytes.
    ''' </summary>
    Public Const LenB As String = _
        "The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments)."

    Public Const MidB As String = _
        "The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters."

    Public Const RightB As String = _
        "The RightB function isn't supported. The RightB6 replacement method behaves like Right, except it takes the length in bytes instead of characters."

    Public Const InputB As String = _
        "The InputB function isn't supported. The InputB6 replacement method behave like InputString, except it takes the length in bytes instead of characters."

    ''' <summary>
    ''' VarPtr6, StrPtr6 and ObjPtr6 all throw when called, so converted code that reaches any of
    ''' them fails at runtime.
    ''' </summary>
    Public Const VarPtr As String = _
        "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception."

    Public Const StrPtr As String = _
        "The StrPtr function isn't supported. The StrPtr6 replacement method always throws an exception."

    Public Const ObjPtr As String = _
        "The ObjPtr function isn't supported. The ObjPtr6 replacement method always throws an exception."

    Public Const CursorsNotSupported As String = _
        "Cursor resources aren't supported. Convert the resource to a bitmap or icon, then manually edit this code."

    ''' <summary>
    ''' No arguments. Icon resources may need Icon.ToBitmap where a bitmap is expected; cursor
    ''' resources, in the text above, are not supported at all.
    ''' </summary>
    Public Const IconsNeedConversion As String = _
        "Icon resources might need to be converted to bitmaps, by invoking the Icon.ToBitmap method."

    Public Const LSet_Structures As String = _
        "The LSet keyword isn't supported for structures. This replacement method attempts to perform the copy but might crash the application."

    ''' <summary>
    ''' {0} is a parameter name. ClearArray6 is advised over Erase6 when the array passed to that
    ''' parameter is static.
    ''' </summary>
    Public Const EraseInsideMethod As String = _
        "If a static array is passed to the '{0}' parameter, then the Erase6 method should be replaced with ClearArray6."

    ''' <summary>
    ''' Calendar6 returns 0, which the text labels vbCalGreg, and throws on any non-zero assignment.
    ''' </summary>
    Public Const Calendar As String = _
       "The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception."

    ''' <summary>
    ''' Uses §0 rather than {0}. String.Format treats § as ordinary text, so this marker passes
    ''' through formatting untouched and has to be replaced by direct string substitution.
    ''' </summary>
    Public Const UnableToInsertPreCallStatements As String = _
       "Unable to insert this code before next statement: §0"

    ''' <summary>
    ''' Same §0 marker as the previous text, here for code that had to follow the preceding
    ''' statement.
    ''' </summary>
    Public Const UnableToInsertPostCallStatements As String = _
       "Unable to insert this code after previous statement: §0"

    ''' <summary>
    ''' LinkTimeout keeps what is assigned but has no effect on DDE; the LinkError text below says
    ''' that event never fires.
    ''' </summary>
    Public Const LinkTimeout As String = _
       "The LinkTimeout property isn't supported. This property retains the value assigned to it but has no effect on DDE communications."

    Public Const LinkError As String = _
       "The LinkError event isn't supported. This event never fires in converted .NET projects."

    Public Const HasDC As String = _
       "The HasDC property isn't supported and always returns False."

    ''' <summary>
    ''' hDC handles must be released through ReleaseHdc once no longer used, so every read needs a
    ''' matching release.
    ''' </summary>
    Public Const hDC As String = _
       "The hDC property requires that the ReleaseHdc method be invoked when the hDC handle isn't used any longer."

    Public Const Image As String = _
       "The Image property isn't  supported."

    Public Const FontTransparent As String = _
        "FontTransparent property isn't supported and always returns True. Assigning False to this property throws an exception."

    Public Const Palette As String = _
        "The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception."

    Public Const PaletteMode As String = _
        "The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception."

    ''' <summary>
    ''' Here zero is the value that throws, the reverse of PaletteMode just above, where non-zero
    ''' values throw.
    ''' </summary>
    Public Const Appearance As String = _
        "The Appearance property isn't supported. Assigning a zero value throws an exception."

    Public Const ClipControls As String = _
        "The ClipControls property isn't supported. Assigning a True value to this property throws an exception."

    ''' <summary>
    ''' The brackets escape the keyword Object so it can name this constant; after a dot a keyword
    ''' needs no escaping, so VB6WarningMessages.Object also compiles.
    ''' </summary>
    Public Const [Object] As String = _
        "The Object property isn't supported. This replacement property returns a reference to the control itself."

    Public Const DataBindings As String = _
        "The DataBindings property isn't supported and always returns Nothing."

    ''' <summary>
    ''' No arguments. DrawMode takes effect only for the Line method, so other drawing calls ignore
    ''' it.
    ''' </summary>
    Public Const DrawMode As String = _
        "DrawMode property is partially supported and only works with the Line method"

    Public Const App_LogEvent As String = _
       "When using the LogEvent method to log to the Windows EventLog, the source name will be '.NET Application' instead of 'VBRuntime' as in Visual Basic 6."

    ''' <summary>
    ''' Reading App.Title returns My.Application.Info.Title and assigning it throws; the text names
    ''' the main form's Text property as the way to change what Task Manager shows.
    ''' </summary>
    Public Const App_Title As String = _
        "The Title property isn't fully supported. Reading this property returns the value of My.Application.Info.Title property. Assignments throws an exception. You can change the text displayed in Windows Task Manager by assigning a new value to the main form's Text property."

    Public Const App_UnattendedApp As String = _
        "The UnattendedApp property isn't supported. This replacement property always returns False."

    Public Const App_NonModalAllowed As String = _
        "The NonModalAllowed property isn't supported and always returns True."

    Public Const App_TaskVisible As String = _
        "The TaskVisible property isn't supported. This replacement property always returns True. Assigning False to it throws an exception."

    Public Const App_RetainedProject As String = _
        "The RetainedProject property isn't supported and always returns False."

    ''' <summary>
    ''' The App Ole* texts from here to OleServerBusyTimeout follow one rule: reads return the empty
    ''' string, zero or False, and assigning any other value throws.
    ''' </summary>
    Public Const App_OleRequestPendingMsgText As String = _
        "The OleRequestPendingMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."

    Public Const App_OleRequestPendingMsgTitle As String = _
        "The OleRequestPendingMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."

    Public Const App_OleRequestPendingTimeout As String = _
        "The OleRequestPendingTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception."

    Public Const App_OleServerBusyMsgText As String = _
        "The OleServerBusyMsgText property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."

    Public Const App_OleServerBusyMsgTitle As String = _
        "The OleServerBusyMsgTitle property isn't supported. It always returns an empty string. Assigning a non-empty string throws an exception."

    Public Const App_OleServerBusyRaiseError As String = _
        "The OleServerBusyRaiseError property isn't supported. It always returns False. Assigning a True value throws an exception."

    Public Const App_OleServerBusyTimeout As String = _
        "The OleServerBusyTimeout property isn't supported. It always returns zero. Assigning a non-zero value throws an exception."

    ''' <summary>
    ''' Both Screen font texts count families only, so a family offered in several character sets
    ''' counts once. The text says using FontFamily.Families directly removes the warning.
    ''' </summary>
    Public Const Screen_FontCount As String = _
        "This property returns the number of font families and doesn't include character-set versions inside families. Use the FontFamily.Families collection to suppress this warning."

    Public Const Screen_Fonts As String = _
        "This property returns the collection of font families and doesn't include character-set versions inside families. Use the FontFamily.Families collection to suppress this warning."

    ''' <summary>
    ''' Screen6.MousePointer works only when the active form is a VB6Form.
    ''' </summary>
    Public Const Screen_MousePointer As String = _
        "The Screen6.MousePointer property sets or returns the MousePointer property of the active form, but only if it's a VB6Form."

    Public Const Screen_MouseIcon As String = _
        "The MouseIcon property always returns Nothing. Assignments to it throw an exception."

    Public Const ContextInfo_GetTransaction As String = _
        "The GetTransaction method isn't supported and always returns Nothing."

    Public Const ObjectContext_Count As String = _
        "The Count property isn't supported and always returns zero."

    ''' <summary>
    ''' Creator-name methods return the matching caller-name values, so GetDirectCreatorName always
    ''' equals GetDirectCallerName, and the original pair behaves the same way.
    ''' </summary>
    Public Const SecurityProperty_GetDirectCreatorName As String = _
        "The GetDirectCreatorName method isn't supported and always returns the same value as the GetDirectCallerName method."

    Public Const SecurityProperty_GetOriginalCreatorName As String = _
        "The GetOriginalCreatorName method isn't supported and always returns the same value as the GetOriginalCallerName method."

    Public Const ObjectConstruct_ConstructString As String = _
        "You can access the COM+ construct string directly from the argument passed to the Construct method."

    ''' <summary>
    ''' SafeRef returns its argument unchanged, so the caller gets back the same reference it passed
    ''' in.
    ''' </summary>
    Public Const IMTxAS_SafeRef As String = _
        "The SafeRef method isn't supported. This replacement method simply returns its argument."

    Public Const IMTxAS_RecycleSurrogate As String = _
        "The RecycleSurrogate method isn't supported"

    Public Const Encoder_EncodeScriptFile As String = _
        "The EncodeScriptFile method isn't supported and always throw an exception."

    ''' <summary>
    ''' NegotiatePosition accepts only zero; any non-zero assignment throws.
    ''' </summary>
    Public Const Menu_NegotiatePosition As String = _
        "The NegotiatePosition property isn't supported. Assigning any non-zero value to it throws an exception."

    Public Const Label_WordWrap As String = _
        "The WordWrap property isn't supported. This property always returns True, assigning False to it throws an exception."

    Public Const Frame_BorderStyle As String = _
        "Assigning the BorderStyle property might cause a runtime error."

    ''' <summary>
    ''' No arguments; CreateDragImage throws when invoked.
    ''' </summary>
    Public Const TreeView_CreateDragImage As String = _
        "The CreateDrawImage method isn't supported. Invoking this method throws an exception."

    Public Const ProgressBar_Negotiate As String = _
        "The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception."

    Public Const ProgressBar_Orientation As String = _
        "The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception."

    ''' <summary>
    ''' ProgressBar BorderStyle is fixed at 1; assigning 1 is accepted and any other value throws.
    ''' </summary>
    Public Const ProgressBar_BorderStyle As String = _
        "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception."

    ''' <summary>
    ''' Both image-list replacements read back ImageList, so DisabledImageList, HotImageList and
    ''' ImageList return the same list while assignments to the first two throw.
    ''' </summary>
    Public Const ToolBar_DisabledImageList As String = _
        "The DisabledImageList property isn't supported. It always returns the value of the ImageList property. Assignments throw an exception."

    Public Const ToolBar_HotImageList As String = _
        "The HotImageList property isn't supported. It always returns the value of the ImageList property. Assignments throw an exception."

    Public Const ToolBar_BorderStyle As String = _
        "The BorderStyle property isn't supported. It always returns 0=None, assignments to it throw an exception."

    Public Const ToolBar_Controls As String = _
        "The Controls property isn't supported. It always returns an empty collection."

    ''' <summary>
    ''' The Change event is dropped because toolbars can't be customized; the Customize, SaveToolbar
    ''' and RestoreToolbar texts below all throw for the same reason.
    ''' </summary>
    Public Const ToolBar_Change As String = _
        "The Change event isn't supported, because toolbars can't be customized."

    Public Const ToolBar_Style As String = _
        "The Style property isn't supported. It always returns 0=tbrStandard, assignments to it throw an exception."

    Public Const ToolBar_Customize As String = _
        "The Customize method isn't supported. Invoking it throws an exception."

    Public Const ToolBar_SaveToolbar As String = _
        "The SaveToolbar method isn't supported. Invoking it throws an exception."

    Public Const ToolBar_RestoreToolbar As String = _
        "The RestoreToolbar method isn't supported. Invoking it throws an exception."

    Public Const TabStrip_MultiSelect As String = _
        "The MultiSelect property isn't supported. It always returns False, assigning True to it throws an exception."

    Public Const TabStrip_Separators As String = _
        "The Separators property isn't supported. It always returns True, assigning False to it throws an exception."

    ''' <summary>
    ''' TabMinWidth reads 0 and accepts only 0; any non-zero assignment throws.
    ''' </summary>
    Public Const TabStrip_TabMinWidth As String = _
        "The TabMinWidth property isn't supported. It always returns 0, assigning a non-zero value to it throws an exception."

    Public Const TabStrip_TabStyle As String = _
        "The TabStyle property isn't supported. It always returns 0-Standard, assigning a non-zero value to it throws an exception."

    ''' <summary>
    ''' DeselectAll is a no-op rather than a throw, unlike the Slider ClearSel text further down.
    ''' </summary>
    Public Const TabStrip_DeselectAll As String = _
        "The DeselectAll method isn't supported. Executing it has no effect whatsoever."

    Public Const TabStrip_HighLighted As String = _
        "The HighLighted property isn't supported. It always returns False, assigning True to it throws an exception."

    ''' <summary>
    ''' The Slider selection members read False or 0 and throw on any other value, so code that sets
    ''' a selection range fails.
    ''' </summary>
    Public Const Slider_SelectRange As String = _
        "The SelectRange property isn't supported. It always returns False. Assigning a True value to it throws an exception."

    Public Const Slider_SelLength As String = _
        "The SelLength property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception."

    Public Const Slider_SelStart As String = _
        "The SelStart property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception."

    Public Const Slider_TextPosition As String = _
        "The TextPosition property isn't supported. It always returns 0-AboveLeft. Assigning a non-zero value to it throws an exception."

    Public Const Slider_ClearSel As String = _
        "The ClearSel method isn't supported. Invoking this method throws an exception."

    ''' <summary>
    ''' StartLabelEdit works only when LabelEdit is 0-tvwAutomatic; with any other setting it does
    ''' nothing useful.
    ''' </summary>
    Public Const TreeView_StartLabelEdit As String = _
        "The StartLabelEdit method works only if the LabelEdit property is set to 0-tvwAutomatic."

    ''' <summary>
    ''' ColumnHeaderIcons reads back SmallImageList, so both return the same list, and assignments
    ''' throw.
    ''' </summary>
    Public Const ListView_ColumnHeaderIcons As String = _
        "The ColumnHeaderIcons property isn't supported. It always returns the value of the SmallImageList property. Assignments throw an exception."

    Public Const ListView_FlatScrollBar As String = _
        "The FlatScrollBar property isn't supported and always returns False. Assigning True to it throws an exception."

    Public Const ListView_TextBackground As String = _
        "The TextBackground property isn't supported and always returns 1-Opaque. Assigning a 0-Transparent value to it throws an exception."

    Public Const ListView_Ghosted As String = _
        "The Ghosted property isn't supported. It always returns False. Assigning True to it throws an exception."

    Public Const ListSubItem_ToolTipText As String = _
        "The ToolTipText property isn't supported and always returns an empty string. Assigning a non-empty string to it throws an exception."

    ''' <summary>
    ''' ReportIcon reads the parent VB6ListItem's Icon. Assigning that same value or Nothing is
    ''' accepted; only a different non-Nothing value throws.
    ''' </summary>
    Public Const ListSubItem_ReportIcon As String = _
        "The ReportIcon property isn't supported. It always returns the Icon property of the parent VB6ListItem object. Assigning a different, non-Nothing value to it throws an exception."

    Public Const ListView_Picture As String = _
       "The Picture property of the ListView control isn't fully supported under .NET (it only appears where no cells are present)."

    ''' <summary>
    ''' Draw supports every Style value except imlSelected and imlFocus.
    ''' </summary>
    Public Const ImageList_Draw As String = _
       "The Draw method does not support the imlSelected and imlFocus values for the Style parameter."


    ''' <summary>
    ''' AutoBuddy always reads False, so the buddy control must be set at design time; assigning
    ''' True throws.
    ''' </summary>
    Public Const UpDown_AutoBuddy As String = _
        "The AutoBuddy property isn't supported and always returns False. You must manually set the buddy control at design time. Assigning a True value throws an exception."

    Public Const FlatScrollBar_Appearance As String = _
        "The Appearance property isn't supported. It always returns 0-fsb3D. Assigning a non-zero value throws an exception."

    Public Const FlatScrollBar_Arrows As String = _
        "The Arrows property isn't supported. It always returns 0-cc2Both. Assigning a non-zero value throws an exception."

    ''' <summary>
    ''' This text and the next two report DTPicker events that never fire; none take arguments.
    ''' </summary>
    Public Const DTPicker_CallbackKeyDown As String = _
        "The CallbackKeyDown event isn't supported."

    Public Const DTPicker_Format As String = _
        "The Format event isn't supported."

    Public Const DTPicker_FormatSize As String = _
        "The FormatSize event isn't supported."

    Public Const Slider_Text As String = _
        "The Text property isn't supported. This replacement property always returns an empty string; assigning a non-empty string to it throws an exception."

    Public Const MaskEditBox_MaxLength As String = _
        "The MaxLength property isn't supported. This replacement property always returns 0; assigning a non-zero value to it throws an exception."

    ''' <summary>
    ''' MonthView BackColor neither keeps the value nor throws: per the text, assignments do
    ''' nothing.
    ''' </summary>
    Public Const MonthView_BackColor As String = _
        "The BackColor property isn't supported. This replacement property does nothing"

    Public Const MonthView_Appearance As String = _
        "The Appearance property isn't supported. This replacement property always returns 1-cc23D; assigning a different value throws an exception."

    Public Const MonthView_BorderStyle As String = _
        "The BorderStyle property isn't supported. This replacement property always returns 0-cc2None; assigning a different value throws an exception."

    Public Const SSTab_ShowFocusRect As String = _
        "The ShowFocusRect property isn't supported. This replacement property always returns True; assigning a False value throws an exception."

    ''' <summary>
    ''' Style and TabsPerRow are approximated through TabControl.SizeMode and TabControl.MultiLine
    ''' instead of being rejected.
    ''' </summary>
    Public Const SSTab_Style As String = _
        "The Style property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.SizeMode property."

    Public Const SSTab_TabsPerRow As String = _
        "The TabsPerRows property isn't supported. This replacement property approximates the expected behavior by setting the TabControl.MultiLine property."

    Public Const SSTab_WordWrap As String = _
        "The WordWrap property isn't supported. This replacement property always returns False; assigning a True value throws an exception."

    Public Const SSTab_Picture As String = _
        "The Picture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception."

    Public Const SSTab_TabPicture As String = _
        "The TabPicture property isn't supported. This replacement property always returns Nothing; assigning a non-Nothing value throws an exception."

    ''' <summary>
    ''' TabEnabled and TabVisible, in the next text, depend on TabPage members the platform marks as
    ''' unsupported.
    ''' </summary>
    Public Const SSTab_TabEnabled As String = _
        "The TabEnabled property relies on the TabPage.Enable property, which Microsoft depracated and considers as unsupported."

    Public Const SSTab_TabVisible As String = _
        "The TabVisible property relies on the TabPage.Visible property, which Microsoft depracated and considers as unsupported."

    Public Const SSTab_BackColor As String = _
        "The BackColor and ForeColor properties aren't supported."

    Public Const RichTextBox_DisableNoScroll As String = _
        "The DisableNoScroll property isn't supported. It always returns False, assigning True to it throws an exception."

    ''' <summary>
    ''' OLEObjects always returns an empty collection, so a loop over it runs zero times.
    ''' </summary>
    Public Const RichTextBox_OleObjects As String = _
        "The OLEObjects property isn't supported and always returns an empty collection of System.Object objects."

    Public Const RichTextBox_SelPrint As String = _
        "The SelPrint method isn't supported. Invoking this method throws an exception."

    Public Const RichTextBox_AutoVerbMenu As String = _
        "The AutoVerb property isn't supported. This replacement property always returns False. Assigning a True value throws an exception."

    ''' <summary>
    ''' GetStandardStream always returns Nothing; the text names System.Console as the route for
    ''' console applications.
    ''' </summary>
    Public Const FileSystemObject_GetStandardStream As String = _
        "GetStandardStream method isn't supported. This replacement property always returns Nothing. Use the System.Console class if you're authoring a console application."

    Public Const FileSystemObject_ShareName As String = _
        "ShareName property isn't supported. This replacement property always returns an empty string."

    ''' <summary>
    ''' DataFormats is passed through from the inner ActiveX control rather than rebuilt.
    ''' </summary>
    Public Const DataGrid_DataFormats As String = _
        "The DataFormats property isn't fully supported. This replacement property returns the DataFormats object returned by the inner ActiveX control."

    ''' <summary>
    ''' Four BeforeNavigate2 parameters arrive as zero or Nothing, so handler code that reads Flags
    ''' always sees 0.
    ''' </summary>
    Public Const WebBrowser_BeforeNavigate2 As String = _
        "The pDisp, Flags, PostData, and Headers parameters of the BeforeNavigate2 event are not supported, and are always zero or Nothing."

    Public Const WebBrowser_NavigateComplete2 As String = _
        "The pDisp parameter of the NavigateComplete2 event isn't supported, and is always Nothing."

    Public Const WebBrowser_DocumentComplete As String = _
        "The pDisp parameter of the DocumentComplete event isn't supported and is always Nothing."

    ''' <summary>
    ''' Both download events point to FileDownload, whose own limits on ActiveDocument and Cancel
    ''' follow.
    ''' </summary>
    Public Const WebBrowser_DownloadBegin As String = _
       "The DownloadBegin event is not supported. You may use the FileDownload event however."

    Public Const WebBrowser_DownloadComplete As String = _
       "The DownloadComplete event is not supported. You may use the FileDownload event however."

    Public Const WebBrowser_FileDownload As String = _
       "The ActiveDocument and Cancel parameters of the FileDownload event are not supported."

    Public Const WebBrowser_NavigateError As String = _
       "The NavigateError event is not supported."

    Public Const WebBrowser_NewWindow2 As String = _
       "The pDisp parameter of the NewWindow2 event isn't supported, and is always Nothing."

    Public Const WebBrowser_PrintTemplateInstantiation As String = _
       "The PrintTemplateInstantiation event is not supported."

    Public Const WebBrowser_PrintTemplateTeardown As String = _
       "The PrintTemplateTeardown event is not supported."

    Public Const WebBrowser_PrivacyImpactedStateChange As String = _
       "The PrivacyImpactedStateChange event is not supported."

    Public Const WebBrowser_PropertyChange As String = _
       "The PropertyChange event is not supported."

    Public Const WebBrowser_SetPhishingFilterStatus As String = _
       "The SetPhishingFilterStatus event is not supported."

    Public Const WebBrowser_SetSecureLockIcon As String = _
       "The SetSecureLockIcon event is not supported."

    Public Const WebBrowser_StatusTextChange As String = _
       "The Text parameter of the StatusTextChanged event isnt't supported, and is always Nothing."

    Public Const WebBrowser_TitleChange As String = _
       "The TitleChange event is not supported."

    Public Const WebBrowser_UpdatePageStatus As String = _
       "The UpdatePageStatus event is not supported."

    Public Const WebBrowser_WindowClosing As String = _
       "The WindowClosing event is not supported."

    ''' <summary>
    ''' From here to the Toolbar text, each WebBrowser property keeps what is written but has no
    ''' effect: setting StatusBar to True reads back True while nothing changes.
    ''' </summary>
    Public Const WebBrowser_AddressBar As String = _
       "The AddressBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_Application As String = _
       "The Application property isn't supported. This replacement property always returns Nothing."

    Public Const WebBrowser_FullScreen As String = _
       "The FullScreen property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_MenuBar As String = _
       "The MenuBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_Offline As String = _
       "The Offline property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_RegisterAsBrowser As String = _
       "The RegisterAsBrowser property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_Resizable As String = _
       "The Resizable property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_StatusBar As String = _
       "The StatusBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_TheaterMode As String = _
       "The TheaterMode property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    Public Const WebBrowser_Toolbar As String = _
       "The Toolbar property isn't supported. This replacement property retains the value assigned to it, but has no effect."

    ''' <summary>
    ''' Lists seven events that never fire when the control is hosted on a .NET form.
    ''' </summary>
    Public Const WebBrowser_ObsoleteEvents As String = _
      "The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form."

    Public Const UserControl_Extender As String = _
        "The Extender property isn't supported. This replacement property always returns a reference to the control itself."

    ''' <summary>
    ''' ContainedControls returns the controls in the Controls6 collection.
    ''' </summary>
    Public Const UserControl_ContainedControls As String = _
        "The ContainedControls property isn't supported. This replacement property always returns the controls in the Controls6 collection."

    Public Const UserControl_DataMembers As String = _
        "The DataMembers property isn't supported. This replacement property always returns Nothing."

    Public Const UserControl_ClipBehavior As String = _
       "The ClipBehavior property isn't supported. It always returns 0-None, assigning a non-zero value throws an exception."

    Public Const UserControl_MaskPicture As String = _
       "The MaskPicture property isn't supported. It always returns Nothing, assigning a non-Nothing value throws an exception."

    Public Const UserControl_MaskColor As String = _
       "The MaskColor property isn't supported. It always returns 0-Black, assigning a different color throws an exception."

    ''' <summary>
    ''' AsyncRead reads synchronously; the AsyncReadComplete text below says that event fires
    ''' immediately after AsyncRead, so completion handlers run before the call returns to its
    ''' caller.
    ''' </summary>
    Public Const UserControl_AsyncRead As String = _
       "The AsyncRead method isn't fully supported. This replacement method reads the property in a synchronous fashion."

    Public Const UserControl_CancelAsyncRead As String = _
       "The CancelAsyncRead method isn't supported. This replacement method does nothing."

    Public Const UserControl_AccessKeys As String = _
       "The AccessKeys property isn't supported. This replacement property doesn't affect the way hotkeys are handled."

    ''' <summary>
    ''' InitProperties, ReadProperties and WriteProperties handlers never run, so state they would
    ''' restore must come from elsewhere.
    ''' </summary>
    Public Const UserControl_IgnoredEvent As String = _
       "The InitProperties, ReadProperties, and WriteProperties event are never executed."

    ''' <summary>
    ''' HitBehavior is fixed at 1-UseRegion and throws on any other value.
    ''' </summary>
    Public Const UserControl_HitBehavior As String = _
       "The HitBehavior property isn't supported. This replacement property always returns 1-UseRegion, assigning a different value throws an exception."

    Public Const UserControl_HyperLink As String = _
       "The HyperLink property isn't supported. This replacement property always returns Nothing."

    Public Const UserControl_PropertyPages As String = _
       "The PropertyPages property isn't supported. This replacement property does nothing."

    Public Const UserControl_AccessKeyPress As String = _
       "The AccessKeyPress event isn't supported."

    Public Const UserControl_AsyncReadProgress As String = _
       "The AsyncReadProgress event isn't supported."

    Public Const UserControl_AsyncReadComplete As String = _
       "The AsyncReadComplete event isn't fully supported. This event fires immediately after invoking the AsyncRead method."

    Public Const UserControl_GetDataMember As String = _
       "The GetDataMember event isn't supported."

    Public Const UserControl_HitTest As String = _
       "The HitTest event isn't supported."

    ''' <summary>
    ''' The AmbientProperties texts through UIDead describe read-only replacements that always
    ''' return False, Nothing or 0-General.
    ''' </summary>
    Public Const AmbientProperties_MessageReflect As String = _
       "The MessageReflect property isn't supported. This replacement property always returns False."

    Public Const AmbientProperties_Palette As String = _
       "The Palette property isn't supported. This replacement property always returns Nothing."

    Public Const AmbientProperties_ShowGrabHandles As String = _
       "The ShowGrabHandles property isn't supported. This replacement property always returns False."

    Public Const AmbientProperties_ShowHatching As String = _
       "The ShowHatching property isn't supported. This replacement property always returns False."

    Public Const AmbientProperties_TextAlign As String = _
       "The TextAlign property isn't supported. This replacement property always returns 0-General."

    Public Const AmbientProperties_UIDead As String = _
       "The UIDead property isn't supported. This replacement property always returns False."

    Public Const UserDocument_Scroll As String = _
       "The Scroll event isn't supported"

    Public Const UserDocument_SetViewport As String = _
       "The SetViewport method isn't supported. This replacement method does nothing."

    Public Const UserDocument_ObsoleteProperties As String = _
       "The ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect."

    ''' <summary>
    ''' Viewport properties map one to one: ViewportHeight returns Height, ViewportLeft Left,
    ''' ViewportTop Top and ViewportWidth Width.
    ''' </summary>
    Public Const UserDocument_ViewportProperties As String = _
       "The ViewportHeight, ViewportLeft, ViewportTop, and ViewportWidth properties aren't supported. These replacement properties return the value of the Height, Left, Top, and Width properties, respectively."

    ''' <summary>
    ''' Last entry; DblClick handlers on this control never run.
    ''' </summary>
    Public Const SSOption_DblClick As String = _
     "The DblClick event isn't supported and never fires for this control."

End Class
