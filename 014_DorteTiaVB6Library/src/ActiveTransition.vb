''' <summary>
''' Nested integer enums for this transition component, each with an attribute naming its class and
''' enum. Apart from AutoSize, the sets that share a name with ActiveScroll's repeat its members and
''' values. The two transition enums appear only here: one gives a duration magnitude and the other
''' picks an effect.
''' </summary>
Public Class ActiveTransition
	<VB6Object("ActiveTransition.Constants_AutoSize")> _
	Public Enum Constants_AutoSize
		ssAutoSizeNone = 0
		ssChildToTransitionCtl = 1
	End Enum
	<VB6Object("ActiveTransition.Constants_BorderStyle")> _
	Public Enum Constants_BorderStyle
		ssBorderStyleNone = 0
		ssBorderStyleFixedSingle = 1
		ssBorderStyleInset = 2
		ssBorderStyleRaised = 3
	End Enum
	<VB6Object("ActiveTransition.Constants_ClipBoard")> _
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
	<VB6Object("ActiveTransition.Constants_DragOver")> _
	Public Enum Constants_DragOver
		ssEnter = 0
		ssLeave = 1
		ssOver = 2
	End Enum
	<VB6Object("ActiveTransition.Constants_MousePointer")> _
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
		''' <summary>
		''' ssCustom jumps to 99 after a contiguous run from 0 to 16, so a range check on 0 to 16
		''' would reject it.
		''' </summary>
		ssCustom = 99
	End Enum
	<VB6Object("ActiveTransition.Constants_OLEDrop")> _
	Public Enum Constants_OLEDrop
		ssOLEDropNone = 0
		ssOLEDropManual = 1
	End Enum
	<VB6Object("ActiveTransition.Constants_OLEDropEffect")> _
	Public Enum Constants_OLEDropEffect
		ssOLEDropEffectNone = 0
		ssOLEDropEffectCopy = 1
		ssOLEDropEffectMove = 2
		ssOLEDropEffectScroll = &H80000000
	End Enum
	<VB6Object("ActiveTransition.Constants_SoundFlags")> _
	Public Enum Constants_SoundFlags
		ssPlaySoundFile = 0
		ssPlaySystemSound = &H20
	End Enum
	<VB6Object("ActiveTransition.Constants_TransitionDuration")> _
	Public Enum Constants_TransitionDuration
		ssTransitionImmediate = 0
		ssTransitionFast = 800
		ssTransitionMedium = 1200
		ssTransitionSlow = 1600
	End Enum
	<VB6Object("ActiveTransition.Constants_TransitionType")> _
	Public Enum Constants_TransitionType
		''' <summary>
		''' ssRandom takes 0, ahead of 37 named effects numbered 1 to 37 without gaps, so a concrete
		''' effect can be chosen as 1 plus a random index below 37.
		''' </summary>
		ssRandom = 0
		ssBlindsHorizontal = 1
		ssBlindsVertical = 2
		ssBoxIn = 3
		ssBoxOut = 4
		ssCheckerBoardAcross = 5
		ssCheckerBoardDown = 6
		ssCoverDown = 7
		ssCoverUp = 8
		ssCoverLeft = 9
		ssCoverRight = 10
		ssCoverLeftDown = 11
		ssCoverLeftUp = 12
		ssCoverRightDown = 13
		ssCoverRightUp = 14
		ssDissolve = 15
		ssSplitHorizontalIn = 16
		ssSplitHorizontalOut = 17
		ssSplitVerticalIn = 18
		ssSplitVerticalOut = 19
		ssWipeDown = 20
		ssWipeUp = 21
		ssWipeLeft = 22
		ssWipeRight = 23
		ssUncoverDown = 24
		ssUncoverUp = 25
		ssUncoverLeft = 26
		ssUncoverRight = 27
		ssUncoverLeftDown = 28
		ssUncoverLeftUp = 29
		ssUncoverRightDown = 30
		ssUncoverRightUp = 31
		ssStripsLeftDown = 32
		ssStripsLeftUp = 33
		ssStripsRightDown = 34
		ssStripsRightUp = 35
		ssRandomBarsHorizontal = 36
		ssRandomBarsVertical = 37
	End Enum
End Class
