' Holds the common dialog library's constants as Integer enums nested in one class, so
' MSComDlg.ErrorConstants stays distinct from the ErrorConstants of the other library classes.
' Each enum carries a VB6Object attribute whose string joins the library name and the enum name
' with a dot. Nothing here keeps state or runs code.
Imports Microsoft.VisualBasic

Public Class MSComDlg

    ' MSComDlg enumerators

    <VB6Object("MSComDlg.ColorConstants")>
    Public Enum ColorConstants
        ''' <summary>
        ''' Each color flag is a single bit, so flags combine with Or and are tested with And; for
        ''' example cdlCCRGBInit Or cdlCCHelpButton gives 9.
        ''' </summary>
        cdlCCRGBInit = 1
        cdlCCFullOpen = 2
        cdlCCPreventFullOpen = 4
        cdlCCHelpButton = 8
    End Enum

    <VB6Object("MSComDlg.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' 380, 383 and 394 are also used by the error enums of the other library classes, so an
        ''' error number alone does not show which library raised it.
        ''' </summary>
        cdlInvalidPropertyValue = 380
        cdlGetNotSupported = 394
        cdlSetNotSupported = 383
        cdlAlloc = 32752
        cdlCancel = 32755
        ''' <summary>
        ''' This is the only negative member, equal to the lowest 16-bit signed value.
        ''' </summary>
        cdlDialogFailure = -32768
        cdlFindResFailure = 32761
        cdlHelp = 32751
        cdlInitialization = 32765
        cdlLoadResFailure = 32760
        cdlLoadStrFailure = 32762
        cdlLockResFailure = 32759
        cdlMemAllocFailure = 32758
        cdlMemLockFailure = 32757
        cdlNoFonts = 24574
        cdlBufferTooSmall = 20476
        cdlInvalidFileName = 20477
        cdlSubclassFailure = 20478
        cdlCreateICFailure = 28661
        cdlDndmMismatch = 28662
        cdlGetDevModeFail = 28666
        cdlInitFailure = 28665
        cdlLoadDrvFailure = 28667
        cdlNoDefaultPrn = 28663
        cdlNoDevices = 28664
        cdlParseFailure = 28669
        cdlPrinterCodes = 28671
        cdlPrinterNotFound = 28660
        cdlRetDefFailure = 28668
        cdlSetupFailure = 28670
        cdlNoTemplate = 32764
        cdlNoInstance = 32763
        cdlInvalidSafeModeProcCall = 680
    End Enum

    <VB6Object("MSComDlg.FileOpenConstants")>
    Public Enum FileOpenConstants
        ''' <summary>
        ''' Every member is a distinct power of two, so flags combine with Or; for example
        ''' cdlOFNFileMustExist Or cdlOFNHideReadOnly is 4100.
        ''' </summary>
        cdlOFNReadOnly = 1
        cdlOFNOverwritePrompt = 2
        cdlOFNHideReadOnly = 4
        cdlOFNNoChangeDir = 8
        cdlOFNHelpButton = 16
        cdlOFNNoValidate = 256
        cdlOFNAllowMultiselect = 512
        cdlOFNExtensionDifferent = 1024
        cdlOFNPathMustExist = 2048
        cdlOFNFileMustExist = 4096
        cdlOFNCreatePrompt = 8192
        cdlOFNShareAware = 16384
        cdlOFNNoReadOnlyReturn = 32768
        cdlOFNNoLongNames = 262144
        cdlOFNExplorer = 524288
        cdlOFNNoDereferenceLinks = 1048576
        cdlOFNLongNames = 2097152
    End Enum

    <VB6Object("MSComDlg.FontsConstants")>
    Public Enum FontsConstants
        cdlCFScreenFonts = 1
        cdlCFPrinterFonts = 2
        ''' <summary>
        ''' cdlCFBoth is cdlCFScreenFonts Or cdlCFPrinterFonts (1 Or 2 = 3), so a test for it with
        ''' And must match both bits, not just any nonzero result.
        ''' </summary>
        cdlCFBoth = 3
        cdlCFHelpButton = 4
        cdlCFEffects = 256
        cdlCFApply = 512
        cdlCFANSIOnly = 1024
        cdlCFNoVectorFonts = 2048
        cdlCFNoSimulations = 4096
        cdlCFLimitSize = 8192
        cdlCFFixedPitchOnly = 16384
        cdlCFWYSIWYG = 32768
        cdlCFForceFontExist = 65536
        cdlCFScalableOnly = 131072
        cdlCFTTOnly = 262144
        cdlCFNoFaceSel = 524288
        cdlCFNoStyleSel = 1048576
        cdlCFNoSizeSel = 2097152
    End Enum

    <VB6Object("MSComDlg.HelpConstants")>
    Public Enum HelpConstants
        cdlHelpContext = 1
        cdlHelpQuit = 2
        cdlHelpIndex = 3
        ''' <summary>
        ''' This shares the value 3 with cdlHelpIndex, and cdlHelpSetContents shares 5 with
        ''' cdlHelpSetIndex, so turning a number back into a name cannot tell these pairs apart.
        ''' </summary>
        cdlHelpContents = 3
        cdlHelpHelpOnHelp = 4
        cdlHelpSetIndex = 5
        cdlHelpSetContents = 5
        cdlHelpContextPopup = 8
        cdlHelpForceFile = 9
        cdlHelpKey = 257
        cdlHelpCommandHelp = 258
        cdlHelpPartialKey = 261
    End Enum

    <VB6Object("MSComDlg.PrinterConstants")>
    Public Enum PrinterConstants
        ''' <summary>
        ''' Zero means neither cdlPDSelection (1) nor cdlPDPageNums (2) is set, so And can never
        ''' detect it; check for the absence of both bits instead.
        ''' </summary>
        cdlPDAllPages = 0
        cdlPDCollate = 16
        cdlPDDisablePrintToFile = 524288
        cdlPDHidePrintToFile = 1048576
        cdlPDNoPageNums = 8
        cdlPDNoSelection = 4
        cdlPDNoWarning = 128
        cdlPDPageNums = 2
        cdlPDPrintSetup = 64
        cdlPDPrintToFile = 32
        cdlPDReturnDC = 256
        cdlPDReturnDefault = 1024
        cdlPDReturnIC = 512
        cdlPDSelection = 1
        cdlPDHelpButton = 2048
        cdlPDUseDevModeCopies = 262144
    End Enum

    <VB6Object("MSComDlg.PrinterOrientationConstants")>
    Public Enum PrinterOrientationConstants
        cdlPortrait = 1
        cdlLandscape = 2
    End Enum

End Class
