''' <summary>
''' Nested integer enums for this splash component, each tagged with its class and enum name.
''' Constants_AutoSize shares its name with ActiveScroll's enum but has different members, so the
''' two are separate types and must be qualified.
''' </summary>
Public Class ActiveSplash
	<VB6Object("ActiveSplash.Constants_AsyncSoundFlags")> _
	Public Enum Constants_AsyncSoundFlags
		''' <summary>
		''' Each member is a distinct power of two up to &amp;H20, so flags combine with Or. For
		''' example, ssDownload Or ssPlayWhenDownloaded gives 18, and a flag is present when value
		''' And flag equals flag.
		''' </summary>
		ssWaitAndPlay = 1
		ssDownload = 2
		ssPlayDefault = 4
		ssPlayIfCached = 8
		ssPlayWhenDownloaded = 16
		ssPlaySystemSound = &H20
	End Enum
	<VB6Object("ActiveSplash.Constants_AutoSize")> _
	Public Enum Constants_AutoSize
		ssAutoSizePictureToControl = 0
		ssAutoSizePictureToContainer = 1
		ssAutoSizeControlToPicture = 2
	End Enum
	<VB6Object("ActiveSplash.Constants_ClipBoard")> _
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
	<VB6Object("ActiveSplash.Constants_DragOver")> _
	Public Enum Constants_DragOver
		ssEnter = 0
		ssLeave = 1
		ssOver = 2
	End Enum
	<VB6Object("ActiveSplash.Constants_MousePointer")> _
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
	<VB6Object("ActiveSplash.Constants_OLEDrop")> _
	Public Enum Constants_OLEDrop
		ssOLEDropNone = 0
		ssOLEDropManual = 1
	End Enum
	<VB6Object("ActiveSplash.Constants_OLEDropEffect")> _
	Public Enum Constants_OLEDropEffect
		ssOLEDropEffectNone = 0
		ssOLEDropEffectCopy = 1
		ssOLEDropEffectMove = 2
		ssOLEDropEffectScroll = &H80000000
	End Enum
End Class
