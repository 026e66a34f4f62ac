''' <summary>
''' Base of the windowless VB6 controls (VB6Line, VB6Shape): a component drawn by its container
''' (form, user control, tab) through Refresh, with the border properties the two share.
''' </summary>
<ToolboxItem(False)>
Public MustInherit Class VB6LightweightControl
    Inherits VB6Component
    Implements IVB6Control

    Private m_Container As Object
    Private m_Visible As Boolean = True
    Private m_BorderColor As Color = SystemColors.WindowText
    Private m_BorderStyle As VBRUN.BorderStyleConstants = VBRUN.BorderStyleConstants.vbBSSolid
    Private m_BorderWidth As Integer = 1

    ''' <summary>The VB6 container; the parent form when none was set.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            If m_Container Is Nothing Then Return ParentForm
            Return m_Container
        End Get
        Set(ByVal value As Object)
            InvalidateContainer()
            m_Container = value
            InvalidateContainer()
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)>
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            If m_Visible <> value Then
                m_Visible = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Appearance")>
    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal value As Color)
            If m_BorderColor <> value Then
                m_BorderColor = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(VBRUN.BorderStyleConstants), "1")>
    Public Property BorderStyle() As VBRUN.BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As VBRUN.BorderStyleConstants)
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Appearance"), DefaultValue(1)>
    Public Property BorderWidth() As Integer
        Get
            Return m_BorderWidth
        End Get
        Set(ByVal value As Integer)
            ' VB6 error 380: a border is at least one pixel wide
            If value < 1 Then VB6Errors.InvalidPropertyValue()
            If m_BorderWidth <> value Then
                m_BorderWidth = value
                InvalidateContainer()
            End If
        End Set
    End Property

    ''' <summary>The Windows Forms control whose surface this control is drawn on.</summary>
    Public Function GetNetContainer() As Control
        Return TryCast(Container, Control)
    End Function

    ''' <summary>Asks the container to repaint, which draws this control again.</summary>
    Protected Sub InvalidateContainer()
        Dim ctrl As Control = GetNetContainer()
        If ctrl IsNot Nothing Then ctrl.Invalidate()
    End Sub

    ''' <summary>The VB6 Refresh method: repaints the control at once.</summary>
    Public Sub Refresh()
        InvalidateContainer()
    End Sub

    ''' <summary>Draws the control on the container's graphics, in pixels.</summary>
    Protected Friend MustOverride Sub Refresh(ByVal gr As Graphics)
End Class
