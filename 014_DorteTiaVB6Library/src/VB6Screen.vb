Option Explicit On
Option Strict On

Imports System.Reflection

''' <summary>
''' VB6 provides a Screen object that represents the current screen. In VB.NET, the Screen object applies to whole system.
''' </summary>
<VB6Object("VB.Screen")>
Public Class VB6Screen

    Private ClientAssembly As Assembly

    Friend Sub New()
    End Sub

    Public Sub New(ByVal clientAssembly As Assembly)
        Me.ClientAssembly = clientAssembly
    End Sub

    'Does it make sense to return VB.NET's properties in twips?
    '.NET instead returns that in pixels. Still, a form's scale can be set to pixels,
    'then value from the current screen may not be appropriate.
    Public ReadOnly Property TwipsPerPixelX() As Single
        Get
            Return CInt(SupportMethods.PixelsToTwipsX(1))
        End Get
    End Property
    Public ReadOnly Property TwipsPerPixelY() As Single
        Get
            Return CInt(SupportMethods.PixelsToTwipsY(1))
        End Get
    End Property
    Public ReadOnly Property Width() As Single
        Get
            Return System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * TwipsPerPixelX
        End Get
    End Property
    Public ReadOnly Property Height() As Single
        Get
            Return System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * TwipsPerPixelY
        End Get
    End Property

    Public ReadOnly Property ActiveForm() As Object
        Get
            'note: active control could be accessed via form.ActiveControl, but VB6's implementation combines
            'form and control information in one object. We can't use the same approach, because the Form
            'object does not exist until instance is created. GetOpenForms would throw error in Sub Main, 
            'which is nonsense. Therefore, we resort to (less-pretty) workaround that presumably works
            'like VB6, though it is implemented quite differently.

            Dim form As VB6MdiForm = VB6MdiForm.GetMdiInstance(False)
            If Not form Is Nothing AndAlso form.ContainsFocus Then
                If form.ActiveMdiChild IsNot Nothing AndAlso form.ActiveMdiChild.ContainsFocus Then
                    Return form.ActiveMdiChild
                Else
                    Return form
                End If
            End If
            If VB6SpecialMethods.ClientOpenForms IsNot Nothing Then
                For Each frm As Form In VB6SpecialMethods.ClientOpenForms
                    If frm.ContainsFocus Then
                        If ClientAssembly Is Nothing OrElse frm.GetType.Assembly Is ClientAssembly Then
                            Return frm
                        End If
                    End If
                Next
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ActiveControl() As Object
        Get
            Dim form As Form = DirectCast(ActiveForm, Form)
            If form IsNot Nothing Then Return form.ActiveControl
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Contains the number of fonts that Microsoft Windows reports that the video adapter can display under a particular video mode.
    ''' </summary>
    ''' <returns>The number of font families.</returns>
    ''' <remarks>
    ''' This property returns the number of font families and doesn't include character-set versions inside families.
    ''' Use the FontFamily.Families collection to suppress this warning.
    ''' </remarks>
    <Obsolete("This property returns the number of font families and doesn't include character-set versions inside families. Use the FontFamily.Families collection to suppress this warning."), VB6Annotation(warningID:=VB6WarningID.Screen_FontCount)>
    Public ReadOnly Property FontCount() As Short
        Get
            Return CShort(System.Drawing.FontFamily.Families.Length)
        End Get
    End Property

    ''' <summary>
    ''' Contains the names of all the fonts reported by Windows that are available for a given video device.
    ''' </summary>
    ''' <remarks>
    ''' This property returns the collection of font families and doesn't include character-set versions inside families.
    ''' Use the FontFamily.Families collection to suppress this warning.
    ''' </remarks>
    <Obsolete("This property returns the collection of font families and doesn't include character-set versions inside families. Use the FontFamily.Families collection to suppress this warning."), VB6Annotation(warningID:=VB6WarningID.Screen_Fonts)>
    Public ReadOnly Property Fonts(ByVal index As Integer) As String
        Get
            Return System.Drawing.FontFamily.Families(index).Name
        End Get
    End Property

    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    Private m_MouseIcon As System.Drawing.Bitmap

    ''' <summary>
    ''' The Screen6.MousePointer property sets or returns the MousePointer property of the active form, but only if it's a VB6Form.
    ''' </summary>
    ''' <remarks>
    ''' This property is thread-prone.
    ''' </remarks>
    <Obsolete("The Screen6.MousePointer property sets or returns the MousePointer property of the active form, but only if it's a VB6Form."),
        VB6Annotation(warningID:=VB6WarningID.Screen_MousePointer)>
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)

            If value <> m_MousePointer Then
                If value = VBRUN.MousePointerConstants.vbHourglass OrElse
                    value = VBRUN.MousePointerConstants.vbArrowHourglass Then

                    System.Windows.Forms.Application.UseWaitCursor = True
                Else
                    If (value = VBRUN.MousePointerConstants.vbArrow OrElse value = VBRUN.MousePointerConstants.vbDefault) AndAlso
                        System.Windows.Forms.Application.UseWaitCursor Then

                        System.Windows.Forms.Application.UseWaitCursor = False
                    Else
                        System.Windows.Forms.Application.UseWaitCursor = False
                        For Each frm As Form In VB6SpecialMethods.ClientOpenForms
                            Dim frm6 As VB6Form = TryCast(frm, VB6Form)
                            If frm6 IsNot Nothing Then frm6.MousePointer = value
                        Next
                    End If
                End If
            End If
            m_MousePointer = value
        End Set
    End Property

    <Obsolete("The MouseIcon property always returns Nothing. Assignments to it throw an exception."),
        VB6Annotation(warningID:=VB6WarningID.Screen_MouseIcon)>
    Public Property MouseIcon() As System.Drawing.Bitmap
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            VB6Errors.UnsupportedMember(Me, "The MouseIcon property always returns Nothing. Assignments to it throw an exception.")
        End Set
    End Property

End Class
