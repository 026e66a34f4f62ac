''' <summary>
''' Holds the enumeration types for a set of control-related constants, each with explicitly fixed
''' integer values and a VB6Object attribute pairing the enum with a dotted name. The class has no
''' fields or methods, so there is no shared state and no call order; code reads these values by
''' member name or compares them with stored integers. Several enums list members out of numeric
''' order or with gaps, so code must rely on the declared values rather than the position in the
''' list.
''' </summary>
Public Class MSComCtl2
    <VB6Object("MSComCtl2.AlignmentConstants")> _
    Public Enum AlignmentConstants
        cc2AlignmentLeft = 0
        cc2AlignmentRight = 1
    End Enum

    <VB6Object("MSComCtl2.AppearanceConstants")> _
    Public Enum AppearanceConstants
        cc2Flat = 0
        cc23D = 1
    End Enum

    <VB6Object("MSComCtl2.ArrowsConstants")> _
    Public Enum ArrowsConstants
        cc2Both = 0
        cc2LeftUp = 1
        cc2RightDown = 2
    End Enum

    <VB6Object("MSComCtl2.BackStyleConstants")> _
    Public Enum BackStyleConstants
        cc2BackstyleTransparent = 0
        cc2BackstyleOpaque = 1
    End Enum

    <VB6Object("MSComCtl2.BorderStyle")> _
    Public Enum BorderStyle
        cc2None = 0
        cc2FixedSingle = 1
    End Enum

    <VB6Object("MSComCtl2.ClipBoardConstants")> _
    Public Enum ClipBoardConstants
        cc2CFText = 1
        cc2CFBitmap = 2
        cc2CFMetafile = 3
        ''' <summary>
        ''' The numbering is not contiguous (1, 2, 3, 8, 9, 14, 15), so looping over consecutive
        ''' integers would hit values with no named member.
        ''' </summary>
        cc2CFDIB = 8
        cc2CFPalette = 9
        cc2CFEMetafile = 14
        cc2CFFiles = 15
        ''' <summary>
        ''' This is the only negative member of the enum, so a check that assumes formats are
        ''' positive would reject it.
        ''' </summary>
        cc2CFRTF = -16639
    End Enum

    <VB6Object("MSComCtl2.DayConstants")> _
    Public Enum DayConstants
        ''' <summary>
        ''' Days run from 1 to 7 rather than starting at zero, so a default Integer of 0 converts to
        ''' no named day.
        ''' </summary>
        mvwSunday = 1
        mvwMonday = 2
        mvwTuesday = 3
        mvwWednesday = 4
        mvwThursday = 5
        mvwFriday = 6
        mvwSaturday = 7
    End Enum

    <VB6Object("MSComCtl2.DragOverConstants")> _
    Public Enum DragOverConstants
        cc2Enter = 0
        cc2Leave = 1
        cc2Over = 2
    End Enum

    <VB6Object("MSComCtl2.ErrorConstants")> _
    Public Enum ErrorConstants
        ''' <summary>
        ''' Members are sorted by name, not by value, and the values range from 5 to 35789, so
        ''' matching an error must compare values rather than rely on order.
        ''' </summary>
        cc2AutoBuddyNotSet = 35756
        cc2BadFileNameOrNumber = 52
        cc2BuddyNotASibling = 35760
        cc2CantStopAutoPlay = 35759
        cc2DataNotSetForFormat = 676
        cc2DataObjectLocked = 672
        cc2DateOutOfRange = 35773
        cc2DTPickerError = 35788
        cc2ErrorClosingVideo = 35758
        cc2ErrorDuringSet = 35751
        cc2ErrorOpeningVideo = 35752
        cc2ErrorPlayingVideo = 35753
        cc2ErrorStoppingVideo = 35757
        cc2ExpectedAnArgument = 673
        cc2FileNotFound = 53
        cc2FormatNotByteArray = 675
        cc2GetNotSupported = 394
        cc2InconsistentObject = 35750
        cc2InvalidMaxDate = 35771
        cc2InvalidMaxDateMin = 35774
        cc2InvalidMinDate = 35772
        cc2InvalidMinDateMax = 35775
        cc2InvalidObjectUse = 425
        cc2InvalidProcedureCall = 5
        cc2InvalidPropertyValue = 380
        cc2InvalidRange = 35770
        cc2InvalidRowColTotal = 35777
        cc2InvalidRowColValue = 35776
        cc2MonthViewError = 35778
        cc2NoUpDownAsBuddy = 35761
        cc2NoValidBuddyCtl = 35754
        cc2NullValueNotAllowed = 35787
        cc2RecursiveOleDrag = 674
        cc2ScrollValueOutOfRange = 35789
        cc2SetDayMultiSelectOn = 35779
        cc2SetDayOfWeekMultiSelectOn = 35780
        cc2SetMaxSelCountMultiSelectOff = 35784
        cc2SetMonthMultiSelectOn = 35781
        cc2SetNotSupported = 383
        cc2SetNotSupportedAtRuntime = 382
        cc2SetSelEndMultiSelectOff = 35785
        cc2SetSelStartMultiSelectOff = 35786
        cc2SetWeekMultiSelectOn = 35782
        cc2SetYearMultiSelectOn = 35783
        cc2VideoNotOpen = 35755
        cc2WrongClipboardFormat = 461
    End Enum

    <VB6Object("MSComCtl2.FlatScrollBarAppearanceConstants")> _
    Public Enum FlatScrollBarAppearanceConstants
        ''' <summary>
        ''' Here 3D is 0 and flat is 1, which is the reverse of AppearanceConstants. Converting
        ''' between the two enums must therefore map by name, because a plain numeric cast would
        ''' swap the styles.
        ''' </summary>
        fsb3D = 0
        fsbFlat = 1
        fsbTrack3D = 2
    End Enum

    <VB6Object("MSComCtl2.FormatConstant")> _
    Public Enum FormatConstant
        dtpLongDate = 0
        dtpShortDate = 1
        dtpTime = 2
        dtpCustom = 3
    End Enum

    <VB6Object("MSComCtl2.MonthConstants")> _
    Public Enum MonthConstants
        ''' <summary>
        ''' Months are numbered 1 to 12, with January as 1 and no member for 0.
        ''' </summary>
        mvwJanuary = 1
        mvwFebruary = 2
        mvwMarch = 3
        mvwApril = 4
        mvwMay = 5
        mvwJune = 6
        mvwJuly = 7
        mvwAugust = 8
        mvwSeptember = 9
        mvwOctober = 10
        mvwNovember = 11
        mvwDecember = 12
    End Enum

    <VB6Object("MSComCtl2.MonthViewHitTestAreas")> _
    Public Enum MonthViewHitTestAreas
        ''' <summary>
        ''' The values run contiguously from 0 to 12, and mvwNoWhere sits in the middle at 6 rather
        ''' than at either end.
        ''' </summary>
        mvwCalendarBack = 0
        mvwCalendarDate = 1
        mvwCalendarDateNext = 2
        mvwCalendarDatePrev = 3
        mvwCalendarDay = 4
        mvwCalendarWeekNum = 5
        mvwNoWhere = 6
        mvwTitleBack = 7
        mvwTitleBtnNext = 8
        mvwTitleBtnPrev = 9
        mvwTitleMonth = 10
        mvwTitleYear = 11
        mvwTodayLink = 12
    End Enum

    <VB6Object("MSComCtl2.MousePointerConstants")> _
    Public Enum MousePointerConstants
        ''' <summary>
        ''' The list is not in numeric order, and cc2Custom at 99 lies well outside the 0 to 15
        ''' range that the other pointers use.
        ''' </summary>
        cc2Default = 0
        cc2Arrow = 1
        cc2ArrowHourglass = 13
        cc2ArrowQuestion = 14
        cc2Cross = 2
        cc2Custom = 99
        cc2Hourglass = 11
        cc2IBeam = 3
        cc2Icon = 4
        cc2NoDrop = 12
        cc2Size = 5
        cc2SizeAll = 15
        cc2SizeEW = 9
        cc2SizeNESW = 6
        cc2SizeNS = 7
        cc2SizeNWSE = 8
        cc2UpArrow = 10
    End Enum

    <VB6Object("MSComCtl2.OLEDropConstants")> _
    Public Enum OLEDropConstants
        cc2OLEDropNone = 0
        cc2OLEDropManual = 1
    End Enum

    <VB6Object("MSComCtl2.OLEDropEffectConstants")> _
    Public Enum OLEDropEffectConstants
        cc2OLEDropEffectCopy = 1
        cc2OLEDropEffectMove = 2
        cc2OLEDropEffectNone = 0
        ''' <summary>
        ''' As a VB hex literal without a suffix, &amp;H80000000 is the Integer -2147483648, so this
        ''' member is negative. Copy (1), Move (2) and Scroll each use a separate bit, so a
        ''' combination made with Or can be tested member by member with And.
        ''' </summary>
        cc2OLEDropEffectScroll = &H80000000
    End Enum

    <VB6Object("MSComCtl2.OrientationConstants")> _
    Public Enum OrientationConstants
        ''' <summary>
        ''' Vertical is 0 here, so a zero-initialized field defaults to vertical.
        ''' </summary>
        cc2OrientationVertical = 0
        cc2OrientationHorizontal = 1
    End Enum
End Class
