' Two independent helpers. RenameEngine loads an XML rules file once in its constructor. For each
' symbol it selects <Symbol> elements by kind, and optionally by type and owning project item,
' then runs their <Rule> regex replacements in document order with optional case changes until a
' rule marked final ends the search. ResourceUtils decodes binary property values from a form's
' FRX byte array: ReplaceBinaryProperty works out the offset and format from the property's
' placeholder text and the component metadata, and calls one of the Get* readers. It then stores
' the decoded value on the component, or removes the property and records it as unsupported.
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

''' <summary>
''' Contains naming rules from file RenameRules.xml.
''' </summary>
Public Class RenameEngine

    ''' <summary>
    ''' A missing or malformed rules file is swallowed here: Success stays False, and RenameSymbol
    ''' then returns every name unchanged.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        Me.FileName = GetFileName(fileName)
        Try
            XmlDocument.Load(Me.FileName)
            Success = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A null or empty name falls back to a rules file beside the executing assembly, using the C#
    ''' variant when TranslateHelpers.UseCSharp is set; any other name is returned exactly as given.
    ''' </summary>
    Public Shared Function GetFileName(ByVal fileName As String) As String
        If String.IsNullOrEmpty(fileName) Then
            Dim naming As String = "RenameRules.xml"
            If TranslateHelpers.UseCSharp Then
                naming = "RenameRulesCS.xml"
            End If
            fileName = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), naming)
        End If
        Return fileName
    End Function

    ''' <summary>
    ''' Returns the proper name for symbol or just netName if no rules are found that rename symbol.
    ''' </summary>
    ''' <param name="symbol"></param>
    ''' <param name="netName"></param>
    ''' <returns></returns>
    Public Function RenameSymbol(ByVal symbol As VBSymbol, ByVal netName As String) As String
        ' Without loaded rules the incoming .NET name is the result.
        If Not Me.Success Then
            Return netName
        End If

        ' kindName is the enum text of the symbol's actual kind and becomes the XPath kind
        ' attribute only in the cases that pass it; the other cases map several kinds onto shared
        ' names such as Variable, Constant, Field and Method.
        Dim kindName As String = symbol.Kind.ToString()
        Dim symKind As SymbolKind = symbol.Kind
        ' A local flagged as the return variable is treated as a Function, so it gets the Method
        ' rules rather than the Variable rules.
        If symKind = SymbolKind.LocalVar AndAlso symbol.TestModifiers(SymbolModifiers.ReturnVariable) Then
            symKind = SymbolKind.Function
        End If

        Select Case symKind
            Case SymbolKind.Enum, SymbolKind.Type, SymbolKind.Class, SymbolKind.Module, SymbolKind.Form, SymbolKind.UserControl,
                    SymbolKind.Label
                netName = Me.RenameSymbolByKind(symbol, netName, kindName)

            Case SymbolKind.Component
                ' Components are filtered by their TypeName as well; an empty TypeName selects the
                ' kind-only rules. With tryNullType left False there is no fallback, so a typed
                ' component with no matching rules keeps its name.
                netName = Me.RenameSymbolByKind(symbol, netName, kindName, symbol.TypeName)

            Case SymbolKind.LocalVar, SymbolKind.Parameter
                ' Variables and constants first try rules for their declared type, then rules
                ' without a type filter. For example, a String local with no final typed rule
                ' falls through to the generic Variable rules.
                netName = Me.RenameSymbolByKind(symbol, netName, "Variable", symbol.TypeName, True)

            Case SymbolKind.Const
                netName = Me.RenameSymbolByKind(symbol, netName, "Constant", symbol.TypeName, True)

            Case SymbolKind.ClassVar
                netName = Me.RenameSymbolByKind(symbol, netName, "Field", Nothing)

            Case SymbolKind.Sub, SymbolKind.Function
                netName = Me.RenameSymbolByKind(symbol, netName, "Method", Nothing)

            Case SymbolKind.Property, SymbolKind.Event, SymbolKind.EnumItem
                netName = Me.RenameSymbolByKind(symbol, netName, kindName)
        End Select

        ' Kinds not named in any Case reach here with netName unchanged.
        Return netName
    End Function

    ''' <summary>
    ''' Builds the owner name lazily, at most once per RenameSymbolByKind call, as parent name plus
    ''' item name. The ByRef string is the cache: an empty string rather than Nothing records that
    ''' no name is available, so the lookup is not repeated.
    ''' </summary>
    Private Sub EnsureProjectItemName(ByVal symbol As VBSymbol, ByRef ownerPrjItemName As String)
        If ownerPrjItemName Is Nothing Then
            ownerPrjItemName = ""
            Dim prjItemSym As VBSymbol = symbol.GetProjectItemSymbol()
            If prjItemSym IsNot Nothing AndAlso prjItemSym.ParentSymbol IsNot Nothing Then
                ownerPrjItemName = prjItemSym.ParentSymbol.Name & "." & prjItemSym.Name
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies every matching rule in document order to a running name, so each rule sees the
    ''' previous rule's output. For example, one rule with pattern ^m_, an empty replacement and
    ''' changeCase pascal turns m_count into count and then Count. A rule with isFinal="true" stops
    ''' both loops, and its result is returned directly.
    ''' </summary>
    Private Function RenameSymbolByKind(ByVal symbol As VBSymbol, ByVal netName As String, ByVal symbolKind As String,
                                        Optional ByVal symbolType As String = Nothing, Optional ByVal tryNullType As Boolean = False) As String

        Dim finalResult As String = Nothing ' if not Nothing it causes immediate exit from method

        Dim ownerPrjItemName As String = Nothing ' Cache it here because the search will be repeated a few times

        ' select the proper <Symbol> elements
        Dim symbolRules As String
        If String.IsNullOrEmpty(symbolType) Then
            ' §0 and §1 are FormatCode placeholders for kind and type. With no type, every
            ' <Symbol> of that kind is selected, including elements that also carry a type
            ' attribute.
            symbolRules = OutputCode.FormatCode("//NamingRules/Symbol[@kind='§0']", symbolKind)
        Else
            symbolRules = OutputCode.FormatCode("//NamingRules/Symbol[@kind='§0' and @type='§1']", symbolKind, symbolType)
        End If

        ' loop through all 
        For Each symElement As XmlElement In XmlDocument.SelectNodes(symbolRules)

            ' projectItem is a regular expression, matched case-insensitively and unanchored
            ' against the owner name. For example, Form1$ admits Project1.Form1 but not
            ' Project1.Form10.
            Dim projItem As String = symElement.GetAttribute("projectItem")
            If Not String.IsNullOrEmpty(projItem) Then

                ' if the projectItem attribute is present, it must match the symbol full name
                Me.EnsureProjectItemName(symbol, ownerPrjItemName)
                ' When no owner name could be built, the empty string is tested, so such symbols
                ' pass only patterns that can match empty text.
                If Not System.Text.RegularExpressions.Regex.IsMatch(ownerPrjItemName, projItem, RegexOptions.IgnoreCase) Then
                    Continue For
                End If
            End If

            ' loop through all <Rule> elements in this particular <Symbol> element
            For Each ruleElement As XmlElement In symElement.SelectNodes("Rule")

                Dim pattern As String = ruleElement.GetAttribute("pattern")
                Dim ignoreCase As String = ruleElement.GetAttribute("ignoreCase")
                ' Matching ignores case unless ignoreCase is exactly "false"; a missing attribute
                ' gives "" and therefore case-insensitive matching.
                Dim options = Functions.IIF(ignoreCase = "false", RegexOptions.None, RegexOptions.IgnoreCase)

                ' enter the rule only if the pattern matches 
                If Regex.IsMatch(netName, pattern, options) Then

                    ' apply this rule and enter the loop
                    Dim replaceWith As String = ruleElement.GetAttribute("replace")
                    Dim isFinal As String = ruleElement.GetAttribute("isFinal")
                    Dim changeCase As String = ruleElement.GetAttribute("changeCase")
                    ' The same pattern and options drive the replacement, so every occurrence in
                    ' the name is replaced and the replacement may use group references such as
                    ' $1. A missing replace attribute deletes the matched text.
                    netName = Regex.Replace(netName, pattern, replaceWith, options)
                    ' Case conversion applies to the whole name after replacement, not just the
                    ' matched part; pascal and camel change only the first character.
                    Select Case changeCase
                        Case "upper"
                            netName = netName.ToUpper()
                        Case "lower"
                            netName = netName.ToLower()
                        Case "pascal"
                            netName = Char.ToUpper(netName.Chars(0)) & netName.Substring(1)
                        Case "camel"
                            netName = Char.ToLower(netName.Chars(0)) & netName.Substring(1)
                    End Select

                    ' Only the exact text "true" makes a rule final. Exit For leaves just the
                    ' inner rule loop, and the check after that loop leaves the <Symbol> loop.
                    If isFinal = "true" Then
                        finalResult = netName
                        Exit For
                    End If

                End If

            Next

            If finalResult IsNot Nothing Then
                Exit For
            End If

        Next

        ' The untyped retry starts from the name as already changed by non-final typed rules.
        ' Because the kind-only query also selects typed <Symbol> elements, those rules can run a
        ' second time. The retry's result becomes netName and is returned even if a rule was final
        ' there, because finalResult stays Nothing in this call.
        If tryNullType AndAlso finalResult Is Nothing Then
            netName = Me.RenameSymbolByKind(symbol, netName, symbolKind, Nothing)
        End If

        If finalResult IsNot Nothing Then
            Return finalResult
        Else
            Return netName
        End If
    End Function

    ''' <summary>
    ''' Loaded once by the constructor and queried with XPath on every rename call; it is only read
    ''' when Success is True.
    ''' </summary>
    Public ReadOnly XmlDocument As New System.Xml.XmlDocument()

    Public ReadOnly FileName As String

    ''' <summary>
    ''' True only when XmlDocument.Load finished without an exception; it gates RenameSymbol.
    ''' </summary>
    Public ReadOnly Success As Boolean
End Class

Public Class ResourceUtils
    ' ***************************** String constants *****************************
    ' The following chars are used as String prefixes for very long strings saved as resources
    Public Const RESBYTEARRAYCHAR As Char = ControlChars.Tab
    ' start of String containing a byte array (Hex string follows)
    Public Const RESLONGSTRINCHAR As Char = ControlChars.Back
    ' start of String containing extremely long text

    Public Shared Function GetManifestResourceFile(ByVal fileName As String) As String
        ' The resource name is the namespace of ParseHelpers plus the file name, so the file must
        ' be embedded under that namespace. An unknown name gives a null stream, which makes the
        ' StreamReader constructor throw.
        Dim resourceName As String = GetType(ParseHelpers).Namespace & "." & fileName
        Using ioReader As New StreamReader(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName))
            Return ioReader.ReadToEnd()
        End Using
    End Function

    Public Shared Function ReplaceBinaryProperty(ByVal comp As VBComponent, ByVal propName As String, ByVal fileBytes() As Byte,
                                                 Optional ByVal format As VB6BinaryFormat = 0, Optional ByVal realPropName As String = Nothing) As Boolean
        Dim value As Object = Nothing
        ' A value that is not a string, or is a string longer than 12 characters, counts as
        ' already decoded, and the call reports success without reading fileBytes. Shorter strings
        ' are treated as placeholders still to be resolved.
        If comp.Properties.TryGetValue(propName, value) AndAlso value IsNot Nothing Then
            ' if a previous value (valid) exists, there's no reason to read the FRX file again
            If Not TypeOf value Is String OrElse value.ToString().Length > 12 Then
                Return True
            End If
        End If

        ' An empty placeholder means there is nothing to decode; this and an undeterminable format
        ' are the only cases that return False.
        Dim propValue As String = comp.GetPropertyValue(propName, "")
        If String.IsNullOrEmpty(propValue) Then
            Return False
        End If

        ' if value starts with a special character, the offset is specified and we just need to detect the format (string or byte array)
        Dim itemOffset As Integer = 0
        ' The marker character is followed by a hexadecimal offset into fileBytes. For example,
        ' Back followed by 1A gives offset 26 and, when no format was passed, LongStringLike.
        If propValue.StartsWith(RESLONGSTRINCHAR) Then
            If format = 0 Then
                format = VB6BinaryFormat.LongStringLike
            End If
            itemOffset = Convert.ToInt32(propValue.Substring(1), 16)
        ElseIf propValue.StartsWith(RESBYTEARRAYCHAR) Then
            ' A Tab marker supplies only the offset, and the format is still looked up below; with
            ' neither marker the offset stays 0.
            itemOffset = Convert.ToInt32(propValue.Substring(1), 16)
        End If

        ' Format precedence is the caller's argument, then a Back marker, then the component's
        ' declared format for realPropName. After that, a String-typed property gets
        ' ShortStringLike and anything else gets Dumped. realPropName lets metadata be looked up
        ' under a different name than the key being replaced.
        If format = 0 Then
            If realPropName Is Nothing Then
                realPropName = propName
            End If
            format = comp.GetPropertyFormat(realPropName)
            If format = 0 Then
                If comp.GetPropertyType(realPropName) Is GetType(String) Then
                    ' default: a regular string
                    format = VB6BinaryFormat.ShortStringLike
                Else
                    format = VB6BinaryFormat.Dumped
                End If
            End If
        End If
        If format = 0 Then
            Return False
        End If

        ' ensure that the format is defined before proceeding
        If format = VB6BinaryFormat.ImageProperty Then
            ' special format: multiple properties are collected in a single whole UserControl.Picture property
            If propName.Split("."c).Length > 2 Then
                ' this is an element of the property array
                format = VB6BinaryFormat.PictureArray
            ElseIf ExternalObjectsHelpers.DefaultUserControlType.IsAssignableFrom(comp.NetType) AndAlso GetType(System.Drawing.Image).IsAssignableFrom(comp.GetPropertyType(propName)) Then
                ' special: in case of UserControl, map Picture/Image to a System.Drawing.Bitmap property, when possible and feasible
                format = VB6BinaryFormat.ImageUserControl
            End If
        End If

        Try
            Dim frxProp As Object = Nothing
            ' Each reader starts at the offset found above. A Nothing result, such as an
            ' unrecognized Bindings header or an empty list block, removes the property instead of
            ' storing it.
            Select Case format
                Case VB6BinaryFormat.ShortStringLike
                    frxProp = GetShortString(fileBytes, itemOffset)
                Case VB6BinaryFormat.LongStringLike
                    frxProp = GetLongString(fileBytes, itemOffset)
                Case VB6BinaryFormat.StringArray
                    frxProp = GetStringArray(fileBytes, itemOffset)
                Case VB6BinaryFormat.ListStringArray
                    Dim itemData As String() = Nothing
                    ' The list reader also returns per-item data, which is registered as a
                    ' separate ItemData property on the component.
                    frxProp = GetStringArray(fileBytes, itemOffset, itemData)
                    If frxProp IsNot Nothing Then
                        ' register this extra property
                        comp.Properties.Add("ItemData", itemData)
                    End If
                Case VB6BinaryFormat.Bindings
                    frxProp = GetBindingsProperty(fileBytes, itemOffset)
                Case VB6BinaryFormat.ImageProperty, VB6BinaryFormat.PictureArray, VB6BinaryFormat.ImageUserControl
                    frxProp = GetByteArray(fileBytes, itemOffset, format)
                Case VB6BinaryFormat.Dumped
                    ' Dumped ignores fileBytes and reads the value from the project dump text
                    ' instead.
                    frxProp = GetDumpedProperty(comp, propName)
            End Select
            If frxProp IsNot Nothing Then
                ' The decoded object replaces the placeholder string under the same key.
                comp.Properties(propName) = frxProp
            Else
                RemoveUnsupportedProperty(comp, propName)
            End If
        Catch ex As Exception
            ' should never get here!
            If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
            RemoveUnsupportedProperty(comp, propName)
        End Try

        ' True means the property was handled, including when it was removed as unsupported.
        Return True
    End Function

    ''' <summary>
    ''' Drops the property and, when the component's project item can be found, records
    ''' Name.Property in its UnsupportedBinaryProperties; the ?. operators skip the recording
    ''' otherwise.
    ''' </summary>
    Public Shared Sub RemoveUnsupportedProperty(ByVal comp As VBComponent, ByVal propName As String)
        comp.RemoveProperty(propName)

        Dim symPrjItem As VBSymbol = comp.Symbol.GetProjectItemSymbol
        Dim prjItem As VBProjectItem = symPrjItem?.GetProjectItem(False)
        prjItem?.UnsupportedBinaryProperties.Add(comp.Name & "." & propName)
    End Sub

    Public Shared Function GetShortString(ByVal fileBytes() As Byte, ByVal offset As Integer) As String
        ' The first byte is the length: for example, 05 followed by Hello gives "Hello". The value
        ' 255 is an escape meaning that a 16-bit length follows, so the text starts two bytes
        ' later.
        Dim strLen As Short = fileBytes(offset)
        offset += 1
        If strLen = 255 Then
            ' we read the actual length if the first byte was 0xFF (very long string)
            strLen = BitConverter.ToInt16(fileBytes, offset)
            offset += 2
        End If
        Return GetString(fileBytes, offset, strLen)
    End Function

    Public Shared Function GetLongString(ByVal fileBytes() As Byte, ByVal offset As Integer) As String
        ' The layout is a 2-byte length, 2 padding bytes, then the text; for example, at offset 0
        ' a length of 3 reads bytes 4 to 6.
        Dim strLen As Short = BitConverter.ToInt16(fileBytes, offset)
        ' skip string length (2 bytes + 2 bytes padding)
        offset += 4
        Return GetString(fileBytes, offset, strLen)
    End Function

    Public Shared Function GetString(ByVal fileBytes() As Byte, ByVal itemOffset As Integer, ByVal itemLength As Integer) As String
        ' Out-of-range requests give an empty string instead of throwing, so a bad length in the
        ' data yields "".
        If itemOffset + itemLength > fileBytes.Length Then
            ' log these invalid issues
            If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
            Return ""
        End If

        ' The encoding comes from DebugHelpers.FrxFileEncoding, which is given the system default
        ' encoding as its argument; GetStringW handles two-byte-per-character data instead.
        Dim enc As System.Text.Encoding = DebugHelpers.FrxFileEncoding(System.Text.Encoding.Default)
        Return enc.GetString(fileBytes, itemOffset, itemLength)
    End Function

    ''' <summary>
    ''' Reads itemLength bytes as two-byte units, one character per pair, with the same bounds check
    ''' as GetString.
    ''' </summary>
    Public Shared Function GetStringW(ByVal fileBytes() As Byte, ByVal itemOffset As Integer, ByVal itemLength As Integer) As String
        If itemOffset + itemLength > fileBytes.Length Then
            ' log these invalid issues
            If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
            Return ""
        End If

        Dim sb As New StringBuilder
        For ii As Integer = 0 To itemLength - 1 Step 2
            sb.Append(Chr(CByte(fileBytes(itemOffset + ii) + fileBytes(itemOffset + ii + 1)) << 0))
        Next
        Return TranslateHelpers.GetSBString(sb)
    End Function

    ''' <summary>
    ''' The layout is a 2-byte count and 2 more header bytes, then for each item a 2-byte length and
    ''' that many text bytes. For example, a count of 2 with items A and BC ends 3 + 4 = 7 bytes
    ''' after the header. A count of 0 gives an empty array.
    ''' </summary>
    Public Shared Function GetStringArray(ByVal fileBytes() As Byte, ByVal offset As Integer) As String()
        ' read the string count
        Dim itemCount As Short = BitConverter.ToInt16(fileBytes, offset)
        Dim arr(itemCount - 1) As String
        offset += 4

        For ii As Integer = 0 To itemCount - 1
            ' read the string length
            Dim strLen As Short = BitConverter.ToInt16(fileBytes, offset)
            arr(ii) = GetString(fileBytes, offset + 2, strLen)
            offset += 2 + strLen
        Next
        Return arr
    End Function

    ''' <summary>
    ''' The block's first 4 bytes give its length excluding themselves, so it ends at offset + 4 +
    ''' that value, and items begin 28 bytes in. Each item is a 4-byte byte length, two-byte text
    ''' read by GetStringW, and a 4-byte integer kept as decimal text in itemData, so the two arrays
    ''' stay index-aligned. A block with no room past the 28-byte header returns Nothing and leaves
    ''' itemData as passed.
    ''' </summary>
    Public Shared Function GetStringArray(ByVal fileBytes() As Byte, ByVal offset As Integer, ByRef itemData As String()) As String()
        Dim totLen As Integer = BitConverter.ToInt32(fileBytes, offset) + 4
        Dim itemOffset As Integer = offset + 28
        Dim itemEnd As Integer = offset + totLen
        If itemOffset >= itemEnd Then
            Return Nothing
        End If

        Dim items As New List(Of String)
        Dim listItemData As New List(Of String)
        While itemOffset < itemEnd
            Dim itemLen As Integer = BitConverter.ToInt32(fileBytes, itemOffset)
            itemOffset += 4
            items.Add(GetStringW(fileBytes, itemOffset, itemLen))
            itemOffset += itemLen
            listItemData.Add(BitConverter.ToInt32(fileBytes, itemOffset).ToString)
            itemOffset += 4
        End While

        itemData = listItemData.ToArray
        Return items.ToArray
    End Function

    ''' <summary>
    ''' ImageProperty reads the length at offset+8 and the data from offset+12. PictureArray reads
    ''' the length at offset+24 and the data just after it. ImageUserControl takes the 4-byte value
    ''' at offset, minus 8, as the length, with data from offset+12. Any other format leaves both
    ''' values at 0 and yields an empty array.
    ''' </summary>
    Public Shared Function GetByteArray(ByVal fileBytes() As Byte, ByVal offset As Integer, ByVal format As VB6BinaryFormat) As Byte()
        Dim itemOffset As Integer
        Dim totalLength As Integer
        Select Case format
            Case VB6BinaryFormat.ImageProperty
                Dim fullLen As Integer = BitConverter.ToInt32(fileBytes, offset + 8)
                totalLength = fullLen
                itemOffset = offset + 12
            Case VB6BinaryFormat.PictureArray
                itemOffset = offset + 24
                totalLength = BitConverter.ToInt32(fileBytes, itemOffset)
                itemOffset += 4
            Case VB6BinaryFormat.ImageUserControl
                totalLength = BitConverter.ToInt32(fileBytes, offset) - 8
                itemOffset = offset + 12
        End Select

        Dim arr(totalLength - 1) As Byte
        Array.Copy(fileBytes, itemOffset, arr, 0, totalLength)
        Return arr
    End Function

    Public Shared Function GetBindingsProperty(ByVal fileBytes() As Byte, ByVal offset As Integer) As String
        ' The first two bytes must equal this signature; otherwise Nothing is returned and the
        ' caller drops the property.
        Dim propVersion As Short = BitConverter.ToInt16(fileBytes, offset)
        If propVersion <> -1338 Then
            ' unrecognized property signature
            Return Nothing
        End If

        ' Each entry is a length byte followed by text, with 4 bytes between entries. A count of 1
        ' returns the first string, and a count of 2 skips the first entry and returns the second.
        ' Any other count returns Nothing.
        Dim recCount As Byte = fileBytes(offset + 2)
        Dim itemOffset As Integer = offset + 8
        Dim itemKey As Integer = fileBytes(itemOffset)
        If recCount = 1 Then
            Return GetString(fileBytes, itemOffset + 1, itemKey)
        End If

        itemOffset += 1 + itemKey + 4
        itemKey = fileBytes(itemOffset)
        If recCount = 2 Then
            Return GetString(fileBytes, itemOffset + 1, itemKey)
        End If

        ' cannot be here!!!
        If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
        Return Nothing
    End Function

    ''' <summary>
    ''' The font is built from sub-properties named propName.Name, .Size, .Weight and the style
    ''' flags; for example, Weight 700 with Italic True gives Bold or Italic. Only a weight of
    ''' exactly 700 counts as bold. A missing name, a zero size, or any exception, including one
    ''' from the Font constructor, returns Nothing.
    ''' </summary>
    Public Shared Function GetFontProperty(ByVal comp As VBComponent, ByVal propName As String) As System.Drawing.Font
        Try
            Dim fontName As String = comp.GetPropertyValue(propName & ".Name", "")
            Dim fontSize As Single = comp.GetPropertyValue(propName & ".Size", 0.0F)
            If String.IsNullOrEmpty(fontName) OrElse fontSize = 0.0F Then
                Return Nothing
            End If

            Dim style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
            If comp.GetPropertyValue(propName & ".Weight", 400) = 700 Then
                style = style Or System.Drawing.FontStyle.Bold
            End If
            If comp.GetPropertyValue(propName & ".Italic", False) Then
                style = style Or System.Drawing.FontStyle.Italic
            End If
            If comp.GetPropertyValue(propName & ".Underline", False) Then
                style = style Or System.Drawing.FontStyle.Underline
            End If
            If comp.GetPropertyValue(propName & ".Strikethrough", False) Then
                style = style Or System.Drawing.FontStyle.Strikeout
            End If
            Return New System.Drawing.Font(fontName, fontSize, style)

        Catch ex As Exception
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' The stored value must already be a byte array, as set by ReplaceBinaryProperty, and the
    ''' default Nothing means no image. The MemoryStream is not disposed here; System.Drawing needs
    ''' the stream kept open for the lifetime of an image created from it.
    ''' </summary>
    Public Shared Function GetImageProperty(comp As VBComponent, propName As String) As System.Drawing.Image
        Dim arr() As Byte = Nothing
        arr = comp.GetPropertyValue(propName, arr)
        If arr Is Nothing Then
            Return Nothing
        End If

        Dim ioStream As New MemoryStream(arr)
        Dim img As System.Drawing.Image = System.Drawing.Image.FromStream(ioStream)
        Return img
    End Function

    ''' <summary>
    ''' Recovers a property value from the project's textual dump in three regex steps. First it
    ''' finds the &lt;projectItem&gt; element by item name. Next it finds the &lt;control&gt;
    ''' element by NetName, or, for the item's own component, the text before its first control.
    ''' Finally it finds the &lt;property&gt; with its type and value.
    ''' </summary>
    Public Shared Function GetDumpedProperty(ByVal comp As VBComponent, ByVal propName As String) As Object
        Dim symPrjItem As VBSymbol = comp.Symbol.GetProjectItemSymbol
        If symPrjItem Is Nothing Then
            Return Nothing
        End If
        Dim prjItem As VBProjectItem = symPrjItem.GetProjectItem(False)
        If prjItem Is Nothing Then
            Return Nothing
        End If

        ' get the project dump
        Dim dump As String = prjItem.Project.ProjectDump

        ' find the <projectItem> for this prjItem
        Dim re As String = OutputCode.FormatCode("<projectItem name=""§0"" .+?</projectItem>", prjItem.Name)
        Dim projItemMatch As Match = Regex.Match(dump, re, RegexOptions.Singleline)
        If Not projItemMatch.Success Then
            Return Nothing
        End If

        ' if this is the component, get portion before <control name="
        Dim controlMatch As Match
        If comp Is prjItem.Component Then
            ' For the item's own component, only the text before the first <control name=" is
            ' searched, so child-control properties are not picked up. If the item has no child
            ' controls, this match fails and Nothing is returned.
            controlMatch = Regex.Match(projItemMatch.Value, "^.+?<control name=""", RegexOptions.Singleline)
        Else
            re = OutputCode.FormatCode("<control name=""§0"" .+?</control>", comp.NetName)
            controlMatch = Regex.Match(projItemMatch.Value, re, RegexOptions.Singleline)
        End If
        If Not controlMatch.Success Then
            Return Nothing
        End If

        ' find the property
        re = OutputCode.FormatCode("<property name=""§0"" type=""(?<type>.+?)""\s*>(?<value>.+?)</property>", propName)
        Dim propMatch As Match = Regex.Match(controlMatch.Value, re, RegexOptions.Singleline)
        If Not propMatch.Success Then
            Return Nothing
        End If

        ' if property was found, return its value
        Dim propType As String = propMatch.Groups("type").Value
        Dim propText As String = propMatch.Groups("value").Value.Trim()
        Try
            ' Conversions use the VB C* functions, which follow the current culture; both Integer
            ' and Long produce an Integer. An unknown type name or a failed conversion ends in
            ' Nothing.
            Select Case propType
                Case "Integer", "Long"
                    Return CInt(propText)
                Case "Byte"
                    Return CByte(propText)
                Case "Boolean"
                    Return CBool(propText)
                Case "Double"
                    Return CDbl(propText)
                Case "Single"
                    Return CSng(propText)
                Case "Currency"
                    Return CDec(propText)
                Case "String"
                    Return propText
                Case "Date"
                    Return CDate(propText)
                Case "Object"
                    ' file with full path
                    re = "<fileName name=""(?<file>.+?)""\s*>"
                    Dim fileMatch As Match = Regex.Match(controlMatch.Value, re, RegexOptions.Singleline)
                    If Not fileMatch.Success Then
                        Return Nothing
                    End If
                    Dim fileName As String = fileMatch.Groups("file").Value
                    Return IO.File.ReadAllBytes(fileName)
            End Select
        Catch ex As Exception
            ' ignore errors
        End Try

        Return Nothing
    End Function
End Class
