' Generates the C# members for a struct that stands in for a VB6 user-defined type. One pass over
' the type's member symbols builds several text fragments at once: constructor initialization
' lines, default-value assignments, wrapper properties for fixed strings held in plain strings,
' per-member file read and write calls, and clone assignments. Each fragment that is not empty is
' then wrapped in its own region. The regions are joined in a fixed order: initialization, wrapper
' properties, IVB6FileGetPut, IDisposable and Clone.
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.FileFreeParser
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

#Region "Methods"

#Region "C# methods"

    ''' <summary>
    ''' Any section whose text stays empty is left out, so the result can be an empty string.
    ''' </summary>
    Private Function GenerateUDTInitializationCS(ByVal udtSymbol As VBSymbol) As String
        ' i1 holds initializationCode as it was before each member, so the loop can tell whether
        ' that member added anything. i2 is reused for a size expression and later for the
        ' ".Value" suffix.
        Dim i1, i2 As String
        Dim initializationCode As String = ""
        Dim declarationPart As String = ""
        Dim setNothingList As String = ""
        Dim deepCopying As String = ""
        Dim declarationVersion As String
        Dim copyCommentText As String = ""
        Dim saveLoadCode As String
        Dim fileGetCalls As String = ""
        Dim filePutCalls As String = ""

        Dim fieldName2 As String

        Dim symbol As VBSymbol
        Dim symbolName As String
        Dim arrayIndices As String
        Dim prefix As String

        ' The struct's declared type name is reused as the constructor name, the Clone return type
        ' and the type of the locals in Read.
        declarationVersion = ConvertSymbolTypeCS(udtSymbol, True, False, True, False)
        For Each symbol In udtSymbol.Symbols
            symbolName = symbol.NetName

            i1 = initializationCode
            ' A negative rank marks a scalar member and a positive rank marks an array. A rank of
            ' zero, or an uninitialized array, adds nothing here and falls through to the
            ' default-value assignment below.
            If symbol.ArrayRank < 0 Then
                ' The order of the tests matters. A nested type that needs initialization is built
                ' with the bool constructor, so its own members are set up too; any other type
                ' gets the parameterless form.
                If symbol.IsUDTRequiringInitialization(ProjectItem, False) Then
                    initializationCode &= FormatCode("§t§0 = new §1(true);§n", symbolName, ConvertSymbolTypeCS(symbol, False, True, False, False))
                ElseIf symbol.TypeSymbol.Kind = SymbolKind.Type Then
                    initializationCode &= FormatCode("§t§0 = new §1();§n", symbolName, ConvertSymbolTypeCS(symbol, False, True, False, False))
                ElseIf symbol.TestModifiers(SymbolModifiers.UseSystemString) Then
                    i2 = ConvertConstantExpressionCS(symbol.FixedStringSize, False)
                    initializationCode &= FormatCode("§tm_§0 = VB6FixedString.GetEmptyBuffer(§1);§n", symbolName, i2)
                    declarationPart &= FormatCode("§npublic string §0§n{§n§tget§n§t{§n§t§treturn VB6FixedString.Truncate(m_§0, §1, '\0');§n§t}§n§tset§n§t{§n§t§tm_§0 = VB6FixedString.Truncate(value, §1);§n§t}§n}§n", symbol.NetName, i2)
                ElseIf symbol.IsFixedString AndAlso symbol.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) Then
                    initializationCode &= FormatCode("§t§0 = new §1();§n", symbolName, ConvertSymbolTypeCS(symbol, False, True, False, False))
                ElseIf symbol.IsFixedString Then
                    i2 = ConvertConstantExpressionCS(symbol.FixedStringSize, False)
                    initializationCode &= FormatCode("§t§0 = new §1(§2);§n", symbolName, ConvertSymbolTypeCS(symbol, False, True, False, False), i2)
                ElseIf symbol.IsAutoInstancing AndAlso Not symbol.GetBooleanPragma("autonew", False) Then
                    initializationCode &= FormatCode("§t§0 = new §1();§n", symbolName, ConvertSymbolTypeCS(symbol, False, True, False, False))
                ElseIf symbol.IsVB6Variant() Then
                    initializationCode &= FormatCode("§t§0 = VB6Variant.Empty;§n", symbolName)
                End If
            ElseIf symbol.ArrayRank > 0 AndAlso Not symbol.IsUnitializedArray Then
                If symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then
                    initializationCode &= FormatCode("§t§0 = new §1(§2);§n", symbolName, ConvertSymbolTypeCS(symbol, False, True, False, False), ConvertIndicesCS(symbol, True, Nothing, True))
                ElseIf symbol.IsFixedString AndAlso symbol.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) Then
                    ' The text from GenerateCreateArrayCallCS is appended right after the name, so
                    ' that call must supply the rest of the statement.
                    initializationCode &= FormatCode("§t§0§1;§n", symbolName, GenerateCreateArrayCallCS(symbol, True))
                Else
                    initializationCode &= FormatCode("§t§0 = new §1[§2];§n", symbolName, ConvertSymbolTypeCS(symbol, False, False, False, False), ConvertIndicesCS(symbol, False, Nothing, True))
                End If
            End If
            ' Members that produced no initialization get their default value. These lines are
            ' placed after the initialization lines inside the constructor.
            If initializationCode = i1 Then
                ' No variable initialization code added
                setNothingList &= FormatCode("§t§0 = §1;§n", symbolName, symbol.GetDefaultValueCS("", False, Converter))
            End If

            ' copyCommentText is overwritten for each array member, so only the last array's
            ' remark is kept, together with one DeepCloning constant.
            If symbol.IsArray Then
                deepCopying &= FormatCode("§t_copy.§0 = §s.CloneArray6(§0, DeepCloning);§n", symbol.NetName)
                copyCommentText = FormatCode("§0§tconst bool DeepCloning = false;§n", VBWarning.GetRemarkText(symbol, VB6WarningID.VB6W0004, 1))
            ElseIf symbol.IsUDTRequiringCloning(ProjectItem) Then
                deepCopying &= FormatCode("§t_copy.§0 = §0.Clone();§n", symbol.NetName)
            ElseIf symbol.IsFixedString Then
                deepCopying &= FormatCode("§t_copy.§0 = §0.Clone();§n", symbol.NetName)
            End If

            ' Members stored as plain strings are read and written through their m_ backing field,
            ' not the property.
            prefix = IIF(symbol.TestModifiers(SymbolModifiers.UseSystemString), "m_", "")
            ' Only Write gets ".Value" for a fixed-string scalar; Read passes the field itself by
            ' ref.
            i2 = IIF(symbol.FixedStringSize.Length > 0 AndAlso Not symbol.TestModifiers(SymbolModifiers.UseSystemString) AndAlso Not symbol.IsArray, ".Value", "")
            arrayIndices = ""
            fieldName2 = ""

            ' Trailing arguments, traced: a dynamic array of fixed strings gives ", -1, true,
            ' true"; a fixed-string scalar gives ", -1, false, true"; a plain scalar gives "".
            If symbol.IsArray AndAlso Not symbol.IsStaticArray Then
                arrayIndices = ", -1, true"  ' 3rd argument arrayIsDynamic = true
            End If
            If symbol.FixedStringSize.Length > 0 Then
                If arrayIndices.Length = 0 Then arrayIndices = ", -1, false"
                ' 4th parameter stringIsFixedLength = True
                arrayIndices &= ", true"
                ' Each size gets its own generic argument; a size "10" yields
                ' FileGet<VB6FixedString_10>.
                If symbol.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) Then
                    ' Allow different fixed length strings in a UDT
                    fieldName2 = FormatCode("<§0_§1>", GetType(VB6FixedString).Name, symbol.FixedStringSize)
                End If
            End If

            fileGetCalls &= FormatCode("§t§t§h.FileGet§0(fileNumber, ref _struct.§1§2);§n", fieldName2, prefix & symbolName, arrayIndices)
            filePutCalls &= FormatCode("§t§h.FilePut§0(fileNumber, this.§1§2§3);§n", fieldName2, prefix & symbolName, i2, arrayIndices)
        Next

        ' The constructor takes an unused bool so callers can request initialization with new
        ' T(true), as at 38 and 114.
        If initializationCode.Length > 0 Then
            initializationCode = FormatCode("§n#region Initialization§n§n§npublic §1(bool dummyArg)§n{§n§0§2§n}§n§n#endregion§n§n", initializationCode, declarationVersion, setNothingList)
        End If
        If declarationPart.Length > 0 Then
            declarationPart = FormatCode("§n#region Wrapper properties§n§n§0§n#endregion§n§n", declarationPart)
        End If
        '---------------------------------------------------------------------------------------------------
        ' Save/Load to stream support
        saveLoadCode = ""
        If udtSymbol.TestModifiers(SymbolModifiers.RequiresGetPutSupport) Then
            saveLoadCode = FormatCode("§n#region IVB6FileGetPut interface§n§n" &
                                      "public object Read(int fileNumber, long recordNumber, bool arrayIsDynamic, bool stringIsFixedLength)§n" &
                                      "{§n", New String() {})
            ' Read creates its local with the bool constructor only when that constructor was
            ' emitted above.
            If initializationCode.Length > 0 Then
                saveLoadCode &= FormatCode("§t§0 _struct = new §0(true);§n", declarationVersion)
            Else
                saveLoadCode &= FormatCode("§t§0 _struct = new §0();§n", declarationVersion)
            End If
            ' If the end of the stream is reached, the members read so far keep their values,
            ' FileSetEOF is called and the partly filled struct is still returned.
            saveLoadCode &= FormatCode("§ttry§n" &
                                       "§t{§n" &
                                       "§0" &
                                       "§t}§n" &
                                       "§tcatch (§1EndOfStreamException)§n" &
                                       "§t{§n" &
                                       "§t§t// VB6 ignores attempts to read past the end of file§n" &
                                       "§t§t§h.FileSetEOF(fileNumber);§n" &
                                       "§t}§n" &
                                       "§treturn _struct;§n" &
                                       "}§n§n", fileGetCalls, SimplifyNamespace("System.IO"))

            saveLoadCode &= FormatCode("public void Write(int fileNumber, long recordNumber, bool arrayIsDynamic, bool stringIsFixedLength)§n" &
                           "{§n" &
                           "§0" &
                           "}§n§n" &
                           "#endregion§n§n", filePutCalls)
        End If
        '---------------------------------------------------------------------------------------------------
        setNothingList = GenerateSetNothingCode(udtSymbol, 2)
        If setNothingList.Length > 0 Then
            setNothingList = FormatCode("#region IDisposable interface§n§npublic void Dispose()§n{§n", New String() {}) &
                             setNothingList &
                             FormatCode("§n}§n§n#endregion§n§n", New String() {})
        End If

        ' `_copy = this` copies the struct by value; only the members listed in deepCopying are
        ' then replaced with clones.
        If deepCopying.Length > 0 Then
            deepCopying = FormatCode(
                "§n#region Clone methods§n§n" &
                "public §0 Clone()§n" &
                "{§n" &
                "§2" &
                "§t§0 _copy = this;§n" &
                "§1" &
                "§treturn _copy;§n" &
                "}§n§n" &
                "object ICloneable.Clone()§n" &
                "{§n" &
                "§treturn this.Clone();§n" &
                "}§n§n#endregion§n§n", declarationVersion, deepCopying, copyCommentText)
        End If

        ' Sections are concatenated in this fixed order; empty ones add nothing.
        Return initializationCode & declarationPart & saveLoadCode & setNothingList & deepCopying
    End Function

#End Region

#End Region

End Class
