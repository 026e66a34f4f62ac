' Collects the named integer values for a rich text library's appearance, border, clipboard,
' display, drag, error, find, load and save, mouse pointer, OLE drag and drop, scroll bar and
' selection alignment settings as enums nested in one class. Each enum carries a VB6Object
' attribute built from the class name and the enum name, and no member holds state or runs code.
' Most members are listed in value order, but every value is explicit, so reordering them changes
' nothing.
Imports System

Public Class RichTextLib

    <VB6Object("RichTextLib.AppearanceConstants")> _
    Public Enum AppearanceConstants
        rtfFlat = 0
        rtfThreeD = 1
    End Enum

    <VB6Object("RichTextLib.BorderStyleConstants")> _
    Public Enum BorderStyleConstants
        rtfNoBorder = 0
        rtfFixedSingle = 1
    End Enum

    <VB6Object("RichTextLib.ClipBoardConstants")> _
    Public Enum ClipBoardConstants
        rtfCFText = 1
        rtfCFBitmap = 2
        rtfCFMetafile = 3
        rtfCFDIB = 8
        rtfCFPalette = 9
        rtfCFEMetafile = 14
        rtfCFFiles = 15
        ''' <summary>
        ''' This has the same negative value as wlCFRTF and ssCFRTF, and it is the only negative
        ''' member here.
        ''' </summary>
        rtfCFRTF = -16639
    End Enum

    <VB6Object("RichTextLib.DisplayTypeConstants")> _
    Public Enum DisplayTypeConstants
        rtfDisplayContent = 0
        rtfDisplayIcon = 1
    End Enum

    <VB6Object("RichTextLib.DragOverConstants")> _
    Public Enum DragOverConstants
        rtfEnter = 0
        rtfLeave = 1
        rtfOver = 2
    End Enum

    <VB6Object("RichTextLib.ErrorConstants")> _
    Public Enum ErrorConstants
        rtfOutOfMemory = 7
        rtfInvalidPropertyValue = 380
        rtfInvalidPropertyArrayIndex = 381
        rtfSetNotSupported = 383
        rtfSetNotPermitted = 387
        rtfGetNotSupported = 394
        rtfInvalidProcedureCall = 5
        rtfInvalidObjectUse = 425
        rtfWrongClipboardFormat = 461
        rtfDataObjectLocked = 672
        rtfExpectedAnArgument = 673
        rtfRecursiveOleDrag = 674
        rtfFormatNotByteArray = 675
        rtfDataNotSetInFormat = 676
        rtfPathFileAccessError = 75
        rtfInvalidFileFormat = 321
        rtfInvalidCharPosition = 32000
        rtfInvalidHdc = 32001
        rtfCannotLoadFile = 32002
        rtfProtected = 32011
        rtfInvalidKeyName = 32005
        rtfInvalidClassName = 32006
        rtfKeyNotFound = 32007
        rtfOLESourceRequired = 32008
        rtfNonUniqueKey = 32009
        rtfInvalidObject = 32010
        rtfOleCreate = 32012
        rtfOleServer = 32013
    End Enum

    <VB6Object("RichTextLib.FindConstants")> _
    Public Enum FindConstants
        rtfWholeWord = 2
        rtfMatchCase = 4
        rtfNoHighlight = 8
    End Enum

    <VB6Object("RichTextLib.LoadSaveConstants")> _
    Public Enum LoadSaveConstants
        rtfRTF = 0
        rtfText = 1
    End Enum

    <VB6Object("RichTextLib.MousePointerConstants")> _
    Public Enum MousePointerConstants
        rtfDefault = 0
        rtfArrow = 1
        rtfCross = 2
        rtfIBeam = 3
        rtfIcon = 4
        rtfSize = 5
        rtfSizeNESW = 6
        rtfSizeNS = 7
        rtfSizeNWSE = 8
        rtfSizeEW = 9
        rtfUpArrow = 10
        rtfHourglass = 11
        rtfNoDrop = 12
        rtfArrowHourglass = 13
        rtfArrowQuestion = 14
        rtfSizeAll = 15
        rtfCustom = 99
    End Enum

    <VB6Object("RichTextLib.OLEDragConstants")> _
    Public Enum OLEDragConstants
        rtfOLEDragManual = 0
        rtfOLEDragAutomatic = 1
    End Enum

    <VB6Object("RichTextLib.OLEDropConstants")> _
    Public Enum OLEDropConstants
        rtfOLEDropNone = 0
        rtfOLEDropManual = 1
        rtfOLEDropAutomatic = 2
    End Enum

    <VB6Object("RichTextLib.OLEDropEffectConstants")> _
    Public Enum OLEDropEffectConstants
        rtfOLEDropEffectNone = 0
        rtfOLEDropEffectCopy = 1
        rtfOLEDropEffectMove = 2
        ''' <summary>
        ''' This is the sign bit alone (-2147483648), so it combines with Copy or Move by Or without
        ''' touching their bits.
        ''' </summary>
        rtfOLEDropEffectScroll = &H80000000
    End Enum

    <VB6Object("RichTextLib.ScrollBarsConstants")> _
    Public Enum ScrollBarsConstants
        rtfNone = 0
        rtfHorizontal = 1
        rtfVertical = 2
        rtfBoth = 3
    End Enum

    <VB6Object("RichTextLib.SelAlignmentConstants")> _
    Public Enum SelAlignmentConstants
        rtfLeft = 0
        rtfRight = 1
        rtfCenter = 2
    End Enum
End Class
