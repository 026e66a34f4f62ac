' Holds the remote data control's constants as Integer enums nested in one class, each tagged with
' a VB6Object attribute naming the library and the enum. The values are only read by callers. Some
' enums start at 1 or skip numbers, which matters when a variable of that type is left at its
' default of 0.
Imports Microsoft.VisualBasic

Public Class MSRDC

    ' MSRDC enumeators

    <VB6Object("MSRDC.AppearanceConstants")>
    Public Enum AppearanceConstants
        rdFlatBevel = 0
        rd3DBevel = 1
    End Enum

    <VB6Object("MSRDC.BOFActionConstants")>
    Public Enum BOFActionConstants
        rdMoveFirst = 0
        rdBOF = 1
    End Enum

    <VB6Object("MSRDC.CancelDisplayConstants")>
    Public Enum CancelDisplayConstants
        rdDataErrDisplay = 0
        rdDataErrContinue = 1
    End Enum

    <VB6Object("MSRDC.CursorDriverConstants")>
    Public Enum CursorDriverConstants
        rdUseIfNeeded = 0
        rdUseOdbc = 1
        rdUseServer = 2
        rdUseClientBatch = 3
    End Enum

    <VB6Object("MSRDC.EOFActionConstants")>
    Public Enum EOFActionConstants
        rdMoveLast = 0
        rdEOF = 1
        rdAddNew = 2
    End Enum

    <VB6Object("MSRDC.EditModeConstants")>
    Public Enum EditModeConstants
        rdEditNone = 0
        rdEditInProgress = 1
        rdEditAdd = 2
    End Enum

    <VB6Object("MSRDC.ErrorConstant")>
    Public Enum ErrorConstant
        ''' <summary>
        ''' &amp;H5DCA is 24010, and the members rise by one up to &amp;H5DDB, which is 24027. So an
        ''' error number n in that range maps to the member at position n - 24010 in declaration
        ''' order.
        ''' </summary>
        ERRRDC_UNEXPECTEDINTERNAL = &H5DCA
        ERRRDC_NOINFO = &H5DCB
        ERRRDC_ERRORINFO = &H5DCC
        ERRRDC_CONTROLINTERNAL = &H5DCD
        ERRRDC_CONTROLREFRESH = &H5DCE
        ERRRDC_INVALIDPROPERTY = &H5DCF
        ERRRDC_INVALIDOBJECT = &H5DD0
        ERRRDC_METHOD = &H5DD1
        ERRRDC_INVALIDARGUMENT = &H5DD2
        ERRRDC_RESULTEMPTY = &H5DD3
        ERRRDC_MEMORY = &H5DD4
        ERRRDC_RESULTUNAVAILABLE = &H5DD5
        ERRRDC_NOCONNECTION = &H5DD6
        ERRRDC_SETPROPERTY = &H5DD7
        ERRRDC_AVAILPROPERTY = &H5DD8
        ERRRDC_TYPE = &H5DD9
        ERRRDC_NORDO = &H5DDA
        ERRRDC_DATACONV = &H5DDB
    End Enum

    <VB6Object("MSRDC.LockTypeConstants")>
    Public Enum LockTypeConstants
        ''' <summary>
        ''' This enum starts at 1, so an unassigned variable of this type holds 0, which matches no
        ''' member.
        ''' </summary>
        rdConcurReadOnly = 1
        rdConcurLock = 2
        rdConcurRowver = 3
        rdConcurValues = 4
        rdConcurBatch = 5
    End Enum

    <VB6Object("MSRDC.OptionConstants")>
    Public Enum OptionConstants
        ''' <summary>
        ''' These are single bits, so they combine with Or: rdAsyncEnable Or rdExecDirect is 96.
        ''' </summary>
        rdAsyncEnable = 32
        rdExecDirect = 64
    End Enum

    <VB6Object("MSRDC.PromptConstants")>
    Public Enum PromptConstants
        rdDriverPrompt = 0
        rdDriverNoPrompt = 1
        rdDriverComplete = 2
        rdDriverCompleteRequired = 3
    End Enum

    <VB6Object("MSRDC.ResultsetTypeConstants")>
    Public Enum ResultsetTypeConstants
        ''' <summary>
        ''' The value 2 has no member here.
        ''' </summary>
        rdOpenKeyset = 1
        rdOpenStatic = 3
    End Enum

    <VB6Object("MSRDC.ValidateActionConstants")>
    Public Enum ValidateActionConstants
        ''' <summary>
        ''' The values run from 0 to 20 without gaps, and rdActionCancel is 0, so it is the default
        ''' of a new variable of this type.
        ''' </summary>
        rdActionCancel = 0
        rdActionMoveFirst = 1
        rdActionMovePrevious = 2
        rdActionMoveNext = 3
        rdActionMoveLast = 4
        rdActionAddNew = 5
        rdActionUpdate = 6
        rdActionDelete = 7
        rdActionFind = 8
        rdActionBookmark = 9
        rdActionClose = 10
        rdActionUnload = 11
        rdActionUpdateAddNew = 12
        rdActionUpdateModified = 13
        rdActionRefresh = 14
        rdActionCancelUpdate = 15
        rdActionBeginTransact = 16
        rdActionCommitTransact = 17
        rdActionRollbackTransact = 18
        rdActionNewParameters = 19
        rdActionNewSQL = 20
    End Enum

End Class
