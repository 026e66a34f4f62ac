' Wraps the Windows Forms timer so it behaves like a VB6 Timer control: an Interval of zero stops
' it, Enabled is the default member, and each tick is raised as a "Timer" event through
' VB6EventDispatcher. The shadowed Interval and Enabled store their values in fields, and both
' setters push the combined state to the base timer through SetIntervalEnabled. Widening
' conversions let the timer be passed to and from VB6Variant values.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

<VB6Object("VB.Timer",
           DefaultPropertyValues:="Interval=0",
           DefaultMember:="Enabled",
           IgnoreMembers:="Left|Top")>
<ToolboxItem(True)>
<DefaultEvent("Timer")>
Public Class VB6Timer
  Inherits System.Windows.Forms.Timer
  Implements IVB6Component
  Implements IVB6HasParentForm

  Private m_Name As String = ""
  Private m_Parent As Object
  Private m_Interval As Integer = 0
  ''' <summary>
  ''' Enabled starts True but Interval starts 0, so a new timer stays stopped until a non-zero
  ''' Interval is assigned.
  ''' </summary>
  Private m_Enabled As Boolean = True

  Public Sub New(ByVal container As IContainer)
    MyBase.New(container)
  End Sub

  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property NetObject() As System.Windows.Forms.Timer
    Get
      Return Me
    End Get
  End Property

  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Name() As String Implements IVB6Component.Name
    Get
      Return m_Name
    End Get
    Set(ByVal value As String)
      m_Name = value
    End Set
  End Property

  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  ReadOnly Property Index() As Short Implements IVB6Component.Index
    Get
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property


  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  ReadOnly Property Parent() As Object Implements IVB6Component.Parent
    Get
      Return m_Parent
    End Get
  End Property

  <Browsable(False)>
  Public Property ParentForm() As IVB6ComponentContainer Implements IVB6HasParentForm.ParentForm
    Get
      Return m_Parent
    End Get
    Set(ByVal value As IVB6ComponentContainer)
      ' Parent reports whatever SetParentForm returns, so both properties always show the same
      ' stored object.
      m_Parent = VB6Utils.SetParentForm(Me, value)
    End Set
  End Property


  <ParenthesizePropertyName(True)>
  Public Property Name6() As String Implements IVB6HasParentForm.Name6
    Get
      Return Me.Name
    End Get
    Set(ByVal Value As String)
      Me.Name = Value
    End Set
  End Property

  <Category("Behavior")>
  <Localizable(True)>
  <DefaultValue(0)>
  Shadows Property Interval() As Integer
    Get
      Return m_Interval
    End Get
    Set(ByVal Value As Integer)
      m_Interval = Value
      SetIntervalEnabled()
    End Set
  End Property

  <Category("Behavior")>
  <Localizable(True)>
  <DefaultValue(True)>
  Shadows Property Enabled() As Boolean
    Get
      Return m_Enabled
    End Get
    Set(ByVal Value As Boolean)
      m_Enabled = Value
      SetIntervalEnabled()
    End Set
  End Property

  ''' <summary>
  ''' The base timer runs only when both stored values allow it, and a zero interval never reaches
  ''' the base Interval. Example: Interval=500 and Enabled=True start it at 500 ms; setting Interval
  ''' to 0 stops it but keeps m_Enabled True, so setting Interval back to 500 restarts it.
  ''' </summary>
  Private Sub SetIntervalEnabled()
    If m_Interval = 0 OrElse m_Enabled = False Then
      MyBase.Enabled = False
    Else
      MyBase.Interval = m_Interval
      MyBase.Enabled = m_Enabled
    End If
  End Sub


  Public Shadows Event Timer As VB6EventHandler

  Private IgnoreTimerEvents As Boolean

  Protected Overrides Sub OnTick(ByVal e As System.EventArgs)
    ' The standard Tick event fires on every tick, even while the VB6 event is suppressed.
    MyBase.OnTick(e)
    ' A tick that arrives while a handler is still running, such as when the handler pumps
    ' messages, is dropped rather than raised again.
    If IgnoreTimerEvents Then Return
    Try
      IgnoreTimerEvents = True
      VB6EventDispatcher.Raise(Me, "Timer")

    Finally
      ' Resetting in Finally means a handler that throws cannot leave later ticks silenced.
      IgnoreTimerEvents = False
    End Try
  End Sub

  ''' <summary>
  ''' Implicit conversion from VB6Variant to VB6Timer
  ''' </summary>
  ''' <param name="var">Variable of type VB6Variant</param>
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Timer
    Return VB6Variant.ConvertToType(Of VB6Timer)(var)
  End Operator

  ''' <summary>
  ''' Implicit conversion from VB6Timer to VB6Variant
  ''' </summary>
  ''' <param name="obj">Object of type VB6Timer</param>
  Public Shared Widening Operator CType(ByVal obj As VB6Timer) As VB6Variant
    Return VB6Variant.ConvertFromType(obj)
  End Operator

End Class
