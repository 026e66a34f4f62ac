' Holds the masked edit library's constants as Integer enums nested in one class, each tagged with
' a VB6Object attribute naming the library and the enum. Several enums use the same values as the
' matching enums in the other library classes here, but they remain separate types.
Imports Microsoft.VisualBasic

Public Class MSMask

    ' MSMask enumerators

    <VB6Object("MSMask.AppearanceConstants")>
    Public Enum AppearanceConstants
        mskFlat = 0
        mskThreeD = 1
    End Enum

    <VB6Object("MSMask.BorderStyleConstants")>
    Public Enum BorderStyleConstants
        mskNone = 0
        mskFixedSingle = 1
    End Enum

    <VB6Object("MSMask.ClipBoardConstants")>
    Public Enum ClipBoardConstants
        mskCFText = 1
        mskCFBitmap = 2
        mskCFMetafile = 3
        mskCFDIB = 8
        mskCFPalette = 9
        mskCFEMetafile = 14
        mskCFFiles = 15
        ''' <summary>
        ''' The rich-text format value is negative, unlike the other clipboard formats.
        ''' </summary>
        mskCFRTF = -16639
    End Enum

    <VB6Object("MSMask.ClipModeConstants")>
    Public Enum ClipModeConstants
        mskIncludeLiterals = 0
        mskExcludeLiterals = 1
    End Enum

    <VB6Object("MSMask.DragOverConstants")>
    Public Enum DragOverConstants
        mskEnter = 0
        mskLeave = 1
        mskOver = 2
    End Enum

    <VB6Object("MSMask.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' These numbers also appear in the other libraries' error enums, so they do not identify
        ''' this library on their own.
        ''' </summary>
        mskInvalidPropertyValue = 380
        mskGetNotSupported = 394
        mskSetNotSupported = 383
        mskInvalidProcedureCall = 5
        mskInvalidObjectUse = 425
        mskWrongClipboardFormat = 461
        mskDataObjectLocked = 672
        mskExpectedAnArgument = 673
        mskRecursiveOleDrag = 674
        mskFormatNotByteArray = 675
        mskDataNotSetForFormat = 676
    End Enum

    <VB6Object("MSMask.FormatConstants")>
    Public Enum FormatConstants
        ''' <summary>
        ''' The values run from 0 to 11 with no gaps, and the member names are used as written.
        ''' </summary>
        mskDefaultFormat = 0
        mskZero = 1
        mskFloatInteger = 2
        mskPercent = 3
        mskExponential = 4
        mskc = 5
        mskdddddd = 6
        mskddmmyy = 7
        mskddddd = 8
        mskttttt = 9
        mskhhmmAMPM = 10
        mskhhmm = 11
    End Enum

    <VB6Object("MSMask.MousePointerConstants")>
    Public Enum MousePointerConstants
        mskDefault = 0
        mskArrow = 1
        mskCross = 2
        mskIBeam = 3
        mskIcon = 4
        mskSize = 5
        mskSizeNESW = 6
        mskSizeNS = 7
        mskSizeNWSE = 8
        mskSizeEW = 9
        mskUpArrow = 10
        mskHourglass = 11
        mskNoDrop = 12
        mskArrowHourglass = 13
        mskArrowQuestion = 14
        mskSizeAll = 15
        ''' <summary>
        ''' The values run from 0 to 15 and then jump to 99.
        ''' </summary>
        mskCustom = 99
    End Enum

    <VB6Object("MSMask.OLEDragConstants")>
    Public Enum OLEDragConstants
        mskOLEDragManual = 0
        mskOLEDragAutomatic = 1
    End Enum

    <VB6Object("MSMask.OLEDropConstants")>
    Public Enum OLEDropConstants
        mskOLEDropNone = 0
        mskOLEDropManual = 1
        ''' <summary>
        ''' Unlike the data-list library's drop enum, this one has a third value, 2, so code shared
        ''' between the two should not assume only 0 and 1 occur.
        ''' </summary>
        mskOLEDropAutomatic = 2
    End Enum

    <VB6Object("MSMask.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        mskOLEDropEffectNone = 0
        mskOLEDropEffectCopy = 1
        mskOLEDropEffectMove = 2
        ''' <summary>
        ''' -(2 ^ 31) evaluates to -2147483648, the lowest Integer with only the top bit set. Or
        ''' with move (2) therefore gives -2147483646.
        ''' </summary>
        mskOLEDropEffectScroll = -(2 ^ 31)    ' -2147483648 => &H80000000&
    End Enum

End Class
