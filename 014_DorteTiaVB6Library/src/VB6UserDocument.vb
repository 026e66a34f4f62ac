' Document-style user control built on VB6UserControl, whose attribute pattern names base members
' kept out of its inherited set. The scroll and minimum-width properties only store and return
' values. The viewport properties map onto the base Height and Width or return 0. SetViewport and
' the shadowed Scroll event carry no behaviour. PrintForm does the real work: it renders the
' control to a bitmap, crops that to the client area and passes the result to
' VB6Utils.ProcessPrintForm. Two widening operators convert to and from VB6Variant through its
' generic helpers.
Imports DRAW = System.Drawing
Imports WFRM = System.Windows.Forms

''' <summary>
''' The pattern is a negative lookahead over the listed names followed by .+. Text starting with any
''' of those names fails at that position, while other member names match.
''' </summary>
<VB6Object("VB.UserDocument", InheritedMembers:="(?!AccessKeys|Ambient|BackStyle|BorderStyle|ClipBehavior|ContainerControls|ContainerHWnd|DataMembers|Enabled|EventsFrozen|Extender|HitBehavior|MaskColor|MaskPicture|ParentControls|PropertyPages|CanPropertyChange|DataMemberChanged|Size|AccessKeyPress|AmbientChanged|GetDataMember|HitTest).+")>
<System.ComponentModel.DefaultEvent("Click")>
Public Class VB6UserDocument
    Inherits VB6UserControl

    ''' <summary>
    ''' The getters return these defaults until a setter runs, and nothing else in the class reads
    ''' these fields.
    ''' </summary>
    Private m_ContinuousScroll As Boolean = True
    Private m_HScrollSmallChange As Single = 225
    Private m_ScrollBars As VBRUN.ScrollBarConstants = VBRUN.ScrollBarConstants.vbBoth
    Private m_VScrollSmallChange As Single = 225
    Private m_MinWidth As Single = 1000
    Private ReadOnly m_ViewportWidth As Single

    <Obsolete("The ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property ContinuousScroll() As Boolean
        Get
            Return m_ContinuousScroll
        End Get
        Set(ByVal value As Boolean)
            m_ContinuousScroll = value
        End Set
    End Property
    <Obsolete("The ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property HScrollSmallChange() As Single
        Get
            Return m_HScrollSmallChange
        End Get
        Set(ByVal value As Single)
            m_HScrollSmallChange = value
        End Set
    End Property
    <Obsolete("The ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property ScrollBars() As VBRUN.ScrollBarConstants
        Get
            Return m_ScrollBars
        End Get
        Set(ByVal value As VBRUN.ScrollBarConstants)
            m_ScrollBars = value
        End Set
    End Property
    <Obsolete("The ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property VScrollSmallChange() As Single
        Get
            Return m_VScrollSmallChange
        End Get
        Set(ByVal value As Single)
            m_VScrollSmallChange = value
        End Set
    End Property
    <Obsolete("The ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public Property MinWidth() As Single
        Get
            Return m_MinWidth
        End Get
        Set(ByVal value As Single)
            m_MinWidth = value
        End Set
    End Property

    <Obsolete("The ViewportHeight, ViewportLeft, ViewportTop, and ViewportWidth properties aren't supported. These replacement properties return the value of the Height, Left, Top, and Width properties, respectively."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public ReadOnly Property ViewportHeight() As Single
        Get
            ' Uses MyBase.Height, so it reports the base class's Height, and ViewportWidth does
            ' the same with Width. ViewportLeft and ViewportTop are fixed at 0 whatever the
            ' position.
            Return MyBase.Height
        End Get
    End Property
    <Obsolete("The ViewportHeight, ViewportLeft, ViewportTop, and ViewportWidth properties aren't supported. These replacement properties return the value of the Height, Left, Top, and Width properties, respectively."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public ReadOnly Property ViewportLeft() As Single
        Get
            Return 0
        End Get
    End Property
    <Obsolete("The ViewportHeight, ViewportLeft, ViewportTop, and ViewportWidth properties aren't supported. These replacement properties return the value of the Height, Left, Top, and Width properties, respectively."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public ReadOnly Property ViewportTop() As Single
        Get
            Return 0
        End Get
    End Property
    <Obsolete("The ViewportHeight, ViewportLeft, ViewportTop, and ViewportWidth properties aren't supported. These replacement properties return the value of the Height, Left, Top, and Width properties, respectively."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
    Public ReadOnly Property ViewportWidth() As Single
        Get
            Return MyBase.Width
        End Get
    End Property

    ''' <summary>
    ''' Overloads adds this signature alongside the base class's PrintForm. The full outer rendering
    ''' is captured first, then the client area is copied from it into a second bitmap of client
    ''' size. A zero width or height makes the Bitmap constructor throw an ArgumentException.
    ''' </summary>
    Public Overloads Sub PrintForm()
        With Me
            Dim w As Integer = .Width
            Dim h As Integer = .Height
            ' b holds the full outer rendering and is disposed at End Using, after the crop has
            ' copied what it needs.
            Using b As New DRAW.Bitmap(w, h)
                .DrawToBitmap(b, New DRAW.Rectangle(0, 0, w, h))
                ' w and h are reused for the client size only after DrawToBitmap has used the
                ' outer size, so b covers the whole control while img gets the client size.
                w = .ClientSize.Width
                h = .ClientSize.Height
                Dim img As New DRAW.Bitmap(w, h)
                Dim p = New DRAW.Point(0, 0)
                ' p becomes the top-left corner of the client area in screen coordinates.
                p = .PointToScreen(p)
                ' Offset of the client area inside the full rendering. For example, the outer
                ' origin on screen at (100, 100) with the client origin on screen at (102, 102)
                ' give dx = dy = 2.
                ' A 196 × 146 client area then copies the rectangle (2, 2, 196, 146).
                Dim o As DRAW.Point = If(.Parent Is Nothing, .Location, .Parent.PointToScreen(.Location))
                ' When Parent is Nothing, Location is used directly as screen coordinates;
                ' otherwise the parent converts it. Either way, both points share one coordinate
                ' space before the subtraction.
                Dim dx As Integer = p.X - o.X
                Dim dy As Integer = p.Y - o.Y
                ' The source rectangle selects the client area inside b, with GraphicsUnit.Pixel
                ' making its coordinates plain pixels, and draws it at (0, 0) of img.
                Using g = DRAW.Graphics.FromImage(img)
                    g.DrawImage(b, 0, 0, New DRAW.Rectangle(dx, dy, w, h), DRAW.GraphicsUnit.Pixel)
                End Using
                ' img is created outside any Using block, so it is still undisposed when passed to
                ' ProcessPrintForm.
                VB6Utils.ProcessPrintForm(img)
            End Using
        End With
    End Sub

    <Obsolete("The SetViewport method isn't supported. This replacement method does nothing."), VB6Annotation(WarningID:=VB6WarningID.UserDocument_SetViewport)>
    Public Sub SetViewport(ByVal left As Single, ByVal top As Single)
    End Sub

    ''' <summary>
    ''' Shadows hides any base member named Scroll, and nothing in this class raises this event.
    ''' </summary>
    <Obsolete("The Scroll event isn't supported"), VB6Annotation(WarningID:=VB6WarningID.UserDocument_Scroll)>
    Public Shadows Event Scroll As Events.VB6EventHandler

    ''' <summary>
    ''' Both operators are Widening, so a VB6Variant converts to VB6UserDocument and back without an
    ''' explicit cast. VB6Variant.ConvertToType and ConvertFromType do the work for this type.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6UserDocument
        Return VB6Variant.ConvertToType(Of VB6UserDocument)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6UserDocument) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6UserDocument)(obj)
    End Operator

End Class
