' A resizer control takes a snapshot of the location, size and font of each control that
' VB6Utils.GetChildControls returns for its parent when Reset runs. On each Resize of that parent,
' it rescales every snapshotted control by the ratio of the parent's current size to its size at
' snapshot time. Before each control is moved, a VB6SSResizeOptions object carries the proposed
' bounds, in container units, through the BeforeResize event, so handlers can change them or block
' them. ResizeComplete is raised after the loop. The Min/Max properties turn into the host form's
' MinimumSize and MaximumSize. EndInit applies those limits and then takes the first snapshot.
Option Explicit On

Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

<VB6Object("ActiveResizer.SSResizer", IgnoreMembers:="DesignWidth|DesignHeight")> _
<ToolboxItem(False)> _
Public Class VB6SSResizer
   Inherits VB6Control
   Implements ISupportInitialize

  ''' <summary>
  ''' At run time the control is hidden and does its work only through events. The 16x16 dark-blue
  ''' square marks its place in the designer.
  ''' </summary>
  Public Sub New()
     Me.Visible = VB6Utils.IsDesignMode
     Me.BackColor = Drawing.Color.DarkBlue
     Me.Size = New Drawing.Size(16, 16)
   End Sub

#Region "ISupportInitialize Interface"

   Public Sub BeginInit() Implements ISupportInitialize.BeginInit

   End Sub

   ''' <summary>
   ''' The stored limits are treated as pixels and converted into the form's ScaleMode. The limits
   ''' are applied only when the container is a VB6Form, but Reset runs whatever the container is.
   ''' </summary>
   Public Sub EndInit() Implements ISupportInitialize.EndInit
      Dim form As VB6Form = TryCast(Me.Container, VB6Form)
      If Not form Is Nothing Then
         Me.m_MinWidth = form.ScaleX(Me.m_MinWidth, VBRUN.ScaleModeConstants.vbPixels, form.ScaleMode)
         Me.m_MinHeight = form.ScaleY(Me.m_MinHeight, VBRUN.ScaleModeConstants.vbPixels, form.ScaleMode)
         Me.m_MaxWidth = form.ScaleX(Me.m_MaxWidth, VBRUN.ScaleModeConstants.vbPixels, form.ScaleMode)
         Me.m_MaxHeight = form.ScaleY(Me.m_MaxHeight, VBRUN.ScaleModeConstants.vbPixels, form.ScaleMode)
         Me.SetParentFormSize()
      End If
      Me.Reset()
   End Sub

#End Region

   ''' <summary>
   ''' This Shadows the base Enabled, so the control itself is not disabled. Changing it re-applies
   ''' or clears the form limits, and the Resize handler checks it before doing any scaling.
   ''' </summary>
   <Category("Behavior")> _
   <DefaultValue(True)> _
   Public Shadows Property Enabled As Boolean
      Set(ByVal value As Boolean)
         Me.m_Enabled = value
         Me.SetParentFormSize()
      End Set
      Get
         Return Me.m_Enabled
      End Get
   End Property

   ''' <summary>
   ''' CheckSizeValue may raise before anything is stored. Zero means "no maximum height", and it
   ''' also turns off the maximum width, because both must be positive.
   ''' </summary>
   <Category("Behavior")> _
   <DefaultValue(0)> _
   Public Property MaxHeight As Single
      Set(ByVal value As Single)
         Me.CheckSizeValue(value)
         Me.m_MaxHeight = value
         Me.SetParentFormSize()
      End Set
      Get
         Return Me.m_MaxHeight
      End Get
   End Property

   <Category("Behavior")> _
   <DefaultValue(0)> _
   Public Property MaxWidth As Single
      Set(ByVal value As Single)
         Me.CheckSizeValue(value)
         Me.m_MaxWidth = value
         Me.SetParentFormSize()
      End Set
      Get
         Return Me.m_MaxWidth
      End Get
   End Property

   <Category("Behavior")> _
   <DefaultValue(0)> _
   Public Property MinHeight As Single
      Set(ByVal value As Single)
         Me.CheckSizeValue(value)
         Me.m_MinHeight = value
         Me.SetParentFormSize()
      End Set
      Get
         Return Me.m_MinHeight
      End Get
   End Property

   <Category("Behavior")> _
   <DefaultValue(0)> _
   Public Property MinWidth As Single
      Set(ByVal value As Single)
         Me.CheckSizeValue(value)
         Me.m_MinWidth = value
         Me.SetParentFormSize()
      End Set
      Get
         Return Me.m_MinWidth
      End Get
   End Property

   ''' <summary>
   ''' A limit reaches the form only when both of its dimensions are positive. For example, MaxWidth
   ''' 500 with MaxHeight 0 gives a MaximumSize of (0,0), which means no maximum at all. Values go
   ''' from form units to pixels and are then rounded by CInt.
   ''' </summary>
   Private Sub SetParentFormSize()
      Dim form As VB6Form = TryCast(Me.Container, VB6Form)
      If form Is Nothing Then Return
      If Me.Enabled AndAlso (Me.MaxWidth > 0) AndAlso (Me.MaxHeight > 0) Then
         form.MaximumSize = New Drawing.Size(CInt(form.ScaleX(Me.MaxWidth, form.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)), CInt(form.ScaleY(Me.MaxHeight, form.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)))
      Else
         form.MaximumSize = New Drawing.Size(0, 0)
      End If
      If Me.Enabled AndAlso (Me.MinWidth > 0) AndAlso (Me.MinHeight > 0) Then
         form.MinimumSize = New Drawing.Size(CInt(form.ScaleX(Me.MinWidth, form.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)), CInt(form.ScaleY(Me.MinHeight, form.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)))
      Else
         form.MinimumSize = New Drawing.Size(0, 0)
      End If
   End Sub

   ''' <summary>
   ''' Zero always passes. With no container, any value is accepted for now. A non-zero value on a
   ''' container that is not a VB6Form raises 31082, and that check comes before the sign check, so
   ''' a negative value there also gets 31082.
   ''' </summary>
   Private Sub CheckSizeValue(ByVal value As Single)
      If Me.Container Is Nothing Then
         ' nothing to do, assume a value greater than 0 is OK --> raise an error when it actually is applied to a form
      ElseIf value <> 0 AndAlso Not TypeOf Me.Container Is VB6Form Then
         Err.Raise(31082, , "This property can only be set for a resizer control that is placed directly on a form.")
      ElseIf value < 0 Then
         VB6Errors.InvalidPropertyValue(Nothing)
      End If
   End Sub

   ''' <summary>
   ''' Assigning either WithEvents field in Reset moves the Resize hookup to the new object.
   ''' ContainerControl is used only for the ssSiblings test.
   ''' </summary>
   Private WithEvents ContainerControl As Control
   Private WithEvents ContainerForm As Control
   ''' <summary>
   ''' This is the parent's size at the last Reset, used as the denominator for the scale ratios. A
   ''' zero dimension gives an infinite or NaN ratio from the Double division.
   ''' </summary>
   Private FormSize As Drawing.Size
   ''' <summary>
   ''' Snapshots are keyed by control. Add raises if the same control is listed twice.
   ''' </summary>
   Private ControlInfos As New Generic.Dictionary(Of Control, ControlInfo)
   Private m_Enabled As Boolean = True
   Private m_MaxHeight As Single = 0
   Private m_MaxWidth As Single = 0
   Private m_MinHeight As Single = 0
   Private m_MinWidth As Single = 0
   Private m_MaxFontSize As Short = 100
   Private m_MinFontSize As Short = 1
   Private m_ResizeFonts As Boolean = True
   Private m_ResizeStyle As ActiveResizer.Constants_ResizeStyle = ActiveResizer.Constants_ResizeStyle.ssAllChildren
   Private m_TagVariant As Object

   ''' <summary>
   ''' This is an immutable record of the original geometry and font. Every resize scales from these
   ''' originals, not from the current values, so repeated resizes do not pile up rounding drift.
   ''' </summary>
   Private Class ControlInfo
      Public ReadOnly Control As Control
      Public ReadOnly Size As Drawing.Size
      Public ReadOnly Location As Drawing.Point
      Public ReadOnly Font As Drawing.Font

      Public Sub New(ByVal control As Control)
         Me.Control = control
         Me.Size = control.Size
         Me.Location = control.Location
         Me.Font = control.Font
      End Sub
   End Class

   ''' <summary>
   ''' This has no validation; it is used only as the upper clamp on scaled font sizes.
   ''' </summary>
   <Category("Behavior")> _
   <DefaultValue(100)> _
   Public Property MaxFontSize As Short
      Get
         Return Me.m_MaxFontSize
      End Get
      Set(ByVal value As Short)
         Me.m_MaxFontSize = value
      End Set
   End Property

   ''' <summary>
   ''' The lower bound is tested first, so if MinFontSize is greater than MaxFontSize, a small
   ''' scaled size snaps to MinFontSize. For example, with min 10 and max 8, a size of 5 becomes 10.
   ''' </summary>
   <Category("Behavior")> _
   <DefaultValue(1)> _
   Public Property MinFontSize As Short
      Get
         Return Me.m_MinFontSize
      End Get
      Set(ByVal value As Short)
         Me.m_MinFontSize = value
      End Set
   End Property

   <Category("Behavior")> _
   <DefaultValue(True)> _
   Public Property ResizeFonts As Boolean
      Get
         Return Me.m_ResizeFonts
      End Get
      Set(ByVal value As Boolean)
         Me.m_ResizeFonts = value
      End Set
   End Property

   ''' <summary>
   ''' ssSiblings limits scaling to controls whose Parent is the resizer's container; ssAllChildren
   ''' scales every snapshotted control.
   ''' </summary>
   <Category("Behavior")> _
   <DefaultValue(GetType(ActiveResizer.Constants_ResizeStyle), "1")> _
   Public Property ResizeStyle As ActiveResizer.Constants_ResizeStyle
      Get
         Return Me.m_ResizeStyle
      End Get
      Set(ByVal value As ActiveResizer.Constants_ResizeStyle)
         Me.m_ResizeStyle = value
      End Set
   End Property

   <Category("Misc")> _
   <DefaultValue(CStr(Nothing))> _
   <TypeConverter(GetType(StringConverter))> _
   Public Property TagVariant As Object
      Get
         Return Me.m_TagVariant
      End Get
      Set(ByVal value As Object)
         Me.m_TagVariant = value
      End Set
   End Property

   <Obsolete("Unsupported method. Invoking this method throws an exception."), _
     VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)> _
   Public Sub AboutBox()
      VB6Errors.UnsupportedMember(Me, "AboutBox")
   End Sub

   ''' <summary>
   ''' A top-level form is centred on the primary screen. A nested container is centred within its
   ''' parent's Bounds size. A non-form with no parent is left alone. For example, a 1920x1080
   ''' screen and an 800x600 form give (560,240), using integer division.
   ''' </summary>
   Public Sub CenterParent()
      Dim parentControl As Control = TryCast(Me.Container, Control)
      If parentControl Is Nothing Then Return
      Dim screenBounds As Drawing.Rectangle
      If TypeOf parentControl Is Form AndAlso parentControl.Parent Is Nothing Then
         screenBounds = Screen.PrimaryScreen.Bounds
      ElseIf parentControl.Parent Is Nothing Then
         Return
      Else
         screenBounds = parentControl.Parent.Bounds
      End If
      parentControl.Location = New Drawing.Point((screenBounds.Width - parentControl.Size.Width) \ 2, (screenBounds.Height - parentControl.Size.Height) \ 2)
   End Sub

   ''' <summary>
   ''' This does nothing in design mode. Calling it makes the current layout the new baseline. If
   ''' the container or parent is Nothing, the snapshot stays empty and FormSize keeps its old
   ''' value.
   ''' </summary>
   Public Sub Reset()
      If VB6Utils.IsDesignMode Then Return
      Me.ControlInfos.Clear()
      Me.ContainerControl = TryCast(Me.Container, Control)
      Me.ContainerForm = TryCast(Me.Parent, Control)
      If Me.ContainerControl Is Nothing Then
         ' nothing to do?
      ElseIf Me.ContainerForm Is Nothing Then
         ' nothing to do?
      Else
         Me.FormSize = Me.ContainerForm.Size
         Dim control As Control
         For Each control In VB6Utils.GetChildControls(Me.ContainerForm)
            Me.ControlInfos.Add(control, New ControlInfo(control))
         Next
      End If
   End Sub

   Public Event BeforeResize As VB6BeforeResizeEventHandler

   Public Event ResizeComplete As VB6EventHandler

   ''' <summary>
   ''' Width and height scale separately, while fonts use the smaller ratio. For example, a baseline
   ''' of 400x300 resized to 800x450 gives ratios 2.0 and 1.5, so a control at (10,20) sized 100x30
   ''' moves to (20,30) with size 200x45, and an 8pt font becomes 12pt.
   ''' </summary>
   Private Sub ContainerForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles ContainerForm.Resize
      If Not Me.Enabled Then Return
      Dim ratioWidth As Double = CDbl(Me.ContainerForm.Width) / CDbl(Me.FormSize.Width)
      Dim ratioHeight As Double = CDbl(Me.ContainerForm.Height) / CDbl(Me.FormSize.Height)
      Dim ratioFont As Double = Math.Min(ratioWidth, ratioHeight)
      For Each info As ControlInfo In Me.ControlInfos.Values
         Dim control As Control = info.Control
         If (Me.ResizeStyle = ActiveResizer.Constants_ResizeStyle.ssSiblings) AndAlso Not control.Parent Is Me.ContainerControl Then
            Continue For
         ElseIf TypeOf control Is VB6SSResizer Then
            Continue For ' don't resize child resizer controls
         End If
         ' A control with no IVB6ControlContainer is skipped completely, font included.
         Dim controlContainer As IVB6ControlContainer = VB6Utils.GetIVB6ControlContainer(control)
         If controlContainer Is Nothing Then
            Continue For
         End If
         Dim newHeight, newWidth As Integer
         Dim newFont, newLeft, newTop, newTwipHeight, newTwipWidth As Single
         Dim options As VB6SSResizeOptions

         ' Pixel results are converted into container units so that BeforeResize handlers see and
         ' edit values in the units they use.
         newLeft = controlContainer.FromPixelsX(CInt(info.Location.X * ratioWidth), False)
         newTop = controlContainer.FromPixelsY(CInt(info.Location.Y * ratioHeight), False, False)
         newTwipWidth = controlContainer.FromPixelsX(CInt(info.Size.Width * ratioWidth), True)
         newTwipHeight = controlContainer.FromPixelsY(CInt(info.Size.Height * ratioHeight), True, False)
         options = New VB6SSResizeOptions(newLeft, newTop, newTwipWidth, newTwipHeight, Me.ResizeFonts)
         VB6BeforeResizeEventDispatcher.Raise(Me, "BeforeResize", control, options)

         ' Handlers may have changed the options, so the bounds are read back from the options and
         ' converted to pixels.
         newLeft = controlContainer.ToPixelsX(options.NewLeft, False)
         newTop = controlContainer.ToPixelsY(options.NewTop, False, False)
         newWidth = controlContainer.ToPixelsX(options.NewWidth, True)
         newHeight = controlContainer.ToPixelsY(options.NewHeight, True, False)

         ' The two flags choose which bounds are applied. If both are False, the control stays
         ' where it is, but its font may still change.
         If options.ApplyNewSize AndAlso options.ApplyNewPosition Then
            control.SetBounds(newLeft, newTop, newWidth, newHeight)
         ElseIf options.ApplyNewPosition Then
            control.Location = New Drawing.Point(newLeft, newTop)
         ElseIf options.ApplyNewSize Then
            control.Size = New Drawing.Size(newWidth, newHeight)
         End If

         If options.ResizeFonts Then
            ' The font size is scaled from the snapshot's size, then clamped to
            ' MinFontSize..MaxFontSize. The family, style and unit come from the control's current
            ' font.
            newFont = CSng(info.Font.Size * ratioFont)
            If newFont < Me.MinFontSize Then
               newFont = Me.MinFontSize
            ElseIf newFont > Me.MaxFontSize Then
               newFont = Me.MaxFontSize
            End If
            control.Font = New Drawing.Font(control.Font.FontFamily, newFont, control.Font.Style, control.Font.Unit)
         End If
      Next
      ' This is raised once per resize, after all controls have been handled, even when no control
      ' was changed.
      VB6EventDispatcher.Raise(Me, "ResizeComplete")
   End Sub

   ''' <summary>
   ''' These conversions let the control pass to and from VB6Variant values through
   ''' VB6Variant.ConvertToType and ConvertFromType.
   ''' </summary>
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSResizer
      Return VB6Variant.ConvertToType(Of VB6SSResizer)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6SSResizer) As VB6Variant
      Return VB6Variant.ConvertFromType(Of VB6SSResizer)(obj)
   End Operator

End Class

Public Class VB6BeforeResizeEventDispatcher
   Inherits VB6EventDispatcherBase

   ''' <summary>
   ''' args(0) is the control and args(1) is the options object, the same order that Raise and
   ''' EventHandler build. A negative index selects the plain handler; otherwise the array handler
   ''' receives the index.
   ''' </summary>
   Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
      Dim control As Object = args(0)
      Dim resizeOptions As VB6SSResizeOptions = CType(args(1), VB6SSResizeOptions)
      If index < 0 Then
         CType(handler, VB6BeforeResizeEventHandler).Invoke(control, resizeOptions)
      Else
         CType(handler, ArrayEventHandler).Invoke(index, control, resizeOptions)
      End If
   End Sub

   ''' <summary>
   ''' This packs the arguments in dispatch order and forwards them through Interceptor.
   ''' </summary>
   Public Sub EventHandler(ByVal control As Object, ByVal resizeOptions As VB6SSResizeOptions)
      Dim args() As Object = New Object() {control, resizeOptions}
      Interceptor.DispatchEvent(args)
   End Sub

   ''' <summary>
   ''' The resize handler reads the options object again after this returns, so handler edits to
   ''' that object decide the final bounds and font.
   ''' </summary>
   Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal control As Object, ByVal resizeOptions As VB6SSResizeOptions)
      Dim args() As Object = New Object() {control, resizeOptions}
      VB6Utils.DispatchEvent(sender, eventName, args)
   End Sub

   Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal control As Object, ByVal resizeOptions As VB6SSResizeOptions)

End Class

''' <summary>
''' This object is created with both apply flags True, so a handler must clear a flag to stop a
''' position or size change.
''' </summary>
<VB6Object("ActiveResizer.SSResizeOptions")> _
Public Class VB6SSResizeOptions

   Private m_ApplyNewPosition As Boolean
   Private m_ApplyNewSize As Boolean
   Private m_NewHeight As Single
   Private m_NewLeft As Single
   Private m_NewTop As Single
   Private m_NewWidth As Single
   Private m_ResizeFonts As Boolean

   Public Sub New(ByVal newLeft As Single, ByVal newTop As Single, ByVal newWidth As Single, ByVal newHeight As Single, ByVal resizeFonts As Boolean)
      Me.m_NewLeft = newLeft
      Me.m_NewTop = newTop
      Me.m_NewWidth = newWidth
      Me.m_NewHeight = newHeight
      Me.m_ResizeFonts = resizeFonts
      Me.m_ApplyNewPosition = True
      Me.m_ApplyNewSize = True
   End Sub

   Public Property ApplyNewPosition As Boolean
      Get
         Return Me.m_ApplyNewPosition
      End Get
      Set(ByVal value As Boolean)
         Me.m_ApplyNewPosition = value
      End Set
   End Property

   Public Property ApplyNewSize As Boolean
      Get
         Return Me.m_ApplyNewSize
      End Get
      Set(ByVal value As Boolean)
         Me.m_ApplyNewSize = value
      End Set
   End Property

   Public Property NewHeight As Single
      Get
         Return Me.m_NewHeight
      End Get
      Set(ByVal value As Single)
         Me.m_NewHeight = value
      End Set
   End Property

   Public Property NewLeft As Single
      Get
         Return Me.m_NewLeft
      End Get
      Set(ByVal value As Single)
         Me.m_NewLeft = value
      End Set
   End Property

   Public Property NewTop As Single
      Get
         Return Me.m_NewTop
      End Get
      Set(ByVal value As Single)
         Me.m_NewTop = value
      End Set
   End Property

   Public Property NewWidth As Single
      Get
         Return Me.m_NewWidth
      End Get
      Set(ByVal value As Single)
         Me.m_NewWidth = value
      End Set
   End Property

   Public Property ResizeFonts As Boolean
      Get
         Return Me.m_ResizeFonts
      End Get
      Set(ByVal value As Boolean)
         Me.m_ResizeFonts = value
      End Set
   End Property

End Class
