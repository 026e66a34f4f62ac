' Groups the named integer values for this library's alignment, appearance, border, check state,
' clipboard format, drag, error, mouse pointer, selection, OLE drag and drop, scroll bar and style
' settings as enums nested in one class, so callers write names such as
' MSWLess.ScrollBarsConstants.wlBoth. Each enum carries a VB6Object attribute whose string is the
' class name, a dot and the enum name. No member holds state or runs code. Every member has an
' explicit value, so the alphabetical declaration order can change without shifting any number.
Imports System

Public Class MSWLess

    <VB6Object("MSWLess.AlignmentConstants")> _
    Public Enum AlignmentConstants
        wlLeft = 0
        wlRight = 1
    End Enum

    <VB6Object("MSWLess.AlignmentTextConstants")> _
    Public Enum AlignmentTextConstants
        wlCenter = 2
        wlLeftJustify = 0
        wlRightJustify = 1
    End Enum

    <VB6Object("MSWLess.AppearanceConstants")> _
    Public Enum AppearanceConstants
        wl3D = 1
        wlFlat = 0
    End Enum

    <VB6Object("MSWLess.BorderStyleConstants")> _
    Public Enum BorderStyleConstants
        wlFixedSingle = 1
        wlNone = 0
    End Enum

    <VB6Object("MSWLess.CheckValueConstants")> _
    Public Enum CheckValueConstants
        wlChecked = 1
        wlGrayed = 2
        wlUnchecked = 0
    End Enum

    <VB6Object("MSWLess.ClipBoardConstants")> _
    Public Enum ClipBoardConstants
        wlCFBitmap = 2
        wlCFDIB = 8
        wlCFEMetafile = 14
        wlCFFiles = 15
        wlCFMetafile = 3
        wlCFPalette = 9
        ''' <summary>
        ''' This is the only negative member of this enum, and it has the same value as rtfCFRTF and
        ''' ssCFRTF in the other classes.
        ''' </summary>
        wlCFRTF = -16639
        wlCFText = 1
    End Enum

    <VB6Object("MSWLess.DragOverConstants")> _
    Public Enum DragOverConstants
        wlEnter = 0
        wlLeave = 1
        wlOver = 2
    End Enum

    <VB6Object("MSWLess.ErrorConstants")> _
    Public Enum ErrorConstants
        wlDataNotSetForFormat = 676
        wlDataObjectLocked = 672
        wlExpectedAnArgument = 673
        wlFormatNotByteArray = 675
        wlGetNotSupported = 394
        wlInvalidObjectUse = 425
        wlInvalidPicture = 481
        wlInvalidProcedureCall = 5
        wlInvalidPropertyArrayIndex = 381
        wlInvalidPropertyValue = 380
        wlMultiSelectStyleConflict = 30001
        wlObjectVariableNotSet = 91
        wlOutOfMemory = 7
        wlRecursiveOleDrag = 674
        wlSetNotPermitted = 387
        wlSetNotSupported = 383
        wlSetNotSupportedAtRuntime = 382
        wlTypeMismatch = 13
        wlWrongClipboardFormat = 461
    End Enum

    <VB6Object("MSWLess.MousePointerConstants")> _
    Public Enum MousePointerConstants
        wlArrow = 1
        wlArrowHourglass = 13
        wlArrowQuestion = 14
        wlCross = 2
        ''' <summary>
        ''' This is the only member outside the unbroken run 0 to 15 that the others fill.
        ''' </summary>
        wlCustom = 99
        wlDefault = 0
        wlHourglass = 11
        wlIBeam = 3
        wlIcon = 4
        wlNoDrop = 12
        wlSize = 5
        wlSizeAll = 15
        wlSizeEW = 9
        wlSizeNESW = 6
        wlSizeNS = 7
        wlSizeNWSE = 8
        wlUpArrow = 10
    End Enum

    <VB6Object("MSWLess.MultiSelectConstants")> _
    Public Enum MultiSelectConstants
        wlExtended = 2
        wlNoMultiSelect = 0
        wlSimple = 1
    End Enum

    <VB6Object("MSWLess.OLEDragConstants")> _
    Public Enum OLEDragConstants
        wlOLEDragAutomatic = 1
        wlOLEDragManual = 0
    End Enum

    <VB6Object("MSWLess.OLEDropConstants")> _
    Public Enum OLEDropConstants
        wlOLEDropAutomatic = 2
        wlOLEDropManual = 1
        wlOLEDropNone = 0
    End Enum

    <VB6Object("MSWLess.OLEDropEffectConstants")> _
    Public Enum OLEDropEffectConstants
        wlOLEDropEffectCopy = 1
        wlOLEDropEffectMove = 2
        wlOLEDropEffectNone = 0
        ''' <summary>
        ''' &amp;H80000000 is the Integer literal -2147483648, which is the sign bit alone, so it
        ''' can be combined with Or with Copy (1) or Move (2) without overlap; for example, Copy Or
        ''' Scroll gives -2147483647.
        ''' </summary>
        wlOLEDropEffectScroll = &H80000000
    End Enum

    <VB6Object("MSWLess.ScrollBarsConstants")> _
    Public Enum ScrollBarsConstants
        wlBoth = 3
        wlHorizontal = 1
        wlNoScrollBars = 0
        wlVertical = 2
    End Enum

    <VB6Object("MSWLess.StyleComboConstants")> _
    Public Enum StyleComboConstants
        wlDropdownCombo = 0
        wlDropdownList = 2
        wlSimpleCombo = 1
    End Enum

    <VB6Object("MSWLess.StyleConstants")> _
    Public Enum StyleConstants
        wlGraphical = 1
        wlStandard = 0
    End Enum

    <VB6Object("MSWLess.StyleListConstants")> _
    Public Enum StyleListConstants
        wllCheckbox = 1
        wllStandard = 0
    End Enum
End Class
