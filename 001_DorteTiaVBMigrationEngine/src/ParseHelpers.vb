Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.CompilerServices
Imports DorteTia.VB6Library

Module ParseHelpers
    ' states whether we're currently processing source code
    Friend ParsingStep As Integer

    ''' <summary>
    ''' Matches a whole line holding only a name with a colon or a line number with an optional
    ''' colon, e.g. "ErrHandler:" or "100"; "Then:" and "Else:" are excluded. Leading blanks fail
    ''' the match, trailing blanks don't.
    ''' </summary>
    Private reLabel As Regex =
        New Regex("^(?!(then|else):)([\p{L}\d_£]+:|\d+:?)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
    ''' <summary>
    ''' The order of alternatives matters: spaces, plus any line continuation after them, form one
    ''' token; strings keep doubled quotes; two-char operators come before single chars so "&lt;="
    ''' stays one token. Characters that match no alternative are dropped.
    ''' </summary>
    Private reTokens As Regex =
        New Regex("(?<space>[ \t]+(_\s+)?)|""([^""]|"""")*""|[\p{L}£][\p{L}\d_£]*[%&!#@$]?(?![\p{L}\d_\[])|" &
                  "\d+(\.\d+)?([ed][+-]?\d+)?[%&!#@]?|&[ho][0-9a-f]+[%&]?|#[0-9:/ APM]+?#|#[\p{L}\d_]+[%&]?|" &
                  "\[.+?\]|<>|<=|>=|:=|[-+*/\\^<>=()',.&;!]", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Unlike reTokens, each blank or tab is its own match, and 0x hex numbers, verbatim @ strings
    ''' and C-style operators like "==" and "&amp;&amp;" are recognized.
    ''' </summary>
    Private reTokensCS As Regex =
        New Regex("(?<space>[ \t])|@?""([^""]|"""")*""|@?[\p{L}£][\p{L}\d_£]*|\d+(\.\d+)?([ed][+-]?\d+)?|0x[0-9a-f]+|==|!=|<>|<=|" &
                  ">=|&&|\|\||\^\^|[-+*/<>=()\[\]',.;&^%\|!]", RegexOptions.IgnoreCase)
    ' a stack that keeps track of currently processed #Include files, to avoid infinite loops
    Private currentIncludeFiles As New Stack(Of String)

#Region "Generic Parsing Functions"

    ' return information about the statements in a piece of code
    Function GetStatementInfo(ByVal code As String, ByRef lengths As Integer(), ByVal sol As VBSolution) As Integer()
        ' Both outputs are empty arrays for null or empty code, never Nothing.
        If String.IsNullOrEmpty(code) Then
            lengths = New Integer() {}
            Return New Integer() {}
        End If
        ' 17 is 16 + 1: this branch runs only when bit value 1 is set and bit value 16 is clear.
        If (LicenseInfo.Current.FeatureBits And 17) = 1 Then
            Return LicenseInfo.Current.GetStatementInfo(sol, code, lengths)
        End If
        Return ParserBuilder.GetStatementInfo(code, lengths, sol, GetType(ParseHelpers), GetType(VB6Utils))
    End Function


    ' execute a command and return the command's exit code 
    Function RunExecutable(ByVal exePath As String, ByVal command As String,
                           Optional ByRef outputText As String = Nothing) As Integer
        ' Integer.MinValue is returned without starting anything when no path is given.
        If String.IsNullOrEmpty(exePath) Then Return Integer.MinValue
        If Not IO.Path.IsPathRooted(exePath) Then
            ' consider the exe in the current directory
            exePath = CombinePath(My.Application.Info.DirectoryPath, exePath)
        End If
        Dim proc As New Process()
        proc.StartInfo = New ProcessStartInfo(exePath, command)
        ' UseShellExecute must be False to redirect standard output.
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.RedirectStandardError = False
        proc.Start()
        proc.WaitForExit()
        Using outReader As IO.StreamReader = proc.StandardOutput
            outputText = outReader.ReadToEnd()
        End Using
        Return proc.ExitCode
    End Function


    ' return true if a string consists of a VBA label (e.g. "Label:") 
    Function CheckLabel(ByVal text As String) As Boolean
        Return reLabel.IsMatch(text)
    End Function


    ' Split a string into tokens. (If keepSpaces is True, also the spaces are returned as tokens, but line continuations aren't returned.)
    ' Note: string literals can contain line continuations 
    Function GetTokens(ByVal text As String, ByVal keepSpaces As Boolean) As String()
        Dim tokens As New List(Of String)
        ' The "" appended after the loop means the array is never empty and a lookahead at index +
        ' 1 after the last real token reads "" instead of throwing.
        For Each m As Match In reTokens.Matches(text)
            If keepSpaces OrElse Not m.Groups("space").Success Then
                Dim token As String = m.Value
                ' store the token
                tokens.Add(token)
            End If
        Next
        ' this avoids to check for nothing in subsequent string functions
        tokens.Add("")
        ' return the array of tokens individuated so far
        Return tokens.ToArray()
    End Function


    ' Split a string into tokens. (If keepSpaces is True, also the spaces are returned as tokens, but line continuations aren't returned.)
    ' Note: string literals can contain line continuations 
    Function GetTokensCS(ByVal text As String, ByVal keepSpaces As Boolean) As String()
        Dim tokens As New List(Of String)
        For Each m As Match In reTokensCS.Matches(text)
            If keepSpaces OrElse Not m.Groups("space").Success Then
                Dim token As String = m.Value
                ' store the token
                tokens.Add(token)
            End If
        Next
        ' this avoids to check for nothing in subsequent string functions
        tokens.Add("")
        ' return the array of tokens individuated so far
        Return tokens.ToArray()
    End Function


    ' return the next non-empty token after the passed index 
    Function AdvanceIndex(ByVal tokens() As String, ByRef index As Integer) As String
        ' Only one blank token is skipped, which is enough because the tokenizers merge each run
        ' of spaces. The trailing "" sentinel also counts as blank, so at the end index moves past
        ' it and Nothing is returned.
        index += 1

        If index < tokens.Length Then
            ' skip a eventual spaces after this point
            If tokens(index).Trim.Length = 0 Then index += 1
            ' return this token if exists
            If index < tokens.Length Then Return tokens(index)
        End If
        Return Nothing
    End Function


    ' Return the index of a token within an array of tokens, or -1 if not found
    Function FindToken(ByVal tokens() As String, ByVal startIndex As Integer, ByVal ParamArray searchedTokens() As String) As Integer
        Dim nestingLevel As Integer = 0

        ' make all tokens lowercase
        For i As Integer = 0 To searchedTokens.Length - 1
            ' The searched tokens are lowercased in place, so an array passed to the ParamArray is
            ' modified for the caller.
            searchedTokens(i) = searchedTokens(i).ToLower
        Next

        ' look for searched tokens
        For i As Integer = startIndex To tokens.Length - 1
            Dim token As String = tokens(i).ToLower()

            ' any series of spaces is replaced with a true space
            If token.Length > 0 AndAlso token.Trim.Length = 0 Then token = " "
            ' Matches count only outside parentheses; a searched " " matches any blank token but
            ' is skipped when next to a ".".
            If nestingLevel = 0 AndAlso Array.IndexOf(searchedTokens, token) >= 0 Then
                ' match found (ensuring that spaces aren't part of things like "Mid$ (...)")
                If token = " " Then
                    If i > 0 AndAlso tokens(i - 1) = "." Then Continue For
                    If i < tokens.Length - 1 AndAlso tokens(i + 1) = "." Then Continue For
                End If
                Return i
            ElseIf token = "(" Then
                ' keep track for nested parentheses
                nestingLevel += 1
            ElseIf token = ")" Then
                If nestingLevel = 0 AndAlso Array.IndexOf(searchedTokens, token) >= 0 Then
                    ' return the index of the token immediately after the closed parenthesis
                    Return i + 1
                Else
                    nestingLevel -= 1
                End If
            End If
        Next

        ' not found
        Return -1
    End Function


    ' for optimization purpose, return the total length of tokens in a range 
    Function FindTokenOffset(ByVal tokens() As String, ByVal startIndex As Integer, ByVal endIndex As Integer) As Integer
        ' Both ends are inclusive: lengths of "a", " ", "bc" from 0 to 2 sum to 4.
        Dim res As Integer = 0
        For i As Integer = startIndex To endIndex
            res += tokens(i).Length
        Next
        Return res
    End Function


    ' Return a string with all the tokens before the first occurrence of a token in the passed tokens() list
    ' index is set at the position of the fist token different from input value
    ' on function exit, or to the tokens.Length
    Function ReadUntilToken(ByVal tokens() As String, ByRef index As Integer,
        ByVal ParamArray searchedTokens() As String) As String
        ' find next token with one of the searched values
        Dim endIndex As Integer = FindToken(tokens, index, searchedTokens)
        ' If no searched token is found, "" is returned and index is unchanged.
        Dim sb As New StringBuilder()

        If endIndex >= 0 Then
            ' concatenate the substring from startIndex to this character
            For i As Integer = index To endIndex - 1
                ' add a space before concatenation (except if it's already the last added character, or with dots)
                If i > index Then
                    ' Tokens are joined with a space except around "." and before ")", after "("
                    ' or "-", so "Foo", "(", "x", ")" becomes "Foo (x)".
                    If Not IsAnyOf(tokens(i), " ", ".", ")") _
                        AndAlso Not IsAnyOf(tokens(i - 1), " ", "-", ".", "(") Then
                        sb.Append(" ")
                    End If
                End If
                sb.Append(tokens(i))
            Next

            ' move the index after the last added character
            index = endIndex
        End If

        ' return the resulting string
        Return sb.ToString()
    End Function


    ' find the index of the last character in string that is not nested within parentheses
    Function FindLastCharIndex(ByVal text As String, ByVal search As Char) As Integer
        Dim nestingLevel As Integer = 0
        ' Scanning right to left, ")" opens a nesting level; e.g. "." in "a.b(c.d).e" returns 8.
        ' Parentheses inside string literals are counted too.
        For i As Integer = text.Length - 1 To 0 Step -1
            Dim ch As Char = text.Chars(i)
            If ch = ")"c Then
                nestingLevel += 1
            ElseIf ch = "("c Then
                nestingLevel -= 1
            End If
            If ch = search AndAlso nestingLevel = 0 Then
                Return i
            End If
        Next
        ' not found
        Return -1
    End Function


    Function IsIdentifierName(ByVal text As String) As Boolean
        ' A name must start with a letter and may end with one type char; unlike the tokenizer,
        ' "£" isn't accepted.
        Return Regex.IsMatch(text, "^[\p{L}][\p{L}\d_]*[%&!#@$]?$", RegexOptions.IgnoreCase)
    End Function


    Function IsWordMatch(ByVal text As String, ByVal regexPattern As String) As Boolean
        ' The group wraps alternations, so "a|b" must match the whole text.
        Return Regex.IsMatch(text, "^(" & regexPattern & ")$", RegexOptions.IgnoreCase)
    End Function


    ' return true if an expression is composed of only literal values (not variables)
    Function IsLiteralValue(ByVal text As String) As Boolean
        ' Any word not among the literal keywords falls into the var group and makes the result
        ' False; characters matching no element, such as "=", are ignored, so "" returns True.
        Const elementPattern As String =
            "(""[^""]*""|#[^#]+#|[-+]?&H[0-9A-F]+|[-+]?&O[0-7]+|[-+0-9.]+([ed][+-]?\d+)?[%&!#@]?|" &
            "True|False|Nothing|Empty|Null|[+*/\\^() -]|Now|Timer|(?<var>\w+))"

        For Each m As Match In Regex.Matches(text, elementPattern, RegexOptions.IgnoreCase)
            If m.Groups("var").Length > 0 Then Return False
        Next
        ' matches only if all elements are literals
        Return True
    End Function


    Function IsVariableOrLiteral(ByVal text As String) As Boolean
        Return Regex.IsMatch(text, "^\w+$") OrElse IsLiteralValue(text)
    End Function


    Function IsDelimitedString(ByVal text As String, ByVal ParamArray delimiters() As String) As Boolean
        For Each delimiter As String In delimiters
            ' The same delimiter is tested at both ends, so a single "#" counts as delimited.
            If text.StartsWith(delimiter) AndAlso text.EndsWith(delimiter) Then Return True
        Next
        Return False
    End Function


    ' parse a series of tokens that represent a type name, and increment index by the # of processed tokens 
    Function ParseTypeName(ByVal tokens() As String, ByRef index As Integer) As String
        Dim result As String = tokens(index)
        index += 1
        ' Handles fixed strings like "String * 20" and qualified names like "Lib.Type", joined as
        ' "String*20"; only one "*" or "." is consumed, and tokens must exclude spaces.
        If tokens(index) = "*" OrElse tokens(index) = "." Then
            result &= tokens(index) & tokens(index + 1)
            index += 2
        End If
        Return result
    End Function


    ' return true if start of an (...).Member() series of terms in an expression 
    Function IsEndOfArrayName(ByVal tokens() As String, ByVal index As Integer) As Boolean
        ' check that first token is "("
        If tokens(index) <> "(" Then Return False

        Dim nestingLevel As Integer
        For i As Integer = index To tokens.Length - 1
            Dim token As String = tokens(i)
            If token = "(" Then
                nestingLevel += 1
            ElseIf token = ")" Then
                nestingLevel -= 1
                If nestingLevel = 0 Then
                    ' the array name ends if we've exited all parentheses
                    ' but we must check that it isn't followed with "(", ")" or "."
                    If i <> tokens.Length - 1 Then
                        ' A closing parenthesis that ends the array only counts when it is the
                        ' last token or not followed by "(", ")" or ".".
                        If IsAnyOf(tokens(i + 1), "(", ")", ".") Then Return False
                    End If
                    Return True
                End If
            End If
        Next

        ' no match
        Return False
    End Function


    ''' <summary>
    ''' e.g. list "a=1,b=2" with name "b" returns "2"; with asSecondItem and name "2" it returns
    ''' "b". name is used as regex text.
    ''' </summary>
    Function FindNameInPairList(ByVal list As String, ByVal name As String,
                                Optional ByVal asSecondItem As Boolean = False,
                                Optional ByVal defaultValue As String = Nothing) As String
        If String.IsNullOrEmpty(list) Or String.IsNullOrEmpty(name) Then
            Return defaultValue
        End If
        Dim pattern As String
        If Not asSecondItem Then
            pattern = "\b" & name & "=(?<res>\w+)"
        Else
            ' the searched config item is expected to appear as the second element of a pair
            pattern = "\b(?<res>\w+)=" & name & "\b"
        End If

        Dim m As Match = Regex.Match(list, pattern, RegexOptions.IgnoreCase)
        If m.Success Then
            Return m.Groups("res").Value
        Else
            Return defaultValue
        End If
    End Function


    ' convert a type character (as in DefInt) to the corresponding type name
    Function TypeCharToTypeName(ByRef name As String,
        Optional ByVal implicitTypes As String() = Nothing) As String
        ' name is ByRef: a recognized type char is stripped from the caller's variable, e.g. "x%"
        ' returns "Integer" and name becomes "x". A leading "#" (file number like "#1") gets no
        ' type.
        If name = "" Then Return ""
        Dim typeName As String = ""
        Select Case name.Chars(name.Length - 1)
            Case "%"c
                typeName = "Integer"
            Case "&"c
                typeName = "Long"
            Case "!"c
                typeName = "Single"
            Case "#"c
                If Not name.StartsWith("#") Then
                    typeName = "Double"
                End If
            Case "$"c
                typeName = "String"
            Case "@"c
                typeName = "Currency"
        End Select
        If typeName.Length > 0 Then
            name = name.Remove(name.Length - 1)
        ElseIf implicitTypes IsNot Nothing Then
            ' check that the name's first character is in the correct range
            Dim index As Integer = Asc(name.ToUpper()) - Asc("A"c)
            If index >= 0 AndAlso index < implicitTypes.Length Then
                typeName = implicitTypes(index)
            Else
                ' if the index is outside then it is possible to reference this only if not ambiguous
                typeName = implicitTypes(0)
                For i As Integer = 1 To implicitTypes.Length - 1
                    If implicitTypes(i) <> typeName Then
                        typeName = ""
                        Exit For
                    End If
                Next
            End If
        End If
        Return typeName
    End Function


    ' return the type of a constant
    Function GetConstantType(ByVal value As String) As Type
        ' value must not be empty, since Substring on length - 1 throws.
        Dim typeChar As String = value.Substring(value.Length - 1)
        Dim radix As Integer
        Dim signedValue As Integer

        If IsDelimitedString(value, """") Then
            Return GetType(String)
        ElseIf IsDelimitedString(value, "#") OrElse IsAnyOf(value, "EmptyDate") Then
            Return GetType(Date)
        End If

        ' The order sets the narrowest type: "100" is Int16, "40000" is Int32, "1.5" is Double.
        If typeChar = "%" OrElse Int16.TryParse(value, 0) Then Return GetType(Int16)
        If typeChar = "&" OrElse Int32.TryParse(value, 0) Then Return GetType(Int32)
        If typeChar = "!" Then Return GetType(Single)
        If typeChar = "@" Then Return GetType(Decimal)
        If typeChar = "#" OrElse Double.TryParse(value, 0D) Then Return GetType(Double)
        If IsAnyOf(value, "True", "False") Then Return GetType(Boolean)
        If IsAnyOf(value, "vbNullString") Then Return GetType(String)
        ' host-dependent values like vbCrLf are returned as objects
        If TranslateHelpers.IsSpecialConstant(value) Then Return GetType(Object)
        If Regex.IsMatch(value, "^[+-]?(&O[0-7]+|&H[0-9A-F]+)$", RegexOptions.IgnoreCase) Then
            ' convert &Hnnn or &Onnn constant to decimal absolute value
            signedValue = 1
            If Regex.IsMatch(value, "^[+-]") Then
                If value.StartsWith("-") Then signedValue = -1
                value = value.Substring(1)
            End If
            ' e.g. "-&H10" gives sign -1, radix 16, number -16, so Int16; "&H8000" gives 32768, so
            ' Int32.
            radix = IIf(value.ToUpper.StartsWith("&H"), 16, 8)
            Dim number As Integer = signedValue * Convert.ToInt32(value.Substring(2), radix)
            value = number.ToString()
            If Int16.TryParse(value, 0) Then Return GetType(Int16)
            Return GetType(Int32)
        End If
        If VB6SpecialMethods.ConditionalBreak(0) Then Stop
        ' Nothing means the text matched no known literal form.
        Return Nothing
    End Function


    ' return the constant type in VB.NET
    Function GetConstantTypeName(ByVal value As Object, Optional ByVal netSyntax As Boolean = False) As String
        If value Is Nothing Then Return "Object"
        Dim result As String = value.GetType.Name
        ' apply VB types
        Select Case result
            Case "Int16"
                ' Without netSyntax the VB6 names are returned: Int16 is "Integer", Int32 is
                ' "Long", Decimal is "Currency"; other types keep their CLR name, e.g. "Double".
                result = IIf(netSyntax, "Short", "Integer")
            Case "Int32"
                result = IIf(netSyntax, "Int32", "Long")
            Case "DateTime"
                result = "Date"
            Case "Decimal"
                result = IIf(netSyntax, "Decimal", "Currency")
        End Select
        Return result
    End Function


    Function IsFileNumber(ByVal token As String) As Boolean
        ' e.g. "#1" is a file number, "#x#" is not.
        Return token.StartsWith("#") AndAlso Not token.EndsWith("#")
    End Function


    ' return true if a type name is a true VB6 type (not necessarily a VB6 scalar type!)
    Function IsScalarVB6Type(ByVal name As String) As Boolean
        Return IsAnyOf(name, "Boolean", "Byte", "Integer", "Long", "Single", "Double", "Currency", "Date", "String")
    End Function


    ' true if a name is a VB boolean operator
    Function IsBooleanOperator(ByVal opName As String) As Boolean
        Return IsAnyOf(opName, "=", "<>", "<", "<=", ">", ">=", "eqv", "imp", "like")
    End Function


    ' true if the passed text is a numeric type (any type will do)
    Function IsNumericTypeName(ByVal text As String) As Boolean
        Return IsAnyOf(text, "Short", "Integer", "Long", "Single", "Double", "Currency", "Byte",
            "System.Int16", "System.Int32", "System.Single", "System.Double", "System.Decimal", "System.Byte")
    End Function


    ' return true if a type name is from the DorteTia Framework library
    Function IsLibraryName(ByVal name As String) As Boolean
        Return (name IsNot Nothing AndAlso name.StartsWith("DorteTia."))
    End Function


    ' return true if a type name is from the VB.NET Framework
    Function IsFrameworkName(ByVal name As String, Optional ByVal ignorePIAs As Boolean = False) As Boolean
        ' names are case-insensitive in the .NET world
        name = name.ToLower
        If ignorePIAs AndAlso SpecialRulesManager.IsKnownPIA(name) Then Return False
        ' exclude members of namespaces where you must add an explicit DLL reference
        If name.StartsWith("microsoft.visualbasic.powerpacks.vs") Then Return False
        ' this covers the most common cases
        If Not IsAnyOf(name, "mscorlib", "PresentationFramework", "PresentationCore", "WindowsBase") Then
            ' Only the first dotted segment is checked, e.g. "system" for
            ' "system.xml.xmldocument".
            Dim namespaceName As String = name.Split("."c)(0)
            ' also names from the System/Microsoft namespace do not require explicit reference
            If Not IsAnyOf(namespaceName, "System", "Microsoft") Then Return False
        End If
        ' if we get here the name comes from the .NET framework
        Return True
    End Function

#End Region

#Region "VB6-Specific Parsing Functions"

    ' Retrieve a VB6ObjectAttribute custom attribute from a type or from its base class
    Function GetVB6ObjectAttribute(ByVal ty As Type, Optional ByVal ty2 As Type = Nothing) As VB6ObjectAttribute
        Dim attr As VB6ObjectAttribute = Nothing
        If ty IsNot Nothing Then
            ' ty takes precedence; ty2 is read only when ty has no attribute.
            attr = GetCustomAttribute(Of VB6ObjectAttribute)(ty)
        End If
        If attr Is Nothing AndAlso ty2 IsNot Nothing Then
            attr = GetCustomAttribute(Of VB6ObjectAttribute)(ty2)
        End If
        Return attr
    End Function


    ' return True if ty is a type that doesn't have friend members, can have public const (and nothing else except constructors)
    Function IsComClassWithConstants(ByVal ty As Type) As Boolean
        ' TreatAsEnum short-circuits all the structural checks below.
        Dim attr As VB6ObjectAttribute = GetCustomAttribute(Of VB6ObjectAttribute)(ty)
        If attr IsNot Nothing AndAlso attr.TreatAsEnum Then Return True

        ' exclude standard modules and types with at least a public field
        If Not ty.IsClass OrElse Not ty.IsAbstract _
            OrElse Not System.Attribute.IsDefined(ty.Assembly, GetType(ImportedFromTypeLibAttribute), True) _
            OrElse ty.IsDefined(GetType(StandardModuleAttribute), False) _
            OrElse ty.GetFields(BindingFlags.Public Or BindingFlags.Static).Length <= 0 _
            OrElse ty.GetConstructors(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).Length <> 0 _
            OrElse ty.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).Length <> 4 _
            OrElse ty.GetProperties(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).Length <> 0 _
            Then
            Return False
        End If

        Return True
    End Function


    Function GetTypelibFriendlyName(ByVal fileName As String, ByVal guid As String, ByVal version As String,
                                    ByVal lcid As String, ByVal prj As VBProject) As String
        ' first see if the dll is in the index
        Dim tlbInfo As TypeLibInfo = TypeLibIndex.SearchByGuid(guid, version)
        If tlbInfo IsNot Nothing Then Return tlbInfo.Name

        Dim tempPIA As String = ""
        ' no: try to get its path from the registry (third argument ful to create a temp interop assembly in necessary)
        fileName = VBProjectReference.GetTypeLibFileName(fileName, guid, version, lcid, prj.FilePath, tempPIA, prj)
        If fileName Is Nothing Then Return Nothing

        ' get either its full path or the generated temp PIA
        Dim piaPath As Reflection.Assembly = VBProjectReference.CreateInteropAssembly(fileName, guid, version, lcid, prj, tempPIA, False, True)
        If piaPath IsNot Nothing Then
            ' The index is searched again after the interop assembly is created; Nothing if still
            ' not found.
            tlbInfo = TypeLibIndex.SearchByGuid(guid, version)
            If tlbInfo IsNot Nothing Then Return tlbInfo.Name
        End If
        ' won't get here...
        Return Nothing
    End Function


    ' return the path of a COM DLL based on its GUID and version
    Function GetTypelibFileName(ByVal fileName As String, ByVal guid As String, ByVal version As String,
                                ByVal lcid As String, ByVal prj As VBProject) As String
        ' try to patch this specific case 
        Dim res As String = SpecialRulesManager.GetTypelibFileName(fileName, guid, version, lcid, prj)
        If res IsNot Nothing Then Return res

        Const typeLibKey As String = "TypeLib\{§0}\§1\§2\win32"
        Dim key As Microsoft.Win32.RegistryKey
        ' e.g. guid, version "1.0" and lcid "0" give "TypeLib\{guid}\1.0\0\win32".
        Dim path As String = OutputCode.FormatString(typeLibKey, guid, version, lcid)

        ' see if the typelib is registred and get its file name
        Try
            key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(path)
            If key Is Nothing Then
                prj.Solution.LogException(ParserMessageCategory.LibraryReferenceNotFound, "Registry key for typelib §0 not found", guid)
                Return Nothing
            End If
        Catch ex As Exception
            ' we get an exception if the typelib in not registered
            prj.Solution.LogException(ParserMessageCategory.LibraryReferenceNotFound, "Error while opening registry key for typelib §0", guid)
            Return Nothing
        End Try

        ' get the filename from the default value
        res = key.GetValue("").ToString()
        key.Close()

        ' Only the file name part is compared, case-insensitively, so the registered folder may
        ' differ from the one in the .vbp file.
        If String.Compare(IO.Path.GetFileName(res), fileName, True) <> 0 Then
            ' unless we have implemented a specific patch for this library, exit with error
            prj.Solution.LogException(ParserMessageCategory.LibraryReferenceNotFound, "Path for typelib §0 doesn't match file name in .vbp file", guid)
            Return Nothing
        End If

        Return res
    End Function


    Friend Function ReadProjectGuid(ByVal prjFile As String, Optional ByVal defaultValue As String = Nothing) As String
        Dim text As String = ParseHelpers.ReadTextFile(prjFile, False)
        ' The braces are excluded from the returned GUID; a missing file reads as "" and yields
        ' defaultValue.
        Dim m As Match = Regex.Match(text, "<ProjectGuid>{(?<guid>.+?)}</ProjectGuid>")
        If m.Success Then
            Return m.Groups("guid").Value
        Else
            ' not found
            Return defaultValue
        End If
    End Function


    ' return the DLL associated with a COM class name, or Nothing on error
    Function GetFileNameFromCOMClassName(ByVal className As String) As String
        ' get the GUID for this class name
        Dim path As String = className & "\ClsId"
        ' The ProgID's ClsId default value leads to the CLSID entry; only in-process servers are
        ' resolved.
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(path)
        If key Is Nothing Then
            ' the software doesn't seem to be installed
            Return Nothing
        End If
        ' get the value of the default key value
        Dim guid As String = key.GetValue("").ToString()
        key.Close()

        ' get the inprocess DLL
        path = "CLSID\" & guid & "\InprocServer32"
        key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(path)
        If key Is Nothing Then
            ' try path for 32-bit DLLs on 64-bit systems
            path = "Wow6432Node\CLSID\" & guid & "\InprocServer32"
            key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(path)
        End If
        If key Is Nothing Then
            Return Nothing
        End If
        ' get the value of the default key value
        Dim dllPath As String = key.GetValue("").ToString()
        key.Close()
        ' ensure that the file exists
        If Not IO.File.Exists(dllPath) Then Return Nothing
        Return dllPath
    End Function


    Function GetProjectItemName(ByVal path As String, Optional ByRef guid As String = Nothing) As String
        Dim text As String = ParseHelpers.ReadTextFile(path)
        ' The header must start at the very first character with CRLF line breaks; on no match
        ' guid is left unchanged.
        Dim guidPat As String = "^VERSION 5.00\r\nBegin\s+{(?<guid>.+?)}\s+(?<name>.+?)\s+"
        Dim m As Match = Regex.Match(text, guidPat)
        If m.Success Then
            guid = m.Groups("guid").Value
            Return m.Groups("name").Value
        Else
            ' UserControls and UserDocuments don't have a GUID
            Return ""
        End If
    End Function

#End Region

#Region "Misc Functions"

    ' read text from file; return "" if error or if file not found
    Function ReadTextFile(ByVal fileName As String, Optional ByVal throwIfError As Boolean = False) As String
        ' Encoding.Default is the system ANSI code page, matching WriteTextFile so text
        ' round-trips. With throwIfError False a missing file yields "".
        Try
            ' will throw an exception if the format isn't recognized
            If IO.File.Exists(fileName) OrElse throwIfError Then
                ' IMPORTANT: use same encoding used to write syntax file, otherwise this method won't work
                ' correctly with higher-order chars
                Return IO.File.ReadAllText(fileName, System.Text.Encoding.Default)
            End If
        Catch ex As Exception
            If throwIfError Then Throw ex
        End Try
        Return ""
    End Function


    ' write text to file; return true if success, false on error
    Function WriteTextFile(ByVal fileName As String, ByVal text As String) As Boolean
        ' An existing file is overwritten.
        Try
            ' IMPORTANT: use same encoding used to write syntax file, otherwise this method won't work
            ' correctly with higher-order chars
            IO.File.WriteAllText(fileName, text, System.Text.Encoding.Default)
            Return True
        Catch ex As Exception
            ' aggressively ignore all errors
            Return False
        End Try
    End Function


    ' return true if a file is a data file (no need to convert these files
    Function IsDataFile(ByVal fileName As String) As Boolean
        Dim ext As String = IO.Path.GetExtension(fileName)
        Return IsAnyOf(ext, ".ani", ".arj", ".avi", ".bmp", ".cab", ".chm", ".config", ".css", ".csv", ".cur", ".db",
            ".dib", ".doc", ".docx", ".dot", ".dtd", ".gif", ".hlp", ".htm", ".html", ".htx", ".ico", ".img", ".jpeg", ".jpg",
            ".key", ".mdb", ".mdf", ".mdn", ".mht", ".mhtml", ".mid", ".midi", ".mod", ".mov", ".mp3", ".mp4", ".mpeg", ".mpeg1",
            ".mpeg2", ".mpeg4", ".mpg", ".pic", ".pict", ".png", ".pps", ".ppt", ".reg", ".slk", ".snd", ".sql", ".tif", ".tiff",
            ".txt", ".udl", ".wav", ".wri", ".xhtml", ".xlm", ".xls", ".xlsx", ".xsl", ".xslt", ".zip")
    End Function


    'read a file and include all the other files it includes,
    ' stops if there are circular dependencies caused by #include
    Function ProcessFileWithIncludePragmas(ByVal fileName As String,
        ByVal includePragma As String, ByVal currentDir As String) As String

        If Not IO.Path.IsPathRooted(fileName) Then
            fileName = CombinePath(currentDir, fileName)
        End If

        ' Only files still being expanded up the current include chain are on the stack, so A
        ' including B including A expands A once, while a file included twice in sequence is
        ' expanded both times.
        If currentIncludeFiles.Contains(fileName) Then Return ""

        Try
            currentIncludeFiles.Push(fileName)
            currentIncludeDir = currentDir
            ' These values live in module fields because the Regex.Replace callback receives only
            ' the Match; nested includes therefore resolve against the same currentDir, not the
            ' folder of the including file.
            currentIncludePragma = includePragma
            Dim code As String = ReadTextFile(fileName)
            Return ProcessIncludePragmas(code, currentIncludePragma, currentIncludeDir)
        Finally
            ' Popping in Finally keeps the stack matched to the chain even when reading or
            ' expanding a nested file throws.
            currentIncludeFiles.Pop()
        End Try
    End Function


    ' open files referenced through the #Include pragma
    Function ProcessIncludePragmas(ByVal text As String, ByVal includePragma As String, ByVal currentDir As String) As String
        ' shortcircuit
        If VBPragma.PragmasAreDisabled Then Return text
        currentIncludePragma = includePragma
        currentIncludeDir = currentDir
        ' the \r\n at the end of the file name pattern serves to exclude ' and REM comments
        Dim pattern As String = "(?<=^|\n)[ \t]*" & VBPragma.Prefix & "\s*" &
            includePragma & "\s+(?<file>.+?)(\r\n|\n|$)"
        Return Regex.Replace(text, pattern, AddressOf ProcessIncludePragmas_CBK, RegexOptions.IgnoreCase)
    End Function


    ' support routine for ProcessIncludePragmas
    Private Function ProcessIncludePragmas_CBK(ByVal m As Match) As String
        ' this string has already been catched by the regex and cannot appear within a comment or a string literal
        Dim fileName As String = m.Groups("file").Value
        ' The match consumed the directive line and its line break, so vbCrLf puts the break back;
        ' a missing include file turns the directive into an empty line.
        Return ProcessFileWithIncludePragmas(fileName, currentIncludePragma, currentIncludeDir) & vbCrLf
    End Function


    Private currentIncludePragma As String
    Private currentIncludeDir As String


    ' combine two paths (slower than and safer than IO.Path.Combine because it also calls GetFullPathNameW
    ' that handles double backslashes as well properly (e.g.the "/.." you find in relative projRootDir values)
    Function CombinePath(ByVal path1 As String, ByVal path2 As String) As String
        Dim res As String = IO.Path.Combine(path1, path2)
        ' Paths with wildcards are returned as combined, without normalization.
        If res.Contains("?") OrElse res.Contains("*") Then
            Return res
        End If
        Dim buffer As String = New String(" "c, 256)
        Dim bufferSize As Integer = Len(buffer)
        ' Declare marshals the ByVal String so the API can fill it; Left trims the unused padding,
        ' e.g. "C:\a\b" with "..\c" gives "C:\a\c".
        Dim length As Integer = GetFullPathName(res, bufferSize, buffer, Nothing)
        Return Left(buffer, length)
    End Function

    Private Declare Unicode Function GetFullPathName _
        Lib "kernel32.dll" Alias "GetFullPathNameW" (ByVal lpFileName As String, ByVal nBufferLength As Integer, ByVal lpBuffer As String, ByVal lpFilePart As String) As Integer


    ' if number is multiple of 256, stop parsing if VBMP window has focus and Esc key is pressed
    ' We do this because under Win8 SendKeys.Send() doesn't work while parsing is in progress
    ' (windows says commands are coming too fast)
    Sub CheckEscapeKeyIsPressed(Optional ByVal number As Integer = 0)
        ' can't use Integer.DivRem due to super-strict config settings
        If number Mod 256 <> 0 Then Exit Sub
        ' &H1B is the Escape virtual key; a negative result means the key is down now. Callers
        ' pass a counter, so the check runs every 256th call; the default 0 always checks.
        If GetAsyncKeyState(&H1B) < 0 Then
            ' now check that the foreground window is the VBMP window itself
            Dim buf As String = Strings.Space(256)
            ' GetWindowTextA fills the space-padded buffer; Contains tolerates the padding.
            GetWindowText(GetForegroundWindow, buf, buf.Length)
            ' Escape pressed while another window has focus is ignored.
            If buf.Contains("VB Migration Partner") Then
                ' interrupt the ongoing conversion and return the user to the GUI
                Throw New UserCanceledException("Conversion aborted by user. ")
            End If
        End If
    End Sub

    Private Declare Function GetAsyncKeyState Lib "user32.dll" (vKey As Integer) As Short

    ' check if VBMP main window is focused
    Private Declare Function GetForegroundWindow Lib "user32.dll" () As Integer

    Private Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hWnd As Integer, ByVal buffer As String, ByVal length As Integer) As Integer

    Sub FlushEscapeKey()
        ' Loops until the key is up and no press was recorded since the last call, so a pending
        ' press can't cancel the next run.
        Do : Loop While GetAsyncKeyState(&H1B) <> 0
    End Sub


    Sub ShellAndWait(ByVal cmdText As String, Optional ByVal style As AppWinStyle = AppWinStyle.NormalFocus)
        Dim pid As Integer = Shell(cmdText, style, False)
        ' &H100000 is SYNCHRONIZE, the right needed to wait; -1 waits without timeout.
        Dim proc As Integer = OpenProcess(&H100000, 0, pid)
        WaitForSingleObject(proc, -1)
        CloseHandle(proc)
    End Sub

#End Region

#Region "Environment"

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Private Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer

#End Region

End Module
