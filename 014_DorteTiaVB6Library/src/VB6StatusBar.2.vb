' Presents a status-bar label (ToolStripStatusLabel) as a VB6-style Panel object. Its properties
' translate VB6 enum values for alignment, bevel, autosize and style into the label's .NET
' properties, and convert between VB6 units and pixels through the parent control. Changes to
' AutoSize and MinWidth, and text changes in sbrText style, all call SetPanelWidth, which
' recomputes the label width and then restores the strip's height. The Style setter picks the
' displayed text and fore color, then asks the parent control to check its timer. A dispatcher in
' the Events namespace sends panel events to either a single-control handler or an array handler,
' depending on the sign of the index.
Imports System.Runtime.InteropServices

<VB6Object("MSComctlLib.Panel", DefaultMember:="Text", DefaultPropertyValues:="ForeColor=&H80000012")>
Public Class VB6Panel
    Inherits VB6ControlItemBase(Of VB6Panels, ToolStripStatusLabel)

    ''' <summary>
    ''' Assigning AutoSize goes through its setter, which calls SetPanelWidth and sizes the label to
    ''' the default MinWidth of 98 pixels. Only after that are property assignments stored in Tag
    ''' applied, and Tag is replaced by whatever SplitAssignTagProperty returns.
    ''' </summary>
    Friend Sub New(item As ToolStripStatusLabel, collection As VB6Panels)
        MyBase.New(item, collection)

        ' initialize the VB form properties
        AutoSize = MSComctlLib.PanelAutoSizeConstants.sbrNoAutoSize

        ' handle additional property values that can be stored in the Tag property
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

    ''' <summary>
    ''' Holds the key as returned by the collection, which may differ from the value that was
    ''' assigned.
    ''' </summary>
    Private m_Key As String = ""

    Public Overrides Property Key As String
        Get
            ' return the current key
            Return m_Key
        End Get
        Set(value As String)
            ' change the key for the item 
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Computed from the item's position in the collection on every read; it is not cached.
    ''' </summary>
    Public Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' The getter reduces the nine ContentAlignment values to three horizontal columns, so the
    ''' vertical part is lost. For example, TopCenter reads back as sbrCenter, and setting sbrCenter
    ''' then writes MiddleCenter.
    ''' </summary>
    Public Property Alignment As MSComctlLib.PanelAlignmentConstants
        Get
            Select Case [Object].TextAlign
                Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                    Return MSComctlLib.PanelAlignmentConstants.sbrLeft
                Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                    Return MSComctlLib.PanelAlignmentConstants.sbrCenter
                Case Else ' ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                    Return MSComctlLib.PanelAlignmentConstants.sbrRight
            End Select
        End Get
        Set(value As MSComctlLib.PanelAlignmentConstants)
            Select Case value
                Case MSComctlLib.PanelAlignmentConstants.sbrLeft
                    [Object].TextAlign = ContentAlignment.MiddleLeft
                    [Object].ImageAlign = ContentAlignment.MiddleLeft
                    [Object].TextImageRelation = TextImageRelation.ImageBeforeText
                ' Center alignment still keeps the image at the left, before the text.
                Case MSComctlLib.PanelAlignmentConstants.sbrCenter
                    [Object].TextAlign = ContentAlignment.MiddleCenter
                    [Object].ImageAlign = ContentAlignment.MiddleLeft
                    [Object].TextImageRelation = TextImageRelation.ImageBeforeText
                ' Right alignment places the image on the right, after the text.
                Case MSComctlLib.PanelAlignmentConstants.sbrRight
                    [Object].TextAlign = ContentAlignment.MiddleRight
                    [Object].ImageAlign = ContentAlignment.MiddleRight
                    [Object].TextImageRelation = TextImageRelation.TextBeforeImage
                ' Any value outside the three constants is reported through
                ' VB6Errors.InvalidPropertyValue.
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The VB6 mode is kept here because the label's AutoSize and Spring flags cannot tell
    ''' sbrContents apart from sbrNoAutoSize when read back.
    ''' </summary>
    Private m_AutoSize As MSComctlLib.PanelAutoSizeConstants = MSComctlLib.PanelAutoSizeConstants.sbrNoAutoSize

    Public Property AutoSize() As MSComctlLib.PanelAutoSizeConstants
        Get
            Return m_AutoSize
        End Get
        Set(ByVal value As MSComctlLib.PanelAutoSizeConstants)
            ' The sbrSpring and sbrContents cases leave the label's AutoSize alone; SetPanelWidth
            ' turns it on only briefly to measure.
            Select Case value
                Case MSComctlLib.PanelAutoSizeConstants.sbrNoAutoSize
                    [Object].AutoSize = False
                    [Object].Spring = False
                Case MSComctlLib.PanelAutoSizeConstants.sbrSpring
                    [Object].Spring = True
                Case MSComctlLib.PanelAutoSizeConstants.sbrContents
                    [Object].Spring = False
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            m_AutoSize = value
            SetPanelWidth()
        End Set
    End Property

    ''' <summary>
    ''' Flat reads as sbrNoBevel, any raised style reads as sbrRaised, and every other border style
    ''' (sunken, etched, bump) reads as sbrInset.
    ''' </summary>
    Public Property Bevel As MSComctlLib.PanelBevelConstants
        Get
            Select Case [Object].BorderStyle
                Case Border3DStyle.Flat : Return MSComctlLib.PanelBevelConstants.sbrNoBevel
                Case Border3DStyle.Raised, Border3DStyle.RaisedInner, Border3DStyle.RaisedOuter : Return MSComctlLib.PanelBevelConstants.sbrRaised
                Case Else : Return MSComctlLib.PanelBevelConstants.sbrInset
            End Select
        End Get
        Set(value As MSComctlLib.PanelBevelConstants)
            Select Case value
                Case MSComctlLib.PanelBevelConstants.sbrInset
                    [Object].BorderStyle = Border3DStyle.SunkenOuter
                    [Object].BorderSides = ToolStripStatusLabelBorderSides.All
                Case MSComctlLib.PanelBevelConstants.sbrRaised
                    [Object].BorderStyle = Border3DStyle.RaisedOuter
                    [Object].BorderSides = ToolStripStatusLabelBorderSides.All
                Case MSComctlLib.PanelBevelConstants.sbrNoBevel
                    [Object].BorderStyle = Border3DStyle.Flat
                    [Object].BorderSides = ToolStripStatusLabelBorderSides.None
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The left edge in pixels is converted to the parent's VB6 scale; the setter always reports a
    ''' read-only error.
    ''' </summary>
    Public Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Bounds.Left, False)
        End Get
        Set(value As Single)
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    Public Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Collection.ParentControl, [Object].Height, True, False)
        End Get
        Set(value As Single)
            [Object].Height = VB6Utils.ToPixelY(Collection.ParentControl, value, True, False)
        End Set
    End Property

    Public Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Width, True)
        End Get
        Set(value As Single)
            [Object].Width = VB6Utils.ToPixelX(Collection.ParentControl, value, True)
        End Set
    End Property

    ''' <summary>
    ''' Stored in pixels, whereas the MinWidth property exposes it in the parent control's VB6
    ''' units.
    ''' </summary>
    Private m_MinWidth As Integer = 98

    Public Property MinWidth As Single
        Get
            Return VB6Utils.FromPixelX(Collection.ParentControl, m_MinWidth, True)
        End Get
        Set(value As Single)
            ' During initialization the incoming value is in twips, and it is divided by a whole
            ' number of twips per pixel. At 15 twips per pixel, 1440 becomes 96 pixels, and 1000
            ' becomes 66.67, which CInt rounds to 67.
            If Collection.ParentControl.ObjectIsInitializing() Then
                ' If within the component container's InitializeComponent method 
                ' then the Width property does not equal the physical width 
                ' but rather the value provided at design time
                Dim twipsPerPixel As Integer = CInt(SupportMethods.PixelsToTwipsX(1.0))
                m_MinWidth = CInt(value / twipsPerPixel)
            Else
                m_MinWidth = VB6Utils.ToPixelX(Collection.ParentControl, value, True)
            End If
            SetPanelWidth()
        End Set
    End Property

    ''' <summary>
    ''' The strip's height is read first and written back at the end, so resizing the label does not
    ''' change the status bar's height.
    ''' </summary>
    Friend Sub SetPanelWidth()
        Dim statbarHeight = [Object].Owner.Height
        Select Case AutoSize
            Case MSComctlLib.PanelAutoSizeConstants.sbrNoAutoSize
                ' Both values go through the VB6-unit properties, so MinWidth is converted from
                ' pixels and then back to pixels.
                Width = MinWidth
            Case MSComctlLib.PanelAutoSizeConstants.sbrContents
                'should set the panel to the minimum width required to display the content
                [Object].AutoSize = True
                Dim panelWidth As Single = Width
                If Width < MinWidth Then panelWidth = MinWidth
                [Object].AutoSize = False
                Width = panelWidth
            Case MSComctlLib.PanelAutoSizeConstants.sbrSpring
                'should set the panel to the maximum available length
                [Object].AutoSize = True
                [Object].AutoSize = False
        End Select
        [Object].Owner.Height = statbarHeight
    End Sub

    Public Property Enabled As Boolean
        Get
            Return [Object].Enabled
        End Get
        Set(value As Boolean)
            [Object].Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The user's text is kept apart from the label's text, because other styles show "CAPS", dates
    ''' and so on. The Style setter restores this text when the style goes back to sbrText.
    ''' </summary>
    Private m_Text As String = ""

    Public Property Text As String
        Get
            Return m_Text
        End Get
        Set(value As String)
            m_Text = Functions.FixNullString(value)
            ' In any style other than sbrText, the text is only stored and the label is left as it
            ' is.
            If Style = MSComctlLib.PanelStyleConstants.sbrText Then
                [Object].Text = m_Text
                SetPanelWidth()
                ' Update repaints the parent control's invalidated area right away, so the new
                ' text and width appear without waiting.
                Collection.ParentControl.NetObject.Update()
            End If
        End Set
    End Property

    ''' <summary>
    ''' After construction this holds what SplitAssignTagProperty left in the label's Tag.
    ''' </summary>
    Public Property Tag As Object
        Get
            Return [Object].Tag
        End Get
        Set(value As Object)
            [Object].Tag = value
        End Set
    End Property

    Public Property ToolTipText As String
        Get
            Return [Object].ToolTipText
        End Get
        Set(ByVal value As String)
            [Object].ToolTipText = value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return [Object].Visible
        End Get
        Set(ByVal value As Boolean)
            [Object].Visible = value
            Collection.ParentControl.NetObject.Update()
        End Set
    End Property

    Public Property Picture As Image
        Get
            Return [Object].Image
        End Get
        Set(ByVal value As Image)
            [Object].Image = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at the enum's zero value until Style is assigned.
    ''' </summary>
    Private m_Style As MSComctlLib.PanelStyleConstants

    Public Property Style As MSComctlLib.PanelStyleConstants
        Get
            Return m_Style
        End Get
        Set(ByVal value As MSComctlLib.PanelStyleConstants)
            ' Only VB6 version. This value is not appropriate except under IME.
            If value = MSComctlLib.PanelStyleConstants.sbrKana Then value = MSComctlLib.PanelStyleConstants.sbrText
            ' sbrKana has already been turned into sbrText here, so the stored and applied style
            ' is sbrText.
            m_Style = value

            ' show text in the status bar
            Dim isActive As Boolean = True
            ' Text, date and time styles keep isActive True and draw in ControlText. Lock-key
            ' styles reflect the current key state; for example, sbrCaps with Caps Lock off draws
            ' in GrayText. After the switch, the parent's CheckTimer is called.
            Select Case value
                Case MSComctlLib.PanelStyleConstants.sbrText
                    [Object].Text = Text
                Case MSComctlLib.PanelStyleConstants.sbrCaps
                    [Object].Text = "CAPS"
                    isActive = My.Computer.Keyboard.CapsLock
                Case MSComctlLib.PanelStyleConstants.sbrNum
                    [Object].Text = "NUM"
                    isActive = My.Computer.Keyboard.NumLock
                Case MSComctlLib.PanelStyleConstants.sbrScrl
                    [Object].Text = "SCRL"
                    isActive = My.Computer.Keyboard.ScrollLock
                Case MSComctlLib.PanelStyleConstants.sbrIns
                    [Object].Text = "INS"
                    isActive = APIWrappers.GetInsKeyState()
                Case MSComctlLib.PanelStyleConstants.sbrDate
                    ' The date and time are formatted with the current culture at the moment Style
                    ' is assigned.
                    [Object].Text = Now.ToShortDateString()
                Case MSComctlLib.PanelStyleConstants.sbrTime
                    [Object].Text = Now.ToShortTimeString()
                Case MSComctlLib.PanelStyleConstants.sbrKana
                    VB6Errors.InvalidPropertyValue("Panel.Style property doesn't support the value 7-sbrKana")
            End Select

            ' set the color in a way that simulates the enabled/disabled state
            [Object].ForeColor = Functions.IIF(isActive, SystemColors.ControlText, SystemColors.GrayText)
            ' check whether the timer must be enabled
            Collection.ParentControl.CheckTimer()
        End Set
    End Property

    '''<summary>
    ''' Add some conversion operators to the class to minimize the differences between .NET and legacy code
    '''</summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6Panel
        ' Lets a VB6Variant be assigned directly to a VB6Panel and back, as legacy code expects.
        Return VB6Variant.ConvertToType(Of VB6Panel)(var)
    End Operator
    Public Shared Widening Operator CType(obj As VB6Panel) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class

Namespace Events

''' <summary>
''' Adapts generic event dispatch to the two delegate shapes a panel event handler can take.
''' </summary>
Public Class VB6PanelEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, panel As VB6Panel)

    ''' <summary>
    ''' A negative index means a single, non-array control, so the one-argument VB6PanelEventHandler
    ''' is used. Otherwise the array handler receives the index first. args(0) must be a VB6Panel,
    ''' or DirectCast throws.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim panel = DirectCast(args(0), VB6Panel)
        If index < 0 Then
            DirectCast(handler, VB6PanelEventHandler).Invoke(panel)
        Else
            DirectCast(handler, ArrayEventHandler).Invoke(index, panel)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the panel to Interceptor.DispatchEvent so COM clients receive the same event.
    ''' </summary>
    Public Sub EventHandler(ByVal panel As VB6Panel)
        ' also dispatch the events to COM clients
        Interceptor.DispatchEvent(panel)
    End Sub

    ''' <summary>
    ''' Routes a named panel event from the sender through VB6Utils.DispatchEvent, which performs
    ''' the lookup and invocation.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal panel As VB6Panel)
        VB6Utils.DispatchEvent(sender, eventName, panel)
    End Sub

End Class

End Namespace
