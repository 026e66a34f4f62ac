Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports DorteTia.VB6Library
Imports System.Reflection
Imports DorteTia

''' <summary>
''' Helpers shared by the migration engine. Most are marked DebuggerStepThrough so that stepping
''' in the debugger passes over them.
''' </summary>
Friend Module Functions

    'SINTASSI: IIF(espressione,valoreT,valoreF)
    <DebuggerStepThrough()> _
    Function IIF(Of T)(ByVal expression As Boolean, ByVal trueValue As T, ByVal falseValue As T) As T
        If expression Then Return trueValue
        Return falseValue
    End Function

    <DebuggerStepThrough()> _
    Function SplitLines(ByVal text As String) As String()
        ' Only CRLF separates lines; a lone LF stays inside a line. Nothing gives a single
        ' empty element.
        Dim value As String = FixNullString(text)
        Return value.Split(New String() {ControlChars.CrLf}, StringSplitOptions.None)
    End Function

    <DebuggerStepThrough()> _
    Function ParseEnum(Of T)(ByVal text As String) As T
        ' Matching is case-insensitive. Numeric strings and comma-separated flag names are
        ' also accepted, and unknown names throw.
        Return [Enum].Parse(GetType(T), text, True)
    End Function

    <DebuggerStepThrough()> _
    Function Choose(Of T)(ByVal index As Integer, ByVal ParamArray values() As T) As T
        'NOTA: questa funzione replica la Choose del VB6, solo che non valuta condizionatamente
        '      gli argomenti. Usare con cautela.
        Return values(index - 1)
    End Function

#Region " String functions "

    <DebuggerStepThrough()> _
    Function IsAnyOf(ByVal search As String, ByVal ParamArray values() As String) As Boolean
        For index As Integer = 0 To values.Length - 1
            If EqualStrings(search, values(index)) Then Return True
        Next index
        Return False
    End Function

    <DebuggerStepThrough()> _
    Function StartsWithAnyOf(ByVal text As String, ByVal ParamArray values() As String) As Boolean
        Dim search As String
        text = text.ToLower
        For Each value As String In values
            search = value.ToLower
            If text.StartsWith(search) Then Return True
        Next
        Return False
    End Function

    <DebuggerStepThrough()> _
    Function EndsWithAnyOf(ByVal text As String, ByVal ParamArray values() As String) As Boolean
        Dim search As String
        text = text.ToLower
        For Each value As String In values
            search = value.ToLower
            If text.EndsWith(search) Then Return True
        Next
        Return False
    End Function

    <DebuggerStepThrough()> _
    Function StartsEndsWith(ByVal text As String, ByVal startText As String, Optional ByVal endText As String = Nothing) As Boolean
        If endText Is Nothing Then endText = startText
        If Not text.StartsWith(startText) OrElse Not text.EndsWith(endText) Then Return False
        Return True
    End Function

    <DebuggerStepThrough()> _
    Function FixNullString(ByVal value As String) As String
        If value Is Nothing Then value = ""
        Return value
    End Function

    ''' <summary>
    ''' The value is unwrapped as a VB6 variant before any other test, so a byte array held in a
    ''' variant is still recognized. Byte arrays become text through ByteArrayToString6;
    ''' ToString on them would give "System.Byte[]".
    ''' </summary>
    <DebuggerStepThrough()> _
    Function FixNullString(ByVal value As Object) As String
        Dim buf As Byte()

        'NOTA: applichiamo una GetVB6VariantValue per evitare che Empty torni come una stringa nulla
        value = VB6VariantMethods.GetVB6VariantValue(value)

        'se c'è un array di byte va trattato come un array di caratteri
        buf = TryCast(value, Byte())
        If buf IsNot Nothing Then Return VB6Support.ByteArrayToString6(buf)

        'se il valore è nullo, restituisce una stringa vuota anzichè 'Nothing'
        'che viene poi trasformato in "(NULLO)" dall'overload String.Format
        If value Is Nothing Then Return ""

        Return value.ToString()
    End Function

    <DebuggerStepThrough()> _
    Function RemoveDictionaryValue(Of K, V)(ByVal dict As Dictionary(Of K, V), ByVal value As V) As Boolean
        Dim key As K = Nothing
        Dim found As Boolean = False

        'cerca l'elemento nel dizionario
        For Each de As KeyValuePair(Of K, V) In dict
            If de.Value.Equals(value) Then
                key = de.Key
                found = True
                Exit For
            End If
        Next

        'se l'elemento esiste, lo rimuove e notifica il successo
        If found Then dict.Remove(key)
        Return found
    End Function

    '--- elimina la sottostringa che arriva (è incluso il carattere da eliminare, es. ":")
    <DebuggerStepThrough()> _
    Function DeleteBeforeSubstring(ByVal text As String, ByVal substring As String) As String
        Dim pos As Integer = text.IndexOf(substring)
        If pos >= 0 Then
            text = text.Substring(pos + 1)
        End If
        Return text
    End Function

    '--- elimina l'elemento che arriva e tutto ciò che segue (è incluso il carattere da eliminare, es. ":")
    <DebuggerStepThrough()> _
    Function DeleteSuffix(ByVal text As String, ByVal ParamArray suffixes() As String) As String
        For Each sx As String In suffixes
            If text.EndsWith(sx) Then Return DeleteFromEnd(text, sx.Length)
        Next
        Return text
    End Function

    <DebuggerStepThrough()> _
    Function DeleteFromEnd(ByVal text As String, ByVal numChars As Integer) As String
        ' When numChars exceeds the length, the text is returned unchanged instead of
        ' throwing.
        If text.Length >= numChars Then
            text = text.Substring(0, text.Length - numChars)
        End If
        Return text
    End Function

    <DebuggerStepThrough()> _
    Function ProperCase(ByVal text As String) As String
        Return StrConv(text, VbStrConv.ProperCase)
    End Function

    <DebuggerStepThrough()> _
    Function StripRedundantWhiteSpaces(ByVal text As String) As String
        ' Trims the ends, then turns each run of two or more whitespace characters, newlines
        ' included, into a single space. A lone tab is kept, so "  a \t\t b " becomes "a b".
        Return Regex.Replace(text.Trim(), "\s{2,}", " ")
    End Function

    <DebuggerStepThrough()> _
    Function EqualStrings(ByVal s1 As String, ByVal s2 As String) As Boolean
        ' Case-insensitive. Nothing equals Nothing but does not equal "".
        Return String.Compare(s1, s2, True) = 0
    End Function

    <DebuggerStepThrough()> _
    Function EmbedInParenthesis(ByVal text As String) As String
        Return "(" & text & ")"
    End Function

    <DebuggerStepThrough()> _
    Function IsQuoteDelimited(ByVal text As String) As Boolean
        Return Regex.IsMatch(text, "^""" & ".*" & """$")
    End Function

    <DebuggerStepThrough()> _
    Function DeleteDelimiters(ByVal text As String, Optional ByVal leftDelimiter As String = Nothing, Optional ByVal rightDelimiter As String = Nothing) As String
        If leftDelimiter IsNot Nothing Then
            If rightDelimiter Is Nothing Then rightDelimiter = leftDelimiter
            If leftDelimiter.Length > 0 AndAlso Not text.StartsWith(leftDelimiter) Then Return text
            If rightDelimiter.Length > 0 AndAlso Not text.EndsWith(rightDelimiter) Then Return text
        End If
        If text.Length >= 2 Then text = text.Substring(1, text.Length - 2)
        Return text
    End Function

    <DebuggerStepThrough()> _
    Function FilterAmpersands(ByVal text As String) As String
        ' Removes every "&" that is not followed by another "&". So "&File" becomes "File",
        ' and "A&&B" becomes "A&B".
        Return Regex.Replace(FixNullString(text), "&(?!&)", "")
    End Function

#End Region

#Region " Type-related functions "

    '--- restituisce il valore di default per il tipo che arriva
    <DebuggerStepThrough()> _
    Function GetDefaultValue(ByVal type As Type, Optional ByVal defValue As Object = Nothing) As Object
        ' Array types skip every case and return defValue unchanged. A type that no branch
        ' recognizes also returns defValue.
        If Not type.IsArray Then
            Select Case type.Name.ToLower
                Case "integer", "long", "single", "double", "byte", "decimal", "short"
                    defValue = Convert.ChangeType(0, type)
                Case "boolean"
                    defValue = CBool(False)
                Case "date"
                    ' The literal is the OLE Automation date zero, which is the value an
                    ' uninitialized VB6 Date holds.
                    defValue = #12/30/1899#
                Case "string", "stringbuilder6"
                    defValue = ""

                Case Else
                    'type is a fixed string.
                    If type Is GetType(VB6FixedString) Then
                        'if the character count is unknown, throw an exception.
                        If defValue Is Nothing Then Throw New Exception("Unable to determine default value")

                        'return a fixed string allocated to the same size of the given value.
                        defValue = New VB6FixedString(DirectCast(defValue, VB6FixedString).Value.Length)

                        'type is interface to a fixed string.
                    ElseIf GetType(IVB6FixedString).IsAssignableFrom(type) Then
                        defValue = Activator.CreateInstance(type)

                        'type is an enumeration.
                    ElseIf type.IsEnum Then
                        ' This check must stay ahead of the UDT branch, because IsUdtType also
                        ' accepts enums declared outside System. The result is a boxed Integer
                        ' 0, not an enum value.
                        defValue = 0

                        'type is a UDT.
                    ElseIf IsUdtType(type) Then
                        ' UDTs that expose a single-Boolean constructor are built by passing
                        ' True, the same way CreateInitializeUDT builds them.
                        If IsUdtTypeRequiringInitialization(type) Then
                            defValue = type.InvokeMember(Nothing, BindingFlags.CreateInstance, Nothing, Nothing, New Object() {True})
                        Else
                            defValue = Activator.CreateInstance(type)
                        End If
                    End If
            End Select
        End If
        Return defValue
    End Function

    '--- array handling
    <DebuggerStepThrough()> _
    Function ArrayToCodeString(ByVal [array] As String()) As String
        'NOTA: convertiamo l'array in un'unica stringa unendolo con un CarriageReturn,
        '      quindi lo rendiamo "code friendly" con una Regex.Escape
        Dim value As String = String.Join(vbCr, [array])
        Return Regex.Escape(value)
    End Function

    <DebuggerStepThrough()> _
    Function CodeStringToArray(ByVal code As String) As String()
        'NOTA: svolge il compito contrario a quello della ArrayToCodeString
        Return Regex.Unescape(code).Split(ControlChars.Cr)
    End Function

#End Region

#Region " File & Folders functions "

    <DebuggerStepThrough()> _
    Function GetDllList(ByVal dirName As String, Optional ByVal searchoption As SearchOption = SearchOption.TopDirectoryOnly, Optional ByVal searchPattern As String = Nothing) As String()
        Dim resList As New List(Of String)
        ' With a three-character extension, GetFiles also returns names such as ".dllx", so
        ' IsDllFile checks the extension again.
        For Each name As String In Directory.GetFiles(dirName, "*.dll", searchoption)
            If Not IsDllFile(name) Then Continue For

            'apply filtering on file name
            If searchPattern IsNot Nothing Then
                Dim shortname As String = Path.GetFileNameWithoutExtension(name)
                If Not Regex.IsMatch(shortname, searchPattern, RegexOptions.IgnoreCase) Then Continue For
            End If

            'store only valid names
            resList.Add(name)
        Next name
        Return resList.ToArray
    End Function

#End Region

#Region " Custom Attribute functions "

    '--- recupera un attributo da un tipo.
    <DebuggerStepThrough()> _
    Function TryGetCustomAttribute(Of T As Attribute)(ByVal mi As MemberInfo, ByRef attr As T) As Boolean
        attr = GetCustomAttribute(Of T)(mi)
        Return attr IsNot Nothing
    End Function

    <DebuggerStepThrough()> _
    Function GetCustomAttribute(Of T As Attribute)(ByVal mi As MemberInfo) As T
        ' Returns Nothing when the attribute is absent.
        If Attribute.IsDefined(mi, GetType(T)) Then
            Return DirectCast(Attribute.GetCustomAttribute(mi, GetType(T)), T)
        End If
    End Function

    <DebuggerStepThrough()> _
    Function GetCustomAttribute(Of T As Attribute)(ByVal asm As [Assembly]) As T
        If Attribute.IsDefined(asm, GetType(T)) Then
            Return DirectCast(Attribute.GetCustomAttribute(asm, GetType(T)), T)
        End If
    End Function

    <DebuggerStepThrough()> _
    Function GetCustomAttribute(Of T As Attribute)(ByVal pi As ParameterInfo) As T
        If Attribute.IsDefined(pi, GetType(T)) Then
            Return DirectCast(Attribute.GetCustomAttribute(pi, GetType(T)), T)
        End If
    End Function

    '--- recupera tutti gli attributi che derivano da un tipo specifico.
    <DebuggerStepThrough()> _
    Function GetCustomAttributes(Of T As Attribute)(ByVal mi As MemberInfo) As T()
        Return DirectCast(Attribute.GetCustomAttributes(mi, GetType(T)), T())
    End Function

#End Region

#Region " VB6-Net Type Converters "

    'SINTASSI FindVB6ObjectAttribute(typeName, [type:=Nothing], [getMappingType:=Falso])
    '           Restituisce l'attributo VB6ObjectAttribute dell'oggetto VB6 che arriva e, nel parametro
    '           'type', la classe .NET che lo implementa. Se il parametro 'getMappingType' è Vero e
    '           l'attributo specifica un MappingType, 'type' riceve il tipo di mapping.
    '
    <ThreadStatic()> Dim m_VB6ObjectAttributes As Dictionary(Of Type, VB6ObjectAttribute)
    ''' <summary>
    ''' The dictionary is ThreadStatic, so each thread fills its own copy. Entries added on one
    ''' thread are invisible to other threads. It is created lazily here because a field
    ''' initializer would run on only one thread.
    ''' </summary>
    ReadOnly Property VB6ObjectAttributes() As Dictionary(Of Type, VB6ObjectAttribute)
        Get
            If m_VB6ObjectAttributes Is Nothing Then m_VB6ObjectAttributes = New Dictionary(Of Type, VB6ObjectAttribute)
            Return m_VB6ObjectAttributes
        End Get
    End Property

    ''' <summary>
    ''' Returns the first entry whose TypeName or AlternateName matches case-insensitively, in
    ''' dictionary enumeration order. When nothing matches, the ByRef type keeps its incoming
    ''' value, so callers pass Nothing and test for Nothing afterwards.
    ''' </summary>
    <DebuggerStepThrough()> _
    Function FindVB6ObjectAttribute(ByVal typeName As String, Optional ByRef type As Type = Nothing, Optional ByVal getMappingType As Boolean = False) As VB6ObjectAttribute
        For Each entry As KeyValuePair(Of Type, VB6ObjectAttribute) In VB6ObjectAttributes
            With entry.Value
                If IsAnyOf(typeName, .TypeName, .AlternateName) Then
                    type = entry.Key
                    If getMappingType AndAlso .MappingType IsNot Nothing Then
                        type = .MappingType
                    End If
                    Return entry.Value
                End If
            End With
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Resolves a VB6 type name in this order: built-in VB6 names, then picture and font names,
    ''' then VB6ObjectAttribute mappings, then ProgIDs. The first hit wins. The name is
    ''' lowercased first, so every lookup is case-insensitive.
    ''' </summary>
    <DebuggerStepThrough()> _
    Function ConvertTypeNameToNetType(ByVal typeName As String, Optional ByVal defaultResultType As Type = Nothing, Optional ByVal resolveInterfaceToClass As Boolean = False) As Type
        Dim isArray As Boolean = False
        Dim netType As Type = Nothing

        'NOTA: in VB6 le sintassi per la definizione degli array di oggetti è diversa da quella usata nel .NET Framework
        typeName = typeName.ToLower
        ' A trailing "()" marks an array. It is removed before lookup and added back with
        ' MakeArrayType, so "long()" gives Int32().
        If typeName.EndsWith("()") Then
            isArray = True
            typeName = DeleteFromEnd(typeName, 2)
        End If

        'attempt resolving using primitive types
        Select Case typeName
            Case "boolean" : netType = GetType(Boolean)
            Case "byte" : netType = GetType(Byte)
            ' VB6 Integer is 16 bits and Long is 32 bits, so "integer" maps to Int16 and
            ' "long" maps to Int32.
            Case "integer" : netType = GetType(Int16)
            Case "long" : netType = GetType(Int32)
            Case "single" : netType = GetType(Single)
            Case "double" : netType = GetType(Double)
            Case "date" : netType = GetType(Date)
            Case "currency" : netType = GetType(Decimal)
            Case "string" : netType = GetType(String)
            Case "object", "variant" : netType = GetType(Object)
            Case "ole_color" : netType = GetType(Color)
            Case "ole_tristate" : netType = GetType(Integer)
            Case "ole_optexclusive" : netType = GetType(Boolean)
                'NOTA: non definiamo un tipo .NET per gli OLE_HANDLE, che invece traduciamo correttamente
        End Select

        'attempt resolving using unsupported .NET Framework types which are supported as COM objects
        If netType Is Nothing Then
            If IsPictureTypeName(typeName) Then
                netType = GetType(Image)
            ElseIf IsFontTypeName(typeName) Then
                netType = GetType(Font)
            End If
        End If

        'shortcut to attempt mapping type names into .NET types
        If netType Is Nothing Then FindVB6ObjectAttribute(typeName, netType, True)

        'attempt mapping the type name to a ProgID
        If netType Is Nothing Then VB6Utils.TypesWithProgID.TryGetValue(typeName, netType)

        ' Only a resolved name becomes an array. When nothing matches, defaultResultType is
        ' returned exactly as given, even for "x()".
        If netType IsNot Nothing Then
            If isArray Then
                netType = netType.MakeArrayType()
            End If
        End If

        'reset to the default type if needed
        If netType Is Nothing Then netType = defaultResultType

        ' Interface-to-class substitution happens only when requested, only when the interface
        ' carries UseClassSuffix, and only when a type named with the "Class" suffix exists in
        ' the same assembly. Otherwise the interface itself is returned.
        If netType IsNot Nothing AndAlso netType.IsInterface Then
            'if requested and the 'UseClassSuffix' attribute is specified, set the result to the type having
            'the suffix "Class". This should be enough to resolve class names as "IEnumerator", etc.
            If resolveInterfaceToClass Then
                Dim asa As VB6AnnotationAttribute = GetCustomAttribute(Of VB6AnnotationAttribute)(netType)
                If asa IsNot Nothing AndAlso asa.UseClassSuffix Then
                    Dim ntClass As Type = netType.Assembly.GetType(netType.FullName & "Class")
                    If ntClass IsNot Nothing Then netType = ntClass
                End If
            End If
        End If
        Return netType
    End Function

    <DebuggerStepThrough()> _
    Function IsPictureTypeName(ByVal text As String) As Boolean
        'NOTA: aggiungiamo anche la parola 'Picture' perché confligge con il namespace
        Return Regex.IsMatch(text, "^(stdole\.)?(StdPicture|Picture|IPicture|PictureDisp|IPictureDisp|Image|Bitmap)$", RegexOptions.IgnoreCase)
    End Function

    <DebuggerStepThrough()> _
    Function IsFontTypeName(ByVal text As String) As Boolean
        Return Regex.IsMatch(text, "^(stdole\.)?(StdFont|Font|IFont)$", RegexOptions.IgnoreCase)
    End Function

#End Region

#Region " Missing functions from .NET Framework "

    '--- controlla se un file è una DLL
    <DebuggerStepThrough()> _
    Function IsDllFile(ByVal fileName As String) As Boolean
        Return fileName.ToLower.EndsWith(".dll")
    End Function

#End Region

#Region " Reflection functions "

    '--- restituisce il valore di una proprietà
    <DebuggerStepThrough()> _
    Function GetProperty(ByVal obj As Object, ByVal propertyName As String, Optional ByVal defaultValue As Object = Nothing) As Object
        If obj Is Nothing Then Return defaultValue
        Try
            Dim pi As PropertyInfo = obj.GetType().GetProperty(propertyName)
            If pi Is Nothing Then Return defaultValue
            Return pi.GetValue(obj, Nothing)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    '--- modifica il valore di una proprietà, restituisce VERO se l'assegnamento ha successo
    <DebuggerStepThrough()> _
    Function SetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal val As Object) As Boolean
        If obj Is Nothing Then Return False
        ' Any failure, whether a failed conversion, a read-only property or a setter
        ' exception, is reported as False instead of being thrown.
        Try
            '(cerchiamo la proprietà risalendo la gerarchia dei tipi, un livello alla volta,
            ' così che una proprietà ridefinita in una classe derivata non causi un'ambiguità)
            Dim pi As PropertyInfo = Nothing
            Dim t As Type = obj.GetType
            ' DeclaredOnly restricts each step to a single type. The most derived declaration
            ' is therefore found first, and a property redeclared in a derived class cannot
            ' raise an ambiguous-match error.
            While pi Is Nothing AndAlso t IsNot Nothing
                pi = t.GetProperty(propertyName, BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
                t = t.BaseType
            End While
            If pi Is Nothing Then Return False

            'converte i valori in modo compatibile col tipo che si aspetta la proprietà
            If pi.PropertyType Is GetType(Boolean) Then
                ' Booleans go through CBool and enums through CInt, because Convert.ChangeType
                ' cannot target an enum type.
                val = CBool(val)
            ElseIf pi.PropertyType.IsEnum Then
                val = CInt(val)
            ElseIf GetType(IConvertible).IsAssignableFrom(pi.PropertyType) Then
                val = Convert.ChangeType(val, pi.PropertyType)
            End If

            pi.SetValue(obj, val, Nothing)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    <DebuggerStepThrough()> _
    Function InvokeMethod(ByVal obj As Object, ByVal methodName As String, ByVal ParamArray args() As Object) As Object
        ' obj must not be Nothing. An exception thrown inside the invoked method arrives
        ' wrapped in a TargetInvocationException.
        Return obj.GetType().InvokeMember(methodName, BindingFlags.InvokeMethod, Nothing, obj, args)
    End Function

    '--- determina se un valore è di tipo elementare oppure no
    <DebuggerStepThrough()> _
    Function IsPrimitiveType(ByVal value As Object) As Boolean
        'NOTA: consideriamo come elementari anche le stringhe
        If value IsNot Nothing Then
            If TypeOf value Is String Then
            ElseIf value.GetType.IsPrimitive Then
            Else
                Return False
            End If
        End If
        Return True
    End Function

    <DebuggerStepThrough()> _
    Function GetAssemblyTypes(ByVal asm As [Assembly], Optional ByVal includePrivateTypes As Boolean = False) As Type()
        DebugHelpers.Trace(TraceLevel.Warning, "Parsing types in assembly '{0}'", asm.Location)
        Try
            If includePrivateTypes Then
                Return asm.GetTypes
            Else
                Return asm.GetExportedTypes
            End If
        Catch ex As Exception
            DebugHelpers.Trace(TraceLevel.Warning, "{2} while extracting types from assembly '{0}' :{1}", asm.FullName, ex.Message, ex.GetType.Name)

            'display some more info (if available) on the exception caught
            If TypeOf ex Is ReflectionTypeLoadException Then
                For Each ex2 As Exception In DirectCast(ex, ReflectionTypeLoadException).LoaderExceptions
                    DebugHelpers.Trace(TraceLevel.Warning, "  {0}", ex2.Message)
                Next
            End If

            Return New Type() {}
        End Try
    End Function

#End Region

#Region " Conversion functions "

    <DebuggerStepThrough()> _
    Function ToInteger(ByVal value As UInteger) As Integer
        ' Reinterprets the bits instead of converting the value, so 4294967295 gives -1 where
        ' CInt would overflow.
        Return BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
    End Function

    <DebuggerStepThrough()> _
    Function ToDegrees(ByVal radians As Double) As Single
        ' For example, Math.PI radians gives 180.
        Return CSng(radians * 180 / Math.PI)
    End Function

#End Region

#Region " Memory and Disposal functions "

    '--- VB-like disposal for an object
    <DebuggerStepThrough()> _
    Sub DisposeClear(Of T As IDisposable)(ByRef obj As T)
        ' Exceptions from Dispose are swallowed. When Dispose throws, obj is not set to
        ' Nothing.
        Try
            If obj IsNot Nothing Then obj.Dispose()
            obj = Nothing
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Image functions "

    '--- restituisce il formato dell'immagine in base alla struttura del file
    <DebuggerStepThrough()> _
    Function GetImageFormat(ByVal bytes As Byte()) As ImgFormat
        ' "BM" at the start marks a bitmap. Otherwise the byte at offset 2 is the low byte of
        ' the ICO/CUR header type field: 1 means icon and 2 means cursor.
        If bytes Is Nothing OrElse bytes.Length < 3 Then Return DorteTia.VB6Library.ImgFormat.UnknownFormat
        If bytes(0) = System.Text.Encoding.Default.GetBytes("B")(0) AndAlso _
            bytes(1) = System.Text.Encoding.Default.GetBytes("M")(0) Then Return DorteTia.VB6Library.ImgFormat.BmpFormat
        If bytes(2) = 1 Then Return DorteTia.VB6Library.ImgFormat.IconFormat
        If bytes(2) = 2 Then Return DorteTia.VB6Library.ImgFormat.CursorFormat
        Return DorteTia.VB6Library.ImgFormat.UnknownFormat
    End Function

#End Region

#Region " Runtime support functions "

    <DebuggerStepThrough()> _
    Function IsFixedStringType(ByVal type As Type) As Boolean
        Return GetType(IVB6FixedString).IsAssignableFrom(type)
    End Function

    <DebuggerStepThrough()> _
    Function IsUdtType(ByVal type As Type) As Boolean
        ' A UDT here is any non-primitive value type whose full name does not start with
        ' "System.". This excludes Decimal and DateTime, but user-declared enums are included.
        If Not type.IsValueType OrElse type.IsPrimitive OrElse type.FullName.StartsWith("System.") Then Return False
        Return True
    End Function

    <DebuggerStepThrough()> _
    Function IsUdtTypeRequiringGetPut(ByVal type As Type) As Boolean
        Return GetType(IVB6FileGetPut).IsAssignableFrom(type)
    End Function

    ''' <summary>
    ''' This argument array is shared by every call, so its contents must not be changed.
    ''' </summary>
    Private udtConstructorArgs() As Object = {True}
    <DebuggerStepThrough()> _
    Function IsUdtTypeRequiringInitialization(ByVal type As Type) As Boolean
        If IsUdtType(type) Then
            ' Initialization is required when the UDT declares a constructor taking a single
            ' Boolean.
            Return type.GetConstructor(New Type() {GetType(Boolean)}) IsNot Nothing
        End If
        Return False
    End Function

    <DebuggerStepThrough()> _
    Sub CreateInitializeUDT(Of T)(ByRef udt As T, ByVal requiresInitialization As Boolean)
        If requiresInitialization Then
            udt = Activator.CreateInstance(GetType(T), _
                BindingFlags.CreateInstance, _
                Nothing, udtConstructorArgs, Nothing)
        Else
            udt = Activator.CreateInstance(GetType(T), _
                BindingFlags.CreateInstance, _
                Nothing, Nothing, Nothing)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Anchored and case-insensitive; the namespace prefix is optional.
    ''' </summary>
    Dim rePowerPack As New Regex("^(DorteTia\.VBPowerPack2?\.)?(VB6LinePP|VB6ShapePP|VB6ShapeOvalPP|VB6CommonDialogPP|VB6PrinterPP|VB6PrintersPP|VB6WinsockPP)$", RegexOptions.Compiled Or RegexOptions.IgnoreCase)

    '--- controlla se un tipo è incluso in una PowerPack2
    <DebuggerStepThrough()> _
    Function IsDefinedInCAPowerPack(ByVal typeName As String) As Boolean
        Return rePowerPack.IsMatch(typeName)
    End Function

    '--- controlla se un tipo è un livello di contenimento per le shapes incluse nell'Add-in PowerPack
    <DebuggerStepThrough()> _
    Function IsPPShapeContainer(ByVal ctrl As Object) As Boolean
        ' The control must be a UserControl and also have exactly this full type name.
        If Not TypeOf ctrl Is UserControl OrElse ctrl.GetType().FullName <> "Microsoft.VisualBasic.PowerPacks.ShapeContainer" Then Return False
        Return True
    End Function

    <DebuggerStepThrough()> _
    Function IsSpecialCSharpClassName(ByVal className As String) As Boolean
        'NOTA: controlla se il nome della classe è un nome speciale C#
        Return IsAnyOf(className, "Program", "Settings", "Resources")
    End Function

End Module
