' Holds the data-list library's constants as Integer enums nested in one class, each tagged with a
' VB6Object attribute naming the library and the enum. Values are only read by callers.
Imports Microsoft.VisualBasic

Public Class MSDataListLib

    ' MSDataListLib enumerators

    <VB6Object("MSDataListLib.AppearanceConstants")>
    Public Enum AppearanceConstants
        dblFlat = 0
        dbl3D = 1
    End Enum

    <VB6Object("MSDataListLib.AreaConstants")>
    Public Enum AreaConstants
        dbcAreaButton = 0
        dbcAreaEdit = 1
        dbcAreaList = 2
    End Enum

    <VB6Object("MSDataListLib.ClipBoardConstants")>
    Public Enum ClipBoardConstants
        dblCFText = 1
        dblCFBitmap = 2
        dblCFMetafile = 3
        dblCFDIB = 8
        dblCFPalette = 9
        dblCFEMetafile = 14
        dblCFFiles = 15
        ''' <summary>
        ''' This value is negative, unlike the other clipboard formats.
        ''' </summary>
        dblCFRTF = -16639
    End Enum

    <VB6Object("MSDataListLib.DragOverConstants")>
    Public Enum DragOverConstants
        dblEnter = 0
        dblLeave = 1
        dblOver = 2
    End Enum

    <VB6Object("MSDataListLib.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' These are the same error numbers as in the other libraries' error enums, listed in a
        ''' different order and not sorted.
        ''' </summary>
        dblOutOfMemory = 7
        dblGetNotSupported = 394
        dblSetNotPermitted = 387
        dblInvalidPropertyValue = 380
        dblDataObjectLocked = 672
        dblExpectedAnArgument = 673
        dblInvalidProcedureCall = 5
        dblInvalidObjectUse = 425
        dblWrongClipboardFormat = 461
        dblRecursiveOleDrag = 674
        dblFormatNotByteArray = 675
        dblDataNotSetForFormat = 676
    End Enum

    <VB6Object("MSDataListLib.MatchEntryConstants")>
    Public Enum MatchEntryConstants
        dblBasicMatching = 0
        dblExtendedMatching = 1
    End Enum

    <VB6Object("MSDataListLib.MousePointerConstants")>
    Public Enum MousePointerConstants
        dblDefault = 0
        dblArrow = 1
        dblCross = 2
        dblIBeam = 3
        dblIcon = 4
        dblSize = 5
        dblSizeNESW = 6
        dblSizeNS = 7
        dblSizeNWSE = 8
        dblSizeEW = 9
        dblUpArrow = 10
        dblHourglass = 11
        dblNoDrop = 12
        dblArrowHourglass = 13
        dblArrowQuestion = 14
        dblSizeAll = 15
        ''' <summary>
        ''' The values run from 0 to 15 and then jump to 99.
        ''' </summary>
        dblCustom = 99
    End Enum

    <VB6Object("MSDataListLib.OLEDragConstants")>
    Public Enum OLEDragConstants
        dblOLEDragManual = 0
        dblOLEDragAutomatic = 1
    End Enum

    <VB6Object("MSDataListLib.OLEDropConstants")>
    Public Enum OLEDropConstants
        dblOLEDropNone = 0
        ''' <summary>
        ''' Only none and manual exist here; the mask library's enum also has a value 2.
        ''' </summary>
        dblOLEDropManual = 1
    End Enum

    <VB6Object("MSDataListLib.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        dblOLEDropEffectNone = 0
        dblOLEDropEffectCopy = 1
        dblOLEDropEffectMove = 2
        ''' <summary>
        ''' -(2 ^ 31) evaluates to -2147483648, the lowest Integer with only the top bit set, so Or
        ''' with copy (1) gives -2147483647.
        ''' </summary>
        dblOLEDropEffectScroll = -(2 ^ 31)    ' -2147483648 => &H80000000&
    End Enum

    <VB6Object("MSDataListLib.StyleConstants")>
    Public Enum StyleConstants
        dbcDropdownCombo = 0
        dbcSimpleCombo = 1
        dbcDropdownList = 2
    End Enum

End Class
