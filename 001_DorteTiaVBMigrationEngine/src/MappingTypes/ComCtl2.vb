Imports DorteTia.VB6Library
Namespace MappingTypes
Public Class ComCtl2
    <VB6Object("ComCtl2.AlignmentConstants")> _
    Public Enum AlignmentConstants
        cc2AlignmentLeft = 0
        cc2AlignmentRight = 1
    End Enum
    <VB6Object("ComCtl2.BackStyleConstants")> _
    Public Enum BackStyleConstants
        cc2BackstyleTransparent = 0
        cc2BackstyleOpaque = 1
    End Enum
    <VB6Object("ComCtl2.ClipBoardConstants")> _
    Public Enum ClipBoardConstants
        cc2CFText = 1
        cc2CFBitmap = 2
        cc2CFMetafile = 3
        cc2CFDIB = 8
        cc2CFPalette = 9
        cc2CFEMetafile = 14
        cc2CFFiles = 15
        ''' <summary>
        ''' This is the only negative member of the enum; the underlying type is Integer, so signed
        ''' values are allowed here.
        ''' </summary>
        cc2CFRTF = -16639
    End Enum
    <VB6Object("ComCtl2.DragOverConstants")> _
    Public Enum DragOverConstants
        cc2Enter = 0
        cc2Leave = 1
        cc2Over = 2
    End Enum
    <VB6Object("ComCtl2.ErrorConstants")> _
    Public Enum ErrorConstants
        cc2AutoBuddyNotSet = 35756
        ''' <summary>
        ''' Members with the &amp; suffix are written as Long literals, but each fits in Integer, so
        ''' the constant converts to the enum's Integer underlying type.
        ''' </summary>
        cc2BadFileNameOrNumber = 52&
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
        cc2FileNotFound = 53&
        cc2FormatNotByteArray = 675
        cc2GetNotSupported = 394
        cc2InconsistentObject = 35750
        cc2InvalidMaxDate = 35771
        cc2InvalidMaxDateMin = 35774
        cc2InvalidMinDate = 35772
        cc2InvalidMinDateMax = 35775
        cc2InvalidObjectUse = 425&
        cc2InvalidProcedureCall = 5&
        cc2InvalidPropertyValue = 380&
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
        cc2SetNotSupported = 383&
        cc2SetNotSupportedAtRuntime = 382&
        cc2SetSelEndMultiSelectOff = 35785
        cc2SetSelStartMultiSelectOff = 35786
        cc2SetWeekMultiSelectOn = 35782
        cc2SetYearMultiSelectOn = 35783
        cc2VideoNotOpen = 35755
        cc2WrongClipboardFormat = 461&
    End Enum
    <VB6Object("ComCtl2.OLEDropConstants")> _
    Public Enum OLEDropConstants
        cc2OLEDropNone = 0
        cc2OLEDropManual = 1
    End Enum
    <VB6Object("ComCtl2.OLEDropEffectConstants")> _
    Public Enum OLEDropEffectConstants
        cc2OLEDropEffectCopy = 1
        cc2OLEDropEffectMove = 2
        cc2OLEDropEffectNone = 0
        ''' <summary>
        ''' This value is Integer.MinValue, the lowest value the enum's Integer underlying type can
        ''' hold, so it sits at the very edge of the allowed range.
        ''' </summary>
        cc2OLEDropEffectScroll = -2147483648
    End Enum
    ''' <summary>
    ''' Unlike the other enums here, this attribute also sets MappingType, which links the ComCtl2
    ''' name to the MSComCtl2 enum.
    ''' </summary>
    <VB6Object("ComCtl2.OrientationConstants", MappingType:=GetType(MSComCtl2.OrientationConstants))> _
    Public Enum OrientationConstants
        cc2OrientationVertical = 0
        cc2OrientationHorizontal = 1
    End Enum
End Class
End Namespace
