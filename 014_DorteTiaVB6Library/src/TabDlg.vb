' Holds the named integer values for a tabbed dialog's clipboard formats, drag states, errors,
' mouse pointers, OLE drop modes and effects, style and tab placement as enums nested in one
' class. Each enum has a VB6Object attribute built from the class name and the enum name.
Imports System

Public Class TabDlg

    <VB6Object("TabDlg.ClipBoardConstants")> _
    Public Enum ClipBoardConstants
        ssCFText = 1
        ssCFBitmap = 2
        ssCFMetafile = 3
        ssCFDIB = 8
        ssCFPalette = 9
        ssCFEMetafile = 14
        ssCFFiles = 15
        ''' <summary>
        ''' This is the only negative member, with the same value as wlCFRTF and rtfCFRTF.
        ''' </summary>
        ssCFRTF = -16639
    End Enum

    <VB6Object("TabDlg.DragOverConstants")> _
    Public Enum DragOverConstants
        ssEnter = 0
        ssLeave = 1
        ssOver = 2
    End Enum

    <VB6Object("TabDlg.ErrorConstants")> _
    Public Enum ErrorConstants
        ssOutOfMemory = 7
        ssInvalidPropertyValue = 380
        ssSetNotSupported = 383
        ssGetNotSupported = 394
        ssBadIndex = 381
        ssInvalidPicture = 481
        ssDataObjectLocked = 672
        ssExpectedAnArgument = 673
        ssInvalidProcedureCall = 5
        ssInvalidObjectUse = 425
        ssWrongClipboardFormat = 461
        ssRecursiveOleDrag = 674
        ssFormatNotByteArray = 675
        ssDataNotSetForFormat = 676
    End Enum

    <VB6Object("TabDlg.MousePointerConstants")> _
    Public Enum MousePointerConstants
        ssDefault = 0
        ssArrow = 1
        ssCross = 2
        ssIBeam = 3
        ssIcon = 4
        ssSize = 5
        ssSizeNESW = 6
        ssSizeNS = 7
        ssSizeNWSE = 8
        ssSizeEW = 9
        ssUpArrow = 10
        ssHourglass = 11
        ssNoDrop = 12
        ssArrowHourglass = 13
        ssArrowQuestion = 14
        ssSizeAll = 15
        ''' <summary>
        ''' This is the only member outside the unbroken run 0 to 15.
        ''' </summary>
        ssCustom = 99
    End Enum

    <VB6Object("TabDlg.OLEDropConstants")> _
    Public Enum OLEDropConstants
        ssOLEDropNone = 0
        ssOLEDropManual = 1
    End Enum

    <VB6Object("TabDlg.OLEDropEffectConstants")> _
    Public Enum OLEDropEffectConstants
        ssOLEDropEffectNone = 0
        ssOLEDropEffectCopy = 1
        ssOLEDropEffectMove = 2
        ''' <summary>
        ''' The sign bit alone (-2147483648) leaves the bits of Copy (1) and Move (2) free for
        ''' combining with Or.
        ''' </summary>
        ssOLEDropEffectScroll = &H80000000
    End Enum

    <VB6Object("TabDlg.StyleConstants")> _
    Public Enum StyleConstants
        ssStyleTabbedDialog = 0
        ssStylePropertyPage = 1
    End Enum

    <VB6Object("TabDlg.TabOrientationConstants")> _
    Public Enum TabOrientationConstants
        ''' <summary>
        ''' The values 0 to 3 go top, bottom, left, right, which is not clockwise order, so map them
        ''' by name and not by turning order.
        ''' </summary>
        ssTabOrientationTop = 0
        ssTabOrientationBottom = 1
        ssTabOrientationLeft = 2
        ssTabOrientationRight = 3
    End Enum
End Class
