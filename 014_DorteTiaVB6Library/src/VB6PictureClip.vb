' A PictureBox-derived control that holds one source image and cuts sub-images out of it, either
' as a grid cell picked by index or as a free rectangle set through ClipX, ClipY, ClipWidth and
' ClipHeight. Both GraphicCell and Clip end in GetCellPicture, which copies the pixel region into
' a new bitmap, rescaled when StretchX or StretchY is positive. Picture, Rows and Cols should be
' set before either is read, since cell sizes are derived from them on every call. Position,
' container and variant conversions are delegated to VB6Utils and VB6Variant.
Imports System.ComponentModel


<VB6Object("PicClip.PictureClip", DefaultMember:=""), _
	ToolboxItem(True)> _
Public Class VB6PictureClip
	Inherits PictureBox
	Implements IVB6Control

	Public Sub New()
		MyBase.New()

		' the control is invisible at run time
		If Not DesignMode Then
			Me.Visible = False
			Me.SizeMode = PictureBoxSizeMode.AutoSize
			Me.TabStop = False
		End If
	End Sub

	''' <summary>
	''' Integer division drops any remainder, so a 100-pixel-high picture with 3 rows gives cells 33
	''' pixels high and the last pixel row is never part of a cell.
	''' </summary>
	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property CellHeight() As Short
		Get
			If Picture Is Nothing OrElse Rows <= 0 Then
				Return 0
			Else
				Return CShort(Picture.Height \ Rows)
			End If
		End Get
	End Property

	''' <summary>
	''' Same rule as CellHeight; a 50-pixel-wide picture with 4 columns gives 12-pixel cells.
	''' </summary>
	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property CellWidth() As Short
		Get
			If Picture Is Nothing OrElse Cols <= 0 Then
				Return 0
			Else
				Return CShort(Picture.Width \ Cols)
			End If
		End Get
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property ClipHeight() As Short
		Get
			Return m_ClipHeight
		End Get
		Set(ByVal Value As Short)
			' A negative value is reported through VB6Errors and the previous value is kept; zero
			' is accepted here but rejected later when Clip is read.
			If Value < 0 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_ClipHeight = Value
		End Set
	End Property

	''' <summary>
	''' Starts at zero, so Clip reports an invalid value until both ClipWidth and ClipHeight are set
	''' to positive values.
	''' </summary>
	Dim m_ClipHeight As Short = 0

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property ClipWidth() As Short
		Get
			Return m_ClipWidth
		End Get
		Set(ByVal Value As Short)
			If Value < 0 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_ClipWidth = Value
		End Set
	End Property
	Dim m_ClipWidth As Short = 0

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property ClipX() As Short
		Get
			Return m_ClipX
		End Get
		Set(ByVal Value As Short)
			If Value < 0 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_ClipX = Value
		End Set
	End Property
	Dim m_ClipX As Short = 0

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property ClipY() As Short
		Get
			Return m_ClipY
		End Get
		Set(ByVal Value As Short)
			If Value < 0 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_ClipY = Value
		End Set
	End Property
	Dim m_ClipY As Short = 0

	<Category("Appearance"), DefaultValue(1S)> _
	Public Property Cols() As Short
		Get
			Return m_Cols
		End Get
		Set(ByVal Value As Short)
			' The minimum of 1 keeps the divisions in CellWidth and GraphicCell from using zero.
			If Value < 1 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_Cols = Value
		End Set
	End Property
	''' <summary>
	''' With the default of one column, CellWidth is the full picture width.
	''' </summary>
	Dim m_Cols As Short = 1

	<Category("Appearance"), DefaultValue(1S)> _
	Public Property Rows() As Short
		Get
			Return m_Rows
		End Get
		Set(ByVal Value As Short)
			' The minimum of 1 keeps CellHeight from dividing by zero.
			If Value < 1 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_Rows = Value
		End Set
	End Property
	Dim m_Rows As Short = 1

	''' <summary>
	''' Zero means the output keeps the source region's width; a positive value is the width in
	''' pixels the region is stretched or shrunk to.
	''' </summary>
	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property StretchX() As Short
		Get
			Return m_StretchX
		End Get
		Set(ByVal Value As Short)
			If Value < 0 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_StretchX = Value
		End Set
	End Property
	Dim m_StretchX As Short = 0

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property StretchY() As Short
		Get
			Return m_StretchY
		End Get
		Set(ByVal Value As Short)
			If Value < 0 Then VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
			m_StretchY = Value
		End Set
	End Property
	Dim m_StretchY As Short = 0

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Clip() As Image
		Get
			' The rectangle's position and size are passed through unchanged; only a non-positive
			' width or height is reported here.
			If ClipHeight <= 0 OrElse ClipWidth <= 0 Then VB6Errors.InvalidPropertyValue(Nothing)
			Return GetCellPicture(ClipX, ClipY, ClipWidth, ClipHeight)
		End Get
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property GraphicCell(ByVal index As Short) As Image
		Get
			' Cells are numbered from 0, row by row, so valid indexes run from 0 to Cols*Rows-1; a
			' 3x2 grid accepts 0 to 5.
			If index < 0 OrElse index > Cols * Rows - 1 Then Err.Raise(32006, , "Bad GraphicCell index")
			' compute row, col indexes
			Dim rowIndex As Integer = CInt(Math.Ceiling((CDbl(index) + 1) / Cols))
			Dim colIndex As Integer = (index + 1) Mod Cols
			' The last cell of a row leaves remainder 0; with Cols=4 and index 3, colIndex becomes
			' 4 and x becomes 3*CellWidth.
			If colIndex = 0 Then colIndex = Cols
			' return the requested picture
			Return GetCellPicture((colIndex - 1) * CellWidth, (rowIndex - 1) * CellHeight, CellWidth, CellHeight)
		End Get
	End Property

	' get a cell image
	Private Function GetCellPicture(ByVal x As Integer, ByVal y As Integer, ByVal cwidth As Integer, ByVal cheight As Integer) As Image
		' Every call builds a new bitmap, and the caller owns it; the source rectangle is in
		' pixels of Picture, and DrawImage scales it into the whole destination bitmap.
		Dim width As Integer = Functions.IIF(Of Integer)(StretchX > 0, StretchX, cwidth)
		Dim height As Integer = Functions.IIF(Of Integer)(StretchY > 0, StretchY, cheight)
		Dim bmpBuffer As New Bitmap(width, height)
		Using g As Graphics = Graphics.FromImage(bmpBuffer)
			g.DrawImage(Me.Picture, New Rectangle(0, 0, width, height), x, y, cwidth, cheight, GraphicsUnit.Pixel)
		End Using
		Return bmpBuffer
	End Function

	<Category("Appearance"), _
		Localizable(True), _
		DefaultValue(GetType(Image), Nothing), _
		VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
	Public Property Picture() As Image
		Get
			' Picture is only another name for the base Image, so cell and clip reads always use
			' the image currently shown.
			Return Me.Image
		End Get
		Set(ByVal Value As Image)
			Me.Image = Value
		End Set
	End Property

	''' <summary>
	''' Shadows the base Name so the control can satisfy IVB6Component while still storing the value
	''' in the base control.
	''' </summary>
	Public Shadows Property Name() As String Implements IVB6Component.Name
		Get
			Return MyBase.Name
		End Get
		Set(ByVal Value As String)
			MyBase.Name = Value
		End Set
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Index() As Short Implements IVB6Component.Index
		Get
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public Shadows Property Container() As Object Implements IVB6Control.Container
		Get
			Return VB6Utils.GetControlContainer(Me)
		End Get
		Set(ByVal value As Object)
			VB6Utils.ChangeContainer(Me, value)
		End Set
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
		Get
			Return VB6Utils.GetControlParent(Me)
		End Get
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public Shadows Property Left() As Single
		Get
			' The base control keeps pixel coordinates; VB6Utils converts them to and from the
			' units the VB6-style caller uses.
			Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
		End Get
		Set(ByVal Value As Single)
			MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
		End Set
	End Property


	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property Top() As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
		End Get
		Set(ByVal Value As Single)
			MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
		End Set
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property hWnd() As Integer
		Get
			Return VB6Utils.GetControlHandle(Me)
		End Get
	End Property

	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	, Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.") _
	, VB6Annotation(WarningID:=VB6WarningID.Object)> _
	Public ReadOnly Property [Object]() As Object
		Get
			' Returns the control itself, so code that reached an inner object through Object
			' keeps working against this instance.
			Return Me
		End Get
	End Property

	' conversions
	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PictureClip
		' Lets a VB6Variant be assigned straight to a VB6PictureClip variable; the reverse
		' operator below wraps the control back into a variant.
		Return VB6Variant.ConvertToType(Of VB6PictureClip)(var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6PictureClip) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6PictureClip)(obj)
	End Operator

End Class
