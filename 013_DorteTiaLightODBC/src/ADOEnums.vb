' ADO enums that the library's files name and no file of the library declared. Values are those
' of the ADODB type library, so numbers stored or compared by callers keep their meaning.

<VB6Object("ADODB.DataTypeEnum")>
Public Enum ADODataTypeEnum
    adEmpty = 0
    adSmallInt = 2
    adInteger = 3
    adSingle = 4
    adDouble = 5
    adCurrency = 6
    adDate = 7
    adBSTR = 8
    adIDispatch = 9
    adError = 10
    adBoolean = 11
    adVariant = 12
    adIUnknown = 13
    adDecimal = 14
    adTinyInt = 16
    adUnsignedTinyInt = 17
    adUnsignedSmallInt = 18
    adUnsignedInt = 19
    adBigInt = 20
    adUnsignedBigInt = 21
    adFileTime = 64
    adGUID = 72
    adBinary = 128
    adChar = 129
    adWChar = 130
    adNumeric = 131
    adUserDefined = 132
    adDBDate = 133
    adDBTime = 134
    adDBTimeStamp = 135
    adChapter = 136
    adVarNumeric = 139
    adVarChar = 200
    adLongVarChar = 201
    adVarWChar = 202
    adLongVarWChar = 203
    adVarBinary = 204
    adLongVarBinary = 205
End Enum

<VB6Object("ADODB.EventReasonEnum")>
Public Enum ADOEventReasonEnum
    adRsnAddNew = 1
    adRsnDelete = 2
    adRsnUpdate = 3
    adRsnRequery = 7
    adRsnResynch = 8
    adRsnClose = 9
    adRsnMove = 10
    adRsnMoveFirst = 12
    adRsnMoveNext = 13
    adRsnMovePrevious = 14
    adRsnMoveLast = 15
End Enum

<VB6Object("ADODB.FieldAttributeEnum")>
Public Enum ADOFieldAttributeEnum
    adFldMayDefer = &H2
    adFldUnknownUpdatable = &H8
    adFldFixed = &H10
    adFldIsNullable = &H20
    adFldMayBeNull = &H40
    adFldLong = &H80
    adFldRowID = &H100
    adFldRowVersion = &H200
    adFldKeyColumn = &H8000
End Enum

<VB6Object("ADODB.CursorOptionEnum")>
Public Enum ADOCursorOptionEnum
    adHoldRecords = &H100
    adMovePrevious = &H200
    adAddNew = &H1000400
    adDelete = &H1000800
    adUpdate = &H1008000
    adBookmark = &H2000
    adApproxPosition = &H4000
    adUpdateBatch = &H10000
    adResync = &H20000
    adNotify = &H40000
    adFind = &H80000
End Enum

<VB6Object("ADODB.SchemaEnum")>
Public Enum ADOSchemaEnum
    adSchemaCatalogs = 1
    adSchemaColumns = 4
    adSchemaKeyColumnUsage = 8
    adSchemaIndexes = 12
    adSchemaProcedures = 16
    adSchemaTables = 20
    adSchemaViews = 23
    adSchemaViewColumnUsage = 24
    adSchemaProcedureParameters = 26
    adSchemaForeignKeys = 27
End Enum
