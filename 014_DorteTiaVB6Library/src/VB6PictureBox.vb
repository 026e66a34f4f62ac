''' <summary>
''' The VB6 PictureBox: a VB6 container (VB6FrameNoBorder gives the controls it holds, border and
''' appearance) with a ScaleMode of its own for the controls in it, that shows a Picture and
''' raises Change when the picture changes.
''' </summary>
<ToolboxItem(True), DefaultEvent("Click")>
<VB6Object("VB.PictureBox", DefaultMember:="Picture")>
Public Class VB6PictureBox
    Inherits VB6FrameNoBorder
    Implements IVB6ControlContainer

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

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PictureBox
        Return VB6Variant.ConvertToType(Of VB6PictureBox)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6PictureBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6PictureBox)(obj)
    End Operator
End Class
