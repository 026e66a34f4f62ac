Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.ConstantsVB6
Imports DorteTia.VBLibrary.FrameworkIntegration
Imports Microsoft.Office.Interop

'''----------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' Various helper procedures used during translate.
''' </summary>
''' <remarks></remarks>
'''----------------------------------------------------------------------------------------------------------------------------------
Friend Module TranslateHelpersCS

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Initializes all tables related to keywords and reserved names.
    ''' </summary>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Sub InitializeKeywordsCS()

        ' Both tables are created anew, so calling this again resets them. The Boolean values
        ' are never read; only ContainsKey is used. The default comparer is case-sensitive, so
        ' "int" is reserved but "Int" is not.
        ReservedKeywords = New Dictionary(Of String, Boolean)
        ReservedTypeNames = New Dictionary(Of String, Boolean)

        ' "int" and "long" appear in both lists, which works because each list fills its own
        ' dictionary. A repeated word within one list would make Add throw ArgumentException.
        For Each s In {"abstract", "add", "as", "base", "break", "case", _
                                "catch", "checked", "class", "const", "continue", _
                                "default", "delegate", "do", "dynamic", "else", "enum", _
                                "event", "explicit", "extern", "false", "finally", "fixed", _
                                "for", "foreach", "from", "get", "global", "goto", "group", _
                                "if", "implicit", "in", "int", "interface", "internal", _
                                "into", "is", "join", "let", "lock", "long", "namespace", _
                                "new", "null", "operator", "orderby", "out", "override", _
                                "params", "partial", "private", "protected", "public", _
                                "readonly", "ref", "remove", "return", "sealed", "select", _
                                "set", "sizeof", "stackalloc", "static", "struct", "switch", _
                                "this", "throw", "true", "try", "typeof", "unchecked", _
                                "unsafe", "using", "var", "virtual", "void", "volatile", _
                                "where", "while", "yield"}
            ReservedKeywords.Add(s, False)
        Next

        For Each s In {"bool", "byte", "char", "decimal", "double", "float", _
                        "int", "long", "object", "sbyte", "short", "string", _
                        "uint", "ulong", "ushort"}
            ReservedTypeNames.Add(s, False)
        Next

    End Sub

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Performs a keyword conversion.
    ''' </summary>
    ''' <param name="keyword">Keyword</param>
    ''' <returns>New C# keyword as string</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertKeywordCS(keyword As String) As String

        Select Case keyword
            Case "-§", "+§"
                Return keyword.Substring(0, 1)
            Case Else
                Return keyword.ToLower()
        End Select

    End Function

    Private SpecialCharacters As Char() = {"\"c, """"c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Embeds a text value in quotes.
    ''' </summary>
    ''' <param name="text">Text to embed</param>
    ''' <returns>Quoted text</returns>
    ''' <remarks>Special characters are taken into account.</remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function EmbedInQuotesCS(text As String, Optional omitIfEmpty As Boolean = False) As String

        text = FixNullString(text)
        ' Empty text gives "" only with omitIfEmpty; otherwise it gives a pair of quote
        ' characters.
        If text.Length = 0 Then
            If omitIfEmpty Then Return ""
        End If

        ' Text without any of these characters skips the replacement passes.
        If text.IndexOfAny(SpecialCharacters) >= 0 Then
            ' Backslashes must be doubled first. Otherwise the backslashes added by the later
            ' replacements would be doubled again. For example, a"b\c becomes "a\"b\\c".
            text = text.Replace("\", "\\")
            text = text.Replace("""", "\""")
            text = text.Replace(vbCrLf, "\r\n")
            text = text.Replace(vbCr, "\r")
            text = text.Replace(vbLf, "\n")
            text = text.Replace(vbTab, "\t")
        End If

        Return """" & text & """"

    End Function

    'decides if a text value is to be renamed
    Public Function RenameAsReservedCS(text As String, Optional appendRenamed As Boolean = False) As String

        ' Unless appendRenamed is set, a name already in lower case goes to ProperCase. Any
        ' other name gets the "_RENAMED" suffix, so "Class" becomes "Class_RENAMED".
        If Not appendRenamed AndAlso text.ToLower() = text Then
            Return ProperCase(text)
        Else
            Return text & "_RENAMED"
        End If

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Removes quotes and special characters in an quoted text.
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <returns>Unquoted string</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function UnquoteCS(text As String) As String

        If IsQuoteDelimited(text) Then
            ' Only \\ and \" are unescaped; \r, \n and \t stay as two-character sequences.
            Return text.Substring(1, text.Length - 2).Replace("\\", "\").Replace("\""", """")
        Else
            Return text
        End If

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if a code line is to be placed before class header.
    ''' </summary>
    ''' <param name="text">Text to examine</param>
    ''' <returns>True, if code is to be placed above</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function IsBeforeClassHeaderCodeCS(text As String) As Boolean
        Return Regex.IsMatch(text, "^(using)\b", RegexOptions.IgnoreCase)
    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces a simple token by its equivalent C# name.
    ''' </summary>
    ''' <param name="token">Token to process</param>
    ''' <param name="appendRenamed">If true, appends "_RENAMED" to changes tokens (else returns e.g. "string" for a token referring to a type name)</param>
    ''' <returns>Token</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function RenameIfReservedCS(token As String, Optional appendRenamed As Boolean = False) As String

        ' Spaces become underscores before the lookup, so "my var" becomes "my_var". Only
        ' keywords are checked here; type names are handled by RenameIfTypeNameCS.
        If token.Contains(" ") Then
            token = token.Replace(" ", "_")
        End If

        If ReservedKeywords.ContainsKey(token) Then
            token = RenameAsReservedCS(token, appendRenamed)
        End If
        Return token

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Renames an identifier if the new name would conflict with a C# reserved type name.
    ''' </summary>
    ''' <param name="token">Name to be checked</param>
    ''' <returns>Checked name</returns>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function RenameIfTypeNameCS(token As String, Optional appendRenamed As Boolean = False) As String

        ' The "@" prefix lets C# use a reserved word as an identifier. For example, "string"
        ' becomes "@string", or "string_RENAMED" when appendRenamed is set.
        If ReservedTypeNames.ContainsKey(token) Then
            If appendRenamed Then
                token = token & "_RENAMED"
            Else
                token = "@" & token
            End If
        End If
        Return token

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Renames a simple name to a valid C# name literal.
    ''' </summary>
    ''' <param name="token">Token to process</param>
    ''' <returns>C# identifier</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function RenameEnumCS(token As String) As String

        'drop square brackets
        token = TranslateHelpers.DropSquareBrackets(token)
        ' replace invalid chars by an underscore...
        token = Regex.Replace(token, "[^\p{L}0-9_]", "_")
        ' prefix a leading digit with an underscore
        token = Regex.Replace(token, "^(\d)", "_$1")
        'rename if a reserved keyword or type name
        If ReservedKeywords.ContainsKey(token) OrElse ReservedTypeNames.ContainsKey(token) Then
            ' By this point the token is a valid identifier. For example, "[2nd item]" becomes
            ' "2nd item", then "2nd_item", then "_2nd_item".
            token = RenameAsReservedCS(token, False)
        End If

        Return token

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Embeds a name in brackets if necessary.
    ''' </summary>
    ''' <param name="token">Token to process</param>
    ''' <returns>Bracketed name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function EmbedInBracketsCS(token As String) As String

        ' The prefix is added unconditionally.
        Return "@" & token

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Removes all square brackets in a given name.
    ''' </summary>
    ''' <param name="token">Name to process</param>
    ''' <returns>Processed name, guaranteed without brackets</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function DropSquareBracketsCS(token As String) As String

        ' Three forms are handled: "[name]" becomes "name", "Lib.[Name]Class" becomes
        ' "Lib.Name", and "@name" becomes "name". A token with "[" that does not fit the regex
        ' is returned unchanged.
        If StartsEndsWith(token, "[", "]") Then
            token = token.Substring(1, token.Length - 2)
        ElseIf token.Contains("[") Then
            'drop "Class" part in typelib
            token = Regex.Replace(token, "^(?<typelib>.+\.)?\[(?<name>.+)\](Class)?$", "${typelib}${name}")
        ElseIf token.StartsWith("@") Then
            token = token.Substring(1)
        End If
        Return token

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Renders a constant value as C# code.
    ''' </summary>
    ''' <param name="value">Value to render</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function RenderConstantValueCS(value As Object) As String

        If value Is Nothing Then
            Return "null"
        ElseIf TypeOf value Is String Then
            Return TranslateHelpers.EmbedInQuotes(value.ToString, False)
        ElseIf TypeOf value Is Date Then
            Dim dat As Date = CDate(value)
            Dim s As String = FormatCode("new DateTime(§0, §1, §2", dat.Year, dat.Month, dat.Day)
            ' Midnight values render as new DateTime(y, m, d); others add hour, minute and
            ' second. Milliseconds are not rendered.
            If dat.Hour <> 0 OrElse dat.Minute <> 0 OrElse dat.Second <> 0 Then
                s &= FormatCode(", §0, §1, §2", dat.Hour, dat.Minute, dat.Second)
            End If
            Return s & ")"
        Else
            Return value.ToString()
        End If

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the type of a literal value expression.
    ''' </summary>
    ''' <param name="text">Text to analyze</param>
    ''' <returns>Literal type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetLiteralTypeNameCS(text As String) As String

        Dim name As String = GetLiteralTypeName(text)
        ' GetLiteralTypeName returns VB.NET names, so Integer maps to int here. DBNull returns
        ' the literal text itself, and any other name gives "".
        Select Case name
            Case "Nothing"
                Return "null"
            Case "Boolean"
                Return "bool"
            Case "Single"
                Return "float"
            Case "DBNull"
                Return text
            Case "Date"
                Return "DateTime"
            Case "Integer"
                Return "int"
            Case "Byte", "Short", "Long", "Double", "Decimal", "String"
                Return name.ToLower()
            Case Else
                Return ""
        End Select

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts a VB6 shortcut to .NET Key enum.
    ''' </summary>
    ''' <param name="shortcut">VB6 shortcut definition</param>
    ''' <returns>.NET equivalent (as C# expression)</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function VB6ShortcutToNetKeysCS(shortcut As String) As String

        ' A null or empty shortcut gives Keys.None.
        If String.IsNullOrEmpty(shortcut) Then
            Return "Keys.None"
        End If

        Dim keyText As String = ""

        ' Prefixes are recognised only in the order +, ^, %. For example, "+^A" gives Shift
        ' and Control, while "^+A" leaves "+A" and ends as Keys.Unknown.
        If shortcut.StartsWith("+") Then
            keyText &= "Keys.Shift | "
            shortcut = shortcut.Substring(1)
        End If

        If shortcut.StartsWith("^") Then
            keyText &= "Keys.Control | "
            shortcut = shortcut.Substring(1)
        End If

        If shortcut.StartsWith("%") Then
            keyText &= "Keys.Alt | "
            shortcut = shortcut.Substring(1)
        End If

        Select Case shortcut.ToUpper()
            Case "A" To "Z"
                keyText &= "Keys." & shortcut
            Case "{F1}" To "{F9}", "{F10}" To "{F12}"
                keyText &= "Keys." & DeleteDelimiters(shortcut, Nothing, Nothing)
            Case Else
                Select Case shortcut.ToUpper()
                    Case "{INSERT}"
                        keyText &= "Keys.Insert"
                    Case "{DEL}"
                        keyText &= "Keys.Delete"
                    Case "{BKSP}"
                        keyText &= "Keys.Back"
                    Case Else
                        ' This replaces the whole text, including any modifiers already
                        ' collected.
                        keyText = "Keys.Unknown"
                End Select
        End Select

        Return keyText

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if a token specifies a special constant value (SpecialTypeConstants).
    ''' </summary>
    ''' <param name="text">Token to check</param>
    ''' <returns>True, if constant</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function IsSpecialConstantCS(text As String) As Boolean

        ' WrapGetDefaultMemberCS returns these tokens without wrapping them.
        Return IsAnyOf(text, "null", "Empty6", "Null6", _
                       "MissingValue6", "MissingEmpty6", _
                       "MissingNull6", "DBNull.Value", _
                       "EmptyDate6")

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Performs a post-processing on C# code.
    ''' </summary>
    ''' <param name="text">Code to process</param>
    ''' <param name="context">Context in which to apply pragmas</param>
    ''' <param name="isHiddenFile">If true, indicates hidden file processing</param>
    ''' <param name="isDesignerCode">If true, indicates a Designer file</param>
    ''' <returns>Processed code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function PostProcessCodeCS(text As String, context As VBSymbol, _
                                      Optional isHiddenFile As Boolean = False, Optional isDesignerCode As Boolean = False) As String

        If Not isHiddenFile Then
            'convert VB6.ToOleColor()
            text = Regex.Replace(text, "\b" & VB6HelpersClassName & "\.ToOleColor\((?<arg1>\S+?)\)\s*(?<op>==|!=)\s*(?<arg2>\S+)", _
                                 AddressOf PostProcessReplaceColor1, RegexOptions.IgnoreCase)
            ' The lookbehind limits this mirrored form, with the constant on the left, to
            ' comparisons right after if, else if or while. Both patterns name the comparand
            ' arg2, so PostProcessReplaceColor1 handles them alike.
            text = Regex.Replace(text, "\b(?<=(if|else if|while)\s+)(?<arg2>\S+)\s*(?<op>==|!=)\s*" & VB6HelpersClassName & "\.ToOleColor\((?<arg1>\S+?)\)", _
                                 AddressOf PostProcessReplaceColor1, RegexOptions.IgnoreCase)

            'convert VB6.FromOleColor()
            text = Regex.Replace(text, "\b" & VB6HelpersClassName & "\.FromOleColor\((?<arg>.+?)\)", _
                                 AddressOf PostProcessReplaceColor2, RegexOptions.IgnoreCase)
            ' This covers an argument wrapped in a CInt call of the helpers class. The pattern
            ' on the previous statement runs first.
            text = Regex.Replace(text, "\b" & VB6HelpersClassName & "\.FromOleColor\(" & VB6HelpersClassName & "\.CInt\((?<arg>.+?)\)\)", _
                                 AddressOf PostProcessReplaceColor2, RegexOptions.IgnoreCase)
            ' This covers the same argument behind an (int) cast.
            text = Regex.Replace(text, "\b" & VB6HelpersClassName & "\.FromOleColor\(\(int\)(?<arg>.+?)\)", _
                                 AddressOf PostProcessReplaceColor2, RegexOptions.IgnoreCase)

            'casts to own constants
            text = Regex.Replace(text, "\(DorteTia\.VBMigrationEngine\.Mirror_\w+\.\w+\)", "")
            ' This runs before the next pattern. Otherwise the inner
            ' "(DorteTia.VB6Library.A+B)" would first be rewritten to "(A.B)", which would
            ' leave the double cast "(A.B)(A.B)". The n1 and n2 back-references require both
            ' casts to name the same type.
            text = Regex.Replace(text, "\((?<n1>\w+)\.(?<n2>\w+)\)\(DorteTia\.VB6Library\.\k<n1>\+\k<n2>\)", _
                                 "(${n1}.${n2})", RegexOptions.IgnoreCase)
            ' "+" is the reflection separator for nested types. Each remaining cast of that
            ' form is rewritten with a dot and without the namespace, so
            ' "(DorteTia.VB6Library.A+B)" becomes "(A.B)".
            text = Regex.Replace(text, "\(DorteTia\.VB6Library\.(?<n1>\w+)\+(?<n2>\w+)\)", _
                                 "(${n1}.${n2})", RegexOptions.IgnoreCase)

            'simplify assignments to the return variable that are followed by a return
            Dim s As String = FormatCode("((byte|bool|short|int|float|double|decimal|DateTime|string|object)\s*(\[\])?\s+)?§0 = (?<value>[^};]+?);\s+return §0;", "_retValue")
            text = Regex.Replace(text, s, "return ${value};")
            s = "(?<decl>\n[ \t]*\w+) (?<var>\w+)( = (0|""""|null);)?\s+\k<var> = (?!\b\k<var>\b)(?<value>.+?);[ \t]*\r?\n"
            text = Regex.Replace(text, s, "${decl} ${var} = ${value};" & vbCrLf)

            'translate *6 methods
            text = Regex.Replace(text, "\bVBMigrationPartner_Support\.(?<method>\w+?)6?\(", _
                                 VB6HelpersClassName & ".${method}(")
            ' Casts of a plain token to TriState become named members; see
            ' PostProcessReplaceTristate.
            text = Regex.Replace(text, "\(TriState\)\s*(?<value>\w+)", AddressOf PostProcessReplaceTristate, RegexOptions.IgnoreCase)
            text = Regex.Replace(text, "\bVBRUN\.FormWindowStateConstants\.vb(?<value>Minimized|Maximized|Normal)\b", _
                                 "FormWindowState.${value}")
            ' The type name is rewritten in casts and in the generated _switchVar declaration
            ' as well, so that those stay consistent with the member rewrite.
            text = Regex.Replace(text, "\(VBRUN\.FormWindowStateConstants\)", "(FormWindowState)")
            text = Regex.Replace(text, "\bVBRUN\.FormWindowStateConstants\s+_switchVar", "FormWindowState _switchVar")
            text = Regex.Replace(text, "\bADODB\.DataTypeEnum\.adDBFileTime\b", _
                                 "ADODB_DataTypeEnum_adDBFileTime", RegexOptions.IgnoreCase)
            ' The trailing \b stops this from firing on "ADODB.SearchDirectionEnum", so
            ' running the post-processing twice does not append "Enum" again.
            text = Regex.Replace(text, "\bADODB\.SearchDirection\b", "$0Enum")

            'fix VB6.CStr applied to numbers
            text = Regex.Replace(text, "\b" & VB6HelpersClassName & "\.CStr\((?<num>\d+)\)", """${num}""")

            'remove leading empty lines before blocks
            text = Regex.Replace(text, "(?<=\r?\n)([ \t]*\r?\n)*(?<line>[ \t]*{\s*\r?\n)([ \t]*\r?\n)*", "${line}")
            ' The lookbehind keeps the preceding newline, and only blank lines directly before
            ' a closing brace are removed.
            text = Regex.Replace(text, "(?<=\r?\n)([ \t]*\r?\n)*(?<line>[ \t]*}\s*\r?\n)", "${line}")

            'remove "return;" after goto/return at end of method
            text = Regex.Replace(text, "(?<stmt>\n[ \t]*(goto|return)(\s+\S+)?;)\s*return(\s+\S+)?;", "${stmt}")

            'add an empty statement after a label that precedes a closing brace
            text = Regex.Replace(text, "(?<label>\w+:)(?<brace>[ ]*\r?\n[ \t]*})", "${label} ;${brace}")

            'drop parentheses after properties
            text = Regex.Replace(text, "\b(?<fn>Debugger\.IsAttached|SystemInformation\.CaretBlinkTime|SystemInformation\.DoubleClickTime|System\.Diagnostics\.Process\.GetCurrentProcess\(\)\.Id)\(\)", "${fn}")

            ' apis converting string into byte array are misconverted...
            If Regex.IsMatch(text, "\b(GetAtomName|GetCalendarInfo|GetClassName|GetClipboardFormatName|GetConsoleTitle|GetCurrencyFormat|" & _
                                     "GetCurrentDirectory|GetDateFormat|GetDeviceDriverBaseName|GetDeviceDriverFileName|GetEnvironmentVariable|" & _
                                     "GetFullPathName|GetKeyNameText|GetLocaleInfo|GetLogicalDriveStrings|GetLongPathName|GetMappedFileName|" & _
                                     "GetMenuString|GetModuleBaseName|GetModuleFileName|GetModuleFileNameEx|GetPrivateProfileSection|" & _
                                     "GetPrivateProfileSectionNames|GetPrivateProfileString|GetProfileSection|GetProfileString|GetShortPathName|" & _
                                     "GetStateText|GetSystemDirectory|GetWindowsDirectory|GetTempPath|GetWindowModuleFileName|GetWindowsDirectory|" & _
                                     "GetWindowText|GlobalGetAtomName|SQLGetPrivateProfileString|VerLanguageName)[AW]?\(", RegexOptions.IgnoreCase) Then

                ' This pattern duplicates the API list in the IsMatch test above, so both
                ' lists must be changed together. The match starts at a line start (after
                ' "\n") and captures the indentation. It requires Left(var, Api(… ref var …))
                ' on one line, for example "s = Left(s, GetWindowText(h, ref s, 255))". An
                ' optional A or W suffix on the API name is accepted.
                s = _
                    "(?<=\n)(?<tab>[ \t]*).+(?<fun>\b(" & VB6HelpersClassName & "\.)?Left)\((?<var>[^,]+),\s*(?<mod>\w+\.)?(?<api>(GetAtomName|GetCalendarInfo|GetClassName|GetClipboardFormatName|GetConsoleTitle|GetCurrencyFormat|" & _
                    "GetCurrentDirectory|GetDateFormat|GetDeviceDriverBaseName|GetDeviceDriverFileName|GetEnvironmentVariable|" & _
                    "GetFullPathName|GetKeyNameText|GetLocaleInfo|GetLogicalDriveStrings|GetLongPathName|GetMappedFileName|" & _
                    "GetMenuString|GetModuleBaseName|GetModuleFileName|GetModuleFileNameEx|GetPrivateProfileSection|" & _
                    "GetPrivateProfileSectionNames|GetPrivateProfileString|GetProfileSection|GetProfileString|GetShortPathName|" & _
                    "GetStateText|GetSystemDirectory|GetWindowsDirectory|GetTempPath|GetWindowModuleFileName|GetWindowsDirectory|" & _
                    "GetWindowText|GlobalGetAtomName|SQLGetPrivateProfileString|VerLanguageName)[AW]?)\(.*?\bref \k<var>\b"
                ' The warning is inserted in front of the matched line, and the line itself is
                ' kept unchanged.
                text = Regex.Replace(text, s, AddressOf PostProcessApiImproperlyUsed, RegexOptions.IgnoreCase)

            End If

        End If

        ' replaces C# type keywords by .NET type names
        If context IsNot Nothing AndAlso context.GetCSharpOption("UseNetTypes") Then
            ' The option is read from the symbol originally passed in, before the loop below
            ' moves context to its parents.
            text = ReplaceStandardNetTypeNamesCS(text)
        End If

        'apply the postprocess pragmas of the symbol and its parents
        Do While context IsNot Nothing
            For Each p In context.Pragmas
                If p.Name <> "postprocess" Then Continue For
                If isHiddenFile <> p.GetBooleanArgument(3) Then Continue For
                text = ProcessCode(text, p)
            Next
            context = context.ParentSymbol
        Loop

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces a color argument in VB6.ToOleColor() by its C# equivalent.
    ''' </summary>
    ''' <param name="ma">Match object</param>
    ''' <returns>Converted C# code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function PostProcessReplaceColor1(ma As Match) As String

        ' arg2 is the color constant. If it cannot be translated, the match is kept verbatim;
        ' otherwise "x != c" becomes "!x.Equals(col)".
        Dim col As String = TranslateVB6ColorConstantCS(ma.Groups("arg2").Value)

        If Not String.IsNullOrEmpty(col) Then
            Return FormatCode("§0§1.Equals(§2)", IIF(ma.Groups("op").Value = "!=", "!", ""), _
                              ma.Groups("arg1").Value, col)
        Else
            Return ma.Value
        End If

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces a color argument in a VB6 method by its C# equivalent.
    ''' </summary>
    ''' <param name="ma">Match object</param>
    ''' <returns>Converted C# code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function PostProcessReplaceColor2(ma As Match) As String

        Dim col As String = TranslateVB6ColorConstantCS(ma.Groups("arg").Value)

        If Not String.IsNullOrEmpty(col) Then
            ' The trailing space keeps the translated constant separate from any text that
            ' follows.
            Return col & " "
        Else
            Return ma.Value
        End If

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces a tristate constant reference by its VBRUN equivalent.
    ''' </summary>
    ''' <param name="ma">Match object</param>
    ''' <returns>Converted C# code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function PostProcessReplaceTristate(ma As Match) As String

        Select Case ma.Groups("value").Value
            Case "0", "false"
                Return "TriState.False"
            ' VB's True is -1, so both 1 and -1 map to TriState.True. Values not listed keep
            ' their cast.
            Case "1", "-1", "true"
                Return "TriState.True"
            Case "-2"
                Return "TriState.UseDefault"
            Case Else
                Return ma.Value
        End Select

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Generates a warning message for an API being improperly used.
    ''' </summary>
    ''' <param name="m">Match object</param>
    ''' <returns>Converted C# code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function PostProcessApiImproperlyUsed(m As Match) As String

        Dim warn As VB6WarningID = VB6WarningID.CheckAPIUsage
        Dim prio As Integer = 0
        Dim remark As String = VBWarning.GetRemarkText(Nothing, warn, prio, _
                                                       m.Groups("api").Value, m.Groups("fun").Value)
        ' The indentation is repeated before the remark, and the matched text follows
        ' unchanged.
        Return m.Groups("tab").Value & remark & m.Value

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Generates a GetDefaultMember() reference in C# code.
    ''' </summary>
    ''' <param name="m">Match object</param>
    ''' <returns>Converted C# code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Friend Function PostProcessGetDefaultMemberCS(m As Match) As String

        Dim typeName As String = ConvertVBNETConversionToCSharpTypeName(m.Groups("fn").Value)

        Return FormatCode("§h.GetDefaultMember<§0>(§1)", typeName, m.Groups("arg").Value)

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the C# type name corresponding to a VB.NET conversion method.
    ''' </summary>
    ''' <param name="conversionMethod">Conversion method name</param>
    ''' <returns>C# type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function ConvertVBNETConversionToCSharpTypeName(conversionMethod As String) As String

        ' Conversion names other than the nine listed map to "".
        Dim typeName As String = ""

        Select Case conversionMethod
            Case "CBool" : typeName = "bool"
            Case "CByte" : typeName = "byte"
            Case "CShort" : typeName = "short"
            Case "CInt" : typeName = "int"
            Case "CSng" : typeName = "float"
            Case "CDbl" : typeName = "double"
            Case "CDec" : typeName = "decimal"
            Case "CStr" : typeName = "string"
            Case "CDate" : typeName = "DateTime"
        End Select

        Return typeName

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces all C# type keywords by their .NET type names.
    ''' </summary>
    ''' <param name="code">Code to process</param>
    ''' <returns>Processed code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ReplaceStandardNetTypeNamesCS(code As String) As String

        Return reReplaceTypes.Replace(code, AddressOf ReplaceStandardNetTypeNamesCS_Replace)

    End Function

    ''' <summary>
    ''' The string and comment alternatives are listed first. A keyword inside "…", @"…" or a //
    ''' comment is then consumed as part of that larger match and returned unchanged by Case
    ''' Else. For example, int x = "int"; becomes Int32 x = "int";.
    ''' </summary>
    Private reReplaceTypes As New Regex("(@"".*?""|"".*(?!\\)""|//.*\n|(?!@)\b(bool|byte|short|int|long|float|double|decimal|string|object)\b)")

    Private Function ReplaceStandardNetTypeNamesCS_Replace(ma As Match) As String

        Dim s As String = ma.Value
        Select Case s
            Case "bool" : Return "Boolean"
            Case "short" : Return "Int16"
            Case "int" : Return "Int32"
            Case "long" : Return "Int64"
            Case "float" : Return "Single"
            Case "byte", "double", "decimal", "string", "object"
                ' ProperCase turns "string" into "String" and "byte" into "Byte", which match
                ' the .NET type names.
                Return StrConv(s, VbStrConv.ProperCase)
            Case Else : Return s
        End Select

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Translates a VB6 color constant into C# code.
    ''' </summary>
    ''' <param name="value">VB6 color constant</param>
    ''' <returns>Translated constant, stored in a property on System_Drawing_Color</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function TranslateVB6ColorConstantCS(value As String) As String

        ' A "=x" prefix becomes VB's "&H", so "=xFF" becomes "&HFF" before the constant is
        ' translated.
        If value.StartsWith("=x") Then
            value = "&H" & value.Substring(2)
        End If

        Return TranslateVB6ColorConstant(value)

    End Function

    Private reHelperMethods As New Regex("\b" & VB6HelpersClassName & "\.(?<method>\w+)\b", RegexOptions.Compiled)

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Embeds a name in a call to GetDefaultMember() if necessary.
    ''' </summary>
    ''' <param name="text">Name to process</param>
    ''' <returns>Processed name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function WrapGetDefaultMemberCS(text As String) As String

        'don't wrap empty indexes
        If text = ")(" Then Return text

        ' These calls and the special constants listed in IsSpecialConstantCS are never
        ' wrapped.
        If Regex.IsMatch(text, "^Clipboard6.GetData\(|^IIf\(|^\w+\.ReadProperty\(|^Choose\(|^Switch\(", RegexOptions.IgnoreCase) OrElse _
        IsSpecialConstantCS(text) Then
            Return text
        Else
            ' An existing Invoke or InvokeGetDefault call is reused instead of being wrapped
            ' again. Because of the $ anchor, var holds everything between the first "(" after
            ' the method name and the final ")".
            Dim ma As Match = Regex.Match(text, "^(?<met>" & VB6HelpersClassName & "\.Invoke(GetDefault)?)\((?<var>.+?)\)$")
            If ma.Success Then
                Dim expr As String = ma.Groups("var").Value
                Dim cnt As Integer = 0
                ' The parenthesis count shows whether that final ")" closes the call. For
                ' "<helpers>.Invoke(a)(b)", var is "a)(b", the count goes negative, and the
                ' whole text gets wrapped.
                If expr.Contains(")"c) Then
                    For Each s As String In GetTokens(expr, False)
                        If s = "(" Then
                            cnt += 1
                        ElseIf s = ")" Then
                            cnt -= 1
                            If cnt < 0 Then Exit For
                        End If
                    Next
                End If
                ' The call spans the whole text. An Invoke becomes InvokeGetDefault with the
                ' same argument, and an InvokeGetDefault is returned as it is.
                If cnt = 0 Then
                    Dim met As String = ma.Groups("met").Value
                    If met.EndsWith("Invoke") Then
                        text = FormatCode("§h.InvokeGetDefault(§0)", expr)
                    End If
                    Return text
                End If
            End If
            Return FormatCode("§0(§1)", GetDefaultMemberText, text)
        End If

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fixes an enum name in the VB6 Library so that it can be found in the framework.
    ''' </summary>
    ''' <param name="text">Name to process</param>
    ''' <returns>Fixed name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function FixEnumNameInLibrary(text As String) As String

        ' Only a name with exactly two parts after the prefix changes. For example,
        ' "DorteTia.VB6Library.Ns+Type" becomes "Ns.Type".
        Return Regex.Replace(text, "^DorteTia\.VB6Library\.(?<ns>\w+)[+.](?<type>\w+)$", "${ns}.${type}")

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Removes a call to GetDefaultMember() if the current project doesn't implement it.
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <returns>Processed text</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function DropInvokeGetDefault(text As String) As String

        Dim invk As String = VB6HelpersClassName & ".Invoke"

        ' drops an explicit call to GetDefaultMember() if the current project doesn't implement it
        If text.StartsWith(invk & "GetDefault") Then
            ' 10 is the length of "GetDefault", so "<helpers>.InvokeGetDefault(x)" becomes
            ' "<helpers>.Invoke(x)". Any other text is returned unchanged.
            text = invk & text.Substring(invk.Length + 10)
        End If

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Guesses the kind of a VB project item by analyzing the surroudning code.
    ''' </summary>
    ''' <param name="fileName">File to process</param>
    ''' <returns>Type of item</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function GuessProjectItemKindCS(fileName As String) As ProjectItemKind

        ' Class is the default. Only the .cs and .xaml checks below can change it.
        Dim kind As ProjectItemKind = ProjectItemKind.Class

        Select Case True
            Case EndsWithAnyOf(fileName, ".cs")
                ' For example, "Form1.cs" is paired with "Form1.Designer.cs".
                Dim designerFile As String = System.IO.Path.ChangeExtension(fileName, ".Designer.cs")
                If IO.File.Exists(designerFile) Then
                    kind = ProjectItemKind.Form
                    Dim text As String = ParseHelpers.ReadTextFile(fileName, False)
                    ' UserControl is the only base class which is identified
                    If Regex.IsMatch(text, ": (System\.Windows\.Forms\.)?UserControl\s*\r\n", RegexOptions.IgnoreCase) Then
                        kind = ProjectItemKind.UserControl
                    End If
                End If
            Case EndsWithAnyOf(fileName, ".xaml")
                kind = ProjectItemKind.Form
                Dim text As String = ParseHelpers.ReadTextFile(fileName, False)
                ' UserControl is the only base class which is identified
                If Regex.IsMatch(text, "<UserControl\s+x:Class=""", RegexOptions.IgnoreCase) Then
                    kind = ProjectItemKind.UserControl
                End If
         End Select

        Return kind

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Generates a region in C# code.
    ''' </summary>
    ''' <param name="name">Region name</param>
    ''' <param name="contents">Region contents</param>
    ''' <returns>Generated code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function GenerateRegionCS(name As String, contents As String) As String

        Return OutputCode.FormatCode("#region §0§n§n§1§n#endregion§n", name, contents)

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the text used to identify remark lines.
    ''' </summary>
    ''' <returns>Remark line text ("//")</returns>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetRemarkPrefixCS() As String

        Return "//"

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts an attribute text from VB6 to C#.
    ''' </summary>
    ''' <param name="text">Text to convert</param>
    ''' <returns>Text in C# format</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertAttributeTextCS(text As String) As String

        ' After trimming, the text must still hold at least its two delimiters, because they
        ' are replaced by brackets. For example, "<Foo(a:=1)> _" plus CRLF becomes
        ' "[Foo(a=1)]" plus CRLF, with the trailing whitespace put back.
        If text.Length = 0 Then Return text

        'extract trailing whitespace
        Dim ma As Match = Regex.Match(text, "\s*$")

        'drops line continuing
        text = Regex.Replace(text, "_\s*$", "").Trim()

        'convert brackets
        text = "[" & text.Substring(1, text.Length - 2) & "]"

        'convert "arg:=" to "arg="
        text = text.Replace(":=", "=")

        Return text & ma.Value

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts a VB6 type name to C#.
    ''' </summary>
    ''' <param name="typeName">Type name</param>
    ''' <param name="prjItem">Project item</param>
    ''' <returns>Converted type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertVB6ToCSharpTypeNameCS(typeName As String, Optional prjItem As VBProjectItem = Nothing) As String

        'VB6: Fix user-defined types with fixed length (e.g. String * 32)
        If typeName.ToLower().StartsWith("string*") Then
            typeName = "String"
        End If

        Dim arr As String = ""

        'move array from typename to brackets
        Dim i As Integer = typeName.IndexOf("("c)
        ' Only a parenthesis after the first character starts an array suffix. For example,
        ' "Integer()" becomes "short[]", and any bounds inside are kept in the brackets.
        If i > 0 Then
            arr = typeName.Substring(i).Replace("("c, "["c).Replace(")"c, "]"c)
            typeName = typeName.Substring(0, i)
        End If

        Select Case typeName
            Case "Single"
                typeName = "float"
            Case "Date"
                typeName = "DateTime"
            Case "Integer"
                ' VB6 Integer is 16-bit and Long is 32-bit, hence short and int.
                ' ConvertVBNETToCSharpTypeNameCS maps Integer to int instead.
                typeName = "short"
            Case "Long"
                typeName = "int"
            Case "Boolean"
                typeName = "bool"
            Case "Currency"
                typeName = "decimal"
            Case "Byte", "Double", "String", "Char", "Object"
                typeName = typeName.ToLower()
            Case "Collection"
                typeName = "Collection6"
            Case "Variant"
                typeName = "object"
            Case "VbFileAttribute", "FileAttribute"
                typeName = "FileAttribute"
            Case Else

                Dim sym As VBSymbol = Nothing
                ' Without a project item, or when no symbol is found, the name is returned
                ' unchanged apart from the array suffix.
                If prjItem IsNot Nothing Then
                    sym = prjItem.FindTypeSymbol(typeName, Nothing)
                End If
                If sym IsNot Nothing Then
                    ' Types defined in the project keep their name unchanged.
                    If Not sym.IsExternal Then Exit Select
                    ' For a reflected type, the name in its VB6TranslateAttribute wins.
                    ' Otherwise the full name is used, with "+" turned into "." for nested
                    ' types and the library prefix removed.
                    If TypeOf sym.Value Is Type Then
                        Dim ty As Type = CType(sym.Value, Type)
                        Dim ma As VB6TranslateAttribute = GetCustomAttribute(Of VB6TranslateAttribute)(ty)
                        If ma IsNot Nothing Then
                            typeName = ma.MemberNameCS
                        Else
                            typeName = ty.FullName.Replace("+", ".")
                            typeName = SimplifyTypeNameCS(typeName)
                        End If
                    Else
                        ' Without a reflected type, the first VB6ObjectAttributes entry whose
                        ' type name matches, either fully or by its last segment, decides the
                        ' result.
                        For Each kvp In VB6ObjectAttributes
                            Dim parts As String() = kvp.Value.TypeName.Split("."c)
                            If IsAnyOf(typeName, kvp.Value.TypeName, parts(parts.Length - 1)) Then
                                Dim ma As VB6TranslateAttribute = GetCustomAttribute(Of VB6TranslateAttribute)(kvp.Key)
                                If ma IsNot Nothing Then
                                    typeName = ma.MemberNameCS
                                Else
                                    parts = kvp.Key.FullName.Split("."c)
                                    typeName = parts(parts.Length - 1).Replace("+", ".")
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If

        End Select

        Return typeName & arr

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts a VB.NET type name to C#.
    ''' </summary>
    ''' <param name="typeName">Type name</param>
    ''' <returns>Converted type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertVBNETToCSharpTypeNameCS(typeName As String) As String

        Select Case typeName
            Case "Single"
                typeName = "float"
            Case "Date"
                typeName = "DateTime"
            Case "Integer"
                ' VB.NET Integer is 32-bit, so it becomes int here, while VB.NET Long becomes
                ' long.
                typeName = "int"
            Case "Boolean"
                typeName = "bool"
            Case "Byte", "Short", "Long", "Double", "Decimal", "String", "Char", "Object"
                typeName = typeName.ToLower()
            Case "Collection"
                typeName = "Collection6"
        End Select

        Return typeName

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Tries to convert a VB6 type name into .NET type name.
    ''' </summary>
    ''' <param name="typeName">VB6 type name</param>
    ''' <returns>.NET type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function SimplifyTypeNameCS(typeName As String, Optional prjItem As VBProjectItem = Nothing) As String

        'shorten the name by dropping the library namespace prefix
        Return Regex.Replace(typeName, "^DorteTia\.(VB6Library|ADOLibrary)\.", "", RegexOptions.IgnoreCase)

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Removes a leading "@" from a name.
    ''' </summary>
    ''' <param name="text">Name to process</param>
    ''' <returns>Name without leading "@"</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function DropLeadingAt(text As String) As String

        If text.StartsWith("@") Then
            text = text.Substring(1)
        End If

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts the scope specifications in an attribute text from VB6 to C#.
    ''' </summary>
    ''' <param name="scopeText">VB6 scope text</param>
    ''' <returns>C# scope text</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertScopeTextCS(scopeText As String) As String

        ' Lowering the first letter turns Public into public and Private into private. Friend
        ' becomes internal, and the rest of the text is kept, so "Friend Sub" becomes
        ' "internal Sub".
        If StartsWithAnyOf(scopeText, "Public", "Private") Then
            scopeText = "p" & scopeText.Substring(1)
        ElseIf scopeText.StartsWith("Friend") Then
            scopeText = "internal" & scopeText.Substring(6)
        End If

        Return scopeText

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if a text begins with a lvalue required keyword.
    ''' </summary>
    ''' <param name="text">Text to examine</param>
    ''' <returns>True, if it begins with "ref" or "out"</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function StartsWithRefOrOut(text As String) As Boolean

        ' The trailing space is required, so an identifier such as "refCount" does not count.
        Return text.StartsWith("ref ") OrElse text.StartsWith("out ")

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Promotes a type name given the type name of an involved variable.
    ''' </summary>
    ''' <param name="type">First type name</param>
    ''' <param name="type2">Second type name</param>
    ''' <param name="isMathOperation">If true, indicates a math operation (if false, an equality check is assumed)</param>
    ''' <param name="methodSymbol">Symbol representing the current property/method</param>
    ''' <returns>Promoted type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function PromoteTypeNameCS(type As String, type2 As String, isMathOperation As Boolean, Optional methodSymbol As VBSymbol = Nothing) As String

        ' In the equality path, identical, unknown, object, array and form types are resolved
        ' first. Anything else falls through to the ranking below.
        If Not isMathOperation Then

            ' If both names are the same, that name is returned.
            If IsAnyOf(type, type2) Then Return type

            ' If either type is unknown (empty), the result is "" and cannot be evaluated.
            If IsAnyOf("", type, type2) Then
                Return ""                           'cannot be evaluated
            ElseIf IsAnyOf("object", type, type2) Then
                Return "object"                     'always
            Else

                ' A type ending in ")" is a VB-style array. It combines only with Variant; any
                ' other partner gives "object".
                If type.EndsWith(")"c) Then
                    Return IIf(type2 = "Variant", type, "object")
                ElseIf type2.EndsWith(")"c) Then
                    Return IIf(type = "Variant", type2, "object")
                Else
                    ' Two form types compare as the default form type.
                    If TypeNameIsForm(type, methodSymbol) AndAlso TypeNameIsForm(type2, methodSymbol) Then
                        Return DefaultFormType.Name
                    End If
                End If

            End If

        End If

        ' string
        If IsAnyOf("string", type, type2) Then
            Return IIF(isMathOperation, "double", "string")     'if math operation, interpret string constants as doubles
        End If
        ' double
        If IsAnyOf("double", type, type2) Then
            Return "double"
        End If
        ' DateTime
        If IsAnyOf("DateTime", type, type2) Then
            Return "DateTime"
        End If
        ' Single
        If IsAnyOf("float", type, type2) Then
            Return "float"                                      'DON'T CHANGE THIS RULE!
        End If
        ' Long
        If IsAnyOf("long", type, type2) Then
            Return "long"
        End If
        ' Integer
        If IsAnyOf("int", type, type2) Then
            Return "int"
        End If
        ' Byte
        If IsAnyOf("byte", type, type2) Then
            Return "byte"
        End If

        ' Boolean
        If IsAnyOf("bool", type, type2) Then
            ' In arithmetic a bool operand promotes to int, so true + 1 is typed "int".
            Return IIF(isMathOperation, "int", "bool")
        End If

        'if both are the same, return it
        If EqualStrings(type, type2) Then Return type

        ' This is reached only when neither type is in the ranking and the two types differ.
        ' For example, decimal with short in arithmetic gives "double".
        If isMathOperation Then
            'only when arithmetic is performed, convert types to double
            'note that double may have not been involved in the arithmetic
            Return "double"
        End If

        ' In comparisons Variant takes the other type, so "Variant" vs "MyClass" gives
        ' "MyClass". Two unrelated types give "".
        If IsAnyOf(type, "Variant") Then Return type2
        If IsAnyOf(type2, "Variant") Then Return type

        Return ""

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts a C# type name to VB6.
    ''' </summary>
    ''' <param name="typeName">C# type name</param>
    ''' <param name="preserveDynamic">Preserve dynamic keyword (allowed in attribute arguments only)</param>
    ''' <returns>VB6 type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertCSharpTypenameToVB6(typeName As String, Optional preserveDynamic As Boolean = False) As String

        Dim arr As String = ""

        'move array from typename to brackets
        Dim i As Integer = typeName.IndexOf("["c)
        ' An index above 0 is required, so a C# array suffix moves to VB parentheses. For
        ' example, "int[]" becomes "Long()".
        If i > 0 Then
            arr = typeName.Substring(i).Replace("["c, "("c).Replace("]"c, ")"c)
            typeName = typeName.Substring(0, i)
        End If

        Select Case typeName
            Case "bool"
                typeName = "Boolean"
            Case "short"
                typeName = "Integer"
            Case "int"
                ' The mapping follows VB6 widths: int is 32-bit, so it becomes Long, and short
                ' becomes Integer.
                typeName = "Long"
            Case "float"
                typeName = "Single"
            Case "DateTime"
                typeName = "Date"
            Case "decimal"
                typeName = "Currency"
            Case "byte", "double", "string", "object"
                typeName = StrConv(typeName, VbStrConv.ProperCase)
            Case "dynamic"
                ' dynamic is kept only when the caller asks for it; otherwise it becomes
                ' object.
                If Not preserveDynamic Then typeName = "object"
                ' some extra types... (.NET + framework)
            Case "FileAttribute"
                typeName = "VbFileAttribute"
            Case "Image"
                typeName = "StdPicture"
            Case "System.Drawing.Color"
                typeName = "OLE_COLOR"
            Case Else
                ' An exact match on Name or FullName ends the search. A match on the
                ' attribute's C# name is taken but the loop continues, so a later exact match
                ' replaces it. Without an exact match, the last alias match wins.
                For Each kvp In VB6ObjectAttributes
                    Dim ma As VB6TranslateAttribute = GetCustomAttribute(Of VB6TranslateAttribute)(kvp.Key)
                    If kvp.Key.Name = typeName OrElse kvp.Key.FullName = typeName Then
                        typeName = kvp.Value.TypeName
                        Exit For
                    ElseIf ma IsNot Nothing AndAlso ma.MemberNameCS = typeName Then
                        typeName = kvp.Value.TypeName
                        'if class found but not the exact class, keep searching
                    End If
                Next
        End Select

        Return typeName & arr

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts a C# type name to VB.NET.
    ''' </summary>
    ''' <param name="typeName">C# type name</param>
    ''' <returns>VB.NET type name</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertCSharpTypenameToVBNET(typeName As String, Optional preserveDynamic As Boolean = False) As String

        Dim arr As String = ""

        'move array from typename to brackets
        Dim i As Integer = typeName.IndexOf("["c)
        If i > 0 Then
            arr = typeName.Substring(i).Replace("["c, "("c).Replace("]"c, ")"c)
            typeName = typeName.Substring(0, i)
        End If

        Select Case typeName
            Case "bool"
                typeName = "Boolean"
            ' int becomes Integer, and the other primitives listed become their proper-cased
            ' VB.NET names.
            Case "int"
                typeName = "Integer"
            Case "float"
                typeName = "Single"
            Case "DateTime"
                typeName = "Date"
            Case "byte", "short", "double", "decimal", "string", "object"
                typeName = StrConv(typeName, VbStrConv.ProperCase)
            Case "dynamic"
                If Not preserveDynamic Then typeName = "Object"
        End Select

        Return typeName & arr

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts a numeric expression into boolean (by comparing to 0).
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <param name="negateIt">If true, negates the boolean logics</param>
    ''' <returns>Boolean C# expression</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Function CoerceNumericToBooleanCS(text As String, Optional negateIt As Boolean = False) As String

        ' A leading "!" is removed and inverts negateIt. For example, "!flag" becomes "flag ==
        ' 0".
        text = text.Trim()

        'if there's a negation, simply drop the ! and invert the meaning
        If text.StartsWith("!") Then
            text = text.Substring(1).TrimStart()
            negateIt = Not negateIt
        End If

        text = DropParenthesisCS(text)

        If IsAnyOf(text, "true", "false") Then
            If negateIt Then
                text = IIF(EqualStrings(text, "true"), "false", "true")
            End If
            Return text
        End If

        If IsNumeric(text) Then
            ' Only the exact text "0" is false. For example, "0" gives "false", "5" gives
            ' "true", and negation swaps the results.
            Dim isFalse As Boolean = text = "0"
            Return IIF(Not isFalse Xor negateIt, "true", "false")
        End If

        Dim comp As String = IIF(negateIt, "==", "!=")

        ' ignoreLeadingMinus keeps "-x" unparenthesized, giving "-x != 0". A compound
        ' expression such as "a & 4" gives "(a & 4) != 0".
        text = FormatCode("§0 §1 0", EmbedInParenthesisIfNecessaryCS(text, True), comp)

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if a text specifies a constant numeric value.
    ''' </summary>
    ''' <param name="text">Text to check</param>
    ''' <returns>True if constant</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function IsLiteralValueCS(text As String) As Boolean

        ' The pattern matches literals such as "abc", 0x1F, -1.5e3, 2.5F, true and null, and
        ' IgnoreCase also admits 0X1f and TRUE. A string literal containing a quote does not
        ' match.
        Dim pattern As String = "^(""[^""]*""|[-+]?0x[0-9A-F]+|[-+0-9.]+([ed][+-]?\d+)?[FDM]?|true|false|null)$"
        Return Regex.IsMatch(text, pattern, RegexOptions.IgnoreCase)

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Drops the outer parenthesis from an expression.
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <returns>Processed text</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function DropParenthesisCS(text As String) As String

        If text.StartsWith("(") AndAlso text.EndsWith(")") Then

            Dim parts As String() = GetTokensCS(text, False)
            Dim k As Integer = FindToken(parts, 1, ")")

            If k = parts.Length - 1 Then
                text = text.Substring(1, text.Length - 2)
            End If

        End If

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Embeds a text into parenthesis if necessary.
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <returns>Processed text</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function EmbedInParenthesisIfNecessaryCS(text As String, Optional ignoreLeadingMinus As Boolean = False) As String

        Dim parts As String() = GetTokensCS(text, False)
        Dim cnt As Integer

        For i As Integer = 0 To parts.Length - 1

            Dim s As String = parts(i)

            If s = "(" Then
                cnt += 1
            ElseIf s = ")" Then
                cnt -= 1
            ElseIf cnt <= 0 Then

                'leading - sign in expression
                If s = "-" AndAlso i = 0 AndAlso ignoreLeadingMinus Then Continue For

                Select Case parts(i)
                    ' Any listed operator outside parentheses causes wrapping. For example, "a
                    ' + b" becomes "(a + b)", while "f(a + b)" stays as it is.
                    Case "+", "-", "*", "/", "%", "==", "!=", "<", "<=", ">", ">=", "&", "&&", "|", "||", "^", "^^", "!"
                        Return FormatCode("(§0)", text)
                End Select
            End If

        Next

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Wraps text in a call ot VB6.Invoke().
    ''' </summary>
    ''' <param name="text">Text to wrap</param>
    ''' <returns>Wrapped text</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Friend Function WrapInvokeCS(text As String) As String

        Return FormatCode("§h.Invoke(§0)", text)

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Unwraps text from a call to VB6.Invoke().
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <returns>Unwrapped text</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Friend Function UnwrapInvokeCS(text As String) As String

        Dim i As Integer = text.IndexOf("("c)

        ' This assumes the text is a single call ending in ")". For example,
        ' "<helpers>.Invoke(x.y(1))" gives "x.y(1)".
        text = text.Substring(i + 1, text.Length - i - 2)

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the arguments of a call to VB6.Invoke(GetDefault)().
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Friend Function GetInvokeArgumentCS(text As String) As String

        ' This accepts both Invoke(…) and InvokeGetDefault(…).
        Dim ma As Match = Regex.Match(text, "^" & VB6HelpersClassName & ".Invoke(GetDefault)?\((?<var>.+?)\)$")
        If Not ma.Success Then
            Return Nothing
        End If

        Dim expr As String = ma.Groups("var").Value
        ' If the closing parenthesis at the end does not belong to the call, the result is
        ' Nothing. For example, "<helpers>.Invoke(a)(b)" yields Nothing.
        If expr.Contains(")"c) Then
            Dim count As Integer
            For Each s As String In GetTokens(expr, False)
                If s = "(" Then
                    count += 1
                ElseIf s = ")" Then
                    count -= 1
                    If count < 0 Then Return Nothing
                End If
            Next
        End If

        Return expr

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts a hexadecimal constant value of a numeric type.
    ''' </summary>
    ''' <param name="text">Value to convert</param>
    ''' <param name="resultType">Type of result</param>
    ''' <returns>Converted value or original value if conversion not necessary</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ConvertHexConstantCS(text As String, resultType As String) As String

        ' The lengths 6, 10 and 4 are "0x" plus 4, 8 and 2 hex digits, the full width of
        ' short, int and byte.
        If text.StartsWith("0x") Then
            'convert user-type hex constants to signed (negative) hex constants
            If resultType = "short" AndAlso text.Length = 6 AndAlso InStr("89ABCDEF", text(3)) >= 0 OrElse _
               resultType = "int" AndAlso text.Length = 10 AndAlso InStr("89ABCDEF", text(3)) >= 0 OrElse _
               resultType = "byte" AndAlso text.Length = 4 AndAlso InStr("89ABCDEF", text(3)) >= 0 Then

                ' In C#, "unchecked ((short)0xFFFF)" evaluates to -1. This lets a full-width
                ' hex constant be assigned to a signed type.
                text = FormatCode("unchecked ((§0)§1)", resultType, text)
            End If
        End If

        Return text

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Scans all references to helper methods in the VB6Helper class.
    ''' </summary>
    ''' <param name="text">Code to process</param>
    ''' <param name="unsafeReplacements">If true, all replacements will be processed...</param>
    ''' <returns>Processed code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ReplaceHelperMethodsCS(text As String, unsafeReplacements As Boolean) As String

        Dim lines As String() = SplitLines(text)
        For i As Integer = 0 To lines.Length - 1
            Dim line As String = lines(i)
            For Each m As Match In reHelperMethods.Matches(line)

            Next
        Next
        Return String.Join(vbCrLf, lines)

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces casts to enums with a compact representation by the enum entry.
    ''' </summary>
    ''' <param name="code">Code to process</param>
    ''' <param name="prj">Project to process</param>
    ''' <returns>Processed code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ReplaceCastsToEnums(code As String, prj As VBProject) As String

        ' UseEnumFullName and EnumType are module fields read by the callback, so calls to
        ' this method must not overlap. The first three assemblies are rewritten with short
        ' enum names.
        UseEnumFullName = False

        ' Each exported type is checked, and non-enums are skipped by the overload.
        For Each t As Type In GetType(DateAndTime).Assembly.GetExportedTypes
            code = ReplaceCastsToEnums(code, t)
        Next

        For Each t As Type In GetType(System.Windows.Forms.Form).Assembly.GetExportedTypes
            code = ReplaceCastsToEnums(code, t)
        Next

        For Each t As Type In GetType(VB6Form).Assembly.GetExportedTypes
            code = ReplaceCastsToEnums(code, t)
        Next

        ' Enums from interop assemblies are written with their full names.
        UseEnumFullName = True

        For Each pr As VBProjectReference In prj.ProjectReferences
            ' A reference without an interop assembly contributes no enums.
            If pr.InteropAssembly Is Nothing Then Continue For
            For Each t As Type In pr.InteropAssembly.GetExportedTypes
                code = ReplaceCastsToEnums(code, t)
            Next
        Next

        Return code

    End Function

    Private UseEnumFullName As Boolean
    Private EnumType As Type

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces casts to enums with a compact representation by the enum entry.
    ''' </summary>
    ''' <param name="code">Code to process</param>
    ''' <param name="ty">Enum to process</param>
    ''' <returns>Processed code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ReplaceCastsToEnums(code As String, ty As Type) As String

        If Not ty.IsEnum Then Return code

        ' This must be set before Regex.Replace because ReplaceCastsToEnums_CBK reads it.
        EnumType = ty
        Dim name As String = ty.Name.Replace("+", ".")
        If UseEnumFullName Then
            name = ty.FullName.Replace(".", "\.")             ' "sys.drawing.drawing2d.fillmode"
        End If
        ' Only a cast of an unsigned decimal literal matches. For example,
        ' "(FormBorderStyle)3" becomes the member whose value is 3, while "(X)-1" and
        ' "(X)0x10" stay as they are.
        Dim pat As String = "\(" & name & "\)(?<val>\d+)"
        code = Regex.Replace(code, pat, AddressOf ReplaceCastsToEnums_CBK)

        Return code

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces an enum expression by the enum name (used as callbak in ReplaceCastsToEnums()).
    ''' </summary>
    ''' <param name="ma">Match object</param>
    ''' <returns>Processed code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function ReplaceCastsToEnums_CBK(ma As Match) As String

        Dim i As Integer = CInt(ma.Groups("val").Value)
        Dim items As String() = [Enum].GetNames(EnumType)
        Dim values As Array = [Enum].GetValues(EnumType)

        For k As Integer = 0 To UBound(values)
            ' If several members share the value, the first name returned by Enum.GetNames
            ' wins. If no member has the value, the cast is kept as it is.
            If CInt(values.GetValue(k)) = i Then
                Dim name As String = EnumType.Name & "." & items(k)
                If UseEnumFullName Then
                    name = EnumType.FullName & "." & items(k)
                End If
                Return name
            End If
        Next

        Return ma.Value

    End Function

    Private LibMethodsPattern As String = ""
    Private LibMethodsRegex As Regex

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces library methods in C# code.
    ''' </summary>
    ''' <param name="currSymbol">Symbol containing code</param>
    ''' <param name="code">Code to process</param>
    ''' <returns>Processed code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function ReplaceLibraryMethodsCS(currSymbol As VBSymbol, code As String) As String

        If String.IsNullOrEmpty(code) Then Return code

        'fetches configuration
        Dim p As VBPragma = currSymbol.SearchPragma("usenetmethods")
        If p Is Nothing Then Return code                                                   'not enabled

        Dim methodsPattern As String = p.Arguments(0)                                   'extracts method table
        Dim aggressive As Boolean = CBool(p.Arguments(1))                               'aggressive mode

        'builds a new regex object with the new methods if pragmas changed since last isage
        If LibMethodsPattern <> methodsPattern Then
            LibMethodsPattern = methodsPattern
            LibMethodsRegex = New Regex("\b" & VB6HelpersClassName & "\.(?<fn>" & methodsPattern & ")\(", RegexOptions.IgnoreCase)
        End If

        'fetches item to adapt argument expressions
        Dim prjItem As VBProjectItem = currSymbol.GetProjectItem(True)
        Dim lines As String() = SplitLines(code)
        Dim matches As MatchCollection

        'replaces each entry
        For l As Integer = 0 To lines.Length - 1
            Dim text As String = lines(l)
            ' Empty lines and lines that are entirely a // comment are never rewritten.
            If text.Length = 0 Then Continue For
            If text.TrimStart().StartsWith("//") Then Continue For

            matches = LibMethodsRegex.Matches(text)
            ' Replacing from the last match backwards keeps the Index of every earlier match
            ' valid, because only text after it changes. It also rewrites an inner call before
            ' the call that encloses it, so the outer call's arguments are read from the
            ' already rewritten text. For example, "<helpers>.Len(<helpers>.Trim(s))" first
            ' becomes "<helpers>.Len(s.Trim())" and then "s.Trim().Length".
            For j As Integer = matches.Count - 1 To 0 Step -1 'iterates in reverse order to replace from back to front
                Dim ma As Match = matches(j)
                ' i starts just past the opening parenthesis of the call.
                ' ReplaceLibrayMethods_ExtractArgs takes it ByRef and moves it past the
                ' closing parenthesis, so after the call i marks the end of the text to splice
                ' out.
                Dim i As Integer = ma.Index + ma.Length

                Dim args As String() = ReplaceLibrayMethods_ExtractArgs(text, i) 'retrieves arguments from here
                ' Nothing means the call could not be parsed up to its closing parenthesis on
                ' this line, so the helper call is left as it is.
                If args Is Nothing Then Continue For

                ' adds .ToString() to all string arguments referring to a String Builder
                If prjItem IsNot Nothing Then
                    Dim s As VBSymbol = prjItem.FindSymbolByNetName(args(0), currSymbol, False, Nothing, "")

                    ' A VB String variable that is mapped to a StringBuilder gets
                    ' ".ToString()" so that the string members emitted by the replacement
                    ' apply to it.
                    If s IsNot Nothing AndAlso s.TypeName = "String" AndAlso s.GetNetTypeName(Nothing).Contains("StringBuilder") Then
                        args(0) &= ".ToString()"
                    End If
                End If

                Dim s1 As String = ReplaceLibrayMethods_ReplaceArgs(ma.Groups("fn").Value, args, aggressive)
                If s1 IsNot Nothing Then
                    ' Only the span from the match start to the end of the call is replaced.
                    ' Text before and after it on the line is kept, and so are earlier matches
                    ' that have not yet been processed.
                    text = text.Substring(0, ma.Index) & s1 & text.Substring(i)
                End If

            Next j      'needs to be here!!!
            lines(l) = text
        Next l

        Return String.Join(vbCrLf, lines)

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Extracts the arguments from a method call.
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <param name="pos">On entry, stores the index of the first argument. On exit, stores the index of the first character after the method call</param>
    ''' <returns>Code for each argument</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function ReplaceLibrayMethods_ExtractArgs(text As String, ByRef pos As Integer) As String()

        'parse start of code
        Dim lvl As Integer = 0
        Dim lst As New List(Of String)
        Dim sb As New System.Text.StringBuilder

        While pos < text.Length
            Dim ch As Char = text.Chars(pos)
            Select Case ch
                Case "("c, "["c
                    lvl += 1
                    sb.Append(ch)
                Case ")"c, "]"c
                    lvl -= 1
                    ' Depth drops below zero only at the parenthesis that closes the call
                    ' itself. The last argument is flushed there, and pos is left on the first
                    ' character after the call. For example, scanning "s, 2, 3) + x" gives
                    ' {"s", "2", "3"} with pos on " + x".
                    If lvl < 0 Then
                        pos += 1 : lst.Add(sb.ToString.Trim()) : Return lst.ToArray()
                    Else
                        sb.Append(ch)
                    End If
                ' Only a comma at depth 0 separates arguments. Commas inside nested calls or
                ' indexers, such as "f(a, b)" or "m[i, j]", stay within one argument.
                Case ","c
                    If lvl = 0 Then
                        lst.Add(sb.ToString.Trim()) : sb.Length = 0
                    Else
                        sb.Append(ch)
                    End If
                ' The whole quoted literal is copied so that commas, parentheses and
                ' semicolons inside a string or char literal never count as syntax.
                Case """"c, "'"c
                    sb.Append(ch)

                    'if quote and c# string, parse
                    If ch = """"c AndAlso pos > 0 AndAlso text(pos - 1) = "@"c Then
                        While pos < text.Length
                            pos += 1 : sb.Append(text(pos))

                            If text(pos) = """"c Then
                                If pos = text.Length - 1 Then Exit While
                                If text(pos + 1) <> """"c Then Exit While
                            End If
                        End While
                        Exit Select
                    End If

                    ' A regular string or char literal ends at the next matching quote that is
                    ' not directly preceded by a backslash, so \" stays inside the literal.
                    While pos < text.Length
                        pos += 1 : sb.Append(text(pos))
                        If text(pos) = ch Then
                            If pos = 0 Then Exit While
                            If text(pos - 1) <> "\"c Then Exit While
                        End If
                    End While
                ' A line comment ends the scan before the call has closed, so the function
                ' falls through to return Nothing.
                Case "/"c
                    If pos + 1 < text.Length AndAlso text.Chars(pos + 1) = "/"c Then
                        Exit While
                    Else
                        sb.Append(ch)
                    End If
                ' A newline or a semicolon at depth 0 also means the call never closed on this
                ' text, and the result is likewise Nothing.
                Case ChrW(10), ";"c
                    If lvl = 0 Then
                        Exit While
                    Else
                        sb.Append(ch)
                    End If
                Case Else
                    sb.Append(ch)
            End Select
            pos += 1
        End While

        'must never reach here
        If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        Return Nothing

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Adds a numeric value to a C# expression in text format.
    ''' </summary>
    ''' <param name="text">Expression to process</param>
    ''' <param name="value">Value to add</param>
    ''' <returns>Processed expression</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function AddToExpression(text As String, value As Integer) As String


        ' Adding zero never changes the expression.
        If value = 0 Then
            Return text
        End If

        Dim i As Integer

        'handle the case where the index is a constant number (tries to avoid unnecessary expressions)
        If Integer.TryParse(text, i) Then
            ' A plain integer is folded directly. For example, "5" with -1 gives "4".
            Return (i + value).ToString()
        End If

        'if the value is a number with a +/- sign then add the values and insert the result
        Dim ma As Match = reAddendum.Match(text)
        If ma.Success Then
            ' The trailing "+ n" or "- n" is folded into the value. For example, "i + 3" with
            ' -1 gives "i + 2", and "n - 1" with -1 gives "n - 2".
            i = CInt(ma.Groups("sign").Value & ma.Groups("val").Value) + value

            ' This handles a text that is only a signed number, which Integer.TryParse rejects
            ' because of the space after the sign. For example, "- 1" plus 1 gives "0".
            If i = 0 AndAlso text = ma.Value Then
                Return "0"
            End If

            ' When the trailing terms cancel, that term is removed. For example, "i + 1" with
            ' -1 leaves "i ".
            If i = 0 Then
                Return reAddendum.Replace(text, "")
            ElseIf i > 0 Then
                Return reAddendum.Replace(text, "+ " & i.ToString)
            Else
                Return reAddendum.Replace(text, "- " & (-i).ToString)
            End If
        End If

        'otherwise return an expression
        If value > 0 Then
            ' No space is inserted before the sign. For example, "pos" with -1 gives "pos- 1".
            Return text & "+ " & value.ToString
        Else
            Return text & "- " & (-value).ToString
        End If

    End Function

    ''' <summary>
    ''' The sign is required and the number must end the text, so only a final "+ n" or "- n"
    ''' term is folded. A leading or middle term is not.
    ''' </summary>
    Private reAddendum As New Regex("(?<sign>[+-])\s*(?<val>\d+)$", RegexOptions.Compiled)

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces arguments in library methods.
    ''' </summary>
    ''' <param name="methodName">Method name (.NET)</param>
    ''' <param name="args">Argument collection</param>
    ''' <param name="aggressive">If true, converts aggressively (for casts)</param>
    ''' <returns>Converted code</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Private Function ReplaceLibrayMethods_ReplaceArgs(methodName As String, args As String(), aggressive As Boolean) As String

        'note: DO NOT reformat code below as it is more readable in current alignment

        'if no arguments, depart
        If args Is Nothing Then Return Nothing

        'information
        Dim arg0 As String = EmbedInParenthesisIfNecessaryCS(args(0))
        ' arg0_simple is True when no parentheses had to be added.
        Dim arg0_simple As Boolean = arg0 = args(0)
        Dim idx, idxStart, ptr As String

        Select Case methodName

            Case "Left"
                Return FormatCode("§0.Substring(0, §1)", arg0, args(1))

            Case "Right"
                ' The first argument appears twice in the output ("§0.Substring(§0.Length -
                ' …)"), so a complex expression would be evaluated twice. This form is
                ' produced only for simple arguments or in aggressive mode. When the guard
                ' fails the Select ends and Nothing keeps the helper call. For example,
                ' Right(s, 3) becomes "s.Substring(s.Length - 3)".
                If arg0_simple OrElse aggressive Then
                    Return FormatCode("§0.Substring(§0.Length - §1)", arg0, EmbedInParenthesisIfNecessaryCS(args(1)))
                End If

            Case "Mid"
                ' VB string positions are 1-based and Substring is 0-based. For example,
                ' Mid(s, 2, 3) becomes "s.Substring(1, 3)", and Mid(s, i) becomes
                ' "s.Substring(i- 1)".
                idxStart = AddToExpression(args(1), -1)      'zero-based
                If args.Length = 2 Then
                    Return FormatCode("§0.Substring(§1)", arg0, idxStart)
                Else
                    Return FormatCode("§0.Substring(§1, §2)", arg0, idxStart, args(2))
                End If

            Case "LCase"
                Return FormatCode("§0.ToLower()", arg0)

            Case "UCase"
                Return FormatCode("§0.ToUpper()", arg0)

            Case "LTrim"
                Return FormatCode("§0.TrimStart()", arg0)

            Case "RTrim"
                Return FormatCode("§0.TrimEnd()", arg0)

            Case "Trim"
                Return FormatCode("§0.Trim()", arg0)

            Case "Len"
                Return FormatCode("§0.Length", arg0)

            Case "LSet"
                ' The target (args(0)) is not parenthesized because it appears on the left of
                ' the assignment. The padding width is the target's current length.
                Return FormatCode("§0 = §1.PadRight(§0.Length)", args(0), EmbedInParenthesisIfNecessaryCS(args(1)))

            Case "RSet"
                Return FormatCode("§0 = §1.PadLeft(§0.Length)", args(0), EmbedInParenthesisIfNecessaryCS(args(1)))

            Case "Space"
                Return FormatCode("new string(' ', §0)", args(0))

            Case "Split"
                If args.Length = 2 Then
                    Return FormatCode("§0.Split(§1)", arg0, args(1))
                End If

            Case "Join"
                If args.Length = 1 Then
                    ' With a single argument the VB default delimiter, a space, is used.
                    Return FormatCode("String.Join("" "", §0)", args(0))
                Else
                    Return FormatCode("String.Join(§1, §0)", args(0), args(1))
                End If

            Case "Instr"
                If args.Length = 2 Then
                    ' Adding 1 maps IndexOf's 0-based result to InStr's 1-based one. Not found
                    ' then gives -1 + 1 = 0, as in VB.
                    Return FormatCode("(§0.IndexOf(§1) + 1)", arg0, args(1))

                ElseIf args.Length = 3 Then
                    ' In the three-argument form the start position comes first, so InStr(3,
                    ' s, "x") becomes "(s.IndexOf("x", 2) + 1)".
                    idx = AddToExpression(args(0), -1)          'zero-based
                    'replace start as zero based
                    Return FormatCode("(§0.IndexOf(§1, §2) + 1)", EmbedInParenthesisIfNecessaryCS(args(1)), args(2), idx)

                End If

            Case "InstrRev"

                If args.Length = 2 Then
                    Return FormatCode("(§0.LastIndexOf(§1) + 1)", arg0, args(1))

                ElseIf args.Length = 3 Then
                    ' In InStrRev the start position is the third argument, and it is
                    ' converted to 0-based in the same way as for InStr.
                    idx = AddToExpression(args(2), -1)     'zero-based
                    Return FormatCode("(§0.LastIndexOf(§1, §2) + 1)", arg0, args(1), idx)

                End If

            Case "Replace"

                If args.Length = 3 Then
                    Return FormatCode("§0.Replace(§1, §2)", arg0, args(1), args(2))
                End If

            Case "Abs", "Sign", "Sqrt"
                Return FormatCode("Math.§1(§0)", args(0), methodName)

            Case "CBool"
                Return FormatCode("Convert.ToBoolean(§0)", args(0))

            Case "CByte"
                Return FormatCode("Convert.ToByte(§0)", args(0))

            Case "CShort"
                Return FormatCode("Convert.ToInt16(§0)", args(0))

            Case "CInt"
                Return FormatCode("Convert.ToInt32(§0)", args(0))

            Case "CLng"
                Return FormatCode("Convert.ToInt64(§0)", args(0))

            Case "CSng"
                Return FormatCode("Convert.ToSingle(§0)", args(0))

            Case "CDbl"
                Return FormatCode("Convert.ToDouble(§0)", args(0))

            Case "CDec"
                Return FormatCode("Convert.ToDecimal(§0)", args(0))

            Case "CStr"
                Return FormatCode("Convert.ToString(§0)", args(0))

            Case "CObj"
                Return FormatCode("(§0 as object)", args(0))

            Case "FixNullString"
                ' Like Right, this form repeats the argument, so it is limited to simple
                ' arguments or aggressive mode.
                If arg0_simple OrElse aggressive Then
                    Return FormatCode("(§0 == null ? """" : §0.ToString())", arg0)
                End If

            Case "DateToDouble"
                Return FormatCode("§0.ToOADate()", arg0)

            Case "DoubleToDate"
                Return FormatCode("DateTime.FromOADate(§0)", args(0))

            Case "LBound"
                ptr = "0"

                ' VB dimensions are 1-based and GetLowerBound/GetUpperBound take 0-based
                ' dimensions. For example, UBound(a, 2) becomes "a.GetUpperBound(1)", and
                ' without a dimension 0 is used.
                If args.Length > 1 Then
                    ptr = AddToExpression(args(1), -1)
                End If

                Return FormatCode("§0.GetLowerBound(§1)", args(0), ptr)

            Case "UBound"
                ptr = "0"

                If args.Length > 1 Then
                    ptr = AddToExpression(args(1), -1)
                End If

                Return FormatCode("§0.GetUpperBound(§1)", args(0), ptr)

            Case "Erase"
                Return FormatCode("§0 = null", args(0))

            Case "Rename"
                Return FormatCode("System.IO.File.Move(§0, §1)", args(0), args(1))

            Case "IsNothing", "IsEmpty"
                Return FormatCode("§0 == null", args(0))

            Case "IsNull"
                Return FormatCode("§0 is DBNull", args(0))

            Case "IsObject"
                ' Also guarded, because the argument appears twice in the generated
                ' expression.
                If arg0_simple OrElse aggressive Then
                    Return FormatCode("(§0 == null || !(§0 is string))", arg0)
                End If

            Case "IsArray"
                Return FormatCode("§0 is Array", args(0))

            Case "TypeName"
                Return FormatCode("§0.GetType().Name", args(0))

            Case "DoEvents"
                Return "Application.DoEvents()"

            Case "ApplicationExit"
                Return "Application.Exit()"

            Case "Beep"
                Return "Console.Beep()"

            Case "Command"
                Return "Environment.CommandLine"

        End Select

        ' Nothing is returned for method names not listed here and for argument counts a case
        ' does not handle, such as Split with three arguments or Replace with four. The
        ' original helper call then stays.
        Return Nothing

    End Function

    '''----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Generates a conversion method (CStr, CInt...) or a cast.
    ''' </summary>
    ''' <param name="text">Text to process</param>
    ''' <param name="expectedType">Type of variable</param>
    ''' <returns>Conversion routine or cast</returns>
    ''' <remarks></remarks>
    '''----------------------------------------------------------------------------------------------------------------------------------
    Public Function GenerateConvertMethod(text As String, expectedType As String) As String

        'if possible, a conversion is used
        Dim conv As String = Nothing

        ' Known C# primitives use the helper conversion, as in "<helpers>.CInt(x)". Any other
        ' type, including long and object, becomes a cast with the library prefix removed.
        Select Case expectedType
            Case "bool" : conv = "CBool"
            Case "byte" : conv = "CByte"
            Case "short" : conv = "CShort"
            Case "int" : conv = "CInt"
            Case "float" : conv = "CSng"
            Case "double" : conv = "CDbl"
            Case "decimal" : conv = "CDec"
            Case "string" : conv = "CStr"
            Case "DateTime" : conv = "CDate"
        End Select

        If conv IsNot Nothing Then
            text = FormatCode("§h.§0(§1)", conv, EmbedInParenthesisIfNecessaryCS(text))
        Else
            expectedType = SimplifyTypeNameCS(expectedType)
            text = FormatCode("(§0)§1", expectedType, text)
        End If

        Return text

    End Function

End Module
