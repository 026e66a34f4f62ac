Imports System.ComponentModel

''' <summary>
''' The VB6 PictureBox: a borderless VB6 container (VB6FrameNoBorder gives the controls it holds
''' and its twip scale) that shows a Picture and raises Change when the picture changes.
''' </summary>
<ToolboxItem(True), DefaultEvent("Click")>
<VB6Object("VB.PictureBox", DefaultMember:="Picture")>
Public Class VB6PictureBox
    Inherits VB6FrameNoBorder

    Private m_Picture As Image
    Private m_hDCGraphics As Graphics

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
