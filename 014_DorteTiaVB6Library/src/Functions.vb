Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Drawing.Image
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module Functions

   ''' <summary>
   ''' A shared argument array for the Boolean constructor used by CreateInitializeUDT. It must
   ''' never be modified.
   ''' </summary>
   Private udtConstructorArgs() As Object = New Object() {True}

   ''' <summary>
   ''' ThreadStatic gives each thread its own dictionary. Entries registered on one thread are
   ''' invisible to FindVB6ObjectAttribute on another, and the getter must create the dictionary
   ''' lazily for every thread.
   ''' </summary>
   <ThreadStatic()> _
   Private m_VB6ObjectAttributes As Dictionary(Of Type, VB6ObjectAttribute)
   ''' <summary>
   ''' Contains the VB6 object attribute info of all underlying VB6 types.
   ''' </summary>
   Public ReadOnly Property VB6ObjectAttributes() As Dictionary(Of Type, VB6ObjectAttribute)
      Get
         If m_VB6ObjectAttributes Is Nothing Then
            m_VB6ObjectAttributes = New Dictionary(Of Type, VB6ObjectAttribute)
         End If
         Return m_VB6ObjectAttributes
      End Get
   End Property

   ''' <summary>
   ''' Returns one of two specified values depending on the value of a given Boolean expression. 
   ''' VB’s IIF function evaluates both parts – necessary if both parts are method calls and at least 
   ''' one call changes the object state. It should always be used therefore when porting VB6 projects. 
   ''' Alternatively you can always use the ternary operator in VB.
   ''' </summary>
   Public Function IIF(Of T)(ByVal expression As Boolean, ByVal trueValue As T, ByVal falseValue As T) As T
      ' Both arguments are evaluated before the call, unlike the If operator.
      If expression Then
         Return trueValue
      Else
         Return falseValue
      End If
   End Function

   ''' <summary>
   ''' Splits a string into substrings using vbCrLf as the delimiter. The delimiter is not played 
   ''' into the resulting values.
   ''' </summary>
   Public Function SplitLines(ByVal text As String) As String()
      ' Only CR+LF splits; a lone LF stays in the text. Nothing or "" yields a single empty
      ' element.
      Return FixNullString(text).Split(New String() {vbCrLf}, StringSplitOptions.None)
   End Function

   ''' <summary>
   ''' Returns an enumeration type from a given string value
   ''' </summary>
   Public Function ParseEnum(Of T)(ByVal text As String) As T
      ' Case-insensitive. Numeric strings and comma-separated flag names are also accepted;
      ' unknown names throw ArgumentException.
      Return CType([Enum].Parse(GetType(T), text, True), T)
   End Function

   ''' <summary>
   ''' Helper function that can be used to return a default value of an enum type from within an IIF(...).
   ''' In VB6 IIF(condition,New SB6Control, vbNullString) can be generating a string result, which can't 
   ''' be returned as enum type by VB.NET. Therefore use Choose(IIF(...), vbDefault, vbNullEnumValue)
   ''' </summary>
   Public Function Choose(Of T)(ByVal index As Integer, ByVal ParamArray values() As T) As T
      ' The index is zero-based; an out-of-range index throws IndexOutOfRangeException.
      Return values(index)
   End Function

   ''' <summary>
   ''' Tests whether a string value equals any of the specified values (case-insensitive)
   ''' </summary>
   Public Function IsAnyOf(ByVal search As String, ByVal ParamArray values() As String) As Boolean
      Dim i As Integer

      For i = 0 To values.Length - 1
         ' Returns False for an empty list. Nothing matches Nothing, because String.Compare treats
         ' two nulls as equal.
         If EqualStrings(search, values(i)) Then Return True
      Next i
   End Function

   ''' <summary>
   ''' Returns true if the supplied string starts with one of the specified values (case-insensitive)
   ''' </summary>
   Public Function StartsWithAnyOf(ByVal text As String, ByVal ParamArray values() As String) As Boolean
      Dim value As String

      ' Lowercasing uses the current culture. An empty value matches any text, and a Nothing text
      ' throws.
      text = text.ToLower
      For Each value In values
         If text.StartsWith(value.ToLower()) Then Return True
      Next value
   End Function

   ''' <summary>
   ''' Returns true if the supplied string ends with one of the specified values (case-insensitive)
   ''' </summary>
   Public Function EndsWithAnyOf(ByVal text As String, ByVal ParamArray values() As String) As Boolean
      Dim value As String

      text = text.ToLower
      For Each value In values
         If text.EndsWith(value.ToLower()) Then Return True
      Next value
   End Function

   ''' <summary>
   ''' Returns true if the text starts with the specified substring and also ends with it.
   ''' </summary>
   ''' <remarks>If called with a single parameter the method tests whether the text starts and ends with that value</remarks>
   Public Function StartsEndsWith(ByVal text As String, _
                                  ByVal startText As String, _
                                  Optional ByVal endText As String = Nothing) As Boolean

      ' Unlike the AnyOf helpers this test is case-sensitive. Start and end may overlap, so "'"
      ' with startText "'" returns True.
      If endText Is Nothing Then endText = startText
      If Not text.StartsWith(startText) OrElse Not text.EndsWith(endText) Then Return False
      Return True
   End Function

   ''' <summary>
   ''' Turns a null string into an empty string, otherwise returns unchanged value. VB.NET does not implicitely 
   ''' treat nulls as empty strings.
   ''' </summary>
   Public Function FixNullString(ByVal value As String) As String
      If value Is Nothing Then value = ""
      Return value
   End Function

   ''' <summary>
   ''' Converts a Visual Basic 6 (null) value to String.
   ''' </summary>
   ''' <remarks>
   '''   If the value is Nothing, DBNull.Value, or VB 6’s Empty, the function returns an empty string (""). 
   ''' Arrays of type Byte() are converted with VB6Support.ByteArrayToString6.
   ''' </remarks>
   Public Function FixNullString(ByVal value As Object) As String
      Dim byteArray As Byte()

      ' The variant wrapper is unwrapped first, so a wrapped Byte() or null is recognized below.
      value = VB6VariantMethods.GetVB6VariantValue(value)
      byteArray = TryCast(value, Byte())
      If Not byteArray Is Nothing Then Return VB6Support.ByteArrayToString6(byteArray)
      If value Is Nothing Then Return ""
      Return value.ToString
   End Function

   ''' <summary>
   ''' Removes the first key whose value matches the specified object from the specified Dictionary. 
   ''' Returns True if an item was removed, False otherwise.
   ''' </summary>
   ''' <remarks>
   ''' This function is a slower replacement for Dictionary(Of Key, Value).Remove and should only be 
   ''' used to replace the even slower Remove(Item) call of .NET 1.1) When the dictionary is large, 
   ''' it’s also recommended to supply a HashComparer(Of Type) when the dictionary is created.
   ''' </remarks>
   Public Function RemoveDictionaryValue(Of K, V)(ByVal dict As Dictionary(Of K, V), ByVal value As V) As Boolean
      Dim key As K = Nothing
      Dim found As Boolean = False

      ' Removal happens after the loop because changing a Dictionary while enumerating it throws
      ' InvalidOperationException. The found flag is needed because the matching key may itself be
      ' Nothing or zero.
      For Each pair As KeyValuePair(Of K, V) In dict
         If pair.Value.Equals(value) Then
            key = pair.Key
            found = True
            Exit For
         End If
      Next
      If found Then dict.Remove(key)
      Return found
   End Function

   ''' <summary>
   ''' Truncates a string at a specific location
   ''' </summary>
   ''' <remarks>
   ''' <example>Dim address As String = "Microsoft Corporation;Redmont, WA;USA"
   ''' Dim city As String = DeleteBeforeSubstring(address,";")
   ''' </example>
   ''' </remarks>
   Public Function DeleteBeforeSubstring(ByVal text As String, ByVal substring As String) As String
      Dim pos As Integer

      pos = text.IndexOf(substring)
      ' Skips exactly one character past the match: "a;b;c" with ";" gives "b;c". Text without a
      ' match is returned unchanged.
      If pos >= 0 Then text = text.Substring(pos + 1)
      Return text
   End Function

   ''' <summary>
   ''' Removes specified suffixes from string.
   ''' </summary>
   Public Function DeleteSuffix(ByVal text As String, ByVal ParamArray suffixes() As String) As String
      Dim suffix As String

      ' Only the first listed suffix that matches is removed, once.
      For Each suffix In suffixes
         If text.EndsWith(suffix) Then
            Return DeleteFromEnd(text, suffix.Length)
         End If
      Next
      Return text
   End Function

   ''' <summary>
   ''' Returns a string truncated by the specified number of characters on the right.
   ''' </summary>
   Public Function DeleteFromEnd(ByVal text As String, ByVal numChars As Integer) As String
      ' A count larger than the text leaves it unchanged instead of returning "".
      If text.Length >= numChars Then
         Return text.Substring(0, text.Length - numChars)
      Else
         Return text
      End If
   End Function

   ''' <summary>
   ''' Helper function to convert string to proper case. This function simply calls VB6's StrConv function 
   ''' but is easier to call from other .NET languages.
   ''' </summary>
   Public Function ProperCase(ByVal text As String) As String
      Return StrConv(text, VbStrConv.ProperCase)
   End Function

   ''' <summary>
   ''' Replaces multiple white spaces into single spaces
   ''' </summary>
   Public Function StripRedundantWhiteSpaces(ByVal text As String) As String
      ' Trim runs first. Runs of two or more whitespace characters, including tabs and line
      ' breaks, become one space; a single tab is kept.
      Return Regex.Replace(text.Trim, "\s{2,}", " ")
   End Function

   ''' <summary>
   '''    Compares two strings for equality. 
   ''' </summary>
   Public Function EqualStrings(ByVal s1 As String, ByVal s2 As String) As Boolean
      Return String.Compare(s1, s2, True) = 0
   End Function

   ''' <summary>
   '''   Embeds a string in parentheses
   ''' </summary>
   Public Function EmbedInParenthesis(ByVal text As String) As String
      Return "(" & text & ")"
   End Function

   ''' <summary>
   '''   Return True if the string is enclosed in quotes
   ''' </summary>
   Public Function IsQuoteDelimited(ByVal text As String) As Boolean
      ' The text needs at least two quote characters, and "." does not cross line breaks, so
      ' multi-line quoted text does not match.
      Return Regex.IsMatch(text, "^"".*""$")
   End Function

   ''' <summary>
   ''' Deletes leading and ending delimiters (quotes, parenthesis, brackets, or whatever).
   ''' If the delimiters are equal, only one may be specified.
   ''' </summary>
   Public Function DeleteDelimiters(ByVal text As String, _
                                    Optional ByVal leftDelimiter As String = Nothing, _
                                    Optional ByVal rightDelimiter As String = Nothing) As String
      ' An empty delimiter skips its check. Without delimiters the first and last characters are
      ' always removed.
      If Not leftDelimiter Is Nothing Then
         If rightDelimiter Is Nothing Then rightDelimiter = leftDelimiter
         If leftDelimiter.Length > 0 AndAlso Not text.StartsWith(leftDelimiter) Then Return text
         If rightDelimiter.Length > 0 AndAlso Not text.EndsWith(rightDelimiter) Then Return text
      End If
      ' Removes exactly one character from each end. Text shorter than two characters is returned
      ' unchanged.
      If text.Length >= 2 Then text = text.Substring(1, text.Length - 2)
      Return text
   End Function

   ''' <summary>
   '''    Removes ampersand chars; a double ampersand is reduced to a single one.
   ''' </summary>
   Public Function FilterAmpersands(ByVal text As String) As String
      ' Removes every "&" not followed by another "&": "&File" gives "File", and "a&&b" gives
      ' "a&b".
      Return Regex.Replace(FixNullString(text), "&(?!&)", "")
   End Function

   ''' <summary>
   ''' Retrieves the default value of a VB6 control
   ''' </summary>
   ''' <param name="type">The .NET type of the VB6 control</param>
   Public Function GetDefaultValue(ByVal type As Type, Optional ByVal defValue As Object = Nothing) As Object
      If Not type.IsArray Then
         ' Matching is by the lowercased Type.Name. Arrays and unmatched reference types return
         ' defValue unchanged.
         Select Case type.Name.ToLower
            Case "integer", "long", "single", "double", "byte", "decimal", "short", "int32", "int64", "int16"
               defValue = Convert.ChangeType(0, type)

            Case "boolean"
               defValue = False

            Case "date", "datetime"
               ' The OLE Automation zero date, equal to DateTime.FromOADate(0).
               defValue = #12/30/1899#

            Case "string", "stringbuilder6"
               defValue = ""

            Case Else
               If type Is GetType(VB6FixedString) Then
                  ' A fixed string's length can only come from an existing instance, so defValue
                  ' must supply it.
                  If defValue Is Nothing Then
                     Throw New Exception("Unable to determine default value")
                  End If
                  defValue = New VB6FixedString(DirectCast(defValue, VB6FixedString).Value.Length)

               ElseIf GetType(IVB6FixedString).IsAssignableFrom(type) Then
                  defValue = Activator.CreateInstance(type)

               ElseIf type.IsEnum Then
                  defValue = 0

               ElseIf IsUdtType(type) Then
                  If IsUdtTypeRequiringInitialization(type) Then
                     ' Types that have a Boolean constructor are built by passing True.
                     defValue = type.InvokeMember(Nothing, BindingFlags.CreateInstance, Nothing, Nothing, _
                                                  New Object() {True})
                  Else
                     defValue = Activator.CreateInstance(type)
                  End If
               End If
         End Select
      End If
      Return defValue
   End Function

   ''' <summary>
   ''' Serializes an array of string to a code string
   ''' </summary>
   Public Function ArrayToCodeString(ByVal array() As String) As String
      ' Regex.Escape turns the CR separator into an escape sequence, so the result is a single
      ' line. CodeStringToArray unescapes and splits on CR again.
      Return Regex.Escape(String.Join(vbCr, array))
   End Function

   Public Function CodeStringToArray(ByVal code As String) As String()
      Dim value As String

      value = Regex.Unescape(code)
      Return value.Split(CChar(vbCr))
   End Function

   ''' <summary>
   ''' Returns in array of DLL file names in the specified folder
   ''' </summary>
   Public Function GetDllList(ByVal dirName As String, _
                       Optional ByVal searchoption As IO.SearchOption = IO.SearchOption.TopDirectoryOnly, _
                       Optional ByVal searchPattern As String = Nothing) As String()
      Dim result As New List(Of String)
      Dim fileName, name As String

      ' A "*.dll" pattern also matches longer extensions such as ".dllx", so IsDllFile checks the
      ' extension again.
      For Each fileName In IO.Directory.GetFiles(dirName, "*.dll", searchoption)
         If Not IsDllFile(fileName) Then Continue For
         If Not searchPattern Is Nothing Then
            ' test for specific pattern
            name = IO.Path.GetFileNameWithoutExtension(fileName)
            ' The pattern is tested against the name without extension and is not anchored, so
            ' partial matches count.
            If Not Regex.IsMatch(name, searchPattern, RegexOptions.IgnoreCase) Then Continue For
         End If
         result.Add(fileName)
      Next
      Return result.ToArray
   End Function

   ''' <summary>
   ''' Retrieves the first custom attribute of the specified type from the specified member
   ''' </summary>
   Public Function TryGetCustomAttribute(Of T As Attribute)(ByVal mi As MemberInfo, ByRef attr As T) As Boolean
      attr = GetCustomAttribute(Of T)(mi)
      Return Not attr Is Nothing
   End Function

   ''' <summary>
   ''' Retrieves the first custom attribute of the specified type from the specified type
   ''' </summary>
   Public Function GetCustomAttribute(Of T As Attribute)(ByVal mi As MemberInfo) As T
      ' Inherited attributes are included.
      If Attribute.IsDefined(mi, GetType(T)) Then
         Return DirectCast(Attribute.GetCustomAttribute(mi, GetType(T)), T)
      Else
         Return Nothing
      End If
   End Function

   ''' <summary>
   ''' Retrieves the first custom attribute of the specified type from the specified assembly
   ''' </summary>
   Public Function GetCustomAttribute(Of T As Attribute)(ByVal asm As Assembly) As T
      If Attribute.IsDefined(asm, GetType(T)) Then
         Return DirectCast(Attribute.GetCustomAttribute(asm, GetType(T)), T)
      Else
         Return Nothing
      End If
   End Function

   ''' <summary>
   ''' Retrieves the first custom attribute of the specified type from the specified parameter
   ''' </summary>
   Public Function GetCustomAttribute(Of T As Attribute)(ByVal pi As ParameterInfo) As T
      ' Without the attribute the function falls through and returns Nothing.
      If Attribute.IsDefined(pi, GetType(T)) Then
         Return DirectCast(Attribute.GetCustomAttribute(pi, GetType(T)), T)
      End If
   End Function

   ''' <summary>
   ''' Returns an array of custom attributes of the specified type from the specified type
   ''' </summary>
   Public Function GetCustomAttributes(Of T As Attribute)(ByVal mi As MemberInfo) As T()
      Return DirectCast(Attribute.GetCustomAttributes(mi, GetType(T)), T())
   End Function

   ''' <summary>
   '''   Returns the first item of type VB6ObjectAttribute whose TypeName or AlternateName property 
   '''   matches the specified string.
   ''' </summary>
   ''' <remarks>
   '''   The optional Type parameter receives the corresponding Type object.
   ''' </remarks>
   Public Function FindVB6ObjectAttribute(ByVal typeName As String, _
                                          Optional ByRef type As Type = Nothing, _
                                          Optional ByVal getMappingType As Boolean = False) As VB6ObjectAttribute
      Dim pair As KeyValuePair(Of Type, VB6ObjectAttribute)
      Dim attr As VB6ObjectAttribute

      ' first search the dictionary for an instantiated control
      For Each pair In VB6ObjectAttributes
         attr = pair.Value
         If IsAnyOf(typeName, attr.TypeName, attr.AlternateName) Then
            type = pair.Key
            If getMappingType AndAlso Not attr.MappingType Is Nothing Then type = attr.MappingType
            Return attr
         End If
      Next
   End Function

   ''' <summary>
   ''' Translates a VB6 type name to a .net type. The VB6 type may be followed by "()" to indicate an array
   ''' </summary>
   ''' <param name="typeName">The VB6 type to translate. This may optionally be followed by "()" to indicate an array.</param>
   ''' <param name="defaultResultType">The default type to be returned. If not specified returns Nothing if type is not resolved.</param>
   ''' <param name="resolveInterfaceToClass">If True interfaces are returned as classes. This is extensively used when creating VB6 types and interfaces</param>
   Public Function ConvertTypeNameToNetType(ByVal typeName As String, _
                                            Optional ByVal defaultResultType As Type = Nothing, _
                                            Optional ByVal resolveInterfaceToClass As Boolean = False) As Type
      Dim returnAsArray As Boolean = False
      Dim attr As VB6AnnotationAttribute
      Dim t, resultType As Type

      ' Lookup order: built-in names, picture and font names, registered attributes, ProgIDs, then
      ' the default.
      typeName = typeName.ToLower
      If typeName.EndsWith("()") Then
         returnAsArray = True
         typeName = DeleteFromEnd(typeName, 2)
      End If

      ' test first for the data types that cannot be found with the FindVB6ObjectAttribute call
      Select Case typeName
         Case "boolean"
            resultType = GetType(Boolean)

         Case "byte"
            resultType = GetType(Byte)

         Case "integer"
            ' VB6 Integer is 16-bit and Long is 32-bit.
            resultType = GetType(Int16)

         Case "long"
            resultType = GetType(Int32)

         Case "single"
            resultType = GetType(Single)

         Case "double"
            resultType = GetType(Double)

         Case "date"
            resultType = GetType(Date)

         Case "currency"
            resultType = GetType(Decimal)

         Case "string"
            resultType = GetType(String)

         Case "object", "variant"
            resultType = GetType(Object)

         Case "ole_color"
            resultType = GetType(System.Drawing.Color)

         Case "ole_tristate"
            resultType = GetType(Integer)

         Case "ole_optexclusive"
            resultType = GetType(Boolean)
      End Select

      If resultType Is Nothing Then
         If IsPictureTypeName(typeName) Then
            resultType = GetType(System.Drawing.Image)
         ElseIf IsFontTypeName(typeName) Then
            resultType = GetType(System.Drawing.Font)
         End If
      End If

      If resultType Is Nothing Then
         ' resultType is passed ByRef and stays Nothing when no attribute matches.
         FindVB6ObjectAttribute(typeName, resultType, True)
      End If

      ' if still not found try progIDs set by current product configuration
      If resultType Is Nothing Then
         VB6Utils.TypesWithProgID.TryGetValue(typeName, resultType)
      End If

      If Not resultType Is Nothing Then
         ' The array suffix applies only to resolved types; defaultResultType is returned as
         ' given.
         If returnAsArray Then resultType = resultType.MakeArrayType()
      End If

      ' if not resolved use the default type
      If resultType Is Nothing Then resultType = defaultResultType

      ' resolve the type to its class type if testing an interface
      If Not resultType Is Nothing AndAlso resultType.IsInterface Then
         If resolveInterfaceToClass Then
            attr = GetCustomAttribute(Of VB6AnnotationAttribute)(resultType)
            If Not attr Is Nothing AndAlso attr.UseClassSuffix Then
               ' The class is looked up in the interface's own assembly under the interface's full
               ' name plus "Class".
               t = resultType.Assembly.GetType(resultType.FullName & "Class")
               If Not t Is Nothing Then resultType = t
            End If
         End If
      End If
      Return resultType
   End Function

   ''' <summary>
   ''' Returns True if the specified String represents a VB6 Picture data type.
   ''' </summary>
   ''' <remarks>Image and Bitmap are special cases used by SB6 drivers. They are treated as pictures.</remarks>
   Public Function IsPictureTypeName(ByVal text As String) As Boolean
      Return Regex.IsMatch(text, "^(stdole\.)?(StdPicture|Picture|IPicture|PictureDisp|IPictureDisp|Image|Bitmap)$", _
                           RegexOptions.IgnoreCase)
   End Function

   ''' <summary>
   ''' Return True if the specified String represents a VB6 Font data type.
   ''' </summary>
   Public Function IsFontTypeName(ByVal text As String) As Boolean
      Return Regex.IsMatch(text, "^(stdole\.)?(StdFont|Font|IFont)$", RegexOptions.IgnoreCase)
   End Function

   ''' <summary>
   ''' Returns True if the specified file is a DLL file
   ''' </summary>
   Public Function IsDllFile(ByVal fileName As String) As Boolean
      Return fileName.ToLower.EndsWith(".dll")
   End Function

   ''' <summary>
   ''' Tries to get the current value of the specified property.
   ''' </summary>
   ''' <param name="obj">The object whose property is extracted</param>
   ''' <param name="propertyName">The property to extract</param>
   ''' <param name="defaultValue">The default value in case of failure</param>
   ''' <returns>The property value, or defaultValue in case of failure.</returns>
   Public Function GetProperty(ByVal obj As Object, ByVal propertyName As String, _
                               Optional ByVal defaultValue As Object = Nothing) As Object
      Dim pi As PropertyInfo

      If obj Is Nothing Then Return defaultValue
      Try
         ' Type.GetProperty throws AmbiguousMatchException when a property is shadowed; that
         ' exception is caught and defaultValue is returned.
         pi = obj.GetType.GetProperty(propertyName)
         If pi Is Nothing Then Return defaultValue
         Return pi.GetValue(obj, Nothing)
      Catch ex As Exception
         Return defaultValue
      End Try
   End Function

   ''' <summary>
   ''' Tries to set the value of a property.
   ''' </summary>
   Public Function SetProperty(ByVal obj As Object, ByVal propertyName As String, _
                               ByVal val As Object) As Boolean
      Dim pi As PropertyInfo

      If obj Is Nothing Then Return False
      Try
         Dim objType As Type = obj.GetType
         ' DeclaredOnly on each level, walking up the base types, finds the most derived
         ' declaration first and avoids the ambiguity of shadowed properties.
         Do Until pi IsNot Nothing OrElse objType Is Nothing
            pi = objType.GetProperty(propertyName, BindingFlags.DeclaredOnly Or _
                                                   BindingFlags.Instance Or _
                                                   BindingFlags.Public)
            objType = objType.BaseType
         Loop
         If pi Is Nothing Then Return False
         ' invoking SetValue may fail for compatible data types; we therefore first ensure that the 
         ' value has the expected type allowing invokation (at least for primitive types)
         If pi.PropertyType Is GetType(Boolean) Then
            val = CBool(val)
         ElseIf pi.PropertyType.IsEnum Then
            val = CInt(val)
         ElseIf GetType(IConvertible).IsAssignableFrom(pi.PropertyType) Then
            val = Convert.ChangeType(val, pi.PropertyType)
         End If
         ' try to assign the value to the property
         pi.SetValue(obj, val, Nothing)
         Return True
      Catch ex As Exception
         Return False
      End Try
   End Function

   ''' <summary>Invokes a method.</summary>
   Public Function InvokeMethod(ByVal obj As Object, ByVal methodName As String, _
                                ByVal ParamArray args() As Object) As Object
      ' Nothing for obj throws NullReferenceException. Exceptions thrown by the method arrive
      ' wrapped in TargetInvocationException.
      Return obj.GetType.InvokeMember(methodName, BindingFlags.InvokeMethod, Nothing, obj, args)
   End Function

   ''' <summary>
   ''' Returns True if the object is either null or of a primitive type
   ''' </summary>
   Public Function IsPrimitiveType(ByVal value As Object) As Boolean
      ' String counts as primitive here; Decimal and Date do not.
      If Not value Is Nothing AndAlso Not TypeOf value Is String AndAlso Not value.GetType.IsPrimitive Then
         Return False
      End If
      Return True
   End Function

   ''' <summary>
   '''   Returns all types defined in the given assembly. The function assumes that any type load 
   '''   exceptions happen because of missing external assemblies, and retursn those types which could 
   '''   be loaded
   ''' </summary>
   ''' <remarks>Replacement for assembly.GetExportedTypes</remarks>
   Public Function GetAssemblyTypes(ByVal asm As Assembly, _
                                    Optional ByVal includePrivateTypes As Boolean = False) As Type()
      DebugHelpers.Trace(TraceFlags.Reflection, "Parsing types in assembly '{0}'", asm.Location)
      Try
         If includePrivateTypes Then
            Return asm.GetTypes()
         Else
            Return asm.GetExportedTypes()
         End If
      Catch ex As Exception
         DebugHelpers.Trace(TraceFlags.Reflection, _
                            "{2} while extracting types from assembly '{0}' :{1}", _
                            asm.FullName, ex.Message, ex.GetType.Name)
         ' The loader exceptions are logged individually, because ex.Message does not name the
         ' missing assemblies.
         If TypeOf ex Is ReflectionTypeLoadException Then
            For Each ex2 As Exception In DirectCast(ex, ReflectionTypeLoadException).LoaderExceptions
               DebugHelpers.Trace(TraceFlags.Reflection, "  {0}", ex2.Message)
            Next
            Dim loaded As New List(Of Type)
            For Each t As Type In DirectCast(ex, ReflectionTypeLoadException).Types
               If Not t Is Nothing AndAlso (includePrivateTypes OrElse t.IsVisible) Then loaded.Add(t)
            Next
            Return loaded.ToArray
         End If
         Return New Type() {}
      End Try
   End Function

   Public Function ToInteger(ByVal value As UInteger) As Integer
      ' Reinterprets the bits instead of converting, which would overflow: &HFFFFFFFFUI gives -1,
      ' and 2147483648 gives -2147483648.
      Return BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
   End Function

   ''' <summary>Returns an angle in VB6’s degrees rather than radians</summary>
   Public Function ToDegrees(ByVal radians As Double) As Single
      ' degree = radians * 180 / pi
      Return CSng(radians * 180.0 / Math.PI)
   End Function

   ''' <summary>Disposes the object and sets its reference to nothing</summary>
   Public Sub DisposeClear(Of T As IDisposable)(ByRef obj As T)
      Try
         ' If Dispose throws, the exception is swallowed and obj keeps its reference.
         If Not obj Is Nothing Then obj.Dispose()
         obj = Nothing
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>Retrieves the format of an image in the supplied structure given its bytes.</summary>
   Public Function GetImageFormat(ByVal bytes() As Byte) As ImgFormat
      ' The type check below reads byte 2, so at least three bytes are required.
      If bytes Is Nothing OrElse bytes.Length < 3 Then Return ImgFormat.Unknown
      If bytes(0) = Encoding.Default.GetBytes("B")(0) AndAlso _
         bytes(1) = Encoding.Default.GetBytes("M")(0) Then
         Return ImgFormat.Bitmap
      ElseIf bytes(2) = 1 Then
         Return ImgFormat.Icon
      ElseIf bytes(2) = 2 Then
         Return ImgFormat.Cursor
      Else
         Return ImgFormat.Unknown
      End If
   End Function

   ''' <summary>
   ''' Returns True if the type is a fixed string type
   ''' </summary>
   Public Function IsFixedStringType(ByVal type As Type) As Boolean
      Return GetType(IVB6FixedString).IsAssignableFrom(type)
   End Function

   ''' <summary>
   ''' Returns True if the type is a UDT.
   ''' </summary>
   Public Function IsUdtType(ByVal type As Type) As Boolean
      ' Value types declared outside the System namespace count, including user enums.
      Return type.IsValueType AndAlso Not type.IsPrimitive AndAlso _
             Not type.FullName.StartsWith("System.")
   End Function

   ''' <summary>
   ''' Returns True if the type is a file-based UDT that requires GetValue/Set instead of Get/Put
   ''' </summary>
   Public Function IsUdtTypeRequiringGetPut(ByVal type As Type) As Boolean
      Return GetType(IVB6FileGetPut).IsAssignableFrom(type)
   End Function

   ''' <summary>
   ''' Returns True if the type is a UDT whose constructor requires initialization
   ''' </summary>
   Public Function IsUdtTypeRequiringInitialization(ByVal type As Type) As Boolean
      Return IsUdtType(type) AndAlso Not type.GetConstructor(New Type() {GetType(Boolean)}) Is Nothing
   End Function

   ''' <summary>
   ''' Creates an initializes a default UDT structure
   ''' </summary>
   Public Sub CreateInitializeUDT(Of T)(ByRef udt As T, ByVal requiresInitialization As Boolean)
      If requiresInitialization Then
         ' Nothing as the argument list selects the default value-type instance.
         udt = CType(Activator.CreateInstance(GetType(T), BindingFlags.CreateInstance, _
                          CType(Nothing, Binder), udtConstructorArgs, Nothing), T)
      Else
         udt = CType(Activator.CreateInstance(GetType(T), BindingFlags.CreateInstance, _
                          CType(Nothing, Binder), Nothing, Nothing), T)
      End If
   End Sub

   ''' <summary>
   ''' Compiled once and shared. The namespace prefix and the "2" are both optional.
   ''' </summary>
   Private rePowerPack As New Regex( _
           "^(DorteTia\.VBPowerPack2?\.)?(VB6LinePP|VB6ShapePP|VB6ShapeOvalPP|VB6CommonDialogPP|" & _
           "VB6PrinterPP|VB6PrintersPP|VB6WinsockPP)$", _
           RegexOptions.IgnoreCase Or RegexOptions.Compiled)

   ''' <summary>
   ''' Returns true if the type is defined in assembly DorteTia.VBPowerPack.vX.dll.
   ''' <see cref="Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printers" />
   ''' </summary>
   Public Function IsDefinedInCAPowerPack(ByVal typeName As String) As Boolean
      ' We need a RegEx because types may have a version id appended to their names
      Return rePowerPack.IsMatch(typeName)
   End Function

   Public Function IsPPShapeContainer(ByVal ctrl As Object) As Boolean
      ' Compared by name so that no reference to the assembly defining ShapeContainer is needed.
      Return TypeOf ctrl Is UserControl AndAlso ctrl.GetType.FullName = _
               "Microsoft.VisualBasic.PowerPacks.ShapeContainer"
   End Function

   ''' <summary>
   ''' Returns True if the specified class name is a special class name in VB.NET that shouldn’t
   ''' be converted into a valid target language identifier
   ''' </summary>
   Public Function IsSpecialCSharpClassName(ByVal className As String) As Boolean
      ' Compared case-insensitively through IsAnyOf.
      Return IsAnyOf(className, "Program", "Settings", "Resources")
   End Function

End Module

Public Class LibraryInitializer

   Public Sub SetId(ByVal asm As Assembly, ByVal vb6utilsType As Type, ByVal id As Long)
      Dim args() As Object
      Dim bits As Integer
      Dim typeList As String
      Dim testId, origId As Long
      Dim isPP As Boolean

      origId = id
      ' Reverses the packing done by GetId, which returns ((result << 8) Or bits) * 13. For result
      ' 5 and bits 3 the id is 16679: 16679 \ 13 = 1283, 1283 And &HFF = 3, and 1283 >> 8 = 5.
      id = id \ 13
      bits = CInt(id And &HFF)
      id = id >> 8
      isPP = False
      ' A PowerPack assembly can't be identified as such, and we don't want to risk user code errors.
      ' Therefore track some of the ID's bits in the enumerated events of VB6Utils.
      ' (The declaration in assembly DorteTia.VB2005Library represents a replacement for VB6Utils 
      ' in the VB6PowerPack assembly and contains corresponding dummy events that won't be recorded.)
      If (id Mod 792347) = 0 Then
         isPP = True
      End If
      ' Payloads divisible by 438567 skip the recomputation and are checked with CAK directly. All
      ' others must reproduce the original id from the type names below.
      If (id Mod 438567) <> 0 Then
         ' we pass a comma separated list of all non-interface types whose name doesn't end
         ' with "Class"
         Dim t As Type
         typeList = ""
         ' This filter must stay identical to the one used when the id was produced. Adding or
         ' dropping a type changes the sum in GetId and sets isPP. Type order does not matter,
         ' because GetId restarts its weights at every comma.
         For Each t In asm.GetTypes
            If t.IsClass AndAlso Not t.IsNested AndAlso _
               Not t.FullName.Contains(".My.") AndAlso _
               Not Functions.IsSpecialCSharpClassName(t.Name) AndAlso _
               Not t.IsSubclassOf(GetType([Delegate])) AndAlso _
               Not t.FullName.StartsWith("<PrivateImplementationDetails>") Then
               typeList &= t.Name & ","
            End If
         Next
         ' The order must match the GetId parameters (asm, text, bits), because the call is bound
         ' by name through reflection.
         args = New Object() {vb6utilsType.Assembly, typeList, bits}
         ' test if secondary check fails based on a different (typically event oriented) algo
         testId = CLng(Me.GetType().InvokeMember("GetId", BindingFlags.InvokeMethod, Nothing, Me, args))
         If testId <> origId Then isPP = True
      Else
         args = New Object() {vb6utilsType.Assembly}
         isPP = Not CBool(Me.GetType().InvokeMember("CAK", BindingFlags.InvokeMethod, Nothing, Me, args))
      End If

      If Not isPP Then
         args = New Object() {bits}
         ' Only reached when both checks pass. The static non-public field "EventBits" must exist
         ' on vb6utilsType, or InvokeMember throws MissingFieldException.
         vb6utilsType.InvokeMember("EventBits", BindingFlags.SetField Or BindingFlags.Static Or _
                                                BindingFlags.NonPublic, Nothing, Nothing, args)
      End If
   End Sub

   Public Function GetId(ByVal asm As Assembly, ByVal text As String, ByVal bits As Integer) As Long
      Dim i As Integer
      Dim args() As Object
      Dim result As Long
      Dim t As Integer
      Dim signFailure As Boolean
      Dim c As Char

      ' Bits are kept to 8 bits so they fit the low byte left free by the shift below.
      bits = bits And 255

      result = 0
      t = 0
      ' Each character is weighted by the square of its 1-based position within its name, and the
      ' position restarts after ";" or ",". For "AB," the sum is 65*1 + 66*4 = 329.
      For i = 0 To text.Length - 1
         t += 1
         c = text.Chars(i)
         If c = ";" OrElse c = "," Then
            t = 0
         Else
            result += AscW(c) * t * t
         End If
      Next
      ' only consider the file as valid if sign check succeeds
      args = New Object() {asm}
      signFailure = Not CBool(Me.GetType().InvokeMember("CAK", BindingFlags.InvokeMethod, Nothing, Me, args))
      If signFailure Then
         ' The three multipliers are what SetId tests with Mod, so they must stay in step with the
         ' constants there.
         result *= 792347 ' sign failure -> value used to detect PowerPack assemblies
      ElseIf (bits And 1) = 0 Then
         result *= 438567
      Else
         result *= 45239
      End If

      ' The shift leaves the low 8 bits zero, so Or stores bits without touching result. The
      ' multiplications are overflow-checked, so a very large sum raises OverflowException.
      result = (result << 8) Or bits
      Return result * 13
   End Function

   Public Function CAK(ByVal asm As Assembly) As Boolean
      Const sCAKHashCI As Long = -6613693647718145937
      Const sCAKHashPPI As Long = -2250423978356961476 ' 2.0 version
      Const sCAKHashVB2005 As Long = 862223956695291040
      Dim key() As Byte
      Dim keyToken As Long

      ' An unsigned assembly has an empty token. ToInt64 needs at least 8 bytes and throws on it,
      ' and it reads them in machine byte order.
      key = asm.GetName.GetPublicKeyToken()
      keyToken = BitConverter.ToInt64(key, 0)
      If keyToken = sCAKHashCI OrElse keyToken = sCAKHashPPI Then Return True
      If keyToken = sCAKHashVB2005 Then Return True
      Return False
   End Function

End Class

''' <summary>
''' StringDictionary is a faster performing replacement for a VB6 collection type or a 
''' case-insensitive generic dictionary of type Dictionary(Of String, ...)
''' </summary>
<Serializable()> _
Public Class StringDictionary(Of TValue)
   Inherits Dictionary(Of String, TValue)

   Sub New()
      ' Equals and GetHashCode must agree: keys that compare equal ignoring case must also hash
      ' alike, which lowercasing provides.
      MyBase.New(New CaseInsensitiveEqualityComparer())
   End Sub

   ''' <remarks>Used for serialization</remarks>
   Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                  ByVal context As System.Runtime.Serialization.StreamingContext)
      ' Required for deserialization. The comparer is restored from the serialized data, which is
      ' why it is marked Serializable.
      MyBase.New(info, context)
   End Sub

   ''' <summary>
   ''' Method used to speed-up retrieval for non existing keys
   ''' </summary>
   ''' <remarks>It is simply a wrapper on method TryGetValue</remarks>
   Public Function GetValue(ByVal key As String, ByVal defValue As TValue) As TValue
      Dim value As TValue = Nothing

      ' A missing key returns defValue without adding it.
      If Not TryGetValue(key, value) Then value = defValue
      Return value
   End Function

   ''' <remarks>
   ''' The .NET TryGetValue throws an exception in debug-mode, therefore we cannot define it 
   ''' with DebugStepThrough attribute. However we need to define it to avoid hiding warnings 
   ''' when translating VB6 code to VB.NET
   ''' </remarks>
   Public Shadows Function TryGetValue(ByVal key As String, ByRef value As TValue) As Boolean
      Return MyBase.TryGetValue(key, value)
   End Function

   ''' <summary>
   ''' The dictionary serializes its comparer, so this class must stay Serializable.
   ''' </summary>
   <Serializable()> _
   Private Class CaseInsensitiveEqualityComparer
      Implements IEqualityComparer(Of String)

      Public Overloads Function Equals(ByVal x As String, ByVal y As String) As Boolean Implements IEqualityComparer(Of String).Equals
         Return String.Compare(x, y, True) = 0
      End Function

      Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
         Return obj.ToLower.GetHashCode
      End Function
   End Class

End Class

''' <summary>
''' StringDictionary2 is a special purpose case-insensitive sort dictionary whose comparer sorts 
''' string from longest to shortest. It’s used e.g. for property translations when the search text 
''' is contained in another property name (.LCase in .NET is LCase$ in VB6)
''' </summary>
<Serializable()> _
Public Class StringDictionary2(Of TValue)
   Inherits SortedDictionary(Of String, TValue)

   Sub New()
      MyBase.New(New CaseInsensitiveLengthComparer())
   End Sub

   ''' <summary>
   ''' Method used to speed-up retrieval for non existing keys
   ''' </summary>
   ''' <remarks>It is simply a wrapper on method TryGetValue</remarks>
   Public Function GetValue(ByVal key As String, ByVal defValue As TValue) As TValue
      Dim value As TValue = Nothing

      If Not TryGetValue(key, value) Then value = defValue
      Return value
   End Function

   ''' <remarks>
   ''' The .NET TryGetValue throws an exception in debug-mode, therefore we cannot define it 
   ''' with DebugStepThrough attribute. However we need to define it to avoid hiding warnings 
   ''' when translating VB6 code to VB.NET
   ''' </remarks>
   Public Shadows Function TryGetValue(ByVal key As String, ByRef value As TValue) As Boolean
      Return MyBase.TryGetValue(key, value)
   End Function

   <Serializable()> _
   Private Class CaseInsensitiveLengthComparer
      Implements IComparer(Of String)

      Public Overloads Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
         ' Longer keys sort first, so "LCase$" precedes "LCase". Keys of equal length that differ
         ' only in case collide, and adding both throws ArgumentException.
         If x.Length < y.Length Then
            Return 1
         ElseIf x.Length > y.Length Then
            Return -1
         Else
            Return String.Compare(x, y, True)
         End If
      End Function
   End Class

End Class
