' Shared helper routines for an ADO-style data layer built on ADO.NET. They edit
' semicolon-separated name=value strings, read and write object properties by reflection, check
' ADO enum arguments, and translate between ADO data type codes, .NET types, DbType and provider
' type codes. Per-thread regular expressions, built lazily, drive the SQL text helpers: these
' detect statement kinds, splice filters and sort keys into SELECT text, find ? placeholders, and
' split or tokenize statements. Values bound for the database pass through ConvertToDatabaseValue,
' which replaces VB6 Null and Empty and then unwraps VB6 wrappers through GetRealValue. Data
' adapters and command builders are created for ODBC objects; any other kind goes to
' ADOException.UnsupportedLibraryKind.
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports DorteTia.VB6Library

Partial Module ADOHelpers
  ''' <summary>
  ''' Matches text made only of word characters. EmbedInSquareBrackets uses it to decide whether a
  ''' name can stay unbracketed. It is one shared instance rather than per-thread, because matching
  ''' on a Regex instance is thread-safe.
  ''' </summary>
  Private reIdentifier As New Regex("^\w+$")

  ''' <summary>
  ''' Turns Nothing into an empty string, so callers can use string members on the result without
  ''' checking for Nothing first.
  ''' </summary>
  Public Function FixNullString(value As String) As String
    If value Is Nothing Then value = ""
    Return value
  End Function

  ''' <summary>
  ''' Unwraps VB6 variant and array wrappers first. Anything that is not a String afterwards goes to
  ''' WrongArgument, and that includes a value that is Nothing after unwrapping. So, unlike the
  ''' String overload, a Nothing here is not turned into "".
  ''' </summary>
  Public Function FixNullString(value As Object) As String
    value = GetRealValue(value)
    If Not TypeOf value Is String Then ADOException.WrongArgument()
    Return FixNullString(DirectCast(value, String))
  End Function

  ''' <summary>
  ''' The third argument of String.Compare makes the comparison case-insensitive, so "WHERE" matches
  ''' "where". An empty values list always gives False.
  ''' </summary>
  Public Function IsAnyOf(search$, ParamArray values() As String) As Boolean
    For i = 0 To values.Length - 1
      If 0 = String.Compare(search, values(i), True) Then Return True
    Next i
    Return False
  End Function

  ''' <summary>
  ''' Strips exactly one outer pair, and only when both ends are present: "[Order Date]" becomes
  ''' "Order Date", while "[Order" comes back unchanged.
  ''' </summary>
  Public Function DropSquareBrackets(text$) As String
    If text.StartsWith("[") AndAlso text.EndsWith("]") Then
      text = text.Substring(1, text.Length - 2)
    End If
    Return text
  End Function

  ''' <summary>
  ''' Brackets are checked before double quotes, and only one layer is removed: "[\"a\"]" becomes
  ''' "\"a\"", not "a".
  ''' </summary>
  Public Function DropSquareBracketsAndQuotes$(text$)
    If text.StartsWith("[") AndAlso text.EndsWith("]") Then
      text = text.Substring(1, text.Length - 2)
    ElseIf text.StartsWith("""") AndAlso text.EndsWith("""") Then
      text = text.Substring(1, text.Length - 2)
    End If
    Return text
  End Function

  ''' <summary>
  ''' Names made only of word characters are returned as they are. Anything else, including text
  ''' with spaces and the empty string, is wrapped: "Order Date" becomes "[Order Date]", and ""
  ''' becomes "[]".
  ''' </summary>
  Public Function EmbedInSquareBrackets$(text$)
    If reIdentifier.IsMatch(text) Then Return text
    Return "[" & text & "]"
  End Function

  ''' <summary>
  ''' Type.GetProperty with no binding flags finds public instance or static properties by exact
  ''' name. Every failure returns defaultValue instead of throwing: a missing property, an ambiguous
  ''' match, a getter that throws, and an indexed property called without index arguments.
  ''' </summary>
  Public Function GetProperty(obj As Object, propertyName$, Optional defaultValue As Object = Nothing) As Object
    If obj Is Nothing Then Return defaultValue
    Try
      Dim prop = obj.GetType.GetProperty(propertyName)
      If prop Is Nothing Then Return defaultValue
      Return prop.GetValue(obj, Nothing)
    Catch ex As Exception
      Return defaultValue
    End Try
  End Function

  ''' <summary>
  ''' Returns True only after the value has been assigned. Every failure, including a failed
  ''' conversion or a setter that throws, gives False.
  ''' </summary>
  Public Function SetProperty(obj As Object, propertyName$, val As Object) As Boolean
    If obj Is Nothing Then Return False
    Try
      Dim prop As PropertyInfo = Nothing
      Dim t = obj.GetType
      ' The lookup walks from the runtime type toward Object, one level at a time, using
      ' DeclaredOnly. The most derived declaration therefore wins. A single hierarchy-wide
      ' GetProperty would raise AmbiguousMatchException when a derived class redeclares a base
      ' property with the same name.
      Do While prop Is Nothing AndAlso t IsNot Nothing
        prop = t.GetProperty(propertyName, BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
        t = t.BaseType
      Loop
      If prop Is Nothing Then Return False
      ' The order of these tests matters. Boolean and enum types also implement IConvertible, so
      ' they must be caught first. CBool accepts "1" or 5 as True where Convert.ChangeType would
      ' reject "1", and Convert.ChangeType cannot target an enum type. For any other IConvertible
      ' type, a value such as "42" is converted to the property's type, such as Int32.
      If prop.PropertyType Is GetType(Boolean) Then
        val = CBool(val)
      ElseIf prop.PropertyType.IsEnum Then
        val = CInt(val)
      ElseIf GetType(IConvertible).IsAssignableFrom(prop.PropertyType) Then
        val = Convert.ChangeType(val, prop.PropertyType)
      End If
      prop.SetValue(obj, val, Nothing)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' "{n}" becomes a CRLF before formatting, so "SELECT *{n}FROM {0}" with "T" gives two lines
  ''' ending in "FROM T". Literal braces in the SQL must be doubled, as String.Format requires.
  ''' </summary>
  Friend Function FormatSql(text$, ParamArray args() As Object) As String
    text = text.Replace("{n}", vbCrLf)
    Return String.Format(text, args)
  End Function

  ''' <summary>
  ''' A relative name is resolved against the current directory at the moment of the call. A rooted
  ''' path is returned unchanged and is not normalized.
  ''' </summary>
  Public Function GetAbsolutePath(fileName$) As String
    If Not Path.IsPathRooted(fileName) Then
      fileName = Path.Combine(Environment.CurrentDirectory, fileName)
    End If
    Return fileName
  End Function

  ''' <summary>
  ''' Parses text in "name=value;" form. The name is inserted into the pattern without escaping, so
  ''' regex metacharacters in it change the match. The lookbehind only accepts a name at the start
  ''' of the text or right after a semicolon. A value is either a double-quoted run, returned with
  ''' its quotes so it may hold semicolons, or the shortest text up to the next semicolon or the
  ''' end, with trailing spaces dropped. For "DSN=X; UID = u1 ;", "uid" gives "u1".
  ''' </summary>
  Public Function GetAttribute$(text$, name$, Optional alternateName$ = Nothing)
    Dim reName = "(?<=^|;)\s*" & name & "\s*=\s*(?<value>("".*?""|.+?))\s*(;|$)"
    Dim m = Regex.Match(text, reName, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    If m.Success Then Return m.Groups("value").Value
    ' The alternate name is tried only when the primary name is absent. The recursive call passes
    ' Nothing, so the chain stops after one fallback.
    If Not String.IsNullOrEmpty(alternateName) Then Return GetAttribute(text, alternateName, Nothing)
    Return Nothing
  End Function

  ''' <summary>
  ''' attributeValue is written only on success and keeps its old value otherwise. A True result
  ''' therefore always means the attribute was found.
  ''' </summary>
  Public Function TryGetAttribute(ByRef attributeValue$, text$, name$, Optional alternateName$ = Nothing) As Boolean
    Dim value$ = GetAttribute(text, name, alternateName)
    If value IsNot Nothing Then
      attributeValue = value
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Removes the whole entry together with its trailing semicolon: clearing "B" in "A=1;B=2;C=3"
  ''' leaves "A=1;C=3". The named group is empty here and only keeps the pattern shaped like the one
  ''' in GetAttribute.
  ''' </summary>
  Public Sub ClearAttribute(ByRef text$, name$)
    Dim reName = "(?<=^|;)\s*" & name & "\s*=\s*(?<value>)("".*?""|.+?)\s*(;|$)"
    text = Regex.Replace(text, reName, "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
  End Sub

  ''' <summary>
  ''' objValue must not be Nothing, because its ToString is called without a check. The result is
  ''' both written back through text and returned.
  ''' </summary>
  Public Function SetAttribute$(ByRef text$, name$, objValue As Object)
    Dim value = objValue.ToString
    ' An empty value produces an empty replacement, so setting a name to "" deletes its existing
    ' entry and adds nothing when the name is absent.
    Dim newNv = CStr(IIf(value.Length > 0, name & "=" & value & ";", ""))

    ' Leading spaces sit inside the lookbehind here, so they survive a replacement. The end group
    ' consumes the semicolon that newNv supplies again: setting A to 5 in "A=1;B=2" gives
    ' "A=5;B=2", and in "A=1" it gives "A=5;".
    Dim reName = "(?<=(^|;)\s*)" & name & "\s*=\s*.+?\s*(?<end>;|$)"
    Dim m = Regex.Match(text, reName, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    If m.Success Then
      text = Regex.Replace(text, reName, newNv, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    Else
      If value.Length > 0 Then
        ' A separator is added before appending when the text does not already end with one:
        ' setting B to 2 on "A=1" gives "A=1;B=2;".
        If Not text.EndsWith(";") Then text &= ";"
        text &= name & "=" & value & ";"
      End If
    End If
    Return text
  End Function

  ''' <summary>
  ''' Returns a flag word made by ORing the type's bits into currValue. Bits already in currValue
  ''' are kept and never cleared. 20 is 4 Or 16 and 132 is 4 Or 128, so every listed type except
  ''' adVarChar and adVarWChar adds the 4 bit. For example, adInteger with currValue 32 gives 52.
  ''' Types that are not listed, such as adEmpty, go to WrongArgument.
  ''' </summary>
  Friend Function EvalStandaloneFieldAttributes(type As ADODataTypeEnum, Optional currValue% = 0) As Integer
    Dim fieldAttributes As Integer = 0
    Select Case type
      Case ADODataTypeEnum.adBigInt, ADODataTypeEnum.adBoolean, ADODataTypeEnum.adBinary, ADODataTypeEnum.adChar,
           ADODataTypeEnum.adCurrency, ADODataTypeEnum.adDate, ADODataTypeEnum.adDBDate, ADODataTypeEnum.adDBTime,
           ADODataTypeEnum.adDBTimeStamp, ADODataTypeEnum.adDecimal, ADODataTypeEnum.adDouble, ADODataTypeEnum.adError,
           ADODataTypeEnum.adFileTime, ADODataTypeEnum.adGUID, ADODataTypeEnum.adIDispatch, ADODataTypeEnum.adInteger,
           ADODataTypeEnum.adIUnknown, ADODataTypeEnum.adNumeric, ADODataTypeEnum.adSingle, ADODataTypeEnum.adSmallInt,
           ADODataTypeEnum.adTinyInt, ADODataTypeEnum.adUnsignedBigInt, ADODataTypeEnum.adUnsignedInt,
           ADODataTypeEnum.adUnsignedSmallInt, ADODataTypeEnum.adUnsignedTinyInt, ADODataTypeEnum.adVarNumeric,
           ADODataTypeEnum.adVariant, ADODataTypeEnum.adWChar
        fieldAttributes = 20

      Case ADODataTypeEnum.adBSTR, ADODataTypeEnum.adLongVarBinary, ADODataTypeEnum.adLongVarChar, ADODataTypeEnum.adLongVarWChar
        fieldAttributes = 132

      Case ADODataTypeEnum.adVarBinary
        fieldAttributes = 4

      Case ADODataTypeEnum.adVarChar, ADODataTypeEnum.adVarWChar
        fieldAttributes = 0

      Case Else
        ADOException.WrongArgument()
    End Select
    Return currValue Or fieldAttributes
  End Function

  ''' <summary>
  ''' Zero is accepted; only negative values are rejected.
  ''' </summary>
  Public Sub CheckNonNegative(value%)
    If value < 0 Then ADOException.WrongArgument()
  End Sub

  ''' <summary>
  ''' Enum.IsDefined checks against the value's runtime enum type, so a combination of flags that is
  ''' not itself a declared member is rejected. A declared value is also rejected when it appears in
  ''' invalidValues, which Array.IndexOf compares with Equals. An empty invalidValues list rejects
  ''' nothing extra.
  ''' </summary>
  Public Sub CheckEnumValue(Of T)(value As T, ParamArray invalidValues As T())
    If Not [Enum].IsDefined(value.GetType, value) Then
      ADOException.WrongArgument()
    ElseIf Array.IndexOf(invalidValues, value) >= 0 Then
      ADOException.WrongArgument()
    End If
  End Sub

  ''' <summary>
  ''' Validates the three settings and normalizes them in place through ByRef. A client-side
  ''' location is forced to a static cursor, and pessimistic locking there becomes batch optimistic.
  ''' </summary>
  Public Sub CheckCursorType(
    adoConn As ADOConnection, ByRef cursorType As ADOCursorTypeEnum, ByRef cursorLocation As ADOCursorLocationEnum,
    ByRef lockType As ADOLockTypeEnum)

    CheckEnumValue(cursorType)
    CheckEnumValue(lockType)
    CheckEnumValue(cursorLocation)

    If cursorLocation = ADOCursorLocationEnum.adUseClient Then
      cursorType = ADOCursorTypeEnum.adOpenStatic
      If lockType = ADOLockTypeEnum.adLockPessimistic Then lockType = ADOLockTypeEnum.adLockBatchOptimistic
    End If
    ' AndAlso binds tighter than OrElse, and the last clause accepts any server-side cursor type.
    ' After the normalization above, client-side is always static. So only a cursor location other
    ' than adUseServer or adUseClient reaches UnsupportedMember.
    If cursorType = ADOCursorTypeEnum.adOpenForwardOnly AndAlso cursorLocation = ADOCursorLocationEnum.adUseServer OrElse
       cursorType = ADOCursorTypeEnum.adOpenStatic AndAlso cursorLocation = ADOCursorLocationEnum.adUseClient OrElse
       cursorLocation = ADOCursorLocationEnum.adUseServer Then
      ' OK
    Else
      ADOException.UnsupportedMember("Unsupported CursorType value")
    End If
  End Sub

  ''' <summary>
  ''' The kinds are compared only when both elements are present, so passing Nothing for either one
  ''' skips the check.
  ''' </summary>
  Public Sub CheckLibraryKind(
    element1 As ADOElementBase, element2 As ADOElementBase, Optional errorMessage$ = "LibraryKind property mismatch")
    If element1 IsNot Nothing AndAlso element2 IsNot Nothing AndAlso element1.LibraryKind <> element2.LibraryKind Then _
      Throw New ArgumentException(errorMessage)
  End Sub

  Public Sub CheckLibraryKindValue(value As ADOLibraryKind)
  End Sub

  ''' <summary>
  ''' adEmpty yields Nothing, while every unlisted code yields Object, so callers must handle a
  ''' Nothing result. adTinyInt is treated as signed (SByte), and adUnsignedTinyInt as Byte.
  ''' </summary>
  Public Function NetTypeFromAdoFieldType(value As ADODataTypeEnum) As Type
    Dim dotNetType As Type = Nothing
    Select Case value
      Case ADODataTypeEnum.adEmpty
        dotNetType = Nothing
      Case ADODataTypeEnum.adSmallInt
        dotNetType = GetType(Int16)
      Case ADODataTypeEnum.adInteger
        dotNetType = GetType(Int32)
      Case ADODataTypeEnum.adSingle
        dotNetType = GetType(Single)
      Case ADODataTypeEnum.adDouble
        dotNetType = GetType(Double)
      Case ADODataTypeEnum.adCurrency
        dotNetType = GetType(Decimal)
      Case ADODataTypeEnum.adDate
        dotNetType = GetType(DateTime)
      Case ADODataTypeEnum.adBSTR
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adIDispatch
        dotNetType = GetType(Object)
      Case ADODataTypeEnum.adError
        dotNetType = GetType(Exception)
      Case ADODataTypeEnum.adBoolean
        dotNetType = GetType(Boolean)
      Case ADODataTypeEnum.adVariant
        dotNetType = GetType(Object)
      Case ADODataTypeEnum.adIUnknown
        dotNetType = GetType(Object)
      Case ADODataTypeEnum.adDecimal
        dotNetType = GetType(Decimal)
      Case ADODataTypeEnum.adTinyInt
        dotNetType = GetType(SByte)
      Case ADODataTypeEnum.adUnsignedTinyInt
        dotNetType = GetType(Byte)
      Case ADODataTypeEnum.adUnsignedSmallInt
        dotNetType = GetType(UInt16)
      Case ADODataTypeEnum.adUnsignedInt
        dotNetType = GetType(UInt32)
      Case ADODataTypeEnum.adBigInt
        dotNetType = GetType(Int64)
      Case ADODataTypeEnum.adUnsignedBigInt
        dotNetType = GetType(UInt64)
      Case ADODataTypeEnum.adGUID
        dotNetType = GetType(Guid)
      Case ADODataTypeEnum.adBinary
        dotNetType = GetType(Byte())
      Case ADODataTypeEnum.adChar
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adWChar
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adNumeric
        dotNetType = GetType(Decimal)
      Case ADODataTypeEnum.adUserDefined
        dotNetType = GetType(Object)
      Case ADODataTypeEnum.adFileTime
        dotNetType = GetType(DateTime)
      Case ADODataTypeEnum.adDBDate
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adDBTime
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adDBTimeStamp
        dotNetType = GetType(DateTime)
      Case ADODataTypeEnum.adChapter
        dotNetType = GetType(Object)
      Case ADODataTypeEnum.adVarNumeric
        dotNetType = GetType(Decimal)
      Case ADODataTypeEnum.adVarChar
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adLongVarChar
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adVarWChar
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adLongVarWChar
        dotNetType = GetType(String)
      Case ADODataTypeEnum.adVarBinary
        dotNetType = GetType(Byte())
      Case ADODataTypeEnum.adLongVarBinary
        dotNetType = GetType(Byte())
      Case Else
        dotNetType = GetType(Object)
    End Select
    Return dotNetType
  End Function

  ''' <summary>
  ''' Single-byte character codes (adChar, adVarChar, adLongVarChar) map to AnsiString. The wide
  ''' codes and adBSTR map to String. adEmpty and any unlisted code map to DbType.Object.
  ''' </summary>
  Public Function FromAdoFieldType(value As ADODataTypeEnum) As DbType
    Dim dbType As DbType
    Select Case value
      Case ADODataTypeEnum.adEmpty
        dbType = DbType.Object
      Case ADODataTypeEnum.adSmallInt
        dbType = DbType.Int16
      Case ADODataTypeEnum.adInteger
        dbType = DbType.Int32
      Case ADODataTypeEnum.adSingle
        dbType = DbType.Single
      Case ADODataTypeEnum.adDouble
        dbType = DbType.Double
      Case ADODataTypeEnum.adCurrency
        dbType = DbType.Currency
      Case ADODataTypeEnum.adDate
        dbType = DbType.Date
      Case ADODataTypeEnum.adBSTR
        dbType = DbType.String
      Case ADODataTypeEnum.adIDispatch
        dbType = DbType.Object
      Case ADODataTypeEnum.adError
        dbType = DbType.Object
      Case ADODataTypeEnum.adBoolean
        dbType = DbType.Boolean
      Case ADODataTypeEnum.adVariant
        dbType = DbType.Object
      Case ADODataTypeEnum.adIUnknown
        dbType = DbType.Object
      Case ADODataTypeEnum.adDecimal
        dbType = DbType.Decimal
      Case ADODataTypeEnum.adTinyInt
        dbType = DbType.SByte
      Case ADODataTypeEnum.adUnsignedTinyInt
        dbType = DbType.Byte
      Case ADODataTypeEnum.adUnsignedSmallInt
        dbType = DbType.UInt16
      Case ADODataTypeEnum.adUnsignedInt
        dbType = DbType.UInt32
      Case ADODataTypeEnum.adBigInt
        dbType = DbType.Int64
      Case ADODataTypeEnum.adUnsignedBigInt
        dbType = DbType.UInt64
      Case ADODataTypeEnum.adGUID
        dbType = DbType.Guid
      Case ADODataTypeEnum.adBinary
        dbType = DbType.Binary
      Case ADODataTypeEnum.adChar
        dbType = DbType.AnsiString
      Case ADODataTypeEnum.adWChar
        dbType = DbType.String
      Case ADODataTypeEnum.adNumeric
        dbType = DbType.Decimal
      Case ADODataTypeEnum.adUserDefined
        dbType = DbType.Object
      Case ADODataTypeEnum.adDBDate
        dbType = DbType.Date
      Case ADODataTypeEnum.adDBTime
        dbType = DbType.Time
      Case ADODataTypeEnum.adDBTimeStamp
        dbType = DbType.DateTime
      Case ADODataTypeEnum.adChapter
        dbType = DbType.Object
      Case ADODataTypeEnum.adVarNumeric
        dbType = DbType.Decimal
      Case ADODataTypeEnum.adVarChar
        dbType = DbType.AnsiString
      Case ADODataTypeEnum.adLongVarChar
        dbType = DbType.AnsiString
      Case ADODataTypeEnum.adVarWChar
        dbType = DbType.String
      Case ADODataTypeEnum.adLongVarWChar
        dbType = DbType.String
      Case ADODataTypeEnum.adVarBinary
        dbType = DbType.Binary
      Case ADODataTypeEnum.adLongVarBinary
        dbType = DbType.Binary
      Case Else
        dbType = DbType.Object
    End Select
    Return dbType
  End Function

  ''' <summary>
  ''' How value is read depends on libraryKind. For OleDb it is already an ADO type code and is cast
  ''' without any check. For SqlClient it is a SqlDbType, and for Odbc it is an OdbcType. Any other
  ''' kind gives adEmpty. fieldSize is used only in the SqlClient branch.
  ''' </summary>
  Friend Function FromProviderDataType(value%, libraryKind As ADOLibraryKind, fieldSize%, Optional conn As ADOConnection = Nothing) As ADODataTypeEnum
    If libraryKind = ADOLibraryKind.OleDb Then
      Return CType(value, ADODataTypeEnum)

    ElseIf libraryKind = ADOLibraryKind.SqlClient Then
      ' Date, DateTime2, DateTimeOffset and Time come back as adVarWChar, so callers see those
      ' columns as wide strings. DateTime and SmallDateTime map to adDBTimeStamp.
      Dim type As ADODataTypeEnum
      Select Case CType(value, System.Data.SqlDbType)
        Case SqlDbType.BigInt
          type = ADODataTypeEnum.adBigInt
        Case SqlDbType.Binary
          type = ADODataTypeEnum.adVarBinary
        Case SqlDbType.Bit
          type = ADODataTypeEnum.adBoolean
        Case SqlDbType.Char
          type = ADODataTypeEnum.adVarChar
        Case SqlDbType.Date
          type = ADODataTypeEnum.adVarWChar
        Case SqlDbType.DateTime
          type = ADODataTypeEnum.adDBTimeStamp
        Case SqlDbType.DateTime2
          type = ADODataTypeEnum.adVarWChar
        Case SqlDbType.DateTimeOffset
          type = ADODataTypeEnum.adVarWChar
        Case SqlDbType.Decimal
          type = ADODataTypeEnum.adNumeric
        Case SqlDbType.Float
          type = ADODataTypeEnum.adDouble
        Case SqlDbType.Image
          type = ADODataTypeEnum.adLongVarBinary
        Case SqlDbType.Int
          type = ADODataTypeEnum.adInteger
        Case SqlDbType.Money
          type = ADODataTypeEnum.adCurrency
        Case SqlDbType.NChar
          type = ADODataTypeEnum.adVarWChar
        Case SqlDbType.NText
          type = ADODataTypeEnum.adLongVarWChar
        Case SqlDbType.NVarChar
          type = ADODataTypeEnum.adVarWChar
        Case SqlDbType.Real
          type = ADODataTypeEnum.adSingle
        Case SqlDbType.SmallDateTime
          type = ADODataTypeEnum.adDBTimeStamp
        Case SqlDbType.SmallInt
          type = ADODataTypeEnum.adSmallInt
        Case SqlDbType.SmallMoney
          type = ADODataTypeEnum.adCurrency
        Case SqlDbType.Structured
          type = ADODataTypeEnum.adEmpty
        Case SqlDbType.Text
          type = ADODataTypeEnum.adLongVarChar
        Case SqlDbType.Time
          type = ADODataTypeEnum.adVarWChar
        Case SqlDbType.Timestamp
          type = ADODataTypeEnum.adVarBinary
        Case SqlDbType.TinyInt
          type = ADODataTypeEnum.adUnsignedTinyInt
        Case SqlDbType.Udt
          type = ADODataTypeEnum.adVarBinary
        Case SqlDbType.UniqueIdentifier
          type = ADODataTypeEnum.adGUID
        Case SqlDbType.VarBinary
          type = ADODataTypeEnum.adVarBinary
        Case SqlDbType.VarChar
          type = ADODataTypeEnum.adVarChar
        Case SqlDbType.Variant
          type = ADODataTypeEnum.adVariant
        Case SqlDbType.Xml
          type = ADODataTypeEnum.adLongVarWChar
        Case Else
          type = ADODataTypeEnum.adEmpty
      End Select
      ' A field size of Integer.MaxValue marks a column without a fixed length. Each of the three
      ' variable-length codes is moved to the enum member one value higher, so this mapping
      ' depends on the order of the members in ADODataTypeEnum.
      If fieldSize = Integer.MaxValue Then
        Select Case type
          Case ADODataTypeEnum.adVarChar, ADODataTypeEnum.adVarWChar, ADODataTypeEnum.adVarBinary
            type += 1
        End Select
      End If
      Return type

    ElseIf libraryKind = ADOLibraryKind.Odbc Then
      Select Case CType(value, OdbcType)
        Case OdbcType.BigInt
          Return ADODataTypeEnum.adBigInt
        Case OdbcType.Binary
          Return ADODataTypeEnum.adBinary
        Case OdbcType.Bit
          Return ADODataTypeEnum.adEmpty
        Case OdbcType.[Char]
          Return ADODataTypeEnum.adChar
        Case OdbcType.[Date]
          Return ADODataTypeEnum.adDate
        Case OdbcType.DateTime
          Return ADODataTypeEnum.adDate
        Case OdbcType.Decimal
          Return ADODataTypeEnum.adDecimal
        Case OdbcType.[Double]
          Return ADODataTypeEnum.adDouble
        Case OdbcType.Image
          Return ADODataTypeEnum.adEmpty
        Case OdbcType.Int
          Return ADODataTypeEnum.adInteger
        Case OdbcType.NChar
          Return ADODataTypeEnum.adWChar
        Case OdbcType.NText
          Return ADODataTypeEnum.adVarWChar
        Case OdbcType.Numeric
          Return ADODataTypeEnum.adNumeric
        Case OdbcType.NVarChar
          Return ADODataTypeEnum.adVarWChar
        Case OdbcType.Real
          Return ADODataTypeEnum.adSingle
        Case OdbcType.SmallDateTime
          Return ADODataTypeEnum.adEmpty
        Case OdbcType.SmallInt
          Return ADODataTypeEnum.adSmallInt
        Case OdbcType.Text
          Return ADODataTypeEnum.adLongVarChar
        Case OdbcType.Time
          Return ADODataTypeEnum.adEmpty
        Case OdbcType.Timestamp
          Return ADODataTypeEnum.adDBTimeStamp
        Case OdbcType.TinyInt
          Return ADODataTypeEnum.adTinyInt
        Case OdbcType.UniqueIdentifier
          Return ADODataTypeEnum.adGUID
        Case OdbcType.VarBinary
          Return ADODataTypeEnum.adVarBinary
        Case OdbcType.VarChar
          Return ADODataTypeEnum.adVarChar
        Case Else
          Return ADODataTypeEnum.adEmpty
      End Select
    End If
    Return ADODataTypeEnum.adEmpty
  End Function

  ''' <summary>
  ''' Null is tested before Empty and before any type-specific work, so a Null GUID becomes DBNull
  ''' instead of failing to parse. Empty becomes a typed default: "" for string types, 0 for numeric
  ''' types, the OLE Automation zero date for date types, and Guid.Empty for GUIDs. For any other
  ''' type, Empty is passed on as it is.
  ''' </summary>
  Friend Function ConvertToDatabaseValue(type As ADODataTypeEnum, value As Object) As Object
    If VB6VariantMethods.IsNull6(value) Then
      value = DBNull.Value
    ElseIf VB6VariantMethods.IsEmpty6(value) Then
      If IsStringType(type) Then
        value = ""
      ElseIf IsNumericType(type) Then
        value = 0
      ElseIf IsDateType(type) Then
        value = #12/30/1899#
      ElseIf type = ADODataTypeEnum.adGUID Then
        value = Guid.Empty
      End If
    ElseIf type = ADODataTypeEnum.adGUID Then
      ' Any exception while building the Guid, such as text like "abc" that cannot be parsed, is
      ' turned into ADOException.MultipleStepOperation with the code shown.
      Try
        value = New Guid(FixNullString(value))
      Catch ex As Exception
        ADOException.MultipleStepOperation(&H80040E21)
      End Try
    ElseIf type = ADODataTypeEnum.adVarBinary AndAlso TypeOf value Is String Then
      value = VB6Support.StringToByteArray6(DirectCast(value, String))
    End If
    ' Every branch ends here, so VB6 wrappers are always unwrapped through GetRealValue before the
    ' value is returned.
    Return FromVB6VariantType(value)
  End Function

  Friend Function IsStringType(type As ADODataTypeEnum) As Boolean
    Select Case type
      Case ADODataTypeEnum.adBSTR, ADODataTypeEnum.adChar, ADODataTypeEnum.adVarChar,
           ADODataTypeEnum.adLongVarChar, ADODataTypeEnum.adWChar, ADODataTypeEnum.adVarWChar,
           ADODataTypeEnum.adLongVarWChar
        Return True
    End Select
    Return False
  End Function

  ''' <summary>
  ''' adBoolean and adVarNumeric are not in this set, so ConvertToDatabaseValue leaves Empty
  ''' unchanged for those types.
  ''' </summary>
  Friend Function IsNumericType(type As ADODataTypeEnum) As Boolean
    Select Case type
      Case ADODataTypeEnum.adBigInt, ADODataTypeEnum.adCurrency, ADODataTypeEnum.adDecimal, ADODataTypeEnum.adDouble,
           ADODataTypeEnum.adInteger, ADODataTypeEnum.adNumeric, ADODataTypeEnum.adSingle, ADODataTypeEnum.adSmallInt,
           ADODataTypeEnum.adTinyInt, ADODataTypeEnum.adUnsignedBigInt, ADODataTypeEnum.adUnsignedInt,
           ADODataTypeEnum.adUnsignedSmallInt, ADODataTypeEnum.adUnsignedTinyInt
        Return True
    End Select
    Return False
  End Function

  Friend Function IsDateType(type As ADODataTypeEnum) As Boolean
    Select Case type
      Case ADODataTypeEnum.adDate, ADODataTypeEnum.adDBDate, ADODataTypeEnum.adDBTime, ADODataTypeEnum.adDBTimeStamp,
           ADODataTypeEnum.adFileTime
        Return True
    End Select
    Return False
  End Function

  ''' <summary>
  ''' True only for the DBNull instance; Nothing and VB6 Null wrappers give False.
  ''' </summary>
  Public Function IsDBNull(value As Object) As Boolean
    Return DBNull.Value.Equals(value)
  End Function

  ''' <summary>
  ''' Each cached regex below is a ThreadStatic field with no initializer, filled by its getter on
  ''' first use. A field initializer would run only for the first thread that touches the module,
  ''' leaving the field Nothing on every other thread. The lazy getter gives each thread its own
  ''' compiled instance.
  ''' </summary>
  <ThreadStatic> Private m_reSelect As Regex

  Private ReadOnly Property reSelect As Regex
    Get
      ' Requires SELECT at the start and a later FROM, possibly on another line because of
      ' Singleline. "  select a from t" matches, while "SELECT 1" and "EXEC p" do not.
      If m_reSelect Is Nothing Then m_reSelect = New Regex("^\s*SELECT\b.+?\bFROM\b", RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reSelect
    End Get
  End Property

  <ThreadStatic> Private m_reWhere As Regex

  Private ReadOnly Property reWhere As Regex
    Get
      ' Finds the first WHERE keyword anywhere in the text. BuildSelectStatement splices its
      ' filter at this first match.
      If m_reWhere Is Nothing Then m_reWhere = New Regex("\bWHERE\b", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
      Return m_reWhere
    End Get
  End Property

  <ThreadStatic> Private m_reOrder As Regex

  Private ReadOnly Property reOrder As Regex
    Get
      ' Matches the whole sort clause: ORDER BY followed by comma-separated keys, each either a
      ' bracketed name or a run without spaces or commas, with an optional direction. In "ORDER BY
      ' [Last Name] DESC, id" the entire clause matches, so it can be replaced as a unit.
      If m_reOrder Is Nothing Then m_reOrder = New Regex("\bORDER\s+BY\s+(\[[^\]]+\]|[^ ,]+)(\s+(ASCENDING|DESCENDING|ASC|DESC))?" _
                                          & "(\s*,\s*(\[[^\]]+\]|[^ ,]+)(\s+(ASCENDING|DESCENDING|ASC|DESC))?)*",
                                           RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reOrder
    End Get
  End Property

  <ThreadStatic> Private m_reAction As Regex

  Private ReadOnly Property reAction As Regex
    Get
      ' A leading action keyword marks the statement as a non-query for EvalStatementKind.
      If m_reAction Is Nothing Then m_reAction = New Regex("^\s*(INSERT|DELETE|UPDATE|SET|CREATE|ALTER)\b",
                                           RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reAction
    End Get
  End Property

  ''' <summary>
  ''' The quoted forms come first in the alternation, so a ? inside "...", '...' or #...# is
  ''' consumed as part of that literal. Its qm group is then the whole literal, not "?". In "a='?'
  ''' AND b=?" only the second ? survives the filter in FindPlaceholderMatches.
  ''' </summary>
  Private Const QuestionMarkPattern = "(?<qm>"".*?""|'.*?'|#.*?#|\?)"
  ''' <summary>
  ''' A field is a bracketed name or a word with an optional single dot-qualified part. The negative
  ''' lookahead keeps the listed keywords out of the field position.
  ''' </summary>
  Private Const FieldPattern$ = "(?!(and|or|select|from|where|join))(\[[A-Z0-9_. ]+\]|\b\w+(\.\w+)?\b)"
  Private Const OperatorPattern$ = "\s*(=|<>|<|<=|>|>=|\bLIKE\b)\s*"

  <ThreadStatic> Private m_reQuestionMark As Regex

  Private ReadOnly Property reQuestionMark As Regex
    Get
      If m_reQuestionMark Is Nothing Then m_reQuestionMark = New Regex(QuestionMarkPattern, RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reQuestionMark
    End Get
  End Property

  <ThreadStatic> Private m_reQuestionMarkPlusFieldInfo As Regex

  Private ReadOnly Property reQuestionMarkPlusFieldInfo As Regex
    Get
      ' Wraps the placeholder with an optional field and operator before it (group pre) and an
      ' optional operator and field after it (group post). In "Price > ?" pre is "Price"; in "? =
      ' Qty" post is "Qty". In the format string, {0} is the field, {1} the operator and {2} the
      ' placeholder.
      If m_reQuestionMarkPlusFieldInfo Is Nothing Then m_reQuestionMarkPlusFieldInfo = New Regex(
        String.Format("((?<pre>{0}){1})?{2}({1}(?<post>{0}))?", FieldPattern, OperatorPattern, QuestionMarkPattern),
        RegexOptions.Compiled Or RegexOptions.Singleline)

      Return m_reQuestionMarkPlusFieldInfo
    End Get
  End Property

  ''' <summary>
  ''' Tokenizer pattern whose named groups tell callers what each piece is. Alternatives are tried
  ''' in order, so keywords win over the generic item group, and a word directly followed by "(" is
  ''' taken as a function. "WHERE Price BETWEEN ? AND ?" yields keyw, item, betw, ?, and, ?.
  ''' </summary>
  Private Const reParamPattern$ = "([?(),;]" &
                                 "|\b(?<and>AND|OR)\b" &
                                 "|(?<cmp>=|<>|<=|<|>=|>|\bLIKE\b)" &
                                 "|\b(?<keyw>SELECT|DELETE(\s+FROM)?|UPDATE|INSERT(\s+INTO)?|EXEC(UTE)?|AS|WITH|TOP|FROM|SET|VALUES|WHERE|ORDER|GROUP|HAVING)\b" &
                                 "|(?<fn>\b\w+\()" &
                                 "|(?<betw>\bBETWEEN\b)" &
                                 "|(?<in>\b(NOT\s+)?IN\s*\()" &
                                 "|(?<str>'.*?'|"".*?""|{.*?})" &
                                 "|(?<item>#.+?#|\[.*?\]|\b\w+(\.\w*)?(\..+?)?\b))"

  <ThreadStatic> Private m_reSplitSql As Regex

  Private ReadOnly Property reSplitSql As Regex
    Get
      ' Each match is a run of double-quoted strings, single-quoted strings or characters other
      ' than a semicolon or quote, so semicolons inside quotes do not split. "UPDATE t SET
      ' a='x;y'; DELETE FROM u" yields "UPDATE t SET a='x;y'" and " DELETE FROM u".
      If m_reSplitSql Is Nothing Then m_reSplitSql = New Regex("(""[^""]*""|'[^']*'|[^;""']+)+", RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reSplitSql
    End Get
  End Property

  <ThreadStatic> Private m_reSqlStmt As Regex

  Private ReadOnly Property reSqlStmt As Regex
    Get
      ' Tokens are quoted strings, bracketed names, single punctuation, the pair "order by" (with
      ' one space) and runs of word characters, dots and stars. Whitespace and any other
      ' characters, such as < or +, produce no token.
      If m_reSqlStmt Is Nothing Then m_reSqlStmt = New Regex("("".*?""|'.*?'|\[.*?\]|[,()=;]|order by|[\w.*]+)", RegexOptions.IgnoreCase Or RegexOptions.Compiled
                                          )
      Return m_reSqlStmt
    End Get
  End Property

  <ThreadStatic> Private m_reSqlStmtSpace As Regex

  Private ReadOnly Property reSqlStmtSpace As Regex
    Get
      ' The same tokens as reSqlStmt plus runs of whitespace, so the spacing between tokens is
      ' kept when they are joined again.
      If m_reSqlStmtSpace Is Nothing Then m_reSqlStmtSpace = New Regex("("".*?""|'.*?'|\[.*?\]|[,()=;]|order by|[\w.*]+|\s+)", RegexOptions.IgnoreCase Or RegexOptions.Compiled
                                          )
      Return m_reSqlStmtSpace
    End Get
  End Property

  <ThreadStatic> Private m_reGetSet As Regex

  Friend ReadOnly Property reGetSet As Regex
    Get
      ' Matches the get_ and set_ prefixes that .NET gives to property accessor methods.
      If m_reGetSet Is Nothing Then m_reGetSet = New Regex("^(get_|set_)", RegexOptions.Compiled)
      Return m_reGetSet
    End Get
  End Property

  <ThreadStatic> Private m_reSelectSql As Regex

  Friend ReadOnly Property reSelectSql As Regex
    Get
      ' Accepts text that is entirely a SELECT statement, a single bracketed name, or a single run
      ' without spaces, such as a table name.
      If m_reSelectSql Is Nothing Then m_reSelectSql = New Regex("^\s*(SELECT\b.+|\[.+\]|\S+)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline
                                          )
      Return m_reSelectSql
    End Get
  End Property

  <ThreadStatic> Private m_reNumericTypes As Regex

  Friend ReadOnly Property reNumericTypes As Regex
    Get
      ' Case-sensitive and lowercase only. A type name may carry an optional size or precision in
      ' parentheses, as in "decimal(18,2)".
      If m_reNumericTypes Is Nothing Then m_reNumericTypes = New Regex("^(int|smallint|decimal|numeric|money|smallmoney|float|real|)(\(.+\))?$", RegexOptions.Compiled)
      Return m_reNumericTypes
    End Get
  End Property

  <ThreadStatic> Private m_reTextTypes As Regex

  Friend ReadOnly Property reTextTypes As Regex
    Get
      ' Matches only the exact lowercase names, with no size suffix.
      If m_reTextTypes Is Nothing Then m_reTextTypes = New Regex("^(text|ntext|image)$", RegexOptions.Compiled)
      Return m_reTextTypes
    End Get
  End Property

  <ThreadStatic> Private m_reParam As Regex

  Friend ReadOnly Property reParam As Regex
    Get
      If m_reParam Is Nothing Then m_reParam = New Regex(reParamPattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reParam
    End Get
  End Property

  <ThreadStatic> Private m_reNumericScale As Regex

  Friend ReadOnly Property reNumericScale As Regex
    Get
      ' Matches full .NET type names in System, such as "System.Int32" or "System.String"; short
      ' names like "Int32" do not match.
      If m_reNumericScale Is Nothing Then m_reNumericScale = New Regex("^System\.(U?Int(16|32|64)|Boolean|S?Byte|String|DateTime)$", RegexOptions.Compiled)
      Return m_reNumericScale
    End Get
  End Property

  <ThreadStatic> Private m_reParamSigned As Regex

  Friend ReadOnly Property reParamSigned As Regex
    Get
      ' Matches the full names of the signed integer types and of Single, Double and Decimal.
      If m_reParamSigned Is Nothing Then m_reParamSigned = New Regex("^System\.(Int16|Int32|Int64|Single|Double|Decimal)$", RegexOptions.Compiled)
      Return m_reParamSigned
    End Get
  End Property

  <ThreadStatic> Private m_reSqlCommand As Regex

  Friend ReadOnly Property reSqlCommand As Regex
    Get
      ' The keyword must be at the start and followed by whitespace, so "SELECT*" does not match.
      If m_reSqlCommand Is Nothing Then m_reSqlCommand = New Regex("^\s*(SELECT|INSERT|DELETE|UPDATE|EXEC|CREATE|ALTER)\s+",
                                           RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reSqlCommand
    End Get
  End Property

  <ThreadStatic> Private m_reSqlView As Regex

  Friend ReadOnly Property reSqlView As Regex
    Get
      ' The whole text must be one run without spaces or one bracketed name, for example "Orders"
      ' or "[Order Details]".
      If m_reSqlView Is Nothing Then m_reSqlView = New Regex("^(\S+|\[.+\])$", RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reSqlView
    End Get
  End Property

  <ThreadStatic> Private m_reSpace As Regex

  Friend ReadOnly Property reSpace As Regex
    Get
      If m_reSpace Is Nothing Then m_reSpace = New Regex("\s", RegexOptions.Compiled)
      Return m_reSpace
    End Get
  End Property

  <ThreadStatic> Private m_reEqualOrSemicolon As Regex

  Friend ReadOnly Property reEqualOrSemicolon As Regex
    Get
      If m_reEqualOrSemicolon Is Nothing Then m_reEqualOrSemicolon = New Regex("=|;", RegexOptions.Compiled)
      Return m_reEqualOrSemicolon
    End Get
  End Property

  <ThreadStatic> Private m_reSelectTop As Regex

  Friend ReadOnly Property reSelectTop As Regex
    Get
      ' Has no leading-whitespace allowance, so the text must begin with SELECT. For "SELECT TOP
      ' 10 * FROM t" the top group is "10".
      If m_reSelectTop Is Nothing Then m_reSelectTop = New Regex("^SELECT(\s+TOP\s+(?<top>\d+))?\s+",
                                           RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reSelectTop
    End Get
  End Property

  <ThreadStatic> Private m_reToken As Regex

  Friend ReadOnly Property reToken As Regex
    Get
      ' Alternatives are ordered so delimited literals and bracketed names stay whole, operator
      ' runs like ">=" stay together, and numbers may contain comma or dot groups and an E or D
      ' exponent. "a>=1,5E3" yields "a", ">=", "1,5E3". Any other non-space run becomes a token of
      ' its own.
      If m_reToken Is Nothing Then m_reToken = New Regex("(?<qm>"".*?""|'.*?'|#.*?#|\[.*?\]|[=<>]+|[+-]?(\d*[,\.])*\d+([EeDd][+-]?\d+)?|\w+|\(|\)|\S+)",
                                           RegexOptions.Compiled Or RegexOptions.Singleline)
      Return m_reToken
    End Get
  End Property

  <ThreadStatic> Private m_reNumber As Regex

  Friend ReadOnly Property reNumber As Regex
    Get
      ' The same number shape as in reToken, unanchored, so it also finds numbers embedded in
      ' longer text.
      If m_reNumber Is Nothing Then m_reNumber = New Regex("[+-]?(\d*[,\.])*\d+([EeDd][+-]?\d+)?", RegexOptions.Compiled)
      Return m_reNumber
    End Get
  End Property

  Public Function IsSelectStatement(sql As String) As Boolean
    Return reSelect.IsMatch(sql)
  End Function

  ''' <summary>
  ''' Text that is not a SELECT is treated as a table or view name. A "dbo." prefix is stripped only
  ''' when a single word follows it, and the name is bracketed unless it already starts with "[". So
  ''' "dbo.Orders" becomes "SELECT * FROM [Orders]".
  ''' </summary>
  Public Function BuildSelectStatement$(sql$, Optional filter$ = Nothing, Optional sortKey$ = Nothing)
    If Not IsSelectStatement(sql) Then
      If sql.StartsWith("dbo.") AndAlso Regex.IsMatch(sql, "^dbo\.\w+$") Then sql = sql.Substring(4)
      If Not sql.StartsWith("[") Then sql = $"[{sql}]"
      sql = "SELECT * FROM " & sql
    End If

    If Not String.IsNullOrEmpty(filter) Then
      Dim match = reWhere.Match(sql)
      Dim whereEnd = If(match.Success, match.Index + match.Length, 0)
      ' The search for a trailing GROUP BY or ORDER BY starts after the WHERE, or at 0 when there
      ' is none, so the filter is placed before those clauses.
      Dim tail = New Regex("\b(GROUP|ORDER)\s+BY\b", RegexOptions.IgnoreCase).Match(sql, whereEnd)
      Dim tailIndex = If(tail.Success, tail.Index, sql.Length)
      Dim rest = If(tail.Success, " " & sql.Substring(tailIndex), "")
      ' Without a WHERE, the clause is inserted before any tail: "SELECT * FROM T ORDER BY a" with
      ' "x=1" becomes "SELECT * FROM T WHERE x=1 ORDER BY a".
      If Not match.Success Then
        sql = sql.Substring(0, tailIndex).TrimEnd() & " WHERE " & filter & rest
      Else
        ' The filter goes right after the first WHERE match, and both it and the existing
        ' condition are wrapped in parentheses so their own OR terms stay grouped.
        ' "SELECT * FROM T WHERE x=1" with filter "y=2 OR z=3" becomes
        ' "SELECT * FROM T WHERE (y=2 OR z=3) AND (x=1)".
        Dim cond = sql.Substring(whereEnd, tailIndex - whereEnd).Trim()
        sql = sql.Substring(0, whereEnd) & " (" & filter & ") AND (" & cond & ")" & rest
      End If
    End If

    If Not String.IsNullOrEmpty(sortKey) Then
      Dim newOrderBy = "ORDER BY " & sortKey
      ' An existing sort clause is replaced as a whole, so "... ORDER BY a DESC" with sortKey "b"
      ' ends in "ORDER BY b". Otherwise the clause is appended at the end.
      If reOrder.Match(sql).Success Then
        sql = reOrder.Replace(sql, newOrderBy)
      Else
        sql = sql & " " & newOrderBy
      End If
    End If

    Return sql
  End Function

  ''' <summary>
  ''' A table command type decides the result before the text is looked at. Text that is neither a
  ''' SELECT nor an action statement, such as "EXEC p", gives Unknown.
  ''' </summary>
  Friend Function EvalStatementKind(sql$, Optional commandType As ADOCommandTypeEnum = ADOCommandTypeEnum.adCmdUnknown) As SqlStatementKind
    If commandType = ADOCommandTypeEnum.adCmdTable OrElse commandType = ADOCommandTypeEnum.adCmdTableDirect Then
      Return SqlStatementKind.RecordsReturning
    ElseIf IsSelectStatement(sql) Then
      Return SqlStatementKind.RecordsReturning
    ElseIf reAction.IsMatch(sql) Then
      Return SqlStatementKind.Action
    End If
    Return SqlStatementKind.Unknown
  End Function

  ''' <summary>
  ''' Server-side defaults to forward-only, and everything else to static. Together with
  ''' EvalLockType this matches the normalization in CheckCursorType.
  ''' </summary>
  Public Function EvalCursorType(cursorLocation As ADOCursorLocationEnum) As ADOCursorTypeEnum
    If cursorLocation = ADOCursorLocationEnum.adUseServer Then _
      Return ADOCursorTypeEnum.adOpenForwardOnly Else _
      Return ADOCursorTypeEnum.adOpenStatic
  End Function

  Public Function EvalLockType(cursorLocation As ADOCursorLocationEnum) As ADOLockTypeEnum
    If cursorLocation = ADOCursorLocationEnum.adUseServer Then _
      Return ADOLockTypeEnum.adLockReadOnly Else _
      Return ADOLockTypeEnum.adLockBatchOptimistic
  End Function

  ''' <summary>
  ''' 112 is the mask 16 Or 32 Or 64, so options of 48 give True and options of 8 give False.
  ''' </summary>
  Public Function IsAsyncCommand(options%) As Boolean
    Return (options And 112) <> 0
  End Function

  ''' <summary>
  ''' Returns Match objects rather than positions, so callers can read Index and Length and, with
  ''' includeFieldInfo, the pre and post groups. Matches for quoted literals are dropped because
  ''' their qm group is not a bare "?".
  ''' </summary>
  Public Function FindPlaceholderMatches(text$, Optional includeFieldInfo As Boolean = False) As Match()
    Dim re = reQuestionMark
    If includeFieldInfo = True Then re = reQuestionMarkPlusFieldInfo
    Dim res As New List(Of Match)
    For Each m As Match In re.Matches(text)
      If m.Groups("qm").Value = "?" Then res.Add(m)
    Next
    Return res.ToArray
  End Function

  ''' <summary>
  ''' Any exception from Abort is swallowed; on newer .NET runtimes Thread.Abort always throws
  ''' PlatformNotSupportedException. The caller's variable is cleared through ByRef whether or not
  ''' the abort worked.
  ''' </summary>
  Public Sub AbortThread(ByRef thread As Thread)
    Try
      If thread IsNot Nothing Then thread.Abort()
    Catch ex As Exception
    End Try
    thread = Nothing
  End Sub

  Public Function CreateCommandBuilder(dataAdapter As DbDataAdapter) As DbCommandBuilder
    Dim commandBuilder As DbCommandBuilder = Nothing
    If TypeOf dataAdapter Is OdbcDataAdapter Then
      commandBuilder = New OdbcCommandBuilder
    Else
      ADOException.UnsupportedLibraryKind()
    End If
    ' Attaching the adapter lets the builder generate insert, update and delete commands from the
    ' adapter's select command.
    commandBuilder.DataAdapter = dataAdapter
    Return commandBuilder
  End Function

  ''' <summary>
  ''' Statements keep their surrounding whitespace and are not trimmed; text without any content
  ''' gives an empty array.
  ''' </summary>
  Public Function SplitSqlStatements(sqlText$) As String()
    Dim statements As New List(Of String)
    For Each m As Match In reSplitSql.Matches(sqlText)
      If m.Value.Length > 0 Then statements.Add(m.Value)
    Next
    Return statements.ToArray
  End Function

  ''' <summary>
  ''' When the configuration flag is off, this is a silent no-op, so unsupported members are
  ''' ignored.
  ''' </summary>
  Public Sub RaiseUnsupportedMember(obj As Object, message$)
    If ADOConfig.ThrowOnUnsupportedMembers Then Throw New NotSupportedException(message)
  End Sub

  ''' <summary>
  ''' VB6 variants are replaced by their contained value. Arrays are converted only when they are
  ''' VB6Array(Of Object); arrays with any other element type, and all other values, are returned
  ''' unchanged.
  ''' </summary>
  Friend Function GetRealValue(obj As Object) As Object
    If TypeOf obj Is VB6Variant Then
      obj = VB6VariantMethods.GetVB6VariantValue(obj)
    ElseIf TypeOf obj Is IVB6Array Then
      Dim source = TryCast(obj, VB6Array(Of Object))
      If source IsNot Nothing Then obj = source.ToArray()
    End If
    Return obj
  End Function

  ''' <summary>
  ''' Tokens inside parentheses are glued onto the token that opened them, so each parenthesized
  ''' group counts as one top-level token. Without spaces, "COUNT(a, b) FROM t" gives "COUNT",
  ''' "(a,b)", "FROM", "t". GetStrictSelectText relies on this to ignore keywords inside subqueries.
  ''' </summary>
  Public Function GetSqlTokens(sql$, Optional includeSpaces As Boolean = False) As List(Of String)
    Dim re = DirectCast(IIf(includeSpaces, reSqlStmtSpace, reSqlStmt), Regex)
    Dim tokens As New List(Of String)
    Dim parLevel% = 0
    For Each m As Match In re.Matches(sql)
      Dim token = m.Value
      If parLevel = 0 Then
        tokens.Add(token)
      Else
        tokens(tokens.Count - 1) += token
      End If

      If token = "(" Then
        parLevel += 1
      ElseIf token = ")" Then
        parLevel -= 1
      End If
    Next
    Return tokens
  End Function

  ''' <summary>
  ''' Returns the first position at or after index whose token matches any search token, ignoring
  ''' case, or tokens.Length when none does. index must lie between 0 and tokens.Length.
  ''' </summary>
  Public Function AdvanceSqlTokenIndex%(tokens$(), index%, ParamArray searchTokens$())
    Do While index <> tokens.Length AndAlso Not IsAnyOf(tokens(index), searchTokens)
      index += 1
    Loop
    Return index
  End Function

  ''' <summary>
  ''' Spaces are kept, so the kept prefix reads as it did in the input. "SELECT a FROM t WHERE x=1"
  ''' gives "SELECT a FROM t " with its trailing space. A WHERE inside parentheses does not stop the
  ''' scan, because GetSqlTokens merges it into the group's token.
  ''' </summary>
  Public Function GetStrictSelectText$(sql$)
    Dim sb As New StringBuilder
    For Each token In GetSqlTokens(sql, True)
      If IsAnyOf(token, "where", "group", "order by") Then Exit For
      sb.Append(token)
    Next
    Return sb.ToString()
  End Function

  ''' <summary>
  ''' Only an OdbcCommand gets an adapter; any other command goes to
  ''' ADOException.UnsupportedLibraryKind.
  ''' </summary>
  Public Function CreateDataAdapter(command As DbCommand) As DbDataAdapter
    If TypeOf command Is OdbcCommand Then
      Return New OdbcDataAdapter(DirectCast(command, OdbcCommand))
    Else
      ADOException.UnsupportedLibraryKind()
      Return Nothing
    End If
  End Function

  Public Function CreateDataAdapter(command As ADOCommand) As DbDataAdapter
    Return CreateDataAdapter(command.Command)
  End Function

  Friend Function ToVB6VariantType(value As Object) As Object
    Return ToVB6VariantType(value, False)
  End Function

  ''' <summary>
  ''' Both overloads only unwrap through GetRealValue. The typed overload is chosen when the
  ''' argument is statically a VB6Variant.
  ''' </summary>
  Friend Function FromVB6VariantType(value As Object) As Object
    Return GetRealValue(value)
  End Function

  Friend Function FromVB6VariantType(value As VB6Variant) As Object
    Return GetRealValue(value)
  End Function
End Module
