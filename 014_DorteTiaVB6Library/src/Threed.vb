''' <summary>
''' Collects the integer constant sets for the three-dimensional controls as nested enums, each
''' tagged by an attribute that joins the class and enum names. The sets are plain values with no
''' behaviour. Many reuse the member names and numbers of the sibling classes, while the rest cover
''' captions, bevels, flood fills, marquees and picture handling. Because member names such as
''' ssCentered recur across classes, code should qualify them with Threed.
''' </summary>
Public Class Threed
	<VB6Object("Threed.Constants_AlignFrameText")> _
	Public Enum Constants_AlignFrameText
		''' <summary>
		''' Top positions take 0 to 2 and bottom positions take 3 to 5, each ordered Left, Right,
		''' Center. So value Mod 3 gives the horizontal slot and value \ 3 gives the edge; for
		''' ssBottomCenter, 5 Mod 3 = 2 and 5 \ 3 = 1.
		''' </summary>
		ssTopLeft = 0
		ssTopRight = 1
		ssTopCenter = 2
		ssBottomLeft = 3
		ssBottomRight = 4
		ssBottomCenter = 5
	End Enum
	<VB6Object("Threed.Constants_AlignTo")> _
	Public Enum Constants_AlignTo
		ssTextRight = 0
		ssTextLeft = 1
	End Enum
	<VB6Object("Threed.Constants_Alignment")> _
	Public Enum Constants_Alignment
		''' <summary>
		''' The first nine members form a grid where value equals horizontal times three plus
		''' vertical. Left, Right and Center count as 0, 1 and 2, and Top, Middle and Bottom count
		''' as 0, 1 and 2, so ssCenterBottom is 2*3+2 = 8. Values 9 to 12 place the item relative to
		''' the caption instead.
		''' </summary>
		ssLeftTop = 0
		ssLeftMiddle = 1
		ssLeftBottom = 2
		ssRightTop = 3
		ssRightMiddle = 4
		ssRightBottom = 5
		ssCenterTop = 6
		ssCenterMiddle = 7
		ssCenterBottom = 8
		ssLeftOfCaption = 9
		ssRightOfCaption = 10
		ssTopOfCaption = 11
		ssBottomOfCaption = 12
	End Enum
	<VB6Object("Threed.Constants_AutoSizeButton")> _
	Public Enum Constants_AutoSizeButton
		ssNoneAutoSizeButton = 0
		ssPictureToButton = 1
		ssButtonToPicture = 2
	End Enum
	<VB6Object("Threed.Constants_AutoSizePanel")> _
	Public Enum Constants_AutoSizePanel
		ssNoneAutoSize = 0
		ssWidthToCaption = 1
		ssHeightToCaption = 2
		ssChildToPanel = 3
	End Enum
	<VB6Object("Threed.Constants_BackStyle")> _
	Public Enum Constants_BackStyle
		ssOpaque = 0
		ssTransparent = 1
	End Enum
	<VB6Object("Threed.Constants_Bevel")> _
	Public Enum Constants_Bevel
		ssNoneBevel = 0
		ssInsetBevel = 1
		ssRaisedBevel = 2
	End Enum
	<VB6Object("Threed.Constants_ButtonStyle")> _
	Public Enum Constants_ButtonStyle
		ssFollowOS = 0
		ssWin95 = 1
		ssWin3X = 2
		ssActiveBorders = 3
		ssBorderless = 4
	End Enum
	<VB6Object("Threed.Constants_CaptionStyle")> _
	Public Enum Constants_CaptionStyle
		ssStandard = 0
		ssWrapped = 1
	End Enum
	<VB6Object("Threed.Constants_CheckBoxValue")> _
	Public Enum Constants_CheckBoxValue
		''' <summary>
		''' There are three states, with 2 beyond the checked/unchecked pair, so code that converts
		''' the value to Boolean reads ssCBGrayed as checked.
		''' </summary>
		ssCBUnchecked = 0
		ssCBChecked = 1
		ssCBGrayed = 2
	End Enum
	<VB6Object("Threed.Constants_ClipBoard")> _
	Public Enum Constants_ClipBoard
		ssCFText = 1
		ssCFBitmap = 2
		ssCFMetafile = 3
		ssCFDIB = 8
		ssCFPalette = 9
		ssCFEMetafile = 14
		ssCFFiles = 15
		ssCFRTF = &HFFFFBF01
	End Enum
	<VB6Object("Threed.Constants_DragOver")> _
	Public Enum Constants_DragOver
		ssEnter = 0
		ssLeave = 1
		ssOver = 2
	End Enum
	<VB6Object("Threed.Constants_FloodFillStyle")> _
	Public Enum Constants_FloodFillStyle
		ssSolid = 0
		ssSegmented = 1
	End Enum
	<VB6Object("Threed.Constants_FloodType")> _
	Public Enum Constants_FloodType
		ssNoneFlood = 0
		ssLeftToRight = 1
		ssRightToLeft = 2
		ssTopToBottom = 3
		ssBottomToTop = 4
		ssWideningCircle = 5
	End Enum
	<VB6Object("Threed.Constants_Font3D")> _
	Public Enum Constants_Font3D
		ssNoneFont3D = 0
		ssRaisedLight = 1
		ssRaisedHeavy = 2
		ssInsetLight = 3
		ssInsetHeavy = 4
		ssDropShadow = 5
	End Enum
	<VB6Object("Threed.Constants_MarqueeDirection")> _
	Public Enum Constants_MarqueeDirection
		ssMDRightToLeft = 0
		ssMDLeftToRight = 1
		ssMDTopToBottom = 2
		ssMDBottomToTop = 3
	End Enum
	<VB6Object("Threed.Constants_MarqueeStyle")> _
	Public Enum Constants_MarqueeStyle
		ssNoneMarquee = 0
		ssScrollingMarquee = 1
		ssSlidingMarquee = 2
		ssBlinkingMarquee = 3
		ssBouncingMarquee = 4
	End Enum
	<VB6Object("Threed.Constants_MousePointer")> _
	Public Enum Constants_MousePointer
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
		ssHand = 16
		ssCustom = 99
	End Enum
	<VB6Object("Threed.Constants_OLEDrag")> _
	Public Enum Constants_OLEDrag
		''' <summary>
		''' Here the 0 member means manual, while in Constants_OLEDrop 0 means none, so the defaults
		''' of the two sets differ in meaning.
		''' </summary>
		ssOLEDragManual = 0
		ssOLEDragAutomatic = 1
	End Enum
	<VB6Object("Threed.Constants_OLEDrop")> _
	Public Enum Constants_OLEDrop
		ssOLEDropNone = 0
		ssOLEDropManual = 1
	End Enum
	<VB6Object("Threed.Constants_OLEDropEffect")> _
	Public Enum Constants_OLEDropEffect
		ssOLEDropEffectNone = 0
		ssOLEDropEffectCopy = 1
		ssOLEDropEffectMove = 2
		ssOLEDropEffectScroll = &H80000000
	End Enum
	<VB6Object("Threed.Constants_PictureAlignment")> _
	Public Enum Constants_PictureAlignment
		ssPALeftOfCaption = 0
		ssPARightOfCaption = 1
		ssPAJustify = 2
	End Enum
	<VB6Object("Threed.Constants_PictureBackgroundStyle")> _
	Public Enum Constants_PictureBackgroundStyle
		ssCentered = 0
		ssStretched = 1
		ssTiled = 2
		''' <summary>
		''' ssStretchedHiRes adds a fourth value, 3, which ActiveScroll's enum of the same name
		''' lacks, so converting between the two types needs a check.
		''' </summary>
		ssStretchedHiRes = 3
	End Enum
	<VB6Object("Threed.Constants_PictureDnChange")> _
	Public Enum Constants_PictureDnChange
		ssNoChange = 0
		ssDither = 1
		ssInvert = 2
	End Enum
	<VB6Object("Threed.Constants_PictureMaskColorSource")> _
	Public Enum Constants_PictureMaskColorSource
		ssUseMaskColor = 0
		ssUseImage = 1
	End Enum
	<VB6Object("Threed.Constants_ShadowColor")> _
	Public Enum Constants_ShadowColor
		ssDarkGrey = 0
		ssBlack = 1
	End Enum
	<VB6Object("Threed.Constants_ShadowStyle")> _
	Public Enum Constants_ShadowStyle
		ssInsetShadow = 0
		ssRaisedShadow = 1
	End Enum
	<VB6Object("Threed.Constants_ShapeSize")> _
	Public Enum Constants_ShapeSize
		ssControlToShape = 0
		ssShapeToControl = 1
	End Enum
	<VB6Object("Threed.Constants_SoundFlags")> _
	Public Enum Constants_SoundFlags
		''' <summary>
		''' ssPlaySoundFile is 0, so it cannot be tested with And; a value means a sound file only
		''' when the &amp;H20 bit is clear.
		''' </summary>
		ssPlaySoundFile = 0
		ssPlaySystemSound = &H20
	End Enum
End Class
