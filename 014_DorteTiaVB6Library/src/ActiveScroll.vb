''' <summary>
''' Groups the integer constant sets used by this scroll component as nested enums. Each enum
''' carries an attribute whose string joins the class name and the enum name with a dot. Nothing
''' here holds state or runs code. Callers pick values by qualified name, such as
''' ActiveScroll.Constants_BorderStyle.ssBorderStyleInset, because several sets repeat under the
''' same names in the sibling classes as separate types.
''' </summary>
Public Class ActiveScroll
	<VB6Object("ActiveScroll.Constants_AutoSize")> _
	Public Enum Constants_AutoSize
		ssAutoSizeNone = 0
		ssAutoSizeFillContainer = 1
	End Enum
	<VB6Object("ActiveScroll.Constants_BorderStyle")> _
	Public Enum Constants_BorderStyle
		ssBorderStyleNone = 0
		ssBorderStyleFixedSingle = 1
		ssBorderStyleInset = 2
		ssBorderStyleRaised = 3
	End Enum
	<VB6Object("ActiveScroll.Constants_ClipBoard")> _
	Public Enum Constants_ClipBoard
		ssCFText = 1
		ssCFBitmap = 2
		ssCFMetafile = 3
		ssCFDIB = 8
		ssCFPalette = 9
		ssCFEMetafile = 14
		ssCFFiles = 15
		''' <summary>
		''' &amp;HFFFFBF01 has its high bit set, so as a member of an Integer enum it holds -16639,
		''' the only negative value in this set.
		''' </summary>
		ssCFRTF = &HFFFFBF01
	End Enum
	<VB6Object("ActiveScroll.Constants_DragOver")> _
	Public Enum Constants_DragOver
		ssEnter = 0
		ssLeave = 1
		ssOver = 2
	End Enum
	<VB6Object("ActiveScroll.Constants_MousePointer")> _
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
	<VB6Object("ActiveScroll.Constants_OLEDrop")> _
	Public Enum Constants_OLEDrop
		ssOLEDropNone = 0
		ssOLEDropManual = 1
	End Enum
	<VB6Object("ActiveScroll.Constants_OLEDropEffect")> _
	Public Enum Constants_OLEDropEffect
		ssOLEDropEffectNone = 0
		ssOLEDropEffectCopy = 1
		ssOLEDropEffectMove = 2
		''' <summary>
		''' &amp;H80000000 is Integer.MinValue. The non-zero members each use a separate bit, so
		''' Copy Or Scroll gives &amp;H80000001, which is still negative, and a test such as effect
		''' &gt; 0 misses it.
		''' </summary>
		ssOLEDropEffectScroll = &H80000000
	End Enum
	<VB6Object("ActiveScroll.Constants_PictureBackgroundStyle")> _
	Public Enum Constants_PictureBackgroundStyle
		ssCentered = 0
		ssStretched = 1
		ssTiled = 2
	End Enum
	<VB6Object("ActiveScroll.Constants_ScrollStyle")> _
	Public Enum Constants_ScrollStyle
		ssScrollImmediate = 0
		ssScrollDeferred = 1
	End Enum
	<VB6Object("ActiveScroll.Constants_ScrollType")> _
	Public Enum Constants_ScrollType
		ssScrollTypeNone = 0
		ssScrollTypeAlwaysVisible = 1
		ssScrollTypeWhenNeeded = 2
	End Enum
	<VB6Object("ActiveScroll.Constants_SoundFlags")> _
	Public Enum Constants_SoundFlags
		ssPlaySoundFile = 0
		ssPlaySystemSound = &H20
	End Enum
End Class
