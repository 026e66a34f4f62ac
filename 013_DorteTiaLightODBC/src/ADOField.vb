' Exposes one column of an ADORecordset, identified by its ordinal Index, as an ADODB.Field.
' Values are read from and written to the recordset's current row, and metadata such as size,
' scale, precision, type and attribute flags is read lazily from the recordset's schema row and
' cached in private fields. Metadata setters first call the recordset's closed-state check, update
' the cache and, unless the recordset is standalone, write the new value back into the schema row
' so later lookups agree. Reads of Value pass through an optional DataFormat and then into VB6
' variant form, and the conversion operators and IConvertible members all go through Value.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

<Serializable(), ProgId("ADOLibrary.Field"), VB6ObjectAttribute("ADODB.Field"), DefaultProperty("Value")> Public Class ADOField
    Inherits ADOElementBase
    Implements IConvertible

    ''' <summary>
    ''' Index is the column ordinal used for every current-row, original-row and schema-row lookup
    ''' below; LibraryKind is copied from the recordset and later feeds the provider type mapping.
    ''' </summary>
    Friend Sub New(ByVal recordset As ADORecordset, ByVal name As String, ByVal index As Integer)

        Me.m_Name = name
        Me.Recordset = recordset
        Me.Index = index

        Me.LibraryKind = recordset.LibraryKind

    End Sub

    Friend ReadOnly Recordset As ADORecordset
    Friend ReadOnly Index As Integer
    Private m_Name As String
    ''' <summary>
    ''' The cached metadata uses validity flags or sentinel values: DefinedSize starts at
    ''' Integer.MinValue, m_Type at adEmpty and m_Attributes at -1, each meaning not yet read from
    ''' the schema.
    ''' </summary>
    Private m_DefinedSize As Integer = Integer.MinValue
    Private DefineSizeIsValid As Boolean = False
    Private m_NumericScale As Byte = 0
    Private NumericScaleIsValid As Boolean = False
    Private m_Precision As Byte
    Private PrecisionIsValid As Boolean = False
    Friend m_Type As ADODataTypeEnum = ADODataTypeEnum.adEmpty
    Friend m_Attributes As Integer = -1

    ''' <summary>
    ''' Called by every metadata setter before it changes anything; the state check itself is left
    ''' to the recordset.
    ''' </summary>
    Private Sub CheckRecordsetIsClosed()
        Recordset.CheckIsClosed()
    End Sub

    ''' <summary>
    ''' Guards GetChunk and AppendChunk: without the adFldLong bit it calls
    ''' ADOException.InvalidContext. Reading Attributes here may trigger its one-time computation
    ''' from the schema.
    ''' </summary>
    Private Sub CheckIsLongField()

        If (Attributes And ADOFieldAttributeEnum.adFldLong) = 0 Then
            ADOException.InvalidContext()
        End If

    End Sub

    Private Function GetSchemaValue(ByVal name As String) As Object
        Return Recordset.GetSchemaRow(Index)(name)
    End Function

    Private Sub SetSchemaValue(ByVal name As String, ByVal value As Object)
        Recordset.GetSchemaRow(Index)(name) = value
    End Sub

    Friend Function IsLongBinaryField() As Boolean
        ' True for adBinary, adVarBinary and adLongVarBinary; reading Type may trigger its lazy
        ' lookup.
        Return Type = ADODataTypeEnum.adBinary OrElse Type = ADODataTypeEnum.adVarBinary OrElse Type = ADODataTypeEnum.adLongVarBinary
    End Function

    ''' <summary>
    ''' Null becomes Empty only on a row the recordset reports as added, and only when the field is
    ''' not nullable; Value and UnformattedValue pass this flag to ToVB6VariantType.
    ''' </summary>
    Friend Function ConvertNullIntoEmpty() As Boolean
        Return Recordset.IsAddedRow AndAlso Not IsNullable()
    End Function

    Friend Function IsNullable() As Boolean
        Return (Attributes And ADOFieldAttributeEnum.adFldIsNullable) <> 0
    End Function

    Friend Function IsKeyField() As Boolean
        Return (Attributes And ADOFieldAttributeEnum.adFldKeyColumn) <> 0
    End Function

    Friend Function IsAutoincrement() As Boolean
        Return (Attributes And ADOFieldAttributeEnum.adFldRowID) <> 0
    End Function

    Friend Function IsTimeStamp() As Boolean
        ' Requires both the adBinary type and the row-version attribute bit.
        Return Type = ADODataTypeEnum.adBinary AndAlso (Attributes And ADOFieldAttributeEnum.adFldRowVersion) <> 0
    End Function

    Public ReadOnly Property Name As String
        Get

            ADOTrace.TraceMethodReturn(Me, Me.m_Name)
            Return Me.m_Name

        End Get
    End Property

    <DispId(0)> Public Property Value As Object
        Get

            ' Order matters: the raw row value is formatted first, while still in its database
            ' form, and only then converted to a VB6 variant. Formatting runs whenever
            ' m_DataFormat exists, which includes after any read of the DataFormat property,
            ' because that getter creates one on demand.
            Dim result As Object = GetFieldValue()
            If Not m_DataFormat Is Nothing Then result = m_DataFormat.FormatValue(Me, result)
            Return ADOHelpers.ToVB6VariantType(result, Me.ConvertNullIntoEmpty)

        End Get
        Set(ByVal value As Object)

            ADOTrace.TraceMethod(Me, value)
            ' The incoming value is converted according to Type, so setting a value can trigger
            ' the lazy type lookup from the schema.
            Dim converted As Object = ADOHelpers.ConvertToDatabaseValue(Me.Type, value)
            SetFieldValue(converted)

        End Set
    End Property

    Private Function GetFieldValue() As Object
        Return Recordset.GetCurrentRowField(Index)
    End Function

    Private Sub SetFieldValue(ByVal value As Object)
        Recordset.SetCurrentRowField(Index, value)
    End Sub

    ''' <summary>
    ''' Same conversion as Value but without DataFormat, so ActualSize measures the stored data
    ''' rather than its formatted text.
    ''' </summary>
    Friend ReadOnly Property UnformattedValue As Object
        Get
            Return ADOHelpers.ToVB6VariantType(GetFieldValue(), Me.ConvertNullIntoEmpty())
        End Get
    End Property

    Public ReadOnly Property OriginalValue As Object
        Get

            Recordset.CheckIsUpdatable()
            ' Unlike Value, the null-to-Empty flag here depends only on nullability, not on
            ' whether the row was added.
            Return ADOHelpers.ToVB6VariantType(GetOriginalFieldValue(), Not Me.IsNullable())

        End Get
    End Property

    Private Function GetOriginalFieldValue() As Object

        Dim value As Object
        ' A row with no Original version, such as one added since changes were last accepted,
        ' yields DBNull.
        If Recordset.CurrentDataViewRow.Row.HasVersion(DataRowVersion.Original) Then
            value = Recordset.CurrentDataViewRow.Row(Index, DataRowVersion.Original)
        Else
            value = DBNull.Value
        End If
        Return value

    End Function

    Public ReadOnly Property UnderlyingValue As Object
        Get

            ADOTrace.TraceMethod(Me)
            Recordset.CheckIsUpdatable()
            Return ADOHelpers.ToVB6VariantType(GetUnderlyingFieldValue())

        End Get
    End Property

    Private Function GetUnderlyingFieldValue() As Object

        Dim value As Object
        ' Without a resync table the result is OriginalValue, which is already variant-converted
        ' and repeats the updatability check; with one, the value comes from the resync table's
        ' current row at the same Index.
        If Recordset.ResyncTable Is Nothing Then
            value = Me.OriginalValue
        Else
            value = Recordset.CurrentResyncTableRow(Index)
        End If
        Return value

    End Function

    Public Property DefinedSize As Integer
        Get

            ADOTrace.TraceMethod(Me)
            ' Read from the schema's ColumnSize once and cached; standalone recordsets never
            ' consult the schema, so there the value stays Integer.MinValue until assigned.
            If Not DefineSizeIsValid AndAlso Not Recordset.IsStandAlone Then

                m_DefinedSize = CInt(GetSchemaValue("ColumnSize"))
                DefineSizeIsValid = True

            End If
            Return m_DefinedSize

        End Get
        Set(ByVal value As Integer)

            ADOTrace.TraceMethod(value)
            CheckRecordsetIsClosed()
            ' The cache is marked valid before the schema write, so a standalone field keeps the
            ' assigned size without any schema row.
            m_DefinedSize = value
            DefineSizeIsValid = True

            If Not Recordset.IsStandAlone Then
                SetSchemaValue("ColumnSize", value)
            End If

        End Set
    End Property

    Public Property NumericScale As Byte
        Get

            ADOTrace.TraceMethod(Me)
            If Not NumericScaleIsValid AndAlso Not Recordset.IsStandAlone Then

                ' CByte throws OverflowException if the schema reports a scale above 255; the
                ' value is cached after the first successful read.
                m_NumericScale = CByte(GetSchemaValue("NumericScale"))
                NumericScaleIsValid = True

            End If
            Return m_NumericScale

        End Get
        Set(ByVal value As Byte)

            ADOTrace.TraceMethod(Me, value)
            CheckRecordsetIsClosed()
            m_NumericScale = value
            NumericScaleIsValid = True

            If Not Recordset.IsStandAlone Then
                SetSchemaValue("NumericScale", value)
            End If

        End Set
    End Property

    Public Property Precision As Byte
        Get

            ADOTrace.TraceMethod(Me)
            If Not PrecisionIsValid AndAlso Not Recordset.IsStandAlone Then

                ' Same caching scheme as NumericScale, reading the NumericPrecision column; an
                ' unset standalone precision returns 0.
                m_Precision = CByte(GetSchemaValue("NumericPrecision"))
                PrecisionIsValid = True

            End If
            Return m_Precision

        End Get
        Set(ByVal value As Byte)

            ADOTrace.TraceMethod(Me, value)
            CheckRecordsetIsClosed()
            Me.m_Precision = value
            PrecisionIsValid = True

            If Not Recordset.IsStandAlone Then
                Me.SetSchemaValue("NumericPrecision", value)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the field's dynamic property list from its schema row. BaseColumnName,
    ''' BaseTableName and IsKey are optional columns checked with Contains and default to empty or
    ''' False, whereas IsAutoIncrement and BaseSchemaName are read directly, so the schema table
    ''' must contain them. The catalog name comes from the recordset rather than the row.
    ''' </summary>
    Protected Friend Overrides Sub RefreshProperties(ByVal properties As ADOProperties)

        Const [readOnly] = ADOPropertyAttributesEnum.adPropRead
        Const notSupported = ADOPropertyAttributesEnum.adPropNotSupported

        ' get schema information about the exposed field
        Dim row = Me.Recordset.GetSchemaRow(Me.Index)

        ' BaseCatalogueName
        Dim baseCatalogName = Recordset.BaseCatalogName

        ' BaseColumnName
        Dim baseColumnName = ""
        If row.Table.Columns.Contains("BaseColumnName") AndAlso Not ADOHelpers.IsDBNull(row("BaseColumnName")) Then
            baseColumnName = CStr(row("BaseColumnName"))
        End If

        ' IsAutoIncrement
        Dim autoIncrement = CBool(row("IsAutoIncrement"))

        ' BaseTableName
        Dim baseTableName = ""
        If row.Table.Columns.Contains("BaseTableName") AndAlso Not ADOHelpers.IsDBNull(row("BaseTableName")) Then
            baseTableName = CStr(row("BaseTableName"))
        End If

        ' KeyColumn
        Dim keyColumn = False
        If row.Table.Columns.Contains("IsKey") AndAlso Not ADOHelpers.IsDBNull(row("IsKey")) Then
            keyColumn = CBool(row("IsKey"))
        End If

        ' These five are added as read-only, in this fixed order, before the not-supported
        ' entries.
        properties.Add("BASECOLUMNNAME", ADODataTypeEnum.adVarWChar, [readOnly], baseColumnName)
        properties.Add("BASETABLENAME", ADODataTypeEnum.adVarWChar, [readOnly], baseTableName)
        properties.Add("BASECATALOGUENAME", ADODataTypeEnum.adVarWChar, [readOnly], baseCatalogName)
        properties.Add("KEYCOLUMN", ADODataTypeEnum.adBoolean, [readOnly], keyColumn)
        properties.Add("ISAUTOINCREMENT", ADODataTypeEnum.adBoolean, [readOnly], autoIncrement)

        ' RelationshipConditions
        Dim relationConditions As String = ""

        ' CalculationInfo
        Dim calcInfo As String = ""

        ' Optimize
        Dim optimize As Boolean = False

        'BaseSchemaName
        Dim baseSchemaName As String = ""
        If Not ADOHelpers.IsDBNull(row("BaseSchemaName")) Then
            baseSchemaName = CStr(row("BaseSchemaName"))
        End If

        ' The remaining four are flagged adPropNotSupported; only BASESCHEMANAME carries a schema
        ' value, and the others get an empty string or False.
        properties.Add("BASESCHEMANAME", ADODataTypeEnum.adVarWChar, notSupported, baseSchemaName)

        properties.Add("RELATIONCONDITIONS", ADODataTypeEnum.adVarBinary, notSupported, relationConditions)
        properties.Add("CALCULATIONINFO", ADODataTypeEnum.adVarBinary, notSupported, calcInfo)
        properties.Add("OPTIMIZE", ADODataTypeEnum.adBoolean, notSupported, optimize)

    End Sub

    Public Property Type As ADODataTypeEnum
        Get

            ADOTrace.TraceMethod(Me)
            ' A recordset that is not open reports adEmpty even when a type was cached or
            ' assigned.
            If Not Recordset.IsOpen Then
                Return ADODataTypeEnum.adEmpty
            End If
            ' Because adEmpty doubles as the not-computed marker, a provider type that maps to
            ' adEmpty is looked up again on every read. The mapping needs DefinedSize and the
            ' active connection, so reading Type can also trigger the size lookup.
            If Me.m_Type = ADODataTypeEnum.adEmpty AndAlso Not Recordset.IsStandAlone Then

                Dim dbType As Integer = CInt(GetSchemaValue("ProviderType"))
                m_Type = ADOHelpers.FromProviderDataType(dbType, Me.LibraryKind, Me.DefinedSize, Me.Recordset.ActiveADOConnection)

            End If
            Return m_Type

        End Get
        Set(ByVal value As ADODataTypeEnum)

            ADOTrace.TraceMethod(Me, value)
            CheckRecordsetIsClosed()
            ' The new type goes through EvalStandaloneFieldAttributes before being stored and
            ' mirrored into the schema's ProviderType column.
            ADOHelpers.EvalStandaloneFieldAttributes(value, 0)
            m_Type = value

            If Not Recordset.IsStandAlone Then
                SetSchemaValue("ProviderType", value)
            End If

        End Set
    End Property

    Public Property Attributes As Integer
        Get

            ADOTrace.TraceMethod(Me)
            ' Computed once from the schema and cached; -1 marks the mask as not yet built.
            If m_Attributes <> -1 Then
                Return m_Attributes
            End If

            m_Attributes = 0

            Dim row As DataRow = Recordset.GetSchemaRow(Index)

            ' Each boolean schema column sets one bit; a DBNull or missing column leaves the bit
            ' clear.
            ExtractAttributeBit(m_Attributes, row, "IsLong", ADOFieldAttributeEnum.adFldLong)

            ExtractAttributeBit(m_Attributes, row, "AllowDBNull", ADOFieldAttributeEnum.adFldIsNullable)

            ExtractAttributeBit(m_Attributes, row, "IsKey", ADOFieldAttributeEnum.adFldKeyColumn)

            ExtractAttributeBit(m_Attributes, row, "IsRowVersion", ADOFieldAttributeEnum.adFldRowVersion)

            ExtractAttributeBit(m_Attributes, row, "IsAutoincrement", ADOFieldAttributeEnum.adFldRowID)

            ' IsReadOnly is inverted: False sets adFldUnknownUpdatable and True leaves it clear,
            ' and the IsReadOnly property then reports the field as read-only when the bit is
            ' clear.
            ExtractAttributeBit(m_Attributes, row, "IsReadOnly", ADOFieldAttributeEnum.adFldUnknownUpdatable, True)

            ExtractFixedAttribute(m_Attributes, row)

            ' Derived bits come after the schema bits. Example: a long, nullable column on a
            ' server cursor ends with adFldLong, adFldIsNullable, adFldMayDefer and adFldMayBeNull
            ' set.
            If (m_Attributes And ADOFieldAttributeEnum.adFldLong) <> 0 AndAlso Recordset.IsServerCursor Then
                m_Attributes = m_Attributes Or ADOFieldAttributeEnum.adFldMayDefer
            End If

            If (m_Attributes And ADOFieldAttributeEnum.adFldIsNullable) <> 0 Then
                m_Attributes = m_Attributes Or ADOFieldAttributeEnum.adFldMayBeNull
            End If

            Return m_Attributes

        End Get
        Set(ByVal value As Integer)
            ADOTrace.TraceMethod(Me, value)
            CheckRecordsetIsClosed()
            ' The assigned mask replaces the cache wholesale; assigning -1 makes the next read
            ' rebuild it from the schema.
            m_Attributes = value
        End Set
    End Property

    ''' <summary>
    ''' Errors from a missing column or a non-boolean value are swallowed; since the throw happens
    ''' before the XOR, a reversed bit is then left clear rather than set.
    ''' </summary>
    Private Sub ExtractAttributeBit(ByRef attribute As Integer, ByVal row As DataRow, ByVal fieldName As String, ByVal flag As ADOFieldAttributeEnum, Optional ByVal reverseBit As Boolean = False)

        Try

            If Not DBNull.Value.Equals(row(fieldName)) AndAlso CBool(row(fieldName)) Then attribute = attribute Or flag

            If reverseBit Then attribute = attribute Xor flag

        Catch ex As Exception
        End Try

    End Sub

    Private Sub ExtractFixedAttribute(ByRef attribute As Integer, ByVal row As DataRow)

        Try

            ' Provider type codes below &HC8 mark the field as fixed-length; DBNull or conversion
            ' errors leave the mask unchanged.
            If Not DBNull.Value.Equals(row("ProviderType")) AndAlso CInt(row("ProviderType")) < &HC8 Then attribute = attribute Or ADOFieldAttributeEnum.adFldFixed

        Catch ex As Exception
        End Try

    End Sub

    Public ReadOnly Property ActualSize As Integer
        Get

            Recordset.CheckRecordExists(False)

            Dim value As Object = UnformattedValue
            ' Null values report 0 before any type check.
            If VB6VariantMethods.IsNull6(value) Then Return 0

            ' Wide character types count two bytes per character, so a three-character adVarWChar
            ' value gives 6. Narrow types give the character count and variable binary gives the
            ' array length. Every other type, including adBinary, falls back to DefinedSize.
            Select Case Type

                Case ADODataTypeEnum.adVarBinary, ADODataTypeEnum.adLongVarBinary
                    Return DirectCast(ADOHelpers.FromVB6VariantType(value), Array).Length

                Case ADODataTypeEnum.adChar, ADODataTypeEnum.adVarChar, ADODataTypeEnum.adLongVarChar
                    Return CStr(value).Length

                Case ADODataTypeEnum.adWChar, ADODataTypeEnum.adVarWChar, ADODataTypeEnum.adLongVarWChar
                    Return CStr(value).Length * 2

                Case Else
                    Return Me.DefinedSize

            End Select

        End Get
    End Property

    Private m_DataFormat As VB6StdDataFormat
    Public Property DataFormat As VB6StdDataFormat
        Get
            ' Created on first read; from then on Value runs every read through this formatter.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            ADOTrace.TraceMethod(Me, value)
            m_DataFormat = value
        End Set
    End Property

    <Obsolete("The Status property isn't supported. This replacement property always returns 0.")> Public ReadOnly Property [Status] As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Chunked reading is handled by the recordset, keyed by Index; this method only checks that
    ''' the field is long.
    ''' </summary>
    Public Function GetChunk(ByVal length As Integer) As Object

        ADOTrace.TraceMethod(Me, length)
        CheckIsLongField()
        Return Recordset.GetLongFieldChunk(Index, length)

    End Function

    Public Sub AppendChunk(ByVal data As Object)

        ' The data is unwrapped before tracing and the long-field check, then passed to the
        ' recordset's chunk append.
        data = ADOHelpers.GetRealValue(data)
        ADOTrace.TraceMethod(Me, data)
        CheckIsLongField()
        Recordset.AppendLongFieldChunk(Index, data)

    End Sub

    Private m_HasDefaultValue As Boolean
    ''' <summary>
    ''' Stored as assigned; nothing in this class derives it from the schema.
    ''' </summary>
    Public Property HasDefaultValue As Boolean
        Get
            Return m_HasDefaultValue
        End Get
        Set(ByVal value As Boolean)
            m_HasDefaultValue = value
        End Set
    End Property

    Public ReadOnly Property IsReadOnly As Boolean
        Get
            Return (Attributes And ADOFieldAttributeEnum.adFldUnknownUpdatable) = 0
        End Get
    End Property

    ''' <summary>
    ''' Either bit counts, which covers masks assigned through the Attributes setter that carry only
    ''' one of them.
    ''' </summary>
    Public ReadOnly Property AllowsNull As Boolean
        Get
            Return (Attributes And (ADOFieldAttributeEnum.adFldIsNullable Or ADOFieldAttributeEnum.adFldMayBeNull)) <> 0
        End Get
    End Property

    Private BufferPosition As Long = 0

#Region "Implicit Implementation"

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As ADOField
        Return VB6Variant.ConvertToType(Of ADOField)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As VB6Variant
        Return VB6Variant.ConvertFromType(Of ADOField)(obj)
    End Operator

    ''' <summary>
    ''' Each conversion goes through Value, so DataFormat and the null-to-Empty rule apply before
    ''' the VB conversion function runs.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As ADOField) As Byte
        Return CByte(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As Short
        Return CShort(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As Integer
        Return CInt(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As Long
        Return CLng(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As Single
        Return CSng(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As Double
        Return CDbl(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As Decimal
        Return CDec(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As Date
        Return CDate(obj.Value)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOField) As String
        Return CStr(obj.Value)
    End Operator

#End Region

#Region "IConvertible Implementation"

    ''' <summary>
    ''' When Value does not implement IConvertible this is Nothing, and each To* member below then
    ''' throws a NullReferenceException.
    ''' </summary>
    Private ReadOnly Property IConvertibleValue As IConvertible
        Get
            Return TryCast(Me.Value, IConvertible)
        End Get
    End Property

    ''' <summary>
    ''' Reports Object regardless of the underlying value's type.
    ''' </summary>
    Private Function System_IConvertible_GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
        Return TypeCode.Object
    End Function

    Private Function System_IConvertible_ToBoolean(ByVal provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
        Return Me.IConvertibleValue.ToBoolean(provider)
    End Function

    Private Function System_IConvertible_ToByte(ByVal provider As IFormatProvider) As Byte Implements IConvertible.ToByte
        Return Me.IConvertibleValue.ToByte(provider)
    End Function

    Private Function System_IConvertible_ToChar(ByVal provider As IFormatProvider) As Char Implements IConvertible.ToChar
        Return Me.IConvertibleValue.ToChar(provider)
    End Function

    Private Function System_IConvertible_ToDateTime(ByVal provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
        Return Me.IConvertibleValue.ToDateTime(provider)
    End Function

    Private Function System_IConvertible_ToDecimal(ByVal provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
        Return Me.IConvertibleValue.ToDecimal(provider)
    End Function

    Private Function System_IConvertible_ToDouble(ByVal provider As IFormatProvider) As Double Implements IConvertible.ToDouble
        Return Me.IConvertibleValue.ToDouble(provider)
    End Function

    Private Function System_IConvertible_ToInt16(ByVal provider As IFormatProvider) As Short Implements IConvertible.ToInt16
        Return Me.IConvertibleValue.ToInt16(provider)
    End Function

    Private Function System_IConvertible_ToInt32(ByVal provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
        Return Me.IConvertibleValue.ToInt32(provider)
    End Function

    Private Function System_IConvertible_ToInt64(ByVal provider As IFormatProvider) As Long Implements IConvertible.ToInt64
        Return Me.IConvertibleValue.ToInt64(provider)
    End Function

    Private Function System_IConvertible_ToSByte(ByVal provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
        Return Me.IConvertibleValue.ToSByte(provider)
    End Function

    Private Function System_IConvertible_ToSingle(ByVal provider As IFormatProvider) As Single Implements IConvertible.ToSingle
        Return Me.IConvertibleValue.ToSingle(provider)
    End Function

    Private Function System_IConvertible_ToString(ByVal provider As IFormatProvider) As String Implements IConvertible.ToString
        Return Me.IConvertibleValue.ToString(provider)
    End Function

    Private Function System_IConvertible_ToType(ByVal conversionType As System.Type, ByVal provider As IFormatProvider) As Object Implements IConvertible.ToType
        Return Me.IConvertibleValue.ToType(conversionType, provider)
    End Function

    Private Function System_IConvertible_ToUInt16(ByVal provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
        Return Me.IConvertibleValue.ToUInt16(provider)
    End Function

    Private Function System_IConvertible_ToUInt32(ByVal provider As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
        Return Me.IConvertibleValue.ToUInt32(provider)
    End Function

    Private Function System_IConvertible_ToUInt64(ByVal provider As IFormatProvider) As ULong Implements IConvertible.ToUInt64
        Return Me.IConvertibleValue.ToUInt64(provider)
    End Function

#End Region

End Class
