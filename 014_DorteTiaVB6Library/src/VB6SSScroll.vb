' A scrollable container control with a large inner panel that is moved behind a vertical and a
' horizontal scroll bar, plus a corner panel where the bars meet. Child controls go into the inner
' panel through the shadowed Controls property. ArrangeControls is the shared layout step. The
' constructor, resizing, Refresh, the scroll-type, Locked and scrolling-size setters all rerun it.
' It places the bars, sets their maximums and enabled state, and sends the panel behind them.
' Moving a bar shifts the panel to a negative offset and raises HChange or VChange by name, while
' mouse activity on the parts is forwarded through VB6SSCheck.DispatchMouseEvent.
Imports DorteTia.VB6Library.ActiveScroll

''' <summary>
''' The VB6Object attribute gives the ActiveScroll.SSScroll identity, a default BackColor and
''' Caption as the default member. It lists members to ignore and maps AutoSize to AutoSize6.
''' </summary>
<VB6Object("ActiveScroll.SSScroll", DefaultPropertyValues:="BackColor=&H8000000F", IgnoreMembers:="AutoSize|MouseIcon|Picture*.|Locked", TranslateMembers:="AutoSize=AutoSize6", DefaultMember:="Caption")> _
<System.ComponentModel.ToolboxItem(True)> _
<System.ComponentModel.DefaultEvent("Click")> _
Public Class VB6SSScroll
	Inherits VB6Control
	Implements IVB6CanContainControls
	Implements IVB6HasChildControls

#Region "Internal controls"

	''' <summary>
	''' Holds every child control and can be far larger than the client area; its Left and Top
	''' become negative as the bars move.
	''' </summary>
	Protected WithEvents pnlViewport As New Panel
	Protected WithEvents vsbRight As New VScrollBar
	''' <summary>
	''' Fills the square between the two bars; it is sized and shown only when both bars are
	''' visible.
	''' </summary>
	Protected WithEvents pnlCorner As New Panel
	Protected WithEvents hsbBottom As New HScrollBar

	Public Sub New()
		MyBase.New()

		' MyBase.Controls is used because Me.Controls is shadowed to return the viewport's
		' children, so these parts must be added to the outer control directly.
		MyBase.Controls.Add(pnlCorner)
		MyBase.Controls.Add(pnlViewport)
		MyBase.Controls.Add(vsbRight)
		MyBase.Controls.Add(hsbBottom)

		Me.PictureBackgroundStyle = Constants_PictureBackgroundStyle.ssCentered
		' Each of these setters runs ArrangeControls, which reads the panel and bars created by
		' the field initializers, so the parts must already be added here.
		Me.ScrollingWidth = 30000
		Me.ScrollingHeight = 30000
		Me.HLargeChange = 750
		Me.HSmallChange = 150
		Me.VLargeChange = 750
		Me.VSmallChange = 150
		Me.BorderStyle = Constants_BorderStyle.ssBorderStyleFixedSingle

		ArrangeControls()
	End Sub

	Public Shadows ReadOnly Property Controls() As Control.ControlCollection
		Get
			' Callers that add children through Controls put them inside the scrolled panel rather
			' than beside the scroll bars.
			Return pnlViewport.Controls
		End Get
	End Property

	Private Function GetContainedControls() As System.Collections.Generic.IEnumerable(Of Object) Implements IVB6HasChildControls.GetContainedControls
		' Copies the viewport children into a new list, so later changes to the collection do not
		' alter the returned sequence.
		Dim lst As New System.Collections.Generic.List(Of Object)
		Dim ctrl As Object
		For Each ctrl In Controls
			lst.Add(ctrl)
		Next
		Return lst
	End Function

	Private Function IsConstituentControl(ByVal ctrl As Object) As Boolean Implements IVB6CanContainControls.IsConstituentControl
		' No object passed in is ever treated as a constituent part; the internal panels and bars
		' are not in the viewport collection anyway.
		Return False
	End Function

	Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
		MyBase.OnResize(e)
		'This is a fix to keep a minimum runtime/designtime
		'compatibility regarding scrollbar placement
		Me.Refresh()
	End Sub

	''' <summary>
	''' Redoing the layout after the base refresh keeps bar placement in step with the current
	''' client size, which OnResize relies on.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		ArrangeControls()
	End Sub

	Private Sub ArrangeControls()
		Dim rectClient As Rectangle = Me.ClientRectangle
		Dim bScrollVisible As Boolean
		Dim bscrollHVisible As Boolean
		' System bar sizes decide how much client area is left for the viewport, e.g. a 200×150
		' client with 17-pixel bars leaves 183×133.
		Dim iScrollWidth As Integer = SystemInformation.VerticalScrollBarWidth
		Dim iScrollHeight As Integer = SystemInformation.HorizontalScrollBarHeight

		' Configure visible
		bscrollHVisible = (Me.HScrollType = Constants_ScrollType.ssScrollTypeAlwaysVisible) OrElse (Me.HScrollType = Constants_ScrollType.ssScrollTypeWhenNeeded And pnlViewport.Width > rectClient.Width - iScrollWidth)
		' Mirrors the horizontal rule, subtracting the horizontal bar height whether or not that
		' bar is shown.
		bScrollVisible = (Me.VScrollType = Constants_ScrollType.ssScrollTypeAlwaysVisible) OrElse (Me.VScrollType = Constants_ScrollType.ssScrollTypeWhenNeeded And pnlViewport.Height > rectClient.Height - iScrollHeight)

		' Configure bounds
		If bscrollHVisible And bScrollVisible Then
			' Both scrollbars visibles
			vsbRight.SetBounds(rectClient.Width - iScrollWidth, 0, iScrollWidth, rectClient.Height - iScrollHeight)
			' With both bars shown, each is shortened by the other's thickness so they meet at the
			' corner panel.
			hsbBottom.SetBounds(0, rectClient.Height - iScrollHeight, rectClient.Width - iScrollWidth, iScrollHeight)
			' When either bar is hidden, neither this nor the other branches set the corner's
			' bounds; its visibility is cleared further down.
			pnlCorner.SetBounds(rectClient.Width - iScrollWidth, rectClient.Height - iScrollHeight, iScrollWidth, iScrollHeight)
		ElseIf bScrollVisible Then
			' Only vertical scrollbar visible
			vsbRight.SetBounds(rectClient.Width - iScrollWidth, 0, iScrollWidth, rectClient.Height)
		ElseIf bscrollHVisible Then
			' Only horizontal scrollbar visible
			hsbBottom.SetBounds(0, rectClient.Height - iScrollHeight, rectClient.Width, iScrollHeight)
		End If

		' Configure maximum
		If pnlViewport.Width > rectClient.Width - iScrollWidth Then
			' The maximum is the overflow in pixels: a 300-pixel panel in a 183-pixel area gives
			' 117.
			hsbBottom.Maximum = pnlViewport.Width - (rectClient.Width - iScrollWidth)
			' Locked keeps the bar disabled even when the content overflows.
			hsbBottom.Enabled = Not m_Locked
		Else
			' No overflow means nothing to scroll; the maximum is left unchanged.
			hsbBottom.Enabled = False
		End If
		If pnlViewport.Height > rectClient.Height - iScrollHeight Then
			vsbRight.Maximum = pnlViewport.Height - (rectClient.Height - iScrollHeight)
			vsbRight.Enabled = Not m_Locked
		Else
			vsbRight.Enabled = False
		End If

		' Configure visible property
		vsbRight.Visible = bScrollVisible
		hsbBottom.Visible = bscrollHVisible
		' The corner is shown only with both bars, matching the three-way bounds logic above.
		pnlCorner.Visible = bscrollHVisible And bScrollVisible

		' The oversized panel must lie under the bars and corner, or it would paint over them.
		pnlViewport.SendToBack()
	End Sub

#End Region

#Region "Align 0"

	<System.ComponentModel.Browsable(False)> _
	<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property Align() As VBRUN.AlignConstants
		Get
			' Dock values with no alignment counterpart, such as Fill, read back as vbAlignNone.
			Select Case MyBase.Dock
				Case DockStyle.Top
					Return VBRUN.AlignConstants.vbAlignTop
				Case DockStyle.Bottom
					Return VBRUN.AlignConstants.vbAlignBottom
				Case DockStyle.Left
					Return VBRUN.AlignConstants.vbAlignLeft
				Case DockStyle.Right
					Return VBRUN.AlignConstants.vbAlignRight
				Case Else
					Return VBRUN.AlignConstants.vbAlignNone
			End Select
		End Get
		Set(ByVal value As VBRUN.AlignConstants)
			Select Case value
				Case VBRUN.AlignConstants.vbAlignNone
					MyBase.Dock = DockStyle.None
				Case VBRUN.AlignConstants.vbAlignTop
					MyBase.Dock = DockStyle.Top
				Case VBRUN.AlignConstants.vbAlignBottom
					MyBase.Dock = DockStyle.Bottom
				Case VBRUN.AlignConstants.vbAlignLeft
					MyBase.Dock = DockStyle.Left
				Case VBRUN.AlignConstants.vbAlignRight
					MyBase.Dock = DockStyle.Right
				Case Else
					' Any value outside the five alignments is passed to InvalidPropertyValue
					' instead of changing Dock.
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
		End Set
	End Property

#End Region

#Region "Constants_AutoSize 0"

	<VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
	<Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
<System.ComponentModel.Browsable(False)> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property AutoSize6 As Constants_AutoSize
		Get
			' The value is fixed; the setter only hands the value to CheckSupportedValue with
			' ssAutoSizeNone as the accepted one.
			Return Constants_AutoSize.ssAutoSizeNone
		End Get
		Set(ByVal value As Constants_AutoSize)
			VB6Errors.CheckSupportedValue(Me, value, Constants_AutoSize.ssAutoSizeNone, "AutoSize")
		End Set
	End Property

#End Region

#Region "Constants_BorderStyle 0"

	Public Overloads Property BorderStyle() As Constants_BorderStyle
		Get
			' An unmatched base style falls out of the Select, so the default enum value is
			' returned.
			Select Case MyBase.BorderStyle
				Case System.Windows.Forms.BorderStyle.None
					Return Constants_BorderStyle.ssBorderStyleNone
				Case System.Windows.Forms.BorderStyle.FixedSingle
					Return Constants_BorderStyle.ssBorderStyleFixedSingle
				Case System.Windows.Forms.BorderStyle.Fixed3D
					Return Constants_BorderStyle.ssBorderStyleInset
			End Select
		End Get
		Set(ByVal value As Constants_BorderStyle)
			Select Case value
				Case Constants_BorderStyle.ssBorderStyleNone
					MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
				Case Constants_BorderStyle.ssBorderStyleFixedSingle
					MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
				' Inset and Raised share Fixed3D, so after setting Raised the getter reports
				' Inset.
				Case Constants_BorderStyle.ssBorderStyleInset, Constants_BorderStyle.ssBorderStyleRaised
					MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
				Case Else
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
		End Set
	End Property

#End Region

#Region "HLargeChange 0"

	<System.ComponentModel.DefaultValue(750)> _
	<System.ComponentModel.Category("Behavior")> _
	Public Property HLargeChange() As Integer
		Get
			' The value lives only on the horizontal bar, so there is no separate field to keep in
			' sync.
			Return hsbBottom.LargeChange
		End Get
		Set(ByVal value As Integer)
			hsbBottom.LargeChange = value
		End Set
	End Property

#End Region

#Region "HSmallChange 0"

	<System.ComponentModel.DefaultValue(150)> _
	<System.ComponentModel.Category("Behavior")> _
	Public Property HSmallChange() As Integer
		Get
			' Read from and written to the horizontal bar's SmallChange directly.
			Return hsbBottom.SmallChange
		End Get
		Set(ByVal value As Integer)
			hsbBottom.SmallChange = value
		End Set
	End Property

#End Region

#Region "VLargeChange 0"

	<System.ComponentModel.DefaultValue(750)> _
<System.ComponentModel.Category("Behavior")> _
	Public Property VLargeChange() As Integer
		Get
			' Stored on the vertical bar, which owns this value.
			Return vsbRight.LargeChange
		End Get
		Set(ByVal value As Integer)
			vsbRight.LargeChange = value
		End Set
	End Property

#End Region

#Region "VSmallChange 0"

	<System.ComponentModel.Category("Behavior")> _
<System.ComponentModel.DefaultValue(150)> _
	Public Property VSmallChange() As Integer
		Get
			' Stored on the vertical bar's SmallChange directly.
			Return vsbRight.SmallChange
		End Get
		Set(ByVal value As Integer)
			vsbRight.SmallChange = value
		End Set
	End Property

#End Region

#Region "Constants_ScrollType 0"

	''' <summary>
	''' Starts as WhenNeeded, matching the designer default of 2.
	''' </summary>
	Private m_HScrollType As Constants_ScrollType = Constants_ScrollType.ssScrollTypeWhenNeeded
	<System.ComponentModel.Category("Behavior")> _
	<System.ComponentModel.DefaultValue(GetType(Constants_ScrollType), "2")> _
	Public Property HScrollType() As Constants_ScrollType
		Get
			Return m_HScrollType
		End Get
		Set(ByVal Value As Constants_ScrollType)
			' Layout is redone only on an actual change, so assigning the same value costs
			' nothing.
			If (m_HScrollType <> Value) Then
				m_HScrollType = Value
				ArrangeControls()
			End If
		End Set
	End Property

	Private m_VScrollType As Constants_ScrollType = Constants_ScrollType.ssScrollTypeWhenNeeded
	<System.ComponentModel.Category("Behavior")> _
<System.ComponentModel.DefaultValue(GetType(Constants_ScrollType), "2")> _
	Public Property VScrollType() As Constants_ScrollType
		Get
			Return m_VScrollType
		End Get
		Set(ByVal Value As Constants_ScrollType)
			' Same change check as the horizontal type; ArrangeControls reads the new value.
			If (m_VScrollType <> Value) Then
				m_VScrollType = Value
				ArrangeControls()
			End If
		End Set
	End Property

#End Region

#Region "HPosition/VPosition 0"

	<System.ComponentModel.Category("Appearance")> _
	<System.ComponentModel.DefaultValue(0)> _
	Public Property HPosition() As Integer
		Get
			' The position is the bar's own Value.
			Return hsbBottom.Value
		End Get
		Set(ByVal value As Integer)
			' Assigning it fires the bar's ValueChanged, which moves the panel and raises HChange.
			' WinForms throws if the value lies outside the bar's Minimum to Maximum.
			hsbBottom.Value = value
		End Set
	End Property

	<System.ComponentModel.Category("Appearance")> _
	<System.ComponentModel.DefaultValue(0)> _
	Public Property VPosition() As Integer
		Get
			Return vsbRight.Value
		End Get
		Set(ByVal value As Integer)
			' As with HPosition, this drives vsbRight_ValueChanged and so moves the panel and
			' raises VChange.
			vsbRight.Value = value
		End Set
	End Property

#End Region

#Region "Locked 0"

	''' <summary>
	''' ArrangeControls reads this flag whenever it enables a bar.
	''' </summary>
	Private m_Locked As Boolean = False
<System.ComponentModel.Browsable(False)> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property Locked() As Boolean
		Get
			Return m_Locked
		End Get
		Set(ByVal value As Boolean)
			m_Locked = value
			' These assignments are followed by ArrangeControls, which sets each bar's final
			' enabled state, so an unlocked bar stays disabled unless its content overflows.
			hsbBottom.Enabled = Not (value)
			vsbRight.Enabled = Not (value)
			ArrangeControls()
		End Set
	End Property

#End Region

#Region "PictureBackground/PictureBackgroundStyle 0"

	<System.ComponentModel.DefaultValue(GetType(Image), Nothing)> _
<System.ComponentModel.Category("Appearance")> _
	Public Property PictureBackground As Image
		Get
			' The picture is drawn on the scrolled panel, so it moves with the content.
			Return pnlViewport.BackgroundImage
		End Get
		Set(ByVal value As Image)
			pnlViewport.BackgroundImage = value
		End Set
	End Property

	<System.ComponentModel.DefaultValue(GetType(Constants_PictureBackgroundStyle), "0")> _
<System.ComponentModel.Category("Appearance")> _
	Public Property PictureBackgroundStyle() As Constants_PictureBackgroundStyle
		Get
			' Layouts other than Stretch and Tile, including None and Zoom, read back as
			' ssCentered.
			Select Case pnlViewport.BackgroundImageLayout
				Case ImageLayout.Stretch : Return Constants_PictureBackgroundStyle.ssStretched
				Case ImageLayout.Tile : Return Constants_PictureBackgroundStyle.ssTiled
				Case Else : Return Constants_PictureBackgroundStyle.ssCentered
			End Select
		End Get
		Set(ByVal value As Constants_PictureBackgroundStyle)
			' Values outside the three cases are silently ignored and the layout is kept.
			Select Case value
				Case Constants_PictureBackgroundStyle.ssCentered : pnlViewport.BackgroundImageLayout = ImageLayout.Center
				Case Constants_PictureBackgroundStyle.ssStretched : pnlViewport.BackgroundImageLayout = ImageLayout.Stretch
				Case Constants_PictureBackgroundStyle.ssTiled : pnlViewport.BackgroundImageLayout = ImageLayout.Tile
			End Select
		End Set
	End Property

#End Region

#Region "ScrollingHeight/Width 0"

	<System.ComponentModel.DefaultValue(30000)> _
<System.ComponentModel.Category("Misc")> _
	Public Property ScrollingHeight() As Integer
		Get
			' The panel height is kept in pixels and converted back to the scaling unit on read,
			' so CInt rounding can make a read differ slightly from the value written.
			Return CInt(pnlViewport.Height * VB6Utils.UnitToPixelRatio(1, False))
		End Get
		Set(ByVal value As Integer)
			' The value is converted to pixels before sizing the panel, then the layout is redone
			' so the bar maximums follow the new size.
			pnlViewport.Height = CInt(value / VB6Utils.UnitToPixelRatio(1, False))
			ArrangeControls()
		End Set
	End Property

	<System.ComponentModel.DefaultValue(30000)> _
<System.ComponentModel.Category("Misc")> _
	Public Property ScrollingWidth() As Integer
		Get
			Return CInt(pnlViewport.Width * VB6Utils.UnitToPixelRatio(1, True))
		End Get
		Set(ByVal value As Integer)
			' Same conversion as the height, using the horizontal ratio.
			pnlViewport.Width = CInt(value / VB6Utils.UnitToPixelRatio(1, True))
			ArrangeControls()
		End Set
	End Property

#End Region

#Region "Constants_ScrollStyle 0"

	<VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
	<Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
<System.ComponentModel.Browsable(False)> _
<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Property ScrollStyle As Constants_ScrollStyle
		Get
			' Fixed value; the setter passes the value to CheckSupportedValue with
			' ssScrollImmediate as the accepted one.
			Return Constants_ScrollStyle.ssScrollImmediate
		End Get
		Set(value As Constants_ScrollStyle)
			VB6Errors.CheckSupportedValue(Me, value, Constants_ScrollStyle.ssScrollImmediate, "ScrollStyle")
		End Set
	End Property

#End Region

#Region "TagVariant 0"

	' NOTE: there is already a Tag property in System.Windows.Forms.Control.
	Private m_TagVariant As Object
	''' <summary>
	''' StringConverter lets the designer edit the object as text; the value is kept apart from
	''' Control.Tag.
	''' </summary>
	<System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.StringConverter))> _
<System.ComponentModel.DefaultValue(CStr(Nothing))> _
<System.ComponentModel.Category("Misc")> _
	Public Property TagVariant() As Object
		Get
			Return m_TagVariant
		End Get
		Set(ByVal Value As Object)
			m_TagVariant = Value
		End Set
	End Property

#End Region

#Region "AboutBox 0"

	<VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)>
	<Obsolete("Unsupported method. Invoking this method throws an exception.")>
	Public Sub AboutBox()
		' Every call goes to UnsupportedMember.
		VB6Errors.UnsupportedMember(Me, "AboutBox")
	End Sub

#End Region

#Region "PlaySoundFile 0"

	Public Sub PlaySoundFile(ByVal soundFile As String)
		' The path is handed unchanged to APIWrappers.PlayWaveFile.
		APIWrappers.PlayWaveFile(soundFile)
	End Sub

#End Region

#Region "MouseDown 0"

	''' <summary>
	''' These shadowed events are exposed for callers; the handlers below route by event name
	''' through VB6SSCheck.DispatchMouseEvent.
	''' </summary>
	Public Shadows Event MouseDown As Events.VB6MouseEventHandler
	Public Shadows Event MouseMove As Events.VB6MouseEventHandler
	Public Shadows Event MouseUp As Events.VB6MouseEventHandler

	''' <summary>
	''' Clicks are taken only from the panel and corner, so clicks on the scroll bars produce no
	''' Click.
	''' </summary>
	Public Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlViewport.MouseClick, pnlCorner.MouseClick
		VB6SSCheck.DispatchMouseEvent(Me, "Click", True)
	End Sub

	Public Sub Control_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlViewport.MouseDoubleClick, pnlCorner.MouseDoubleClick
		VB6SSCheck.DispatchMouseEvent(Me, "DblClick", True)
	End Sub

	Public Sub Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlViewport.MouseUp, pnlCorner.MouseUp
		VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", True)
	End Sub

	Public Sub Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlViewport.MouseDown, pnlCorner.MouseDown
		VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", True)
	End Sub

	''' <summary>
	''' Unlike the other mouse handlers, MouseMove also listens to both scroll bars, so motion over
	''' them is reported too.
	''' </summary>
	Public Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlViewport.MouseMove, pnlCorner.MouseMove, vsbRight.MouseMove, hsbBottom.MouseMove
		VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", True)
	End Sub

#End Region

#Region "MouseEnter/MouseLeave 0"

	Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
	''' <summary>
	''' Raised from the viewport's MouseLeave under the name MouseExit.
	''' </summary>
	Public Event MouseExit As VB6ByValMouseEventHandler

	''' <summary>
	''' Only the viewport is wired for enter and exit, so moving onto a bar or the corner counts as
	''' leaving.
	''' </summary>
	Private Sub Control_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlViewport.MouseEnter
		VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
	End Sub

	Private Sub Control_MouseExit(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlViewport.MouseLeave
		VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
	End Sub

#End Region

#Region "HChange/VChange 0"

	Public Event HChange As Events.VB6EventHandler
	Public Event VChange As Events.VB6EventHandler

	Private Sub hsbBottom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles hsbBottom.ValueChanged
		' The bar value is divided by the horizontal unit ratio and negated, so a larger position
		' slides the panel further left.
		pnlViewport.Left = -CInt(hsbBottom.Value / VB6Utils.UnitToPixelRatio(1, True))
		' The event is raised by name through the dispatcher after the panel has moved, so
		' handlers see the new offset.
		DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "HChange")
	End Sub

	Private Sub vsbRight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsbRight.ValueChanged
		' Vertical counterpart: the panel moves up as the position grows, then VChange is raised.
		pnlViewport.Top = -CInt(vsbRight.Value / VB6Utils.UnitToPixelRatio(1, False))
		DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "VChange")
	End Sub

#End Region

#Region "Conversions 0"

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSScroll
		' Allows a VB6Variant to be assigned straight to this type through ConvertToType.
		Return VB6Variant.ConvertToType(Of VB6SSScroll)(var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6SSScroll) As VB6Variant
		' The reverse wrapping goes through ConvertFromType, so the control can be passed where a
		' VB6Variant is expected.
		Return VB6Variant.ConvertFromType(Of VB6SSScroll)(obj)
	End Operator

#End Region

End Class
