' Turns VB expression text into C# source text. CoerceExpressionCS makes an expression fit a
' target type by adding a cast, wrapping it in a helper call, or returning it unchanged.
' ConvertLiteralTextCS and GenerateDateConstant rewrite VB literal forms.
' CoerceComparisonArgumentsCS maps VB comparison operators and runs a fixed chain of argument
' coercions before choosing the operator, String.IsNullOrEmpty or StrComp. PrefixArgumentTextCS
' and InsertInvokeMethod rewrite argument text for casts and late-bound calls. Decisions rely on
' shared state: the current symbol from ProjectItem.PeekSymbol, per-symbol C# options, and
' CodeGenerator.OptionCompareText.
Imports System.Text.RegularExpressions

Imports DorteTia.VB6Library
Imports VB = Microsoft.VisualBasic

Imports SC = System.ComponentModel
Imports VS = System
Imports Excel = Microsoft.Office.Interop.Excel
Imports CP = System.CodeDom


Partial Public Class ExpressionConverter

#Region "Conversion C#"

   ''' <summary>
   ''' Checks run in a fixed order and the first matching rule returns. When no rule applies, text
   ''' comes back unchanged, so any case not listed below is left to C#'s implicit conversions.
   ''' </summary>
   Public Function CoerceExpressionCS(text As String, fromType As String, toType As String) As String

      ' float-Konstanten in Casts: "(short)" etc
      Dim match As Match = Regex.Match(text, "^\((?<type>bool|byte|short|int|float|double|decimal|string|object|DateTime)\)")
      ' A leading C# cast already fixes the value's type, so the cast's type replaces fromType.
      ' Example: "(float)2" with fromType "Double" and toType "Single" gives fromType "Single",
      ' and the equality test below returns the text unchanged.
      If match.Success Then
         Dim toTypeText = match.Groups("type").Value
         Select Case toTypeText
            Case "bool"
               fromType = "Boolean"
            Case "byte"
               fromType = "Byte"
            Case "short"
               fromType = "Short"
            Case "int"
               fromType = "Integer"
            Case "float"
               fromType = "Single"
            Case "double"
               fromType = "Double"
            Case "decimal"
               fromType = "Decimal"
            Case "string"
               fromType = "String"
            Case "object"
               fromType = "Object"
            Case "DateTime"
               fromType = "Date"
            Case Else
               If IsEnumTypeNameCS(toTypeText) Then
                  fromType = toTypeText
               End If
         End Select
      End If

      ' Both names are passed through DropLibraryNamespace before any comparison, so the equality
      ' test and every later name check see the same form of each name.
      fromType = TranslateHelpers.DropLibraryNamespace(fromType)
      toType = TranslateHelpers.DropLibraryNamespace(toType)

      ' kein Cast nötig ?
      If fromType = toType Then Return text

      ' "null" is returned as it is for every target type.
      If text = "null" Then
         Return text
      End If

      ' Only a bare SPC(identifier) call is prefixed when the target is string; other SPC forms go
      ' through the general rules.
      If text.StartsWith("SPC(") AndAlso Regex.IsMatch(text, "^SPC\(\w+\)$") Then
         If toType.IsAnyOf("string") Then
            Return "§h.§0".FormatCode(text)
         End If
      End If

      Dim isLiteral = TranslateHelpersCS.IsLiteralValueCS(text)

      If toType.IsAnyOf("String") Then

         If text.IsAnyOf({"Nothing", "null"}) Then
            Return "null"
         ElseIf isLiteral Then
            ' A literal becomes a quoted string with its F, D or M suffix removed and
            ' proper-cased. For example, "1.5F" becomes "1.5" and then "\"1.5\"", and "true"
            ' becomes "\"True\"", the text VB gives for a Boolean.
            text = Regex.Replace(text, "[FDM]$", "")
            Return """§0""".FormatCode(StrConv(text, VbStrConv.ProperCase))
         Else
            Return CodeGenerator.GenerateConversionCS("string", text, Nothing)
         End If

      ElseIf toType = "VBControlExtender" Then

         ' Any source that is not already an extender is wrapped in CreateVBExtender. An extender
         ' passes through.
         If Not fromType.IsAnyOf("VB.VBControlExtender", "VBControlExtender") Then
            Return "§h.CreateVBExtender(§0)".FormatCode(text)
         End If
         Return text

      End If

      If fromType.IsAnyOf("dynamic", "Object", "StdPicture", "Bitmap") AndAlso
       toType.IsAnyOf("Image", "System.Drawing.Image", "Bitmap", "System.Drawing.Image") Then
         Return "(Bitmap)§0".FormatCode(text)
      End If

      ' special conversions between system and library
      If Functions.IsPictureTypeName(fromType) OrElse Regex.IsMatch(fromType, "(System\.Drawing\.)?(Image|Bitmap)") Then
         If toType.IsAnyOf(NameOf(Icon)) Then
            Return "§h.BitmapToIcon(§0)".FormatCode(text)
         End If
      End If

      ' "Object" sets both fromIsDynamic and fromIsStringOrObject. In the branches below, the
      ' first ElseIf that tests one of these flags decides which conversion an Object source gets.
      Dim fromIsBoolean = fromType.IsAnyOf("Boolean")
      Dim fromIsInteger = fromType.IsAnyOf("Short", "Integer", "Long")
      Dim fromIsFloating = fromType.IsAnyOf("Single", "Double", "Decimal")
      Dim fromIsDate = fromType.IsAnyOf("DateTime", "Date")
      Dim fromIsDynamic = fromType.IsAnyOf("Object", "dynamic")
      Dim fromIsStringOrObject = fromType.IsAnyOf("String", "Object")
      Dim fromIsEnum = IsEnumTypeNameCS(fromType)
      ' Non-numeric text gets Long.MaxValue, which lies outside every range tested below, so only
      ' integer literals that fit the target skip conversion. Example: "12" to Byte stays "12",
      ' while "300" or any expression to Byte gets a cast.
      Dim value As Long = 0
      If Not Long.TryParse(text, value) Then
         value = Long.MaxValue
      End If

      ' For an enum target, no cast is needed when one name is the other with a qualifier in
      ' front. Example: "Colors" and "Module1.Colors". Integer and enum sources get a direct cast,
      ' and other numeric, string or dynamic sources go through CInt first. Any other source falls
      ' through to the Select below.
      If IsEnumTypeNameCS(toType) Then
         ' special casting required
         If fromIsEnum Then
            If toType.EndsWith("." & fromType) OrElse fromType.EndsWith("." & toType) Then
               ' no cast required
               Return text
            End If
         End If

         If fromIsInteger OrElse fromIsEnum Then
            Return "(§0)§1".FormatCode(toType, text)
         ElseIf fromIsBoolean OrElse fromIsFloating OrElse fromIsDynamic OrElse fromIsStringOrObject Then
            Return "(§0)§h.CInt(§1)".FormatCode(toType, text)
         Else
            If fromIsDate Then
               Return "(§0)§h.DateToInt(§1)".FormatCode(toType, text)
            End If
         End If
      End If

      Select Case toType
         Case "Boolean"

            ' A Date source is compared with zero through its double value. Sources that are not
            ' Boolean-specific are handled by CoerceNumericToBooleanCS.
            If fromIsDate Then
               Return "§0 != 0".FormatCode(GenerateDateToDoubleCS(text, Nothing))
            ElseIf fromIsDynamic Then
               Return CodeGenerator.GenerateConversionCS("bool", text, Nothing)
            ElseIf fromIsStringOrObject Then
               Return "§h.CBool(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
            Else
               Return TranslateHelpersCS.CoerceNumericToBooleanCS(text, False)
            End If

         Case "Byte"

            ' For Boolean literals, text is rewritten here and returned by the final Return.
            ' "true" becomes "(byte)255", the value VB gives for CByte(True). Other Boolean
            ' expressions become a conditional.
            If value < 0 OrElse 255 < value Then
               If fromIsInteger OrElse fromIsFloating OrElse fromIsEnum Then
                  Return "(byte)§0".FormatCode(TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(text, False))
               ElseIf fromIsBoolean Then
                  If Functions.EqualStrings(text, "false") Then
                     text = "(byte)0"
                  ElseIf Functions.EqualStrings(text, "true") Then
                     text = "(byte)255"
                  Else
                     Return "§0 ? (byte)255 : (byte)0".FormatCode(text)
                  End If
               ElseIf fromIsDate Then
                  Return "(byte)§0".FormatCode(GenerateDateToDoubleCS(text, Nothing))
               ElseIf fromIsDynamic Then
                  Return CodeGenerator.GenerateConversionCS("byte", text, Nothing)
               ElseIf fromIsStringOrObject Then
                  Return "§h.CByte(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
               End If
            End If

         Case "Short"

            ' As with Byte, an in-range literal is returned unchanged. Boolean True maps to -1,
            ' VB's numeric value for True.
            If value < Short.MinValue OrElse Short.MaxValue < value Then
               If fromIsInteger OrElse fromIsFloating OrElse fromIsEnum Then
                  Return "(short)§0".FormatCode(TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(text, False))
               ElseIf fromIsBoolean Then
                  If Functions.EqualStrings(text, "false") Then
                     text = "0"
                  ElseIf Functions.EqualStrings(text, "true") Then
                     text = "-1"
                  Else
                     Return "§0 ? (short)-1 : (short)0".FormatCode(text)
                  End If
               ElseIf fromIsDate Then
                  Return "(short)§0".FormatCode(GenerateDateToDoubleCS(text, Nothing))
               ElseIf fromIsDynamic Then
                  Return CodeGenerator.GenerateConversionCS("short", text, Nothing)
               ElseIf fromIsStringOrObject Then
                  Return "§h.CShort(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
               End If
            End If

         Case "Integer"

            If value < Integer.MinValue OrElse Integer.MaxValue < value Then
               ' A System.Drawing.Color source is returned unchanged for an Integer target.
               If fromType = "System.Drawing.Color" Then
                  ' no cast necessary
               ElseIf fromType.IsAnyOf("long") OrElse fromIsFloating OrElse fromIsEnum Then
                  Return "(int)§0".FormatCode(TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(text, False))
               ElseIf fromIsBoolean Then
                  If Functions.EqualStrings(text, "false") Then
                     text = "0"
                  ElseIf Functions.EqualStrings(text, "true") Then
                     text = "-1"
                  Else
                     Return "§0 ? -1 : 0".FormatCode(text)
                  End If
               ElseIf fromIsDate Then
                  Return "(int)§0".FormatCode(GenerateDateToDoubleCS(text, Nothing))
               ElseIf fromIsDynamic Then
                  Return CodeGenerator.GenerateConversionCS("int", text, Nothing)
               ElseIf fromIsStringOrObject Then
                  Return "§h.CInt(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
               End If
            End If

         Case "Long"

            ' There is no range test here because value is already a Long. Short and Integer
            ' sources are not listed, so they fall through unchanged.
            If fromIsBoolean Then
               If Functions.EqualStrings(text, "false") Then
                  text = "0"
               ElseIf Functions.EqualStrings(text, "true") Then
                  text = "-1"
               Else
                  Return "§0 ? -1 : 0".FormatCode(text)
               End If
            ElseIf fromIsDate Then
               ' Dates go through their double value. Convert.ToInt64 rounds a fractional value
               ' rather than truncating it.
               Return "Convert.ToInt64(§0)".FormatCode(GenerateDateToDoubleCS(text, Nothing))
            ElseIf fromIsFloating OrElse fromIsDynamic OrElse fromIsStringOrObject OrElse fromIsEnum Then
               Return "Convert.ToInt64(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
            End If

         Case "Single"

            ' Integer sources are not listed, so they are returned as they are.
            If fromIsFloating OrElse fromIsEnum Then
               Return "(float)§0".FormatCode(TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(text, False))
            ElseIf fromIsBoolean Then
               Return "§0 ? -1F : 0F".FormatCode(text)
            ElseIf fromIsDate Then
               Return "(float)§0".FormatCode(GenerateDateToDoubleCS(text, Nothing))
            ElseIf fromIsDynamic Then
               Return CodeGenerator.GenerateConversionCS("float", text, Nothing)
            ElseIf fromIsStringOrObject Then
               Return "§h.CSng(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
            End If

         Case "Double"
            ' Only decimal or enum sources get an explicit double cast. A Date becomes its double
            ' value directly.
            If fromType.IsAnyOf("decimal") OrElse fromIsEnum Then
               Return "(double)§0".FormatCode(TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(text, False))
            ElseIf fromIsBoolean Then
               Return "§0 ? -1D : 0D".FormatCode(text)
            ElseIf fromIsDate Then
               Return GenerateDateToDoubleCS(text, Nothing)
            ElseIf fromIsDynamic Then
               Return CodeGenerator.GenerateConversionCS("double", text, Nothing)
            ElseIf fromIsStringOrObject Then
               Return "§h.CDbl(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
            End If

         Case "Decimal"

            ' The Boolean result is -1M or 0M, so VB's True = -1 holds for Decimal too.
            If fromIsBoolean Then
               Return "§0 ? -1M : 0M".FormatCode(text)
            ElseIf fromIsFloating OrElse fromIsEnum Then
               Return "(decimal)§0".FormatCode(TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(text, False))
            ElseIf fromIsDate Then
               Return "(decimal)§0".FormatCode(GenerateDateToDoubleCS(text, Nothing))
            ElseIf fromIsDynamic Then
               Return CodeGenerator.GenerateConversionCS("decimal", text, Nothing)
            ElseIf fromIsStringOrObject Then
               Return "§h.CDec(§0)".FormatCode(TranslateHelpersCS.DropParenthesisCS(text))
            End If

         Case "Date"

            ' A Boolean source becomes the date for -1 or 0. Every other non-Date source goes
            ' through CDate, and Date sources are returned unchanged.
            If fromIsBoolean Then
               Return "§h.DoubleToDate(§0 ? -1 : 0)".FormatCode(text)
            ElseIf Not fromIsDate Then
               Return "§h.CDate(§0)".FormatCode(text)
            End If

         ' This empty case keeps Color targets out of Case Else, so a Color target returns the
         ' text unchanged.
         Case "System.Drawing.Color"

         Case Else

            ' A loosely typed source is cast to the C# name of the target. No cast is added when
            ' that name is empty, "IUnknown" or "object".
            If fromType.IsAnyOf("dynamic", "Object", "Variant", "Form", "MDIForm", "Control") Then
               Dim toType2 As String = TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(toType, ProjectItem)
               If Not toType2.IsAnyOf("", "IUnknown", "object") Then
                  Return "(§0)§1".FormatCode(toType2, text)
               End If
               ' coerce from more specific controls to form
            ElseIf Not toType.IsAnyOf("Object", "Variant", "Form", "MDIForm", "Control") Then
               ' Between two specific types, a cast is added only when either symbol has the
               ' MissingAs modifier or is external. Otherwise the text stays as it is.
               Dim toSymb = ProjectItem.FindTypeSymbol(toType, Nothing)
               Dim fromSymb = ProjectItem.FindTypeSymbol(fromType, Nothing)
               If (toSymb IsNot Nothing AndAlso toSymb.TestModifiers(SymbolModifiers.MissingAs)) OrElse
                (fromSymb IsNot Nothing AndAlso fromSymb.TestModifiers(SymbolModifiers.MissingAs)) Then
                  Return "(§0)§1".FormatCode(toType, text)
                  ' coerce from COM to class types
               ElseIf (toSymb IsNot Nothing AndAlso toSymb.IsExternal()) OrElse (fromSymb IsNot Nothing AndAlso fromSymb.IsExternal()) Then
                  Return "(§0)§1".FormatCode(toType, text)
               End If
            End If

      End Select

      Return text

   End Function

   ''' <summary>
   ''' Prefix checks come before suffix checks. This way "&amp;HFF&amp;" loses its suffix inside the
   ''' hex branch and becomes "0xFF", instead of being caught by the Long-suffix branch. Every
   ''' result then goes through ConvertHexConstantCS, which receives resultType by reference.
   ''' </summary>
   Public Shared Function ConvertLiteralTextCS(text As String, Optional ByRef resultType As String = Nothing) As String

      If text Is Nothing OrElse text = "Nothing" Then
         text = "null"
      ElseIf text.StartsWith("""") AndAlso text.EndsWith("""") Then
         ' Strings that contain a backslash or a doubled quote become C# verbatim strings. In a
         ' verbatim string, a backslash is literal and "" stays an escaped quote, just as in VB.
         If text.Contains("\") OrElse text.Substring(1, text.Length - 2).Contains("""""") Then
            text = "@" & text
         End If
      ElseIf text.StartsWith("&H") Then
         If text.EndsWithAnyOf("&", "%") Then
            text = text.DeleteFromEnd(1)
         End If
         text = "0x" & text.Substring(2)
      ElseIf text.StartsWith("-&H") Then
         If text.EndsWithAnyOf("&", "%") Then
            text = text.DeleteFromEnd(1)
         End If
         text = "-0x" & text.Substring(3)
      ElseIf text.StartsWith("&O") Then
         If text.EndsWithAnyOf("&", "%") Then
            text = text.DeleteFromEnd(1)
         End If
         ' Val reads the "&O" prefix as octal, and Hex turns the value into hexadecimal. Example:
         ' "&O17" gives 15, which becomes "0xF".
         text = "0x" & Hex(Val(text))
      ElseIf text.StartsWith("-&O") Then
         If text.EndsWithAnyOf("&", "%") Then
            text = text.DeleteFromEnd(1)
         End If
         ' The minus sign is removed before Val and added back as "-0x".
         text = "-0x" & Hex(Val(text.Substring(1)))
      ElseIf text.EndsWith("%") Then
         ' "%" marks a VB 16-bit Integer, so the value is cast to short. A negative value is
         ' wrapped in parentheses: "-5%" becomes "(short)(-5)".
         If text.StartsWith("-") Then
            text = "(short)(§0)".FormatCode(text.DeleteFromEnd(1))
         Else
            text = "(short)" & text.DeleteFromEnd(1)
         End If
      ElseIf text.EndsWith("&") Then
         text = text.DeleteFromEnd(1)
      ElseIf text.EndsWith("!") Then
         text = text.DeleteFromEnd(1) & "F"
      ElseIf text.EndsWith("#") AndAlso Not text.StartsWith("#") Then
         text = text.DeleteFromEnd(1) & "D"
      ElseIf text.EndsWith("@") Then
         text = text.DeleteFromEnd(1) & "M"
      ElseIf text.StartsEndsWith("#", Nothing) Then
         ' Text that starts and ends with "#" is a VB date literal.
         text = GenerateDateConstant(text)
      ElseIf text.IsAnyOf("True", "False") Then
         text = text.ToLower()
      End If

      text = TranslateHelpersCS.ConvertHexConstantCS(text, resultType)

      Return text

   End Function

   ''' <summary>
   ''' The surrounding "#" marks are removed and the inner text is passed as a string literal to
   ''' DateConst. Text without those marks is passed unchanged.
   ''' </summary>
   Public Shared Function GenerateDateConstant(dateText As String) As String
      If dateText.StartsEndsWith("#", Nothing) Then
         dateText = dateText.Substring(1, dateText.Length - 2)
      End If
      Return "§h.DateConst(""§0"")".FormatCode(dateText)
   End Function

   ''' <summary>
   ''' Only "=" and "&lt;&gt;" are renamed; other operators keep their text. The coercion helpers
   ''' run in a fixed order, and each is called once with each argument in the first position, so
   ''' both sides get the same treatment.
   ''' </summary>
   Public Function CoerceComparisonArgumentsCS(keyword As String, argText1 As String, argType1 As String, argText2 As String, argType2 As String) As String

      If keyword = "=" Then
         keyword = "=="
      End If
      If keyword = "<>" Then
         keyword = "!="
      End If

      ' convert decimal arguments to float
      CoerceDecimalToFloatingCS(argText1, argType1, argText2, argType2, keyword)

      ' convert Date args to Double
      CoerceDateToNumberCS(argText1, argType1, argText2, argType2)
      CoerceDateToNumberCS(argText2, argType2, argText1, argType1)

      ' Enum arguments are turned into int unless both are the same enum type by EqualStrings,
      ' because comparing two values of the same enum needs no conversion.
      If Not (IsEnumTypeNameCS(argType1) AndAlso IsEnumTypeNameCS(argType2) AndAlso Functions.EqualStrings(argType1, argType2)) Then
         ' convert enum args to int
         CoerceEnumToIntCS(argText1, argType1, argType2)
         CoerceEnumToIntCS(argText2, argType2, argType1)
      End If

      ' Object-to-string coercion happens here only when both sides are object and the current
      ' symbol has the AssumeStringComparison option set.
      If argType1 = "object" AndAlso argType2 = "object" AndAlso ProjectItem.PeekSymbol() IsNot Nothing AndAlso ProjectItem.PeekSymbol().GetCSharpOption("AssumeStringComparison") Then
         CoerceObjectValueCS(argText1, argType1, "string", keyword)
         CoerceObjectValueCS(argText2, argType2, "string", keyword)
      End If

      CoerceStringToNumberCS(argText1, argType1, argType2, keyword)
      CoerceStringToNumberCS(argText2, argType2, argType1, keyword)

      CoerceObjectValueCS(argText1, argType1, argType2, keyword)
      CoerceObjectValueCS(argText2, argType2, argType1, keyword)

      Dim result As String

      ' Comparing a string with null for equality becomes String.IsNullOrEmpty, negated for "!=".
      ' This way "" and null compare equal, as "" and Nothing do in VB.
      If keyword.IsAnyOf("==", "!=") AndAlso argType1 = "string" AndAlso argText2 = "null" Then
         result = "§0String.IsNullOrEmpty(§1)".FormatCode(Functions.IIF(keyword = "==", "", "!"), argText1)
      ElseIf keyword.IsAnyOf("==", "!=") AndAlso argType2 = "string" AndAlso argText1 = "null" Then
         result = "§0String.IsNullOrEmpty(§1)".FormatCode(Functions.IIF(keyword = "==", "", "!"), argText2)
      ElseIf Not Functions.IsAnyOf("string", argType1, argType2) OrElse (keyword.IsAnyOf("==", "!=") AndAlso Not CodeGenerator.OptionCompareText) Then
         result = "§0 §1 §2".FormatCode(argText1, keyword, argText2)
      ElseIf Not CodeGenerator.OptionCompareText Then
         result = "§h.StrComp(§0, §1) §2 0".FormatCode(argText1, argText2, keyword)
      Else
         result = "§h.StrComp(§0, §1, CompareMethod.Text) §2 0".FormatCode(argText1, argText2, keyword)
      End If

      Return result

   End Function

   ''' <summary>
   ''' An identifier is looked up by name. Any other text uses the current symbol. If the name
   ''' lookup finds nothing, the result is False even when a current symbol exists. UseObject takes
   ''' priority over ForceConversions.
   ''' </summary>
   Friend Function DynamicMustBeConverted(text As String) As Boolean

      Dim symb = ProjectItem.PeekSymbol()
      If ParseHelpers.IsIdentifierName(text) Then
         symb = ProjectItem.FindSymbol(text, Nothing, False, Nothing, "")
      End If
      If symb Is Nothing Then
         Return False
      End If
      If symb.GetCSharpOption("UseObject") Then
         Return False
      End If
      Return symb.GetCSharpOption("ForceConversions")

   End Function

   Private Function PrefixArgumentTextCS(prefix As String, argText As String, Optional toSymb As VBSymbol = Nothing) As String

      ' add warning if argument is not passed by ref when passed by ref in VB
      If toSymb IsNot Nothing AndAlso toSymb.Kind = SymbolKind.Parameter Then
         Dim paramSymb As VBSymbol = toSymb
         Dim flag1 As Boolean = False
         Dim flag2 As Boolean = False
         If Not paramSymb.RendersAsByVal(flag1, flag2) AndAlso CanBePassedByReference(argText) AndAlso ProjectItem.PeekSymbol() IsNot toSymb.ParentSymbol Then
            CodeGenerator.AppendWarning(VB6WarningID.UnresolvedArgument, prefix, argText)
         End If
      End If

      ' The pattern excludes ")", so "ByVal(x)" is unwrapped to "x" but a nested call inside ByVal
      ' stays wrapped.
      Dim match As Match = Regex.Match(argText, "^" & TranslateHelpers.VB6HelpersClassName & "\.ByVal\((?<value>[^)]+)\)$")
      If match.Success Then
         argText = match.Groups("value").Value
      End If

      ' Outer parentheses on the prefix are removed so that "(int)" does not end up as "((int))
      ' x".
      If prefix.StartsEndsWith("(", ")") Then
         prefix = prefix.Substring(1, prefix.Length - 2)
      End If

      Return "(§0) §1".FormatCode(prefix, argText)

   End Function

   ''' <summary>
   ''' Turns a member access into a late-bound call. argText1 receives the helper name Invoke, or
   ''' InvokeGetDefault. argText2 receives a parenthesized list: the receiver, the member name as a
   ''' string, any arguments, then any text that followed the last ")". Example: "obj" and "Item(1)"
   ''' give argText2 "(obj, \"Item\", 1)".
   ''' </summary>
   Private Sub InsertInvokeMethod(argSymb As VBSymbol, ByRef argText1 As String, ByRef argText2 As String)

      ' When argText2 is already an Invoke call, it is split at its first "(" and at the comma
      ' that ends its first argument. The recursion rewrites that first argument, and the outer
      ' Invoke call is rebuilt around the result.
      If argText2.StartsWith(TranslateHelpers.VB6HelpersClassName & ".Invoke") Then
         Dim openParenthesisOffset = argText2.IndexOf("("c)
         Dim tokens = ParseHelpers.GetTokens(argText2, True)
         Dim commaOffset = ParseHelpers.FindTokenOffset(tokens, 0, ParseHelpers.FindToken(tokens, 4, ","))
         Dim value1 = argText2.Substring(0, openParenthesisOffset + 1)
         Dim value2 = argText2.Substring(commaOffset - 1)
         argText2 = argText2.Substring(openParenthesisOffset + 1, commaOffset - openParenthesisOffset - 2)
         InsertInvokeMethod(argSymb, argText1, argText2)
         argText1 = value1 & TranslateHelpersCS.DropInvokeGetDefault(argText1)
         argText2 = argText2 & value2
         Return
      End If

      Dim value = argText2

      Dim invokeArgsBuilder As String = ""
      Dim openParenthesisOffset1 = argText2.IndexOf("("c)
      Dim closeParenthesisOffset = argText2.LastIndexOf(")"c)
      Dim invokeArgs = ""
      ' Arguments are taken only when a "(" comes before the last ")". Otherwise the whole text is
      ' the member name and no arguments are added.
      If openParenthesisOffset1 >= 0 AndAlso openParenthesisOffset1 < closeParenthesisOffset Then
         value = argText2.Substring(0, openParenthesisOffset1)
         invokeArgs = argText2.Substring(closeParenthesisOffset + 1)
         invokeArgsBuilder = ", " & argText2.Substring(openParenthesisOffset1 + 1, closeParenthesisOffset - openParenthesisOffset1 - 1)
      End If

      argText2 = "(§0, ""§1""§2)§3".FormatCode(argText1, value, invokeArgsBuilder, invokeArgs)

      ' InvokeGetDefault is chosen when the symbol needs default-member support.
      Dim method As String = Functions.IIF(argSymb.RequiresDefaultMemberSupport(False), "InvokeGetDefault", "Invoke")
      argText1 = "§h.§0".FormatCode(method)

   End Sub

#End Region


End Class
