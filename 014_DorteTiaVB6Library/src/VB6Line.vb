' Draws a straight line between two endpoints held in container units. Each coordinate setter
' stores a changed value and asks the container to repaint. Refresh converts the endpoints to
' pixels through the container and draws them using the border color, width and style. Conversions
' to and from VB6Variant go through that type's generic helpers.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' VB6 Line compatible line control
''' </summary>
<VB6Object("VB.Line", DefaultMember:="Visible"), ToolboxItem(True)> _
Public Class VB6Line
	Inherits VB6LightweightControl

	Private m_X1 As Single
	Private m_X2 As Single
	Private m_Y1 As Single
	Private m_Y2 As Single

	<Category("Layout"), Localizable(True)> _
	Public Property X1() As Single
		Get
			Return m_X1
		End Get
		Set(ByVal value As Single)
			' An equal value skips the repaint, so assigning the current coordinate causes no
			' redraw.
			If m_X1 <> value Then
				m_X1 = value

				InvalidateContainer()
			End If
		End Set
	End Property

	<Category("Layout"), Localizable(True)> _
	Public Property X2() As Single
		Get
			Return m_X2
		End Get
		Set(ByVal value As Single)
			If m_X2 <> value Then
				m_X2 = value

				InvalidateContainer()
			End If
		End Set
	End Property

	<Category("Layout"), Localizable(True)> _
	Public Property Y1() As Single
		Get
			Return m_Y1
		End Get
		Set(ByVal value As Single)
			If m_Y1 <> value Then
				m_Y1 = value

				InvalidateContainer()
			End If
		End Set
	End Property

	<Category("Layout"), Localizable(True)> _
	Public Property Y2() As Single
		Get
			Return m_Y2
		End Get
		Set(ByVal value As Single)
			If m_Y2 <> value Then
				m_Y2 = value

				InvalidateContainer()
			End If
		End Set
	End Property

	Protected Friend Overrides Sub Refresh(ByVal gr As Graphics)
		' Nothing is drawn at design time, while hidden, or when the border style is transparent.
		If Not VB6Utils.IsDesignMode AndAlso Visible AndAlso BorderStyle <> VBRUN.BorderStyleConstants.vbTransparent Then
			Dim cts As IVB6ControlContainer = VB6Utils.GetControlContainer(Me)
			' When no VB6 container is found and the parent is a TabPage, the tab control owning
			' that page does the unit conversion; if that control is not a VB6SSTab, drawing is
			' skipped.
			If cts Is Nothing AndAlso TypeOf GetNetContainer() Is System.Windows.Forms.TabPage Then
				cts = TryCast(GetNetContainer.Parent, VB6SSTab)
				If cts Is Nothing Then
					Return
				End If
			End If
			Dim px1 As Integer = cts.ToPixelsX(X1, False)
			Dim px2 As Integer
			Dim py1 As Integer = cts.ToPixelsY(Y1, False, False)
			Dim py2 As Integer
			px2 = cts.ToPixelsX(X2, False)
			py2 = cts.ToPixelsY(Y2, False, False)

			Using Pen As Pen = VB6Utils.CreatePen(BorderColor, BorderWidth, VB6Utils.VB6BorderStyleToNetDrawStyle(BorderStyle), VBRUN.DrawModeConstants.vbBlackness, Nothing, VBRUN.FillStyleConstants.vbFSTransparent, System.Drawing.Drawing2D.LineCap.Flat)
				gr.DrawLine(Pen, px1, py1, px2, py2)
				' Flat caps leave square ends, so from width 3 up a filled circle of diameter
				' BorderWidth is centred on each endpoint to round it; for example, width 4 gives
				' r = 2 and a 4×4 circle at (px1-2, py1-2).
				If BorderWidth >= 3 Then
					Dim r As Single = CSng(BorderWidth / 2)
					Using brush As New SolidBrush(BorderColor)
						gr.FillEllipse(brush, px1 - r, py1 - r, BorderWidth, BorderWidth)
						gr.FillEllipse(brush, px2 - r, py2 - r, BorderWidth, BorderWidth)
					End Using
				End If
			End Using
		End If
	End Sub

	Public Shared Widening Operator CType(ByVal Var As VB6Variant) As VB6Line
		Return VB6Variant.ConvertToType(Of VB6Line)(Var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6Line) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Line)(obj)
	End Operator
End Class
