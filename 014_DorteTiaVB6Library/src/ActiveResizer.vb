''' <summary>
''' Declares a single two-member enumeration whose attribute names the enclosing class and enum.
''' </summary>
Public Class ActiveResizer
	<VB6Object("ActiveResizer.Constants_ResizeStyle")> _
	Public Enum Constants_ResizeStyle
		ssSiblings = 0
		ssAllChildren = 1
	End Enum
End Class
