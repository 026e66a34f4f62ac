' Declares the ADO-style constants, event delegate signatures and two small kind enums that the
' library's ADO classes share. Each ADODB enum carries a VB6Object attribute with an "ADODB." name
' string, and its members are fixed numbers, many of them single bits meant to be joined with Or
' and tested with And. The event delegates mostly take a ByRef adStatus, so a handler can write a
' status back to the code that raised the event, and they pass the raising ADOConnection,
' ADOCommand or ADORecordset as the last arguments. Option Strict On rejects implicit narrowing,
' so an Integer has to be converted explicitly before it can be used as one of these enum types.
Option Explicit On
Option Strict On

Imports DorteTia.VB6Library

''' <summary>
''' Apart from adCopyUnspecified, the values are distinct bits, so adCopyOverWrite Or
''' adCopyNonRecursive gives 3. Because -1 has every bit set, And with adCopyUnspecified matches any
''' flag: -1 And 4 is 4.
''' </summary>
<VB6Object("ADODB.CopyRecordOptionsEnum")> _
Public Enum ADOCopyRecordOptionsEnum
    adCopyUnspecified = -1
    adCopyOverWrite = 1
    adCopyAllowEmulation = 4
    adCopyNonRecursive = 2
End Enum

<VB6Object("ADODB.CursorLocationEnum")> _
Public Enum ADOCursorLocationEnum
    adUseServer = 2
    adUseClient = 3
End Enum

<VB6Object("ADODB.CursorTypeEnum")> _
Public Enum ADOCursorTypeEnum
    adOpenForwardOnly = 0
    adOpenKeyset = 1
    adOpenDynamic = 2
    adOpenStatic = 3
End Enum

''' <summary>
''' adStatus is ByRef so the handler's change reaches the caller; pConnection is passed by value, so
''' reassigning it inside the handler has no effect outside.
''' </summary>
Public Delegate Sub ADODisconnectEventHandler(ByRef adStatus As ADOEventStatusEnum, _
                                                    pConnection As ADOConnection)

<VB6Object("ADODB.EditModeEnum")> _
Public Enum ADOEditModeEnum
    adEditNone = 0
    adEditInProgress = 1
    adEditAdd = 2
    adEditDelete = 4
End Enum

Public Delegate Sub ADOEndOfRecordsetEventHandler(ByRef fMoreData As Boolean, _
        ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)

''' <summary>
''' Hex literals with the &amp; suffix are Long, and each fits the Integer range of the enum, so the
''' constant conversion is accepted under Option Strict. Numbers that have no member, such as 3752,
''' can still be converted to this enum, but they have no name.
''' </summary>
<VB6Object("ADODB.ErrorValueEnum")> _
Public Enum ADOErrorValueEnum
    adErrProviderFailed = &HBB8& '  3000
    adErrInvalidArgument = &HBB9& '  3001
    adErrOpeningFile = &HBBA& '  3002
    adErrReadFile = &HBBB& '  3003
    adErrWriteFile = &HBBC& '  3004
    adErrNoCurrentRecord = &HBCD& '  3021
    adErrIllegalOperation = &HC93& '  3219
    adErrCantChangeProvider = &HC94& '  3220
    adErrInTransaction = &HCAE& '  3246
    adErrFeatureNotAvailable = &HCB3& '  3251
    adErrItemNotFound = &HCC1& '  3265
    adErrObjectInCollection = &HD27& '  3367
    adErrObjectNotSet = &HD5C& '  3420
    adErrDataConversion = &HD5D& '  3421
    adErrObjectClosed = &HE78& '  3704
    adErrObjectOpen = &HE79& '  3705
    adErrProviderNotFound = &HE7A& '  3706
    adErrBoundToCommand = &HE7B& '  3707
    adErrInvalidParamInfo = &HE7C& '  3708
    adErrInvalidConnection = &HE7D& '  3709
    adErrNotReentrant = &HE7E& '  3710
    adErrStillExecuting = &HE7F& '  3711
    adErrOperationCancelled = &HE80& '  3712
    adErrStillConnecting = &HE81& '  3713
    adErrInvalidTransaction = &HE82& '  3714
    adErrNotExecuting = &HE83& '  3715
    adErrUnsafeOperation = &HE84& '  3716
    adwrnSecurityDialog = &HE85& '  3717
    adwrnSecurityDialogHeader = &HE86& '  3718
    adErrIntegrityViolation = &HE87& '  3719
    adErrPermissionDenied = &HE88& '  3720
    adErrDataOverflow = &HE89& '  3721
    adErrSchemaViolation = &HE8A& '  3722
    adErrSignMismatch = &HE8B& '  3723
    adErrCantConvertvalue = &HE8C& '  3724
    adErrCantCreate = &HE8D& '  3725
    adErrColumnNotOnThisRow = &HE8E& '  3726
    adErrURLDoesNotExist = &HE8F& '  3727
    adErrTreePermissionDenied = &HE90& '  3728
    adErrInvalidURL = &HE91& '  3729
    adErrResourceLocked = &HE92& '  3730
    adErrResourceExists = &HE93& '  3731
    adErrCannotComplete = &HE94& '  3732
    adErrVolumeNotFound = &HE95& '  3733
    adErrOutOfSpace = &HE96& '  3734
    adErrResourceOutOfScope = &HE97& '  3735
    adErrUnavailable = &HE98& '  3736
    adErrURLNamedRowDoesNotExist = &HE99& '  3737
    adErrDelResOutOfScope = &HE9A& '  3738
    adErrPropInvalidColumn = &HE9B& '  3739
    adErrPropInvalidOption = &HE9C& '  3740
    adErrPropInvalidValue = &HE9D& '  3741
    adErrPropConflicting = &HE9E& '  3742
    adErrPropNotAllSettable = &HE9F& '  3743
    adErrPropNotSet = &HEA0& '  3744
    adErrPropNotSettable = &HEA1& '  3745
    adErrPropNotSupported = &HEA2& '  3746
    adErrCatalogNotSet = &HEA3& '  3747
    adErrCantChangeConnection = &HEA4& '  3748
    adErrFieldsUpdateFailed = &HEA5& '  3749
    adErrDenyNotSupported = &HEA6& '  3750
    adErrDenyTypeNotSupported = &HEA7& '  3751
    adErrProviderNotSpecified = &HEA9& '  3753
End Enum

''' <summary>
''' These are sequential values rather than bits, so they are compared with = and never combined.
''' </summary>
<VB6Object("ADODB.EventStatusEnum")> _
Public Enum ADOEventStatusEnum
    adStatusOK = 1
    adStatusErrorsOccurred = 2
    adStatusCantDeny = 3
    adStatusCancel = 4
    adStatusUnwantedEvent = 5
End Enum


''' <summary>
''' recordsAffected is ByVal, so only adStatus can carry a result back from the handler.
''' </summary>
Public Delegate Sub ADOExecuteCompleteEventHandler(ByVal recordsAffected As Integer, _
        pError As ADOError, _
        ByRef adStatus As ADOEventStatusEnum, _
        pCommand As ADOCommand, _
        pRecordset As ADORecordset, _
        pConnection As ADOConnection)

''' <summary>
''' The bits run from &amp;H10 to &amp;H800 and can be combined: adAsyncExecute Or
''' adExecuteNoRecords is &amp;H90, which is 144.
''' </summary>
<VB6Object("ADODB.ExecuteOptionEnum")> _
Public Enum ADOExecuteOptionEnum ' Will be available with version 2.6
    adOptionUnspecified = -1
    adAsyncExecute = &H10
    adAsyncFetch = &H20
    adAsyncFetchNonBlocking = &H40
    adExecuteNoRecords = &H80
    adExecuteStream = &H400
    adExecuteRecord = &H800
End Enum

Public Delegate Sub ADOFetchCompleteEventHandler(pError As ADOError, _
        ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)

Public Delegate Sub ADOFieldChangeCompleteEventHandler(ByVal cFields As Integer, _
        fields As Object, _
        pError As ADOError, _
        ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)

<VB6Object("ADODB.FieldEnum")> _
Public Enum ADOFieldEnum ' Will be available with version 2.6

    ''' <summary>
    ''' Without a suffix, &amp;HFFFFFFFF is an Integer literal equal to -1, and &amp;HFFFFFFFE
    ''' equals -2. With the &amp; suffix it would be the Long 4294967295, which would not fit the
    ''' enum.
    ''' </summary>
    adDefaultStream = &HFFFFFFFF ' -1L
    adRecordURL = &HFFFFFFFE ' -2L

End Enum

<VB6Object("ADODB.FilterGroupEnum")> _
Public Enum ADOFilterGroupEnum

    adFilterNone = 0
    adFilterPendingRecords = 1
    adFilterAffectedRecords = 2
    adFilterFetchedRecords = 3
    adFilterPredicate = 4 '  Available in ADO 2.6 and higher.
    adFilterConflictingRecords = 5
End Enum

<VB6Object("ADODB.GetRowsOptionEnum")> _
Public Enum ADOGetRowsOptionEnum

    adGetRowsRest = -1 '  &HFFFFFFFF

End Enum

''' <summary>
''' Two pairs share a value: adXactReadUncommitted and adXactBrowse are both &amp;H100, and
''' adXactReadCommitted and adXactCursorStability are both &amp;H1000. adXactSerializable and
''' adXactIsolated share &amp;H100000 in the same way. Converting such a value back to a name cannot
''' tell the pair apart.
''' </summary>
<VB6Object("ADODB.IsolationLevelEnum")> _
Public Enum ADOIsolationLevelEnum
    adXactUnspecified = -1 ' &HFFFFFFFF
    adXactChaos = &H10
    adXactReadUncommitted = &H100
    adXactBrowse = &H100
    adXactCursorStability = &H1000
    adXactReadCommitted = &H1000
    adXactRepeatableRead = &H10000
    adXactSerializable = &H100000
    adXactIsolated = &H100000
End Enum

<VB6Object("ADODB.LineSeparatorEnum")> _
Public Enum ADOLineSeparatorEnum
    ''' <summary>
    ''' 10 and 13 are the character codes of LF and CR. A CR LF pair has no single code, so adCRLF
    ''' uses -1.
    ''' </summary>
    adLF = 10
    adCR = 13
    adCRLF = -1 ' &HFFFFFFFF
End Enum

<VB6Object("ADODB.LockTypeEnum")> _
Public Enum ADOLockTypeEnum
    adLockReadOnly = 1
    adLockPessimistic = 2
    adLockOptimistic = 3
    adLockBatchOptimistic = 4
End Enum

<VB6Object("ADODB.MarshalOptionsEnum")> _
Public Enum ADOMarshalOptionsEnum
    adMarshalAll = 0
    adMarshalModifiedOnly = 1
End Enum

<VB6Object("ADODB.MoveRecordOptionsEnum")> _
Public Enum ADOMoveRecordOptionsEnum

    adMoveUnspecified = -1 ' &HFFFFFFFF
    adMoveOverWrite = 1
    adMoveDontUpdateLinks = 2
    adMoveAllowEmulation = 4
End Enum

''' <summary>
''' adStateClosed is 0, so an And test can never detect it and closed has to be checked with =. The
''' other members are bits: adStateOpen Or adStateExecuting is 5.
''' </summary>
<VB6Object("ADODB.ObjectStateEnum")> _
Public Enum ADOObjectStateEnum

    adStateClosed = 0
    adStateOpen = 1
    adStateConnecting = 2 '  Reserved for future use
    adStateExecuting = 4 '  Reserved for future use
    adStateFetching = 8 '  Reserved for future use
End Enum

<VB6Object("ADODB.ParameterAttributesEnum")> _
Public Enum ADOParameterAttributesEnum

    adParamSigned = &H10
    adParamNullable = &H40
    adParamLong = &H80
End Enum

<VB6Object("ADODB.ParameterDirectionEnum")> _
Public Enum ADOParameterDirectionEnum

    adParamUnknown = &H0
    adParamInput = &H1
    adParamOutput = &H2
    adParamInputOutput = &H3
    adParamReturnValue = &H4
End Enum

<VB6Object("ADODB.PersistFormatEnum")> _
Public Enum ADOPersistFormatEnum
    adPersistADTG = 0
    adPersistXML = 1
End Enum

''' <summary>
''' Every member is negative, so none of them collides with a zero or positive number held in the
''' same Integer.
''' </summary>
<VB6Object("ADODB.PositionEnum")> _
Public Enum ADOPositionEnum
    adPosUnknown = -1 ' &HFFFFFFFF
    adPosBOF = -2 '  &HFFFFFFFE
    adPosEOF = -3 '  &HFFFFFFFD
End Enum

<VB6Object("ADODB.PropertyAttributesEnum")> _
Public Enum ADOPropertyAttributesEnum

    adPropNotSupported = &H0
    adPropRequired = &H1
    adPropOptional = &H2
    adPropRead = &H200
    adPropWrite = &H400
End Enum

''' <summary>
''' The ByVal cRecords and ByRef adStatus mirror the other record events. adReason is passed by
''' value.
''' </summary>
Public Delegate Sub ADORecordChangeCompleteEventHandler(adReason As ADOEventReasonEnum, _
        ByVal cRecords As Integer, _
        pError As ADOError, _
        ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)

<VB6Object("ADODB.RecordCreateOptionsEnum")> _
Public Enum ADORecordCreateOptionsEnum

    adCreateCollection = &H2000
    ''' <summary>
    ''' &amp;H80000000 as an Integer literal is -2147483648, the sign bit alone. adFailIfNotExists
    ''' is -1, every bit set, so it overlaps every other flag in this enum.
    ''' </summary>
    adCreateStructDoc = &H80000000
    adCreateNonCollection = &H0
    adOpenIfExists = &H2000000
    adCreateOverwrite = &H4000000
    adFailIfNotExists = -1 ' &HFFFFFFFF



End Enum

<VB6Object("ADODB.RecordOpenOptionsEnum")> _
Public Enum ADORecordOpenOptionsEnum

    adOpenRecordUnspecified = -1 '  &HFFFFFFFF
    ''' <summary>
    ''' adOpenSource and adOpenOutput share &amp;H800000 and cannot be told apart once converted to
    ''' a number.
    ''' </summary>
    adOpenSource = &H800000
    adOpenOutput = &H800000
    adOpenAsync = &H1000
    adDelayFetchStream = &H4000
    adDelayFetchFields = &H8000
    adOpenExecuteCommand = &H10000


End Enum

<VB6Object("ADODB.RecordStatusEnum")> _
Public Enum ADORecordStatusEnum

    ''' <summary>
    ''' adRecOK is 0, so it is found with = rather than And. The other members are single bits from
    ''' &amp;H1 to &amp;H40000, so one status can hold several of them, such as adRecModified Or
    ''' adRecConcurrencyViolation, which is &amp;H802.
    ''' </summary>
    adRecOK = &H0
    adRecNew = &H1
    adRecModified = &H2
    adRecDeleted = &H4
    adRecUnmodified = &H8
    adRecInvalid = &H10
    adRecMultipleChanges = &H40
    adRecPendingChanges = &H80
    adRecCanceled = &H100
    adRecCantRelease = &H400
    adRecConcurrencyViolation = &H800
    adRecIntegrityViolation = &H1000
    adRecMaxChangesExceeded = &H2000
    adRecObjectOpen = &H4000
    adRecOutOfMemory = &H8000
    adRecPermissionDenied = &H10000
    adRecSchemaViolation = &H20000
    adRecDBDeleted = &H40000
End Enum

<VB6Object("ADODB.RecordTypeEnum")> _
Public Enum ADORecordTypeEnum

    adSimpleRecord = &H0
    adCollectionRecord = &H1
    adStructDoc = &H2
End Enum

Public Delegate Sub ADORecordsetMoveChangeCompleteEventHandler(adReason As ADOEventReasonEnum, pError As ADOError, ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)

<VB6Object("ADODB.ResyncEnum")> _
Public Enum ADOResyncEnum

    adResyncUnderlyingValues = 1
    adResyncAllValues = 2
End Enum

<VB6Object("ADODB.SaveOptionsEnum")> _
Public Enum ADOSaveOptionsEnum

    adSaveCreateNotExist = 1
    adSaveCreateOverWrite = 2
End Enum

''' <summary>
''' This enum has the same members and values as ADOSearchDirectionEnum but is a separate type, so
''' under Option Strict a value of one must be converted with CType to be used as the other.
''' </summary>
<VB6Object("ADODB.SearchDirection")> _
Public Enum ADOSearchDirection ' Will be available with version 2.6

    adSearchForward = 1
    adSearchBackward = -1 '  &HFFFFFFFF

End Enum

<VB6Object("ADODB.SearchDirectionEnum")> _
Public Enum ADOSearchDirectionEnum

    adSearchForward = 1
    adSearchBackward = -1 '  &HFFFFFFFF
End Enum

<VB6Object("ADODB.SeekEnum")> _
Public Enum ADOSeekEnum

    ''' <summary>
    ''' Each seek mode is a separate bit from &amp;H1 to &amp;H20.
    ''' </summary>
    adSeekFirstEQ = &H1
    adSeekLastEQ = &H2
    adSeekAfterEQ = &H4
    adSeekAfter = &H8
    adSeekBeforeEQ = &H10
    adSeekBefore = &H20
End Enum

<VB6Object("ADODB.StreamOpenOptionsEnum")> _
Public Enum ADOStreamOpenOptionsEnum

    adOpenStreamUnspecified = -1 '  &HFFFFFFFF
    adOpenStreamAsync = 1
    adOpenStreamFromRecord = 4
End Enum

<VB6Object("ADODB.StreamReadEnum")> _
Public Enum ADOStreamReadEnum

    adReadAll = -1 '  &HFFFFFFFF
    adReadLine = -2  '&HFFFFFFFE
End Enum

<VB6Object("ADODB.StreamTypeEnum")> _
Public Enum ADOStreamTypeEnum

    adTypeBinary = 1
    adTypeText = 2
End Enum

<VB6Object("ADODB.StreamWriteEnum")> _
Public Enum ADOStreamWriteEnum

    ''' <summary>
    ''' The st names are aliases that share the values 0 and 1 with the ad names.
    ''' </summary>
    adWriteChar = 0
    adWriteLine = 1
    stWriteChar = 0 ' For backward compatibility
    stWriteLine = 1 ' For backward compatibility
End Enum

<VB6Object("ADODB.StringFormatEnum")> _
Public Enum ADOStringFormatEnum ' Will be available with version 2.6

    adClipString = 2

End Enum

''' <summary>
''' fields is typed Object, so a handler has to convert it explicitly before using it as anything
''' more specific.
''' </summary>
Public Delegate Sub ADOWillChangeFieldEventHandler(ByVal cFields As Integer, _
        fields As Object, _
        ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)
Public Delegate Sub ADOWillChangeRecordEventHandler(adReason As ADOEventReasonEnum, _
        ByVal cRecords As Integer, _
        ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)
Public Delegate Sub ADOWillChangeRecordsetEventHandler(adReason As ADOEventReasonEnum, _
        ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)
''' <summary>
''' Every value except pConnection is ByRef, so a handler can replace the connection string, user,
''' password, options and status that the caller then holds.
''' </summary>
Public Delegate Sub ADOWillConnectEventHandler(ByRef connectionString As String, _
        ByRef userID As String, _
        ByRef password As String, _
        ByRef options As Integer, _
        ByRef adStatus As ADOEventStatusEnum, _
        pConnection As ADOConnection)


''' <summary>
''' The handler can rewrite the source text, cursor type, lock type and options through ByRef before
''' the caller reads them back.
''' </summary>
Public Delegate Sub ADOWillExecuteEventHandler(ByRef source As String, _
                                                    ByRef cursorType As ADOCursorTypeEnum, _
                                                    ByRef lockType As ADOLockTypeEnum, _
                                                    ByRef options As Integer, _
                                                    ByRef adStatus As ADOEventStatusEnum, _
                                                    pCommand As ADOCommand, _
                                                    pRecordset As ADORecordset, _
                                                    pConnection As ADOConnection)

<VB6Object("ADODB.XactAttributeEnum")> _
Public Enum ADOXactAttributeEnum

    ''' <summary>
    ''' The four members are separate bits from &amp;H20000 to &amp;H100000 and can be combined.
    ''' </summary>
    adXactCommitRetaining = &H20000
    adXactAbortRetaining = &H40000

    adXactAsyncPhaseOne = &H80000

    adXactSyncPhaseOne = &H100000

End Enum

''' <summary>
''' Friend keeps this parameterless delegate inside the assembly. It takes no arguments and returns
''' nothing, so any state it needs has to be captured by the method it points to.
''' </summary>
Friend Delegate Sub AsyncOperation()

''' <summary>
''' progress and maxProgress are ByVal Integers; only adStatus goes back to the caller.
''' </summary>
Public Delegate Sub FetchProgressEventHandler(ByVal progress As Integer, ByVal maxProgress As Integer, ByRef adStatus As ADOEventStatusEnum, _
        pRecordset As ADORecordset)


''' <summary>
''' The real kinds are the distinct bits 1, 2, 4 and 8, and Unknown is 0, so Odbc Or SqlClient gives
''' 6 and each kind can still be read back out. The alias names add no new values.
''' </summary>
Public Enum ADOLibraryKind
    Unknown = 0
    OleDb = 1
    Odbc = 2
    SqlClient = 4
    OracleClient = 8
    ' Names the callers use for the kinds above: Microsoft and ADO_LibXL open "DSN=..." strings
    ' (ODBC), Custom an SqlClient connection string, AccessDatabaseEngine the Access OLE DB engine.
    Microsoft = Odbc
    ADO_LibXL = Odbc
    Custom = SqlClient
    AccessDatabaseEngine = OleDb
End Enum

''' <summary>
''' These kinds are plain sequential values rather than bits, so a statement has exactly one kind
''' and Unknown is the default 0.
''' </summary>
Friend Enum SqlStatementKind
    Unknown = 0
    Action = 1
    RecordsReturning = 2
    StreamReturning = 3
End Enum
