Imports DorteTia.VB6Library


Namespace MappingTypes

    ' This type contains all types from ComCtlLib that should be mirrored in VB.NET
    ' We do not mirror Imagelist as we map it directly to ILImageList, which can be used
    ' with most member objects.

    Public Class ComCtlLib

        ''' <summary>
        ''' Members without an explicit value are numbered from 0 in declaration order, so ccFlat is
        ''' 0 and cc3D is 1. Inserting or reordering members here, or in any enum below that uses
        ''' implicit numbering, shifts the values that are paired with the MappingType enum.
        ''' </summary>
        <VB6Object("ComCtlLib.AppearanceConstants", MappingType:=GetType(MSComctlLib.AppearanceConstants))> _
        Public Enum AppearanceConstants
            ccFlat
            cc3D
        End Enum

        <VB6Object("ComCtlLib.BorderStyleConstants", MappingType:=GetType(MSComctlLib.BorderStyleConstants))> _
        Public Enum BorderStyleConstants
            ccNone
            ccFixedSingle
        End Enum

        ''' <summary>
        ''' These six implicit members run from tbrDefault at 0 to tbrDropdown at 5. Appending a
        ''' style keeps the existing values, but inserting one does not.
        ''' </summary>
        <VB6Object("ComCtlLib.ButtonStyleConstants", MappingType:=GetType(MSComctlLib.ButtonStyleConstants))> _
            Public Enum ButtonStyleConstants
            tbrDefault
            tbrCheck
            tbrButtonGroup
            tbrSeparator
            tbrPlaceholder
            tbrDropdown
        End Enum

        <VB6Object("ComCtlLib.ClipBoardConstants", MappingType:=GetType(MSComctlLib.ClipBoardConstants))> _
        Public Enum ClipBoardConstants
            ''' <summary>
            ''' These values are not a run from 1, so each one must stay explicit. Without its
            ''' value, ccCFDIB would become the previous value plus one, which is 4.
            ''' </summary>
            ccCFText = 1
            ccCFBitmap = 2
            ccCFMetafile = 3
            ccCFDIB = 8
            ccCFPalette = 9
            ccCFEMetafile = 14
            ccCFFiles = 15
            ccCFRTF = -16639
        End Enum

        <VB6Object("ComCtlLib.DragOverConstants", MappingType:=GetType(MSComctlLib.DragOverConstants))> _
        Public Enum DragOverConstants
            ccenter
            ccleave
            ccover
        End Enum

        ''' <summary>
        ''' Every member here has an explicit value, so lines can be moved without changing any
        ''' code.
        ''' </summary>
        <VB6Object("ComCtlLib.ErrorConstants", MappingType:=GetType(MSComctlLib.ErrorConstants))> _
        Public Enum ErrorConstants
            ' declare specific UserControl errors:
            ccInvalidProcedureCall = 5
            ''' <summary>
            ''' The decimal codes are grouped by meaning, not sorted. For example,
            ''' ccInvalidObjectUse (425) comes after ccInvalidPicture (481).
            ''' </summary>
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

            ' these errors are only for complex controls:
            ccIndexOutOfBounds = &H8B10&
            ''' <summary>
            ''' The trailing &amp; makes each hex literal a Long that fits the enum's Integer type.
            ''' &amp;H8B10&amp; is 35600, so this member is 35601, and ccWouldIntroduceCycle
            ''' (&amp;H8B1E&amp;) is 35614.
            ''' </summary>
            ccElemNotFound = &H8B11&
            ccNonUniqueKey = &H8B12&
            ccInvalidKey = &H8B13&
            ccElemNotPartOfCollection = &H8B15&
            ccCollectionChangedDuringEnum = &H8B16&
            ccWouldIntroduceCycle = &H8B1E&

            ' exceptions raised by ActiveX object
            ccMissingRequiredArg = &H8B17&
            ''' <summary>
            ''' The &amp;H8B.. codes continue here and below out of numeric order. The compiler
            ''' accepts two members with the same value, so a reused code is not reported.
            ''' </summary>
            ccBadObjectReference = &H8B1A&

            ' exceptions raised by ActiveX object used in special contexts
            ccCircularReference = &H8B74&

            ' specific ListView errors:
            ccCol1MustBeLeftAligned = &H8B14&
            ccReadOnlyIfHasImages = &H8B1B&
            ccImageListMustBeInitialized = &H8B1D&
            ccNotSameSize = &H8B1F&

            ' ImageList Errors
            ccImageListLocked = &H8B21&
            ''' <summary>
            ''' ccMaxPanelsExceeded (&amp;H8B20&amp;) is lower than ccImageListLocked
            ''' (&amp;H8B21&amp;) above it. Only the explicit values keep this line order harmless.
            ''' </summary>
            ccMaxPanelsExceeded = &H8B20&
            ccMaxButtonsExceeded = &H8B23&

            ' SafeMode object model when called back from host
            ccInvalidSafeModeProcCall = 680
        End Enum

        <VB6Object("ComCtlLib.ImageDrawConstants", MappingType:=GetType(MSComctlLib.ImageDrawConstants))> _
        Public Enum ImageDrawConstants

            imlNormal
            imlTransparent
            imlSelected
            imlFocus

        End Enum

        <VB6Object("ComCtlLib.LabelEditConstants", MappingType:=GetType(MSComctlLib.LabelEditConstants))> _
        Public Enum LabelEditConstants
            ''' <summary>
            ''' This enum has the same values as ListLabelEditConstants, 0 and 1, but it is a
            ''' separate type with its own MappingType.
            ''' </summary>
            tvwAutomatic ' Built-in label edit
            tvwManual    ' Edit event only
        End Enum

        <VB6Object("ComCtlLib.ListArrangeConstants", MappingType:=GetType(MSComctlLib.ListArrangeConstants))> _
        Public Enum ListArrangeConstants
            lvwNone         ' No automatic arrangement
            lvwAutoLeft     ' Automatically align at left of control
            lvwAutoTop      ' Automatically align at top of control
        End Enum

        <VB6Object("ComCtlLib.ListColumnAlignmentConstants", MappingType:=GetType(MSComctlLib.ListColumnAlignmentConstants))> _
        Public Enum ListColumnAlignmentConstants
            lvwColumnLeft       ' Align text left
            lvwColumnRight      ' Align text right
            lvwColumnCenter     ' Align text centered
        End Enum

        <VB6Object("ComCtlLib.ListFindItemHowConstants", MappingType:=GetType(MSComctlLib.ListFindItemHowConstants))> _
        Public Enum ListFindItemHowConstants
            lvwWhole            ' matches where the entire field matches the key
            lvwPartial          ' match where the text in the key matches the partial leading text in the field
        End Enum

        <VB6Object("ComCtlLib.ListFindItemWhereConstants", MappingType:=GetType(MSComctlLib.ListFindItemWhereConstants))> _
        Public Enum ListFindItemWhereConstants
            lvwText     ' Search over text
            lvwSubItem  ' Search over subitem field
            lvwTag      ' Search over tag field
        End Enum

        <VB6Object("ComCtlLib.ListLabelEditConstants", MappingType:=GetType(MSComctlLib.ListLabelEditConstants))> _
        Public Enum ListLabelEditConstants
            lvwAutomatic    ' Builtin label edit
            lvwManual       ' Edit event only
        End Enum

        <VB6Object("ComCtlLib.ListSortOrderConstants", MappingType:=GetType(MSComctlLib.ListSortOrderConstants))> _
        Public Enum ListSortOrderConstants

            lvwAscending    ' Sort ascending
            lvwDescending   ' Sort descending
        End Enum

        <VB6Object("ComCtlLib.ListViewConstants", MappingType:=GetType(MSComctlLib.ListViewConstants))> _
        Public Enum ListViewConstants

            lvwIcon         ' Large icons
            lvwSmallIcon    ' Small icons
            lvwList         ' Items display in list, no icon
            lvwReport       ' Items display in multiple columns, with column headers

        End Enum

        <VB6Object("ComCtlLib.MousePointerConstants", MappingType:=GetType(MSComctlLib.MousePointerConstants))> _
        Public Enum MousePointerConstants
            ''' <summary>
            ''' The values are explicit, and ccCustom jumps from 15 to 99. A member added after it
            ''' without a value would get 100, not 16.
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

        <VB6Object("ComCtlLib.OLEDragConstants", MappingType:=GetType(MSComctlLib.OLEDragConstants))> _
        Public Enum OLEDragConstants
            ccOLEDragManual
            ccOLEDragAutomatic
        End Enum

        <VB6Object("ComCtlLib.OLEDropConstants", MappingType:=GetType(MSComctlLib.OLEDropConstants))> _
        Public Enum OLEDropConstants
            ccoledropnone
            ccoledropmanual
        End Enum

        <VB6Object("ComCtlLib.OLEDropEffectConstants", MappingType:=GetType(MSComctlLib.OLEDropEffectConstants))> _
        Public Enum OLEDropEffectConstants
            ccoledropeffectnone = 0
            ccoledropeffectcopy = 1
            ccoledropeffectmove = 2
            ''' <summary>
            ''' Without a suffix, &amp;H80000000 is an Integer literal with only the sign bit set.
            ''' This member is therefore -2147483648, not 2147483648.
            ''' </summary>
            ccoledropeffectscroll = &H80000000
        End Enum

        <VB6Object("ComCtlLib.OrientationConstants", MappingType:=GetType(MSComctlLib.OrientationConstants))> Public Enum OrientationConstants
            ccOrientationHorizontal
            ccOrientationVertical
        End Enum

        <VB6Object("ComCtlLib.PanelAlignmentConstants", MappingType:=GetType(MSComctlLib.PanelAlignmentConstants))> Public Enum PanelAlignmentConstants

            sbrLeft         ' left-aligned
            sbrCenter       ' center-aligned
            sbrRight        ' right-aligned

        End Enum

        <VB6Object("ComCtlLib.PanelAutoSizeConstants", MappingType:=GetType(MSComctlLib.PanelAutoSizeConstants))> Public Enum PanelAutoSizeConstants

            sbrNoAutoSize       ' The panel is not space sensitive
            sbrSpring           ' The width of the panel is determined by the unused space on the status bar
            sbrContents         ' The width of the panel is determined by its contents

        End Enum

        <VB6Object("ComCtlLib.PanelBevelConstants", MappingType:=GetType(MSComctlLib.PanelBevelConstants))> Public Enum PanelBevelConstants
            sbrNoBevel      ' no bevel
            sbrInset        ' inset bevel
            sbrRaised       ' raised bevel
        End Enum

        <VB6Object("ComCtlLib.PanelStyleConstants", MappingType:=GetType(MSComctlLib.PanelStyleConstants))> Public Enum PanelStyleConstants

            ' Given its current bounds and contents, the panel will:
            sbrText = 0     ' Display just a text and/or picture
            ''' <summary>
            ''' These values equal what implicit numbering would give, but writing them out means
            ''' reordering the lines cannot change them.
            ''' </summary>
            sbrCaps = 1     ' Display Caps Lock toggle state
            sbrNum = 2      ' Display Num Lock toggle state
            sbrIns = 3      ' Display Insert toggle state
            sbrScrl = 4     ' Display Scroll Lock toggle state
            sbrTime = 5     ' Display current time
            sbrDate = 6     ' Display Current date
            sbrKana = 7     ' Display Kana lock toggle state

        End Enum

        <VB6Object("ComCtlLib.SbarStyleConstants", MappingType:=GetType(MSComctlLib.SbarStyleConstants))> Public Enum SbarStyleConstants
            sbrNormal   ' Normal status bar
            sbrSimple   ' Simple status bar
        End Enum

        <VB6Object("ComCtlLib.TabStyleConstants", MappingType:=GetType(MSComctlLib.TabStyleConstants))> Public Enum TabStyleConstants

            tabTabs             ' Tabs
            tabButtons          ' Buttons
            tabFlatButtons      ' Flat Buttons

        End Enum

        <VB6Object("ComCtlLib.TabWidthStyleConstants", MappingType:=GetType(MSComctlLib.TabWidthStyleConstants))> Public Enum TabWidthStyleConstants

            tabJustified        ' Tabs are sized to fixed image and/or label justification.
            tabNonJustified     ' Tabs are sized based on which tab is selected.  Non-selected tabs are compressed as much as possible to give the selected tab as much room as possible
            tabFixed            ' Each tab has a fixed width

        End Enum

        <VB6Object("ComCtlLib.TickStyleConstants", MappingType:=GetType(MSComctlLib.TickStyleConstants))> Public Enum TickStyleConstants

            sldBottomRight      ' The ticks are drawn on the bottom for a horizontal slider and the right side for a vertical slider
            sldTopLeft          ' The ticks are drawn on the top for a horizontal slider and the Left side for a vertical slider
            sldBoth             ' The ticks are drawn on top&bottom for horizontal or left&right for vertical
            sldNoTicks          ' No ticks

        End Enum

        <VB6Object("ComCtlLib.TreeLineStyleConstants", MappingType:=GetType(MSComctlLib.TreeLineStyleConstants))> Public Enum TreeLineStyleConstants

            tvwTreeLines        ' Lines at all branches
            tvwRootLines        ' Lines at Root branch only

        End Enum

        <VB6Object("ComCtlLib.TreeRelationshipConstants", MappingType:=GetType(MSComctlLib.TreeRelationshipConstants))> Public Enum TreeRelationshipConstants

            tvwFirst            ' The third node is made the first sibling of the second node.
            tvwLast             ' The third node is made the last sibling of the second node.
            tvwNext             ' The third node is made the next sibling of the second node.
            tvwPrevious         ' The third node is made the previous sibling of the second node.
            tvwChild            ' The third node is made a child of the second node.

        End Enum

        <VB6Object("ComCtlLib.TreeStyleConstants", MappingType:=GetType(MSComctlLib.TreeStyleConstants))> Public Enum TreeStyleConstants
            ''' <summary>
            ''' These eight implicit values run from tvwTextOnly at 0 to
            ''' tvwTreelinesPlusMinusPictureText at 7. The line order sets each value, so the list
            ''' must not be sorted or regrouped.
            ''' </summary>
            tvwTextOnly
            tvwPictureText
            tvwPlusMinusText
            tvwPlusPictureText
            tvwTreelinesText
            tvwTreelinesPictureText
            tvwTreelinesPlusMinusText
            tvwTreelinesPlusMinusPictureText
        End Enum

        <VB6Object("ComCtlLib.VB4AppearanceConstants", MappingType:=GetType(MSComctlLib.VB4AppearanceConstants))> Public Enum VB4AppearanceConstants
            ''' <summary>
            ''' This enum has the same 0 and 1 as AppearanceConstants, yet it is its own type,
            ''' paired with its own MappingType.
            ''' </summary>
            vbFlat
            vb3D
        End Enum

        <VB6Object("ComCtlLib.ValueConstants", MappingType:=GetType(MSComctlLib.ValueConstants))> Public Enum ValueConstants
            tbrUnpressed
            tbrPressed
        End Enum

    End Class

End Namespace
