' Holds the common controls library's constants as Integer enums nested in one class, each tagged
' with a VB6Object attribute naming the library and the enum. Several enums reuse the same small
' numbers under different names and types, such as the label-edit, appearance and pressed states,
' so values convert between them by number only. Most enums are plain 0-based choices. A few are
' bit sets or hold negative values, and code that combines or range-checks values has to allow for
' those.
Imports Microsoft.VisualBasic

Public Class MSComctlLib

    ' MSComctlLib enumerators

    <VB6Object("MSComctlLib.AppearanceConstants")>
    Public Enum AppearanceConstants
        ccFlat = 0
        cc3D = 1
    End Enum

    <VB6Object("MSComctlLib.BorderStyleConstants")>
    Public Enum BorderStyleConstants
        ccNone = 0
        ccFixedSingle = 1
    End Enum

    <VB6Object("MSComctlLib.ButtonStyleConstants")>
    Public Enum ButtonStyleConstants
        tbrDefault = 0
        tbrCheck = 1
        tbrButtonGroup = 2
        tbrSeparator = 3
        tbrPlaceholder = 4
        tbrDropdown = 5
    End Enum

    <VB6Object("MSComctlLib.ClipBoardConstants")>
    Public Enum ClipBoardConstants
        ccCFText = 1
        ccCFBitmap = 2
        ccCFMetafile = 3
        ccCFDIB = 8
        ccCFPalette = 9
        ccCFEMetafile = 14
        ccCFFiles = 15
        ''' <summary>
        ''' The rich-text format value is negative while the other clipboard formats are small
        ''' positive numbers, so treat format numbers as signed.
        ''' </summary>
        ccCFRTF = -16639
    End Enum

    <VB6Object("MSComctlLib.DragOverConstants")>
    Public Enum DragOverConstants
        ''' <summary>
        ''' The enter, leave and over states are 0, 1 and 2 in that order. The lowercase names work
        ''' as written because Visual Basic identifiers are not case-sensitive.
        ''' </summary>
        ccenter = 0
        ccleave = 1
        ccover = 2
    End Enum

    <VB6Object("MSComctlLib.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' The values from 5 to 680 are general Visual Basic runtime error numbers that recur in
        ''' the other libraries' error enums. The 356xx and 357xx values appear only in this enum
        ''' among these classes.
        ''' </summary>
        ccInvalidProcedureCall = 5
        ccOutOfMemory = 7
        ccTypeMismatch = 13
        ccObjectVariableNotSet = 91
        ccInvalidPropertyValue = 380
        ccSetNotSupportedAtRuntime = 382
        ccSetNotSupported = 383
        ccSetNotPermitted = 387
        ccGetNotSupported = 394
        ccInvalidPicture = 481
        ccInvalidObjectUse = 425
        ccWrongClipboardFormat = 461
        ccDataObjectLocked = 672
        ccExpectedAnArgument = 673
        ccRecursiveOleDrag = 674
        ccFormatNotByteArray = 675
        ccDataNotSetForFormat = 676
        ''' <summary>
        ''' The members are not in numeric order: 35607 follows 35614, 35604 follows 35700, and
        ''' 35617 precedes 35616. The values 35608, 35609, 35612 and 35618 have no member, so a
        ''' number in the 35600 to 35619 range may match nothing.
        ''' </summary>
        ccIndexOutOfBounds = 35600
        ccElemNotFound = 35601
        ccNonUniqueKey = 35602
        ccInvalidKey = 35603
        ccElemNotPartOfCollection = 35605
        ccCollectionChangedDuringEnum = 35606
        ccWouldIntroduceCycle = 35614
        ccMissingRequiredArg = 35607
        ccBadObjectReference = 35610
        ccCircularReference = 35700
        ccCol1MustBeLeftAligned = 35604
        ccReadOnlyIfHasImages = 35611
        ccImageListMustBeInitialized = 35613
        ccNotSameSize = 35615
        ccImageListLocked = 35617
        ccMaxPanelsExceeded = 35616
        ccMaxButtonsExceeded = 35619
        ccInvalidSafeModeProcCall = 680
    End Enum

    <VB6Object("MSComctlLib.ImageComboStyleConstants")>
    Public Enum ImageComboStyleConstants
        ''' <summary>
        ''' These are the same 0, 1 and 2 values as the data-list library's StyleConstants, so the
        ''' two map onto each other by number.
        ''' </summary>
        ImgCboDropdownCombo = 0
        ImgCboSimpleCombo = 1
        ImgCboDropdownList = 2
    End Enum

    <VB6Object("MSComctlLib.ImageDrawConstants")>
    Public Enum ImageDrawConstants
        imlNormal = 0
        imlTransparent = 1
        imlSelected = 2
        imlFocus = 3
    End Enum

    <VB6Object("MSComctlLib.LabelEditConstants")>
    Public Enum LabelEditConstants
        ''' <summary>
        ''' These match lvwAutomatic and lvwManual in ListLabelEditConstants by value. The enums are
        ''' separate types, though, so passing one where the other is expected needs an explicit
        ''' conversion under Option Strict.
        ''' </summary>
        tvwAutomatic = 0
        tvwManual = 1
    End Enum

    <VB6Object("MSComctlLib.ListArrangeConstants")>
    Public Enum ListArrangeConstants
        lvwNone = 0
        lvwAutoLeft = 1
        lvwAutoTop = 2
    End Enum

    <VB6Object("MSComctlLib.ListColumnAlignmentConstants")>
    Public Enum ListColumnAlignmentConstants
        lvwColumnLeft = 0
        lvwColumnRight = 1
        lvwColumnCenter = 2
    End Enum

    <VB6Object("MSComctlLib.ListFindItemHowConstants")>
    Public Enum ListFindItemHowConstants
        lvwWhole = 0
        lvwPartial = 1
    End Enum

    <VB6Object("MSComctlLib.ListFindItemWhereConstants")>
    Public Enum ListFindItemWhereConstants
        lvwText = 0
        lvwSubItem = 1
        lvwTag = 2
    End Enum

    <VB6Object("MSComctlLib.ListLabelEditConstants")>
    Public Enum ListLabelEditConstants
        lvwAutomatic = 0
        lvwManual = 1
    End Enum

    <VB6Object("MSComctlLib.ListPictureAlignmentConstants")>
    Public Enum ListPictureAlignmentConstants
        lvwTopLeft = 0
        lvwTopRight = 1
        lvwBottomLeft = 2
        lvwBottomRight = 3
        lvwCenter = 4
        lvwTile = 5
    End Enum

    <VB6Object("MSComctlLib.ListSortOrderConstants")>
    Public Enum ListSortOrderConstants
        lvwAscending = 0
        lvwDescending = 1
    End Enum

    <VB6Object("MSComctlLib.ListTextBackgroundConstants")>
    Public Enum ListTextBackgroundConstants
        lvwTransparent = 0
        lvwOpaque = 1
    End Enum

    <VB6Object("MSComctlLib.ListViewConstants")>
    Public Enum ListViewConstants
        lvwIcon = 0
        lvwSmallIcon = 1
        lvwList = 2
        lvwReport = 3
    End Enum

    <VB6Object("MSComctlLib.MousePointerConstants")>
    Public Enum MousePointerConstants
        ''' <summary>
        ''' Values 0 to 15 run without gaps and ccCustom jumps to 99, so a range check over 0 to 15
        ''' would exclude it.
        ''' </summary>
        ccDefault = 0
        ccArrow = 1
        ccCross = 2
        ccIBeam = 3
        ccIcon = 4
        ccSize = 5
        ccSizeNESW = 6
        ccSizeNS = 7
        ccSizeNWSE = 8
        ccSizeEW = 9
        ccUpArrow = 10
        ccHourglass = 11
        ccNoDrop = 12
        ccArrowHourglass = 13
        ccArrowQuestion = 14
        ccSizeAll = 15
        ccCustom = 99
    End Enum

    <VB6Object("MSComctlLib.OLEDragConstants")>
    Public Enum OLEDragConstants
        ccOLEDragManual = 0
        ccOLEDragAutomatic = 1
    End Enum

    <VB6Object("MSComctlLib.OLEDropConstants")>
    Public Enum OLEDropConstants
        ccoledropnone = 0
        ccoledropmanual = 1
    End Enum

    <VB6Object("MSComctlLib.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        ccoledropeffectnone = 0
        ccoledropeffectcopy = 1
        ccoledropeffectmove = 2
        ''' <summary>
        ''' 2 ^ 31 is evaluated as the Double 2147483648 and then negated to -2147483648, the lowest
        ''' Integer. Only the top bit is set, so it combines with copy or move by Or:
        ''' ccoledropeffectmove Or ccoledropeffectscroll is -2147483646.
        ''' </summary>
        ccoledropeffectscroll = -(2 ^ 31)    ' -2147483648 => &H80000000&
    End Enum

    <VB6Object("MSComctlLib.OrientationConstants")>
    Public Enum OrientationConstants
        ccOrientationHorizontal = 0
        ccOrientationVertical = 1
    End Enum

    <VB6Object("MSComctlLib.PanelAlignmentConstants")>
    Public Enum PanelAlignmentConstants
        sbrLeft = 0
        sbrCenter = 1
        sbrRight = 2
    End Enum

    <VB6Object("MSComctlLib.PanelAutoSizeConstants")>
    Public Enum PanelAutoSizeConstants
        sbrNoAutoSize = 0
        sbrSpring = 1
        sbrContents = 2
    End Enum

    <VB6Object("MSComctlLib.PanelBevelConstants")>
    Public Enum PanelBevelConstants
        sbrNoBevel = 0
        sbrInset = 1
        sbrRaised = 2
    End Enum

    <VB6Object("MSComctlLib.PanelStyleConstants")>
    Public Enum PanelStyleConstants
        sbrText = 0
        sbrCaps = 1
        sbrNum = 2
        sbrIns = 3
        sbrScrl = 4
        sbrTime = 5
        sbrDate = 6
        sbrKana = 7
    End Enum

    <VB6Object("MSComctlLib.PlacementConstants")>
    Public Enum PlacementConstants
        tabPlacementTop = 0
        tabPlacementBottom = 1
        tabPlacementLeft = 2
        tabPlacementRight = 3
    End Enum

    <VB6Object("MSComctlLib.SbarStyleConstants")>
    Public Enum SbarStyleConstants
        sbrNormal = 0
        sbrSimple = 1
    End Enum

    <VB6Object("MSComctlLib.ScrollingConstants")>
    Public Enum ScrollingConstants
        ccScrollingStandard = 0
        ccScrollingSmooth = 1
    End Enum

    <VB6Object("MSComctlLib.TabSelStyleConstants")>
    Public Enum TabSelStyleConstants
        tabTabStandard = 0
        tabTabOpposite = 1
    End Enum

    <VB6Object("MSComctlLib.TabStyleConstants")>
    Public Enum TabStyleConstants
        tabTabs = 0
        tabButtons = 1
        tabFlatButtons = 2
    End Enum

    <VB6Object("MSComctlLib.TabWidthStyleConstants")>
    Public Enum TabWidthStyleConstants
        tabJustified = 0
        tabNonJustified = 1
        tabFixed = 2
    End Enum

    <VB6Object("MSComctlLib.TextPositionConstants")>
    Public Enum TextPositionConstants
        sldAboveLeft = 0
        sldBelowRight = 1
    End Enum

    <VB6Object("MSComctlLib.TickStyleConstants")>
    Public Enum TickStyleConstants
        sldBottomRight = 0
        sldTopLeft = 1
        sldBoth = 2
        sldNoTicks = 3
    End Enum

    <VB6Object("MSComctlLib.ToolbarStyleConstants")>
    Public Enum ToolbarStyleConstants
        tbrStandard = 0
        tbrFlat = 1
    End Enum

    <VB6Object("MSComctlLib.ToolbarTextAlignConstants")>
    Public Enum ToolbarTextAlignConstants
        tbrTextAlignBottom = 0
        tbrTextAlignRight = 1
    End Enum

    <VB6Object("MSComctlLib.TreeLineStyleConstants")>
    Public Enum TreeLineStyleConstants
        tvwTreeLines = 0
        tvwRootLines = 1
    End Enum

    <VB6Object("MSComctlLib.TreeRelationshipConstants")>
    Public Enum TreeRelationshipConstants
        tvwFirst = 0
        tvwLast = 1
        tvwNext = 2
        tvwPrevious = 3
        tvwChild = 4
    End Enum

    <VB6Object("MSComctlLib.TreeStyleConstants")>
    Public Enum TreeStyleConstants
        ''' <summary>
        ''' The values 0 to 7 act as three bits: 1 adds pictures, 2 adds plus/minus signs and 4 adds
        ''' tree lines. So tvwTreelinesPlusMinusPictureText is 4 Or 2 Or 1 = 7.
        ''' </summary>
        tvwTextOnly = 0
        tvwPictureText = 1
        tvwPlusMinusText = 2
        tvwPlusPictureText = 3
        tvwTreelinesText = 4
        tvwTreelinesPictureText = 5
        tvwTreelinesPlusMinusText = 6
        tvwTreelinesPlusMinusPictureText = 7
    End Enum

    <VB6Object("MSComctlLib.VB4AppearanceConstants")>
    Public Enum VB4AppearanceConstants
        ''' <summary>
        ''' These are the same 0 and 1 values as ccFlat and cc3D in AppearanceConstants.
        ''' </summary>
        vbFlat = 0
        vb3D = 1
    End Enum

    <VB6Object("MSComctlLib.ValueConstants")>
    Public Enum ValueConstants
        tbrUnpressed = 0
        tbrPressed = 1
    End Enum

End Class
