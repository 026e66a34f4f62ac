' Supplies a user control with read-only ambient values. Colours and font come from a Form held in
' Container. A few values are read from named properties on that container through reflection, and
' the unsupported ones return fixed results. Because Container is declared WithEvents, changes to
' its BackColor, ForeColor or Font raise AmbientChanged with the property name as a string.
' GetContainerProperty is the shared lookup path for the reflected values and falls back to a
' caller-given default whenever the property is missing or reading it fails.
Imports System.Drawing
Imports System.ComponentModel

<VB6Object("VBRUN.AmbientProperties")> _
Public Class VB6AmbientProperties

   ''' <summary>
   ''' Raised with the name of the changed container property, such as "BackColor", by the three
   ''' change handlers near the end of the class.
   ''' </summary>
   Public Event AmbientChanged As Events.VB6ByrefStringEventHandler

   ''' <summary>
   ''' The owning user control, supplied by the constructor; DisplayName reads its Name and
   ''' DisplayAsDefault compares the container's accept button against it.
   ''' </summary>
   Private m_Control As VB6UserControl
   ''' <summary>
   ''' Declared WithEvents so the Handles clauses below attach to whatever control is assigned here;
   ''' assigning a different control moves those handlers to it.
   ''' </summary>
   Friend WithEvents Container As Windows.Forms.Control

   ''' <exclude />
   Friend Sub New(ByVal control As VB6UserControl)
      Me.m_Control = control
      ' The container is a new Form created here, so colours and font start at that Form's
      ' defaults until they are changed.
      Me.Container = New Windows.Forms.Form
   End Sub

   Public ReadOnly Property BackColor() As Color
      Get
         Return Container.BackColor
      End Get
   End Property

   Public ReadOnly Property DisplayAsDefault() As Boolean
      Get
         ' On a Form, AcceptButton holds an IButtonControl; it is cast to Control, and a missing
         ' property or a failed cast yields Nothing.
         Dim acceptButton As Windows.Forms.Control = GetContainerProperty(Of Windows.Forms.Control)("AcceptButton", Nothing)

         ' Equals(Nothing) is False, so when there is no accept button the control is never
         ' reported as the default.
         Return Me.m_Control.Equals(acceptButton)
      End Get
   End Property

   Public ReadOnly Property DisplayName() As String
      Get
         Return m_Control.Name
      End Get
   End Property

   Public ReadOnly Property Font() As Font
      Get
         Return Container.Font
      End Get
   End Property

   Public ReadOnly Property ForeColor() As Color
      Get
         Return Container.ForeColor
      End Get
   End Property

   ''' <summary>
   ''' 	Indicates the locale identifier (LCID) of the container.
   ''' </summary>
   Public ReadOnly Property LocaleID() As Integer
      Get
         ' Taken from the current thread's UI culture, not from the container.
         Return Globalization.CultureInfo.CurrentUICulture.LCID
      End Get
   End Property

   <Obsolete("The MessageReflect property isn't supported. This replacement property always returns False."),
    VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_MessageReflect)>
   Public ReadOnly Property MessageReflect() As Boolean
      Get
         Return False
      End Get
   End Property

   <Obsolete("The Palette property isn't supported. This replacement property always returns Nothing."),
    VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_Palette)>
   Public ReadOnly Property Palette() As Image
      Get
         Return Nothing
      End Get
   End Property

   Public ReadOnly Property RightToLeft() As Boolean
      Get
         ' Read by name through reflection; a value that cannot be converted to Boolean lands in
         ' the Catch and gives False.
         Return GetContainerProperty(Of Boolean)("RightToLeft", False)
      End Get
   End Property

   Public ReadOnly Property ScaleUnits() As String
      Get
         ' When the container type has no ScaleMode property, the vbTwips default is used, and
         ' ToString returns that enum member's name rather than a number.
         Return GetContainerProperty(Of VBRUN.ScaleModeConstants)("ScaleMode", VBRUN.ScaleModeConstants.vbTwips).ToString
      End Get
   End Property

   <Obsolete("The ShowGrabHandles property isn't supported. This replacement property always returns False."),
    VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_ShowGrabHandles)>
   Public ReadOnly Property ShowGrabHandles() As Boolean
      Get
         Return False
      End Get
   End Property

   <Obsolete("The ShowHatching property isn't supported. This replacement property always returns False."),
    VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_ShowHatching)>
   Public ReadOnly Property ShowHatching() As Boolean
      Get
         Return False
      End Get
   End Property

   Public ReadOnly Property SupportsMnemonics() As Boolean
      Get
         Return True
      End Get
   End Property

   <Obsolete("The TextAlign property isn't supported. This replacement property always returns 0-General."),
    VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_TextAlign)>
   Public ReadOnly Property TextAlign() As Integer
      Get
         Return 0
      End Get
   End Property

   <Obsolete("The UIDead property isn't supported. This replacement property always returns False."),
    VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_UIDead)>
   Public ReadOnly Property UIDead() As Boolean
      Get
         Return False
      End Get
   End Property

   ''' <exclude />
   Friend m_UserMode As Boolean = False
   Public ReadOnly Property UserMode() As Boolean
      Get
         ' Backed by the Friend field above, which other code in this assembly can set; until then
         ' it reads False.
         Return m_UserMode
      End Get
   End Property

   ''' <summary>
   ''' This handler and the two below turn the container's change events into AmbientChanged, each
   ''' passing the matching property name.
   ''' </summary>
   Private Sub Container_BackColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Container.BackColorChanged
      RaiseEvent AmbientChanged("BackColor")
   End Sub

   Private Sub Container_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Container.ForeColorChanged
      RaiseEvent AmbientChanged("ForeColor")
   End Sub

   Private Sub Container_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Container.FontChanged
      RaiseEvent AmbientChanged("Font")
   End Sub

   Private Function GetContainerProperty(Of T)(ByVal propertyName As String, ByVal defaultValue As T) As T
      Dim prop As System.Reflection.PropertyInfo
      Try
         ' Looks the property up by name on the container's runtime type; an ambiguous match or a
         ' getter exception also falls into the Catch.
         prop = Container.GetType.GetProperty(propertyName)
         ' Converting the Object result to T throws when the boxed value does not convert, and the
         ' Catch turns that into the default.
         If prop Is Nothing Then Return defaultValue Else Return CType(prop.GetValue(Container, Nothing), T)
      Catch
         Return defaultValue
      End Try
   End Function

   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6AmbientProperties
      ' Both operators delegate to VB6Variant helpers so the object can be stored in, and read
      ' back from, VB6Variant values.
      Return VB6Variant.ConvertToType(Of VB6AmbientProperties)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6AmbientProperties) As VB6Variant
      Return VB6Variant.ConvertFromType(Of VB6AmbientProperties)(obj)
   End Operator
End Class
