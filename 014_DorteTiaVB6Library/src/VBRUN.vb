''' <summary>
''' The VB6 runtime (VBRUN) enumerators that the library and its callers name, in a class of their
''' own like the other libraries' enums. Values are those of the VB6 runtime.
''' </summary>
Public Class VBRUN

    Public Enum AlignConstants
        vbAlignNone = 0
        vbAlignTop = 1
        vbAlignBottom = 2
        vbAlignLeft = 3
        vbAlignRight = 4
    End Enum

    Public Enum AlignmentConstants
        vbLeftJustify = 0
        vbRightJustify = 1
        vbCenter = 2
    End Enum

    Public Enum ApplicationStartConstants
        vbSModeStandalone = 0
        vbSModeAutomation = 1
    End Enum

    Public Enum AsyncStatusCodeConstants
        vbAsyncStatusCodeError = 0
        vbAsyncStatusCodeEndSyncOperation = 16
    End Enum

    Public Enum AsyncTypeConstants
        vbAsyncTypePicture = 0
        vbAsyncTypeFile = 1
        vbAsyncTypeByteArray = 2
    End Enum

    Public Enum BorderStyleConstants
        vbTransparent = 0
        vbBSSolid = 1
        vbBSDash = 2
        vbBSDot = 3
        vbBSDashDot = 4
        vbBSDashDotDot = 5
        vbBSInsideSolid = 6
        BorderSolidLine = 1
        BorderDash = 2
        BorderDot = 3
        BorderDashDot = 4
        BorderDashDotDot = 5
    End Enum

    Public Enum ButtonConstants
        vbButtonStandard = 0
        vbButtonGraphical = 1
        VB6_BUTTON_GRAPHICAL = 1
    End Enum

    Public Enum CheckBoxConstants
        vbUnchecked = 0
        vbChecked = 1
        vbGrayed = 2
    End Enum

    Public Enum ClipBoardConstants
        vbCFText = 1
        vbCFBitmap = 2
        vbCFMetafile = 3
        vbCFDIB = 8
        vbCFPalette = 9
        vbCFEMetafile = 14
        vbCFFiles = 15
        vbCFLink = &HBF00
        vbCFRTF = &HBF01
    End Enum

    Public Enum ColorConstants
        vbBlack = 0
        vbRed = &HFF
        vbGreen = &HFF00
        vbYellow = &HFFFF
        vbBlue = &HFF0000
        vbMagenta = &HFF00FF
        vbCyan = &HFFFF00
        vbWhite = &HFFFFFF
    End Enum

    Public Enum ComboBoxConstants
        vbComboDropdown = 0
        vbComboSimple = 1
        vbComboDropdownList = 2
        vbComboDropList = 2
    End Enum

    Public Enum DragConstants
        vbCancel = 0
        vbBeginDrag = 1
        vbEndDrag = 2
    End Enum

    Public Enum DragModeConstants
        vbManual = 0
        vbAutomatic = 1
    End Enum

    Public Enum DragOverConstants
        vbEnter = 0
        vbLeave = 1
        vbOver = 2
    End Enum

    Public Enum OLEDropEffectConstants As Integer
        vbDropEffectNone = 0
        vbDropEffectCopy = 1
        vbDropEffectMove = 2
        vbDropEffectScroll = &H80000000
    End Enum

    Public Enum DragDropConstants As Integer
        vbDropEffectNone = 0
        vbDropEffectCopy = 1
        vbDropEffectMove = 2
        vbDropEffectScroll = &H80000000
    End Enum

    Public Enum DragDropEffectsConstants As Integer
        vbDropEffectNone = 0
        vbDropEffectCopy = 1
        vbDropEffectMove = 2
        vbDropEffectScroll = &H80000000
    End Enum

    Public Enum DrawModeConstants
        vbBlackness = 1
        vbNotMergePen = 2
        vbMaskNotPen = 3
        vbNotCopyPen = 4
        vbMaskPenNot = 5
        vbInvert = 6
        vbXorPen = 7
        vbNotMaskPen = 8
        vbMaskPen = 9
        vbNotXorPen = 10
        vbNop = 11
        vbMergeNotPen = 12
        vbCopyPen = 13
        vbMergePenNot = 14
        vbMergePen = 15
        vbWhiteness = 16
    End Enum

    Public Enum DrawStyleConstants
        vbSolid = 0
        vbDash = 1
        vbDot = 2
        vbDashDot = 3
        vbDashDotDot = 4
        vbInvisible = 5
        vbInsideSolid = 6
    End Enum

    Public Enum FillStyleConstants
        vbFSSolid = 0
        vbFSTransparent = 1
        vbHorizontalLine = 2
        vbVerticalLine = 3
        vbUpwardDiagonal = 4
        vbDownwardDiagonal = 5
        vbCross = 6
        vbDiagonalCross = 7
    End Enum

    Public Enum FormArrangeConstants
        vbCascade = 0
        vbTileHorizontal = 1
        vbTileVertical = 2
        vbArrangeIcons = 3
    End Enum

    Public Enum FormBorderStyleConstants
        vbBSNone = 0
        vbFixedSingle = 1
        VB6_FixedSingle = 1
        vbSizable = 2
        vbFixedDouble = 3
        vbFixedDialog = 3
        FixedDialog = 3
        vbFixedToolWindow = 4
        vbSizableToolWindow = 5
    End Enum

    Public Enum FormWindowStateConstants
        vbNormal = 0
        vbMinimized = 1
        vbMaximized = 2
    End Enum

    ''' <summary>Options of the Line method: Step on the first point, Step on the second, B, BF.</summary>
    <Flags>
    Public Enum GraphicsOptions
        None = 0
        [Step] = 1
        Step2 = 2
        Box = 4
        BoxFilled = 8
        vbGraphicsDefault = 0
        vbRelative1 = 1
        vbRelative2 = 2
        vbBorder = 4
        vbFilled = 8
        vbBoxFilled = 8
    End Enum

    Public Enum LinkModeConstants
        vbLinkNone = 0
        vbLinkSource = 1
        vbLinkAutomatic = 1
        vbLinkManual = 2
        vbLinkNotify = 3
    End Enum

    Public Enum ListBoxConstants
        vbListBoxStandard = 0
        vbListBoxCheckbox = 1
    End Enum

    Public Enum MenuControlConstants
        vbPopupMenuLeftAlign = 0
        vbPopupMenuRightButton = 2
        vbPopupMenuCenterAlign = 4
        vbPopupMenuRightAlign = 8
    End Enum

    Public Enum MousePointerConstants
        vbDefault = 0
        vbArrow = 1
        vbCrosshair = 2
        vbIbeam = 3
        vbIconPointer = 4
        vbSizePointer = 5
        vbSizeNESW = 6
        vbSizeNS = 7
        vbSizeNWSE = 8
        vbSizeWE = 9
        vbUpArrow = 10
        vbHourglass = 11
        vbNoDrop = 12
        vbArrowHourglass = 13
        vbArrowQuestion = 14
        vbSizeAll = 15
        vbCustom = 99
    End Enum

    Public Enum MultiSelectConstants
        vbMultiSelectNone = 0
        vbMultiSelectSimple = 1
        vbMultiSelectExtended = 2
    End Enum

    Public Enum OLEDragConstants
        vbOLEDragManual = 0
        vbOLEDragAutomatic = 1
    End Enum

    Public Enum OLEDropConstants
        vbOLEDropNone = 0
        vbOLEDropManual = 1
        vbOLEDropAutomatic = 2
    End Enum

    Public Enum PaletteModeConstants
        vbPaletteModeHalftone = 0
        vbPaletteModeUseZOrder = 1
        vbPaletteModeCustom = 2
        vbPaletteModeContainer = 3
        vbPaletteModeNone = 4
        vbPaletteModeObject = 5
    End Enum

    Public Enum ParentControlsType
        vbNoExtender = 0
        vbExtender = 1
    End Enum

    Public Enum PictureTypeConstants
        vbPicTypeNone = 0
        vbPicTypeBitmap = 1
        vbPicTypeMetafile = 2
        vbPicTypeIcon = 3
        vbPicTypeEMetafile = 4
    End Enum

    Public Enum PrinterObjectConstants
        vbPRORPortrait = 1
        vbPRORLandscape = 2
        vbPRCMMonochrome = 1
        vbPRCMColor = 2
    End Enum

    Public Enum QueryUnloadConstants
        vbFormControlMenu = 0
        vbFormCode = 1
        vbAppWindows = 2
        vbAppTaskManager = 3
        vbFormMDIForm = 4
        vbFormOwner = 5
    End Enum

    Public Enum ScaleModeConstants
        vbUser = 0
        vbTwips = 1
        vbPoints = 2
        vbPixels = 3
        vbCharacters = 4
        vbInches = 5
        vbMillimeters = 6
        vbCentimeters = 7
        vbHimetric = 8
        vbContainerPosition = 9
        vbContainerSize = 10
    End Enum

    Public Enum ScrollBarConstants
        vbSBNone = 0
        vbHorizontal = 1
        vbVertical = 2
        vbBoth = 3
    End Enum

    Public Enum ShapeConstants
        vbShapeRectangle = 0
        vbShapeSquare = 1
        vbShapeOval = 2
        vbShapeCircle = 3
        vbShapeRoundedRectangle = 4
        vbShapeRoundedSquare = 5
    End Enum

    Public Enum StartUpPositionConstants
        vbStartUpManual = 0
        vbStartUpOwner = 1
        vbStartUpScreen = 2
        CenterScreen = 2
        vbStartUpWindowsDefault = 3
    End Enum

    Public Enum ZOrderConstants
        vbBringToFront = 0
        vbSendToBack = 1
    End Enum

End Class
