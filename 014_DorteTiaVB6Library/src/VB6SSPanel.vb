Imports System.ComponentModel

''' <include file='Shared/CommonImports.xml' path='Contents/Import[@Name="SSPanel"]/*' />
<VB6Object("Threed.SSPanel", _
    DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", _
    IgnoreMembers:="AutoSize|MouseIcon|Picture*.", _
    TranslateMembers:="AutoSize=AutoSize6", _
    DefaultMember:="Caption")> _
<ToolboxItem(False)> _
<DefaultEvent("Click")> _
Public Class VB6SSPanel
    Inherits VB6Label
    
    ''' <summary>
    ''' Initializes a new instance of the <see cref="VB6SSPanel" /> class.
    ''' </summary>
    Public Sub New()
        ' A new panel has a single border and a centered caption. Until these are changed,
        ' BevelOuter reads ssInsetBevel and Alignment reads ssCenterMiddle.
        BorderStyle = VB6BorderStyleConstants.FixedSingle
        TextAlign = ContentAlignment.MiddleCenter
    End Sub

' The following functions are DON'T care because they conflict with .NET standpoints
' (and are not supported even by VB6 version)

    ''' <summary>
    ''' Always returns False; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than False.</exception>
    ''' <remarks>
    ''' The ActiveColors property was meaningful only for BackColor and ForeColor properties, 
    ''' which are always active in the .NET framework.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ActiveColors() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' The check is against False, the same value the getter returns, so writing back a
            ' value just read is accepted.
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    ''' <summary>
    ''' Determines whether the control is aligned to fit an edge of its parent form.
    ''' </summary>
    ''' <value>One of the <see cref="VBRUN.AlignConstants" /> values.</value>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Browsable(False)> _
    Public Shadows Property Align() As VBRUN.AlignConstants
        Get
            ' DockStyle.Fill has no VB6 counterpart and reads back as vbAlignNone.
            Select Case Me.Dock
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
        Set(ByVal Value As VBRUN.AlignConstants)
            Select Case Value
                Case VBRUN.AlignConstants.vbAlignNone
                    Me.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignTop
                    Me.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom
                    Me.Dock = DockStyle.Bottom
                Case VBRUN.AlignConstants.vbAlignLeft
                    Me.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight
                    Me.Dock = DockStyle.Right
                Case Else
                    ' Values outside the five AlignConstants go to VB6Errors.InvalidPropertyValue,
                    ' and Dock is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Controls the alignment of the caption.
    ''' </summary>
    ''' <value>One of the <see cref="Threed.Constants_Alignment" /> values.</value>
    Public Shadows Property Alignment() As Threed.Constants_Alignment
        Get
            ' Each of the nine ContentAlignment values maps to one Threed constant. The setter
            ' below uses the same table in reverse, so a round trip returns the value that was
            ' set.
            Select Case MyBase.TextAlign
                Case ContentAlignment.TopLeft : Return Threed.Constants_Alignment.ssLeftTop
                Case ContentAlignment.MiddleLeft : Return Threed.Constants_Alignment.ssLeftMiddle
                Case ContentAlignment.BottomLeft : Return Threed.Constants_Alignment.ssLeftBottom
                Case ContentAlignment.TopRight : Return Threed.Constants_Alignment.ssRightTop
                Case ContentAlignment.MiddleRight : Return Threed.Constants_Alignment.ssRightMiddle
                Case ContentAlignment.BottomRight : Return Threed.Constants_Alignment.ssRightBottom
                Case ContentAlignment.TopCenter : Return Threed.Constants_Alignment.ssCenterTop
                Case ContentAlignment.MiddleCenter : Return Threed.Constants_Alignment.ssCenterMiddle
                Case ContentAlignment.BottomCenter : Return Threed.Constants_Alignment.ssCenterBottom
            End Select
        End Get
        Set(ByVal Value As Threed.Constants_Alignment)
            ' A value outside the nine constants matches no Case and leaves TextAlign as it was.
            Select Case Value
                Case Threed.Constants_Alignment.ssLeftTop : MyBase.TextAlign = ContentAlignment.TopLeft
                Case Threed.Constants_Alignment.ssLeftMiddle : MyBase.TextAlign = ContentAlignment.MiddleLeft
                Case Threed.Constants_Alignment.ssLeftBottom : MyBase.TextAlign = ContentAlignment.BottomLeft
                Case Threed.Constants_Alignment.ssRightTop : MyBase.TextAlign = ContentAlignment.TopRight
                Case Threed.Constants_Alignment.ssRightMiddle : MyBase.TextAlign = ContentAlignment.MiddleRight
                Case Threed.Constants_Alignment.ssRightBottom : MyBase.TextAlign = ContentAlignment.BottomRight
                Case Threed.Constants_Alignment.ssCenterTop : MyBase.TextAlign = ContentAlignment.TopCenter
                Case Threed.Constants_Alignment.ssCenterMiddle : MyBase.TextAlign = ContentAlignment.MiddleCenter
                Case Threed.Constants_Alignment.ssCenterBottom : MyBase.TextAlign = ContentAlignment.BottomCenter
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Always returns ssNoneAutoSizeButton; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssNoneAutoSizeButton.</exception>
    ''' <remarks>
    ''' The AutoSize property raises an exception because the .NET framework sizes the Form 
    ''' automatically, whereas Visual Basic 6.0 sizes it only if AutoSize is set to True.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property AutoSize6() As Threed.Constants_AutoSizeButton
        Get
            Return Threed.Constants_AutoSizeButton.ssNoneAutoSizeButton
        End Get
        Set(ByVal value As Threed.Constants_AutoSizeButton)
            ' The name passed is "AutoSize", the VB6 member name, because the class attribute
            ' translates AutoSize to AutoSize6.
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_AutoSizeButton.ssNoneAutoSizeButton, "AutoSize")
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the panel is transparent or opaque.
    ''' </summary>
    ''' <value>One of the <see cref="Threed.Constants_BackStyle" /> values.</value>
    <Category("Appearance"), DefaultValue(GetType(Threed.Constants_BackStyle), "0")> _
    Public Shadows Property BackStyle() As Threed.Constants_BackStyle
        Get
            ' The cast keeps the numeric value, so each Constants_BackStyle member stands for the
            ' VB6BackStyleConstants member with the same number.
            Return CType(MyBase.BackStyle, Threed.Constants_BackStyle)
        End Get
        Set(ByVal Value As Threed.Constants_BackStyle)
            MyBase.BackStyle = CType(Value, VB6BackStyleConstants)
        End Set
    End Property

    ''' <summary>
    ''' Always returns ssNoneBevel; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssNoneBevel.</exception>
    ''' <remarks>
    ''' Setting the BevelInnwe property to any other value than ssNoneBevel has no effect 
    ''' on controls created by the Threed.dll component of VB6.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property BevelInner() As Threed.Constants_Bevel
        Get
            Return Threed.Constants_Bevel.ssNoneBevel
        End Get
        Set(ByVal value As Threed.Constants_Bevel)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Bevel.ssNoneBevel, "BevelInner")
        End Set
    End Property

    ''' <summary>
    ''' Only BevelOuter values ssNoneBevel and ssInsetBevel are supported.
    ''' If BevelOuter is set to ssNoneBevel, the control's BorderStyle is set to VB6BorderStyleConstants.None;
    ''' if set to ssInsetBevel, the BorderStyle is set to VB6BorderStyleConstants.FixedSingle. All other 
    ''' BevelOuter values are ignored.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property BevelOuter() As Threed.Constants_Bevel
        Get
            ' Only FixedSingle reports ssInsetBevel; every other border style reads back as
            ' ssNoneBevel.
            If MyBase.BorderStyle = VB6BorderStyleConstants.FixedSingle Then Return Threed.Constants_Bevel.ssInsetBevel
            Return Threed.Constants_Bevel.ssNoneBevel
        End Get
        Set(ByVal Value As Threed.Constants_Bevel)
            ' Only ssNoneBevel removes the border. Every other value sets FixedSingle and
            ' therefore reads back as ssInsetBevel.
            If Value = Threed.Constants_Bevel.ssNoneBevel Then
                MyBase.BorderStyle = VB6BorderStyleConstants.None
            Else
                MyBase.BorderStyle = VB6BorderStyleConstants.FixedSingle
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always returns 2; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 2.</exception>
    ''' <remarks>
    ''' The .NET framework doesn't support different bevel widths.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property BevelWidth() As Short
        Get
            Return 2
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 2, "BevelWidth")
        End Set
    End Property

    ''' <summary>
    ''' Always returns 3; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 3.</exception>
    ''' <remarks>
    ''' The .NET Framework doesn't support different bevel widths.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property BorderWidth() As Short
        Get
            Return 3
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 3, "BorderWidth")
        End Set
    End Property

    ''' <summary>
    ''' Always returns ssDarkGrey; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssDarkGrey.</exception>
    ''' <remarks>
    ''' Shadow effects are translated to the native .NET Framework shadows, with black color.
    ''' The color constant values available in this property cannot be translated to .NET Framework colors.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ShadowColor() As Threed.Constants_ShadowColor
        Get
            Return Threed.Constants_ShadowColor.ssDarkGrey
        End Get
        Set(ByVal value As Threed.Constants_ShadowColor)
            VB6Errors.CheckSupportedValue(Me, value, 0, "ShadowColor")
        End Set
    End Property

    ''' <summary>
    ''' Returns the unique handle assigned to the panel control by the operating system during run time.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Always returns ssWrapped; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssWrapped.</exception>
    ''' <remarks>
    ''' The CaptionStyle property wuch as the SplitCaption property of the 3D command button controls, 
    ''' sets or returns a value specifying whether the portion of the caption that will be bolded, 
    ''' italicized, or underlined is determined by the SplitCaption Property. 
    ''' In the .NET Framework the caption can be easily bolded, italicized or underlined using the 
    ''' System.Windows.Forms.Control.Font property, which in combination with string concatenation can be used
    ''' to select the text that is bolded, underlined, or italicized.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property CaptionStyle() As Threed.Constants_CaptionStyle
        Get
            Return Threed.Constants_CaptionStyle.ssWrapped
        End Get
        Set(ByVal value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_CaptionStyle.ssWrapped, "CaptionStyle")
        End Set
    End Property


    ''' <summary>
    ''' Always returns Nothing; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than Nothing.</exception>
    ''' <remarks>
    ''' This property only applies to controls on data bound forms.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property

    ''' <summary>
    ''' Blue matches the DefaultValue attribute, so the designer serializes the color only when it
    ''' differs.
    ''' </summary>
    Private m_FloodColor As Color = Color.Blue
    ''' <summary>
    ''' Sets the color of the flooding.
    ''' </summary>
    <DefaultValue(GetType(Color), "Blue"), Category("Appearance")> _
    Public Property FloodColor() As Color
        Get
            Return m_FloodColor
        End Get
        Set(ByVal value As Color)
            ' Only a different color triggers a redraw. Color.Equals also compares how the color
            ' was created, so Color.Blue and the same ARGB value made with Color.FromArgb count as
            ' different.
            If Not m_FloodColor.Equals(value) Then
                m_FloodColor = value
                UpdatePercentage()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always returns ssSolid; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssSolid.</exception>
    ''' <remarks>
    ''' NOTE: Setting this property to any value but ssSolid has no effect.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
    VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
    Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FloodFillStyle() As Threed.Constants_FloodFillStyle
        Get
            Return Threed.Constants_FloodFillStyle.ssSolid
        End Get
        Set(ByVal value As Threed.Constants_FloodFillStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_FloodFillStyle.ssSolid, "FloodFillStyle")
        End Set
    End Property

    ''' <summary>
    ''' The value always stays within 0 to 100, because the setter rejects anything else.
    ''' </summary>
    Private m_FloodPercent As Short = 0
    ''' <summary>
    ''' Sets the percentage of the flooding.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FloodPercent() As Short
        Get
            Return m_FloodPercent
        End Get
        Set(ByVal value As Short)
            ' The accepted range is 0 to 100 inclusive. Outside it, Err.Raise raises error 30006
            ' and the stored value stays as it was.
            If value < 0 OrElse value > 100 Then
                Err.Raise(30006, , "Flood percent must be from 0 to 100")
            ElseIf m_FloodPercent <> value Then
                ' Assigning the current value again skips the redraw.
                m_FloodPercent = value
                UpdatePercentage()
            End If
        End Set
    End Property

    Private m_FloodShowPct As Boolean = False
    <DefaultValue(False), Category("Appearance")> _
    Public Property FloodShowPct() As Boolean
        Get
            Return m_FloodShowPct
        End Get
        Set(ByVal Value As Boolean)
            ' The percentage text redraws only on an actual change. It shows only while a flood
            ' type other than ssNoneFlood is set.
            If m_FloodShowPct <> Value Then
                m_FloodShowPct = Value
                UpdatePercentage()
            End If
        End Set
    End Property

    Private m_FloodType As Threed.Constants_FloodType = Threed.Constants_FloodType.ssNoneFlood
    Public Property FloodType() As Threed.Constants_FloodType
        Get
            Return m_FloodType
        End Get
        Set(ByVal Value As Threed.Constants_FloodType)
            ' Assigning the current type again does nothing, so no redraw happens.
            If m_FloodType <> Value Then
                m_FloodType = Value
                UpdatePercentage()
                ' UpdatePercentage returns at once for ssNoneFlood, so it cannot erase the old
                ' bar. Refresh repaints the whole control so that the last flood drawing
                ' disappears.
                If Value = Threed.Constants_FloodType.ssNoneFlood Then Me.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Redraws the flood at once when a setter changes a value, without waiting for a paint
    ''' message.
    ''' </summary>
    Private Sub UpdatePercentage()
        ' CreateGraphics creates the window handle if it does not exist yet. The Graphics object
        ' is disposed at the end of the Using block.
        Using gr As Graphics = Me.CreateGraphics()
            UpdatePercentage(gr)
        End Using
    End Sub

    ''' <summary>
    ''' Draws the flood bar and the optional percentage text onto the given surface. It does nothing
    ''' while FloodType is ssNoneFlood.
    ''' </summary>
    Private Sub UpdatePercentage(ByVal gr As Graphics)
        ' exit if no flooding is required
        If FloodType = Threed.Constants_FloodType.ssNoneFlood Then Exit Sub

        ' calculate internal rectangle
        Dim rect As Rectangle = Me.ClientRectangle
        ' The flood area is the client rectangle inset by 3 pixels on every side, so the border is
        ' never painted over. For example, a 100 x 40 client gives a 94 x 34 area at (3, 3). A
        ' client narrower or shorter than 6 pixels gives a negative width or height here.
        rect = New Rectangle(3, 3, rect.Width - 6, rect.Height - 6)
        ' clear it with BackColor
        Using br As New SolidBrush(BackColor)
            ' The area is cleared with BackColor before filling, so a lower percentage visibly
            ' shrinks the bar. Without this, a larger fill drawn earlier through CreateGraphics
            ' would stay on screen. The clear also paints over whatever the base class drew inside
            ' the inset area, including the caption.
            gr.FillRectangle(br, rect)
        End Using

        ' At FloodPercent 0 nothing is filled, and only the cleared background remains.
        If FloodType <> Threed.Constants_FloodType.ssNoneFlood AndAlso FloodPercent > 0 Then
            Using br As New SolidBrush(FloodColor)
                Select Case FloodType
                    Case Threed.Constants_FloodType.ssLeftToRight
                        ' Integer division truncates, so 37 percent of a 94-pixel width fills 3478
                        ' \ 100 = 34 pixels. Only 100 percent fills the full width.
                        Dim width As Integer = (rect.Width * FloodPercent) \ 100
                        gr.FillRectangle(br, rect.Left, rect.Top, width, rect.Height)
                    Case Threed.Constants_FloodType.ssRightToLeft
                        Dim width As Integer = (rect.Width * FloodPercent) \ 100
                        ' This is the same width as the left-to-right case, anchored at the right
                        ' edge. At 50 percent of 94 pixels, the bar starts at rect.Right - 47.
                        gr.FillRectangle(br, rect.Right - width, rect.Top, width, rect.Height)
                    Case Threed.Constants_FloodType.ssTopToBottom
                        ' The height truncates the same way: 50 percent of 34 pixels is 17, and
                        ' the fill grows down from the top of the inset area.
                        Dim height As Integer = (rect.Height * FloodPercent) \ 100
                        gr.FillRectangle(br, rect.Left, rect.Top, rect.Width, height)
                    Case Threed.Constants_FloodType.ssBottomToTop
                        Dim height As Integer = (rect.Height * FloodPercent) \ 100
                        ' The strip is anchored at the bottom edge, so it grows upward as
                        ' FloodPercent rises.
                        gr.FillRectangle(br, rect.Left, rect.Bottom - height, rect.Width, height)
                    Case Threed.Constants_FloodType.ssWideningCircle
                        ' The center uses integer halves, so an odd size puts it half a pixel left
                        ' of or above the true middle. For example, width 95 at left 3 gives 50
                        ' instead of 50.5.
                        Dim center As New Point(rect.Left + rect.Width \ 2, rect.Top + rect.Height \ 2)
                        ' Dividing by 200 turns a percentage of the shorter side into a radius, so
                        ' at 100 percent the circle's diameter equals the shorter side. For a 94 x
                        ' 34 area at 50 percent, radius = 34 * 50 \ 200 = 8, and the circle is 16
                        ' pixels across, centered in the area.
                        Dim radius As Integer = (Math.Min(rect.Height, rect.Width) * FloodPercent) \ 200
                        gr.FillEllipse(br, center.X - radius, center.Y - radius, radius * 2, radius * 2)
                End Select
            End Using
        End If

        'draw the percentage, if necessary
        If FloodShowPct Then
            ' The text appears even at 0 percent, as "0%". It is drawn only while a flood type is
            ' set, because the method returns early otherwise.
            Dim s As String = FloodPercent.ToString() + "%"
            Dim width As Integer = VB6Utils.TextWidth(s, gr, Me.Font)
            Dim height As Integer = VB6Utils.TextHeight(s, gr, Me.Font)
            Dim center As New Point(rect.Left + rect.Width \ 2, rect.Top + rect.Height \ 2)
            Using br As New SolidBrush(Me.ForeColor)
                ' The text is centered on the inset area using its measured size. For a 30 x 14
                ' text in a 94 x 34 area at (3, 3), it starts at (50 - 15, 20 - 7) = (35, 13). It
                ' is drawn with ForeColor after the flood, so it stays on top of the bar.
                gr.DrawString(s, Me.Font, br, center.X - width \ 2, center.Y - height \ 2)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The base paint runs first and the flood is drawn over it. Reversing the order would put
        ' the base output on top of the bar.
        MyBase.OnPaint(e)
        ' Drawing here on every paint is what keeps the flood on screen. Anything drawn through
        ' CreateGraphics in the setters is lost at the next paint.
        UpdatePercentage(e.Graphics)
    End Sub

    ''' <summary>
    ''' Always returns ssNoneFont3D; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssNoneFont3D.</exception>
    ''' <remarks>
    ''' The Font3D property doesn't map to any .NET property. You can obtain the same effect simply by 
    ''' setting the ForeColor and BackColor to the appropriate colors.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Font3D() As Threed.Constants_Font3D
        Get
            Return Threed.Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property

    ''' <summary>
    ''' Always returns 120; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 120.</exception>
    ''' <remarks>
    ''' The .NET framework doesn't support marquee captions.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property MarqueeDelay() As Short
        Get
            Return 120
        End Get
        Set(ByVal value As Short)
            ' Any assignment goes to VB6Errors.UnsupportedMember without being compared to the
            ' value the getter returns.
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    ''' <summary>
    ''' Always returns ssMDRightToLeft; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssMDRightToLeft.</exception>
    ''' <remarks>
    ''' The .NET framework doesn't support marquee captions.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property MarqueeDirection() As Threed.Constants_MarqueeDirection
        Get
            Return Threed.Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Threed.Constants_MarqueeDirection)
            ' Every assignment is passed to VB6Errors.UnsupportedMember, whatever the value.
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property

    ''' <summary>
    ''' Always returns 1; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 1.</exception>
    ''' <remarks>
    ''' The .NET framework doesn't support marquee captions.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

    ''' <summary>
    ''' Always returns ssNoneMarquee; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssNoneMarquee.</exception>
    ''' <remarks>
    ''' The .NET framework doesn't support marquee captions.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property MarqueeStyle() As Threed.Constants_MarqueeStyle
        Get
            Return Threed.Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    ''' <summary>
    ''' Returns a reference to the control itself.
    ''' </summary>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), _
        VB6Annotation(WarningID:=VB6WarningID.[Object]), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so code that goes through .Object works with the same
            ' instance.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Always returns True; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than True.</exception>
    ''' <remarks>
    ''' The WithOutline property doesn't map to any .NET property.  It is used to specify that the drop
    ''' shadow effect is to be drawn on bottom and right hand side of a control to make the control look 3D.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Outline() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, True, "Outline")
        End Set
    End Property

    ''' <summary>
    ''' Always returns Nothing; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than Nothing.</exception>
    ''' <remarks>
    ''' The value of the Picture property, if any, is discarded but is used to determine whether the
    ''' control has Windowless behavior or not. This property is not supported when the error is raised.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Picture() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            ' The check is against Nothing, so the only assignment compared as supported is
            ' clearing the picture.
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "Picture")
        End Set
    End Property

    ''' <summary>
    ''' Always returns ssLeftTop; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than ssLeftTop.</exception>
    ''' <remarks>
    ''' The PictureAlignment property doesn't map to any .NET property. Its effect is achived with the base 
    ''' System.Windows.Forms.Labe property BackgroundImageLayout.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureAlignment() As Threed.Constants_Alignment
        Get
            Return Threed.Constants_Alignment.ssLeftTop
        End Get
        Set(ByVal value As Threed.Constants_Alignment)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Alignment.ssLeftTop, "PictureAlignment")
        End Set
    End Property

    ''' <summary>
    ''' Always returns 0; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 0.</exception>
    ''' <remarks>
    ''' The picture animation is not supported by the .NET framework.  PictureAnimtionCount property allows 
    ''' picture to play as a cycling animation a specified number of times.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureAnimationCount() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property

    ''' <summary>
    ''' Always returns 60; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 60.</exception>
    ''' <remarks>
    ''' The picture animation is not supported by the .NET framework.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureAnimationDelay() As Short
        Get
            Return 60
        End Get
        Set(ByVal value As Short)
            ' Every assignment is passed to VB6Errors.UnsupportedMember; no value is compared.
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

    ''' <summary>
    ''' Always returns True; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than True.</exception>
    ''' <remarks>
    ''' The picture animation is not supported by the .NET framework.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureAnimationEnabled() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Always returns 1; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 1.</exception>
    ''' <remarks>
    ''' This property is not supported by the .NET framework because it does not support picture frames.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureFrame() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

    ''' <summary>
    ''' Always returns 0; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than 0.</exception>
    ''' <remarks>
    ''' This property is not supported by the .NET framework because it does not support picture frames.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property

    ''' <summary>
    ''' Gets a <see cref="System.Drawing.Image" /> that the <see cref="T:VB6SSPanel" /> displays as its background.
    ''' </summary>
    <DefaultValue(GetType(Image), Nothing), Category("Appearance")> _
    Public Shadows Property PictureBackground() As Image
        Get
            ' This is the base BackgroundImage under the VB6 name; assigning Nothing removes the
            ' picture.
            Return MyBase.BackgroundImage
        End Get
        Set(ByVal value As Image)
            MyBase.BackgroundImage = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a <see cref="T:VB6SSPanel" /> whether the background is centered, tiled or stretched.
    ''' </summary>
    ''' <value>One of the <see cref="DorteTia.VB6Library.Threed.Constants_PictureBackgroundStyle" /> values.</value>
    <DefaultValue(GetType(Threed.Constants_PictureBackgroundStyle), "0"), Category("Appearance")> _
    Public Shadows Property PictureBackgroundStyle() As Threed.Constants_PictureBackgroundStyle
        Get
            ' Center and any other layout, such as None or Zoom, read back as ssCentered.
            Select Case MyBase.BackgroundImageLayout
                Case ImageLayout.Stretch : Return Threed.Constants_PictureBackgroundStyle.ssStretched
                Case ImageLayout.Tile : Return Threed.Constants_PictureBackgroundStyle.ssTiled
                Case Else : Return Threed.Constants_PictureBackgroundStyle.ssCentered
            End Select
        End Get
        Set(ByVal value As Threed.Constants_PictureBackgroundStyle)
            ' Values not listed below leave BackgroundImageLayout unchanged.
            Select Case value
                Case Threed.Constants_PictureBackgroundStyle.ssCentered : MyBase.BackgroundImageLayout = ImageLayout.Center
                ' ssStretchedHiRes has no layout of its own and reads back as ssStretched.
                Case Threed.Constants_PictureBackgroundStyle.ssStretched, Threed.Constants_PictureBackgroundStyle.ssStretchedHiRes : MyBase.BackgroundImageLayout = ImageLayout.Stretch
                Case Threed.Constants_PictureBackgroundStyle.ssTiled : MyBase.BackgroundImageLayout = ImageLayout.Tile
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Always returns False; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than False.</exception>
    ''' <remarks>
    ''' The PictureBackgroundUseMask property doesn't map to any .NET property because you can set 
    ''' Picture transparency in .NET using the same methodology as the Icon property.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureBackgroundUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "PictureBackgroundUseMask")
        End Set
    End Property

    ''' <summary>
    ''' Always returns Color.Black; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than Color.Black.</exception>
    ''' <remarks>
    ''' The PictureBackgroundMaskColor property doesn't map to any .NET property because you can already 
    ''' set Picture transparency in .NET using the same methodology in Visual Basic 6.0 for Icons.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureMaskColor() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            VB6Errors.UnsupportedMember(Me, "PictureMaskColor")
        End Set
    End Property

    ''' <summary>
    ''' Always returns Color.Black; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than Color.Black.</exception>
    ''' <remarks>
    ''' The PictureBackgroundMaskColorSource property doesn't map to any .NET property. 
    ''' You can set Picture transparency in .NET using the same methodology as the Icon property in Visual Basic 6.0.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureMaskColorSource() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            VB6Errors.UnsupportedMember(Me, "PictureMaskColorSource")
        End Set
    End Property

    ''' <summary>
    ''' Always returns False; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than False.</exception>
    ''' <remarks>
    ''' The PictureUseMask property doesn't map to any .NET property because you can set Picture 
    ''' transparency in .NET using the same methodology in Visual Basic 6.0 for Icons.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "PictureUseMask")
        End Set
    End Property

    ''' <summary>
    ''' Always returns True; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than True.</exception>
    ''' <remarks>
    ''' Visual Basic 6.0 Threed.SSPanel and Threed.SSCheckBox controls always have rounded corners. 
    ''' In the .NET Framework FlatStyle controls the corner radius depends on the system settings. 
    ''' To make a rounded control it is necessary to implement the Paint event and draw the rounded 
    ''' shape manually.  However we choose instead to treat the FlatStyle controls used for Panel 
    ''' and CheckBox controls as always having rounded corners.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property RoundedCorners() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, True, "RoundedCorners")
        End Set
    End Property

    ''' <summary>
    ''' Always returns False; exists only to support the VB6 designer.
    ''' </summary>
    ''' <exception cref="PropertyNotSupportedException">When attempting to assign a value other than False.</exception>
    ''' <remarks>
    ''' All .NET controls have a handle (and are windows), therefore the value of Windowless property is always False.
    ''' </remarks>
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Windowless() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

    ''' <summary>
    ''' Holds arbitrary data of any type.
    ''' </summary>
    <DefaultValue(CType(Nothing, String)), Category("Misc"), _
        TypeConverter(GetType(StringConverter))> _
    Public Shadows Property TagVariant() As Object
        Get
            Return m_TagVariant
        End Get
        Set(ByVal value As Object)
            ' Any object can be stored here; the StringConverter only affects editing in the
            ' designer.
            m_TagVariant = value
        End Set
    End Property
    Private m_TagVariant As Object

    Public Shadows Sub PlaySoundFile(ByVal soundFile As String)
        ' The path is passed unchanged to APIWrappers.PlayWaveFile.
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

#Region "VB6 events"

    Public Shadows Event Resize As Events.VB6EventHandler
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' The VB6 Resize event is raised by name through VB6EventDispatcher only after the base
        ' handler has run.
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Resize")
    End Sub

    ''' <summary>
    ''' Gets or sets the ClipControls value; exists only to support the VB6 designer.
    ''' </summary>
    ''' <remarks>
    ''' The ClipControls property, if set to false, increases the speed of repaints on forms with 
    ''' non-overlapping controls, as the highest-level control (the background image) is not repainted when
    ''' lower-level child controls perform their repaint.
    ''' In the .NET framework such a property is not exposed because Viusal Studio will use the best option 
    ''' available depending on the implementation of the OnPaint() method for each control.
    ''' </remarks>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), _
        Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ClipControls() As Boolean
        Get
            Return m_ClipControls
        End Get
        Set(ByVal Value As Boolean)
            ' The value is stored in m_ClipControls and returned as assigned; no check is applied.
            m_ClipControls = Value
        End Set
    End Property
    Private m_ClipControls As Boolean

    Public Shadows Event MouseDown As Events.VB6MouseEventHandler
    Public Shadows Event MouseMove As Events.VB6MouseEventHandler
    Public Shadows Event MouseUp As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' The event name is stored in VB6Utils.IgnoreThisEvent before the base handler runs, and
        ' the VB6-style event is dispatched only after it returns. The three button overrides keep
        ' this same order.
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    Public Shadows Event MouseExit As VB6ByValMouseEventHandler
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        ' True is passed for MouseEnter and MouseExit, the two events declared with
        ' VB6ByValMouseEventHandler; the button events pass False.
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        ' MouseLeave reaches VB6 code under the name "MouseExit", which matches the shadowed event
        ' above.
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

#Region "Unsupported events"

    ''' <summary>
    ''' Always raised before marquee caption scrolling cycle begins.
    ''' </summary>
    ''' <remarks>
    ''' The .NET framework doesn't support this event because it doesn't support the marquee caption.
    ''' </remarks>
    <Obsolete("Unsupported event. This event will be never raised."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event MarqueeCycleBegin As Events.VB6EventHandler

    ''' <summary>
    ''' Always raised after the marquee caption scrolling cycle end.
    ''' </summary>
    ''' <remarks>
    ''' The .NET framework doesn't support this event because it doesn't support the marquee caption.
    ''' </remarks>
    <Obsolete("Unsupported event. This event will be never raised."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event MarqueeCycleEnd As Events.VB6EventHandler

    ''' <summary>
    ''' This event fires when the animated picture changes.
    ''' </summary>
    ''' <remarks>
    ''' The .NET framework doesn't support this event because it doesn't support animated pictures.
    ''' </remarks>
    <Obsolete("Unsupported event. This event will be never raised."), _
        VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event PictureFrameChanged As Events.VB6EventHandler

#End Region

#End Region

    ''' <summary>
    ''' This is a widening conversion through VB6Variant.ConvertToType, so a VB6Variant can be
    ''' assigned to a VB6SSPanel variable without an explicit cast.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSPanel
        Return VB6Variant.ConvertToType(Of VB6SSPanel)(var)
    End Operator

    ''' <summary>
    ''' This is the reverse conversion through VB6Variant.ConvertFromType, letting a panel be
    ''' assigned to a VB6Variant implicitly.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6SSPanel) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSPanel)(obj)
    End Operator

End Class
