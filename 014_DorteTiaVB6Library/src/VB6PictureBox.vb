''' <summary>
''' The VB6 PictureBox: a VB6 container (VB6FrameNoBorder gives the controls it holds, border and
''' appearance) with a ScaleMode of its own for the controls in it, that shows a Picture and
''' raises Change when the picture changes.
''' </summary>
<ToolboxItem(True), DefaultEvent("Click")>
<VB6Object("VB.PictureBox", DefaultMember:="Picture")>
Public Class VB6PictureBox
    Inherits VB6FrameNoBorder
    Implements IVB6ControlContainer, ISupportInitialize

    Private m_Picture As Image
    Private m_hDCGraphics As Graphics
    Private m_ScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips
    Private m_AutoScaleMode As AutoScaleMode = AutoScaleMode.None

    ''' <summary>Unit of the positions and sizes of the controls in the picture box.</summary>
    <Category("Scale"), DefaultValue(GetType(VBRUN.ScaleModeConstants), "1")>
    Public Shadows Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return m_ScaleMode
        End Get
        Set(value As VBRUN.ScaleModeConstants)
            m_ScaleMode = value
        End Set
    End Property

    ''' <summary>Kept for the designer; a picture box does not scale its controls with the font.</summary>
    <Browsable(False), DefaultValue(GetType(AutoScaleMode), "None")>
    Public Property AutoScaleMode As AutoScaleMode
        Get
            Return m_AutoScaleMode
        End Get
        Set(value As AutoScaleMode)
            m_AutoScaleMode = value
        End Set
    End Property

    Public Shadows Function ScaleX(width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        If fromScale < 0 Then fromScale = m_ScaleMode
        If toScale < 0 Then toScale = m_ScaleMode
        Return width / VB6Utils.UnitToPixelRatio(fromScale, True, Me) * VB6Utils.UnitToPixelRatio(toScale, True, Me)
    End Function

    Public Shadows Function ScaleY(height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        If fromScale < 0 Then fromScale = m_ScaleMode
        If toScale < 0 Then toScale = m_ScaleMode
        Return height / VB6Utils.UnitToPixelRatio(fromScale, False, Me) * VB6Utils.UnitToPixelRatio(toScale, False, Me)
    End Function

    Friend Shadows Function ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return CInt(ScaleX(x, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    Friend Shadows Function ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return CInt(ScaleY(y, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    Friend Shadows Function FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return ScaleX(x, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

    Friend Shadows Function FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return ScaleY(y, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

    Public Event Change As DorteTia.VB6Library.Events.VB6EventHandler

    <Category("Appearance"), DefaultValue(GetType(Image), Nothing)>
    Public Property Picture() As Image
        Get
            Return m_Picture
        End Get
        Set(ByVal value As Image)
            m_Picture = value
            MyBase.BackgroundImage = value
            DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Change")
        End Set
    End Property

    ''' <summary>The device context of the picture box, for Windows API drawing; ReleaseHdc returns it.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hDC() As Integer
        Get
            If m_hDCGraphics Is Nothing Then m_hDCGraphics = Me.CreateGraphics()
            Return m_hDCGraphics.GetHdc().ToInt32()
        End Get
    End Property

    Public Sub ReleaseHdc()
        If m_hDCGraphics Is Nothing Then Return
        m_hDCGraphics.ReleaseHdc()
        m_hDCGraphics.Dispose()
        m_hDCGraphics = Nothing
    End Sub

    Private m_Image As Bitmap

    ''' <summary>
    ''' As in VB6: True keeps what Line draws in an image of the box's own, shown on every repaint,
    ''' and Paint is not raised; False draws straight on the screen and raises Paint to draw again.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False)>
    Public Property AutoRedraw As Boolean

    ''' <summary>Width in pixels of the lines that Line draws.</summary>
    <Category("Behavior"), DefaultValue(CShort(1))>
    Public Property DrawWidth As Short = 1

    ''' <summary>Inner width and height in ScaleMode units.</summary>
    <Browsable(False)>
    Public ReadOnly Property ScaleWidth As Single
        Get
            Return ScaleX(ClientSize.Width, VBRUN.ScaleModeConstants.vbPixels, -1)
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property ScaleHeight As Single
        Get
            Return ScaleY(ClientSize.Height, VBRUN.ScaleModeConstants.vbPixels, -1)
        End Get
    End Property

    ''' <summary>Where drawing goes: the screen, or with AutoRedraw the kept image (grown to the box's size).</summary>
    Private Function Canvas() As Graphics
        If Not AutoRedraw Then Return CreateGraphics()
        If m_Image Is Nothing OrElse m_Image.Width < ClientSize.Width OrElse m_Image.Height < ClientSize.Height Then
            Dim img As New Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height))
            If m_Image IsNot Nothing Then
                Using gr As Graphics = Graphics.FromImage(img)
                    gr.DrawImage(m_Image, 0, 0)
                End Using
                m_Image.Dispose()
            End If
            m_Image = img
        End If
        Return Graphics.FromImage(m_Image)
    End Function

    ''' <summary>Clears what Line drew (the Picture stays).</summary>
    Public Sub Cls()
        If AutoRedraw Then
            If m_Image IsNot Nothing Then m_Image.Dispose()
            m_Image = Nothing
            Invalidate()
        Else
            Using gr As Graphics = Canvas()
                InvokePaintBackground(Me, New PaintEventArgs(gr, ClientRectangle))
            End Using
        End If
    End Sub

    ''' <summary>A line from (x1, y1) to (x2, y2) in ScaleMode units, or with vbBoxFilled a box filled with color (an OLE color).</summary>
    Public Sub Line(options As VBRUN.GraphicsOptions, x1 As Single, y1 As Single, x2 As Single, y2 As Single, color As Integer)
        Dim lineColor As Color = ColorTranslator.FromOle(color)
        Dim p1 As New Point(ToPixelsX(x1), ToPixelsY(y1)), p2 As New Point(ToPixelsX(x2), ToPixelsY(y2))
        Using gr As Graphics = Canvas()
            If (options And VBRUN.GraphicsOptions.BoxFilled) <> 0 Then
                Using br As New SolidBrush(lineColor)
                    gr.FillRectangle(br, Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Abs(p2.X - p1.X), Math.Abs(p2.Y - p1.Y))
                End Using
            Else
                Using pn As New Pen(lineColor, DrawWidth)
                    gr.DrawLine(pn, p1, p2)
                End Using
            End If
        End Using
        If AutoRedraw Then Invalidate()
    End Sub

    ''' <summary>The RGB color at (x, y) in ScaleMode units of what AutoRedraw kept (else BackColor); -1 outside the box.</summary>
    Public Function Point(x As Single, y As Single) As Integer
        Dim px As Integer = ToPixelsX(x), py As Integer = ToPixelsY(y)
        If px < 0 OrElse py < 0 OrElse px >= ClientSize.Width OrElse py >= ClientSize.Height Then Return -1
        Dim c As Color = BackColor
        If m_Image IsNot Nothing AndAlso px < m_Image.Width AndAlso py < m_Image.Height AndAlso m_Image.GetPixel(px, py).A <> 0 Then c = m_Image.GetPixel(px, py)
        Return RGB(c.R, c.G, c.B)
    End Function

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        If AutoRedraw AndAlso m_Image IsNot Nothing Then e.Graphics.DrawImage(m_Image, 0, 0)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If AutoRedraw Then VB6Utils.RefreshLightweightControls(Me, e.Graphics) Else MyBase.OnPaint(e)
    End Sub

    ''' <summary>The designers bracket the box's settings with these, as for a PictureBox; nothing waits for EndInit.</summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PictureBox
        Return VB6Variant.ConvertToType(Of VB6PictureBox)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6PictureBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6PictureBox)(obj)
    End Operator
End Class
