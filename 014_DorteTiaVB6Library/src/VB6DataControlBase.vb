''' <summary>
''' Provides a data navigation control on a WinForms UserControl, made of first, previous, next and
''' last buttons around a position caption, with VB6-style properties, events, help and drag-drop.
''' Position and size properties convert between VB6 units and pixels through VB6Utils on every
''' access. Mouse and double-click events are forwarded to VB6-style dispatchers. Recordset handling
''' is left to overridable hooks. Refresh clears RefreshPending, creates the recordset and lays out
''' the buttons again, and destroying the handle closes the recordset. Bound controls are kept in a
''' list, and UpdateDataSource sends each one to its own data source.
''' </summary>
<System.ComponentModel.ToolboxItem(False)> _
Public Class VB6DataControlBase
    Inherits UserControl
    Implements IVB6Control, IVB6DataSource, System.ComponentModel.ISupportInitialize, IClassicDragDrop

    ''' <summary>
    ''' Starts True and is cleared by EndInit, so derived code can tell designer-driven
    ''' initialization apart from later runtime changes.
    ''' </summary>
    Protected Friend ObjectIsInitializing As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region " BeginInit, EndInit and Load "

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        'does nothing
    End Sub

    ''' <summary>
    ''' Overridable so derived controls can run setup after all designer-set properties are applied;
    ''' overrides must call this base to clear ObjectIsInitializing.
    ''' </summary>
    Public Overridable Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ObjectIsInitializing = False
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()

        ' The pending flag is cleared before the recordset is recreated, then the layout is run
        ' again at the current size.
        Me.RefreshPending = False
        Me.CreateTheRecordset()

        Me.OnResize(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' True until the first Refresh; the protected setter means only this class and derived classes
    ''' can change it.
    ''' </summary>
    Private m_RefreshPending As Boolean = True

    Public Property RefreshPending() As Boolean
        Get
            Return Me.m_RefreshPending
        End Get
        Protected Set(ByVal value As Boolean)
            Me.m_RefreshPending = value
        End Set
    End Property

    Friend Overridable Sub FirePendingReposition()

    End Sub

    ''' <summary>
    ''' Empty hooks for derived controls: this base holds no recordset, so UnderlyingRecordset reads
    ''' as Nothing and ignores writes.
    ''' </summary>
    Protected Overridable Sub CreateTheRecordset()

    End Sub

    Protected Overridable Sub CloseTheRecordset()

    End Sub

    Protected Overridable Property UnderlyingRecordset() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

#End Region

#Region " Name "

    ''' <summary>
    ''' Shadows the WinForms Name so it can also implement IVB6Component.Name while storing the same
    ''' underlying value.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

#End Region

#Region " Index "

    ''' <summary>
    ''' Hidden from the property grid and not serialized, because the value is computed by VB6Utils
    ''' each time rather than stored.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

#End Region

#Region " Container "

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

#End Region

#Region " Parent "

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region

#Region " Left "

    ''' <summary>
    ''' Width and Height pass True where Left and Top pass False for the same argument, so the
    ''' converter treats extents differently from positions.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

#End Region

#Region " Top "

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

#End Region

#Region " Width "

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

#End Region

#Region " Height "

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

#End Region

#Region " Move "

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, so that value can't be passed on purpose. Omitted
    ''' values keep their current settings, read back in VB6 units, and then all four are converted
    ''' and applied in one SetBounds call. For example, Move(120) changes only the left edge.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

#End Region

#Region " ZOrder "

    Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region " BackColor "

    ''' <summary>
    ''' Colors and font are kept in fields and copied to the caption label; these setters do not
    ''' touch the base control's own properties.
    ''' </summary>
    Private m_BackColor As System.Drawing.Color = SystemColors.Window
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Shadows Property BackColor() As System.Drawing.Color
        Get
            Return Me.m_BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_BackColor = Value
            Me.lblPosition.BackColor = Value
        End Set
    End Property

#End Region

#Region " ForeColor "

    Private m_ForeColor As System.Drawing.Color = SystemColors.ControlText
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Shadows Property ForeColor() As System.Drawing.Color
        Get
            Return Me.m_ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_ForeColor = Value
            Me.lblPosition.ForeColor = value
        End Set
    End Property

#End Region

#Region " Font "

    ''' <summary>
    ''' Starts as the base font read at field initialization; later assignments go only to the field
    ''' and the label.
    ''' </summary>
    Private m_Font As System.Drawing.Font = MyBase.Font
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Shadows Property Font() As System.Drawing.Font
        Get
            Return m_Font
        End Get
        Set(ByVal Value As Font)
            Me.m_Font = Value
            Me.lblPosition.Font = value
        End Set
    End Property

#End Region

#Region " Caption "

    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property Caption() As String
        Get
            Return Me.lblPosition.Text
        End Get
        Set(ByVal value As String)
            ' The value is normalized by VB6Support.FixNullString0 before assignment, so the
            ' getter returns the label's stored text and not the raw input.
            Me.lblPosition.Text = VB6Support.FixNullString0(value)
        End Set
    End Property

#End Region

#Region " DblClick MouseDown MouseUp MouseMove "

    ''' <summary>
    ''' Each override calls the base first so standard WinForms handlers still run, then passes the
    ''' VB6 event name to a dispatcher; this class has no RaiseEvent for these shadowed events.
    ''' </summary>
    Public Shadows Event DblClick As Events.VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6Library.Events.VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

#End Region

#Region " Resize "

    Protected Overrides Sub OnResize(e As System.EventArgs)
        MyBase.OnResize(e)

        ' Each button is a quarter of MinimumSize.Width wide and fills the client height. Two
        ' buttons are pinned to the left edge and two to the right. Example: with
        ' MinimumSize.Width 100 and client width 300, the buttons are 25 pixels wide at 0, 25, 250
        ' and 275.
        Dim iWidth As Integer = MinimumSize.Width \ 4
        Dim cHeight As Integer = ClientSize.Height
        Me.btnMoveFirst.SetBounds(0, 0, iWidth, cHeight)
        Me.btnMovePrevious.SetBounds(Me.btnMoveFirst.Right, 0, iWidth, cHeight)
        Me.btnMoveNext.SetBounds(ClientSize.Width - (iWidth * 2), 0, iWidth, cHeight)
        Me.btnMoveLast.SetBounds(Me.btnMoveNext.Right, 0, iWidth, cHeight)
        ' The caption gets ClientSize.Width minus MinimumSize.Width, for example 200 pixels
        ' starting at 50 in the case above. At the minimum width there is no room left, so the
        ' caption is hidden.
        If ClientSize.Width > MinimumSize.Width Then
            'More than minimum width -> VB6 resizes caption field
            Me.lblPosition.SetBounds(Me.btnMovePrevious.Right, 0, ClientSize.Width - MinimumSize.Width, cHeight)
            Me.lblPosition.Visible = True
        Else
            Me.lblPosition.Visible = False
        End If
    End Sub

    Protected HandleHasBeenDestroyed As Boolean

    Protected Overrides Sub OnHandleDestroyed(e As System.EventArgs)
        MyBase.OnHandleDestroyed(e)
        ' The handle's loss is recorded before the recordset is closed, so CloseTheRecordset
        ' overrides can already see HandleHasBeenDestroyed set.
        HandleHasBeenDestroyed = True

        CloseTheRecordset()
    End Sub

#End Region

#Region " Interface with bound controls "

    ''' <summary>
    ''' Exposed to derived classes; this class itself only reads the list, in UpdateDataSource.
    ''' </summary>
    Private m_BoundControls As New List(Of IVB6BoundControl)
    Protected ReadOnly Property BoundControls() As List(Of IVB6BoundControl)
        Get
            Return Me.m_BoundControls
        End Get
    End Property

    Public Event DataSourceOpen As EventHandler Implements IVB6DataSource.DataSourceOpen
    Protected Overridable Sub OnDataSourceOpen()
        RaiseEvent DataSourceOpen(Me, EventArgs.Empty)
    End Sub

    Public Event DataSourceClose As EventHandler Implements IVB6DataSource.DataSourceClose
    Protected Overridable Sub OnDataSourceClose()
        RaiseEvent DataSourceClose(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl)

    End Sub

    ''' <summary>
    ''' These explicit interface implementations forward to the protected overridables, so derived
    ''' classes can change the behavior without making the methods public.
    ''' </summary>
    Private Sub IVB6DataSource_UpdateBoundControl(ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateBoundControl
        Me.UpdateBoundControl(ctrl)
    End Sub

    Protected Overridable Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl)

    End Sub

    Private Sub IVB6DataSource_UpdateDataSource(ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateDataSource
        Me.UpdateDataSource(ctrl)
    End Sub

    Public Sub UpdateDataSource()
        ' Each bound control is sent to its own RealDataSource, which need not be this control;
        ' controls without one are skipped.
        For Each obj As Object In Me.BoundControls
            Dim ibc As IVB6BoundControl = TryCast(obj, IVB6BoundControl)
            If ibc IsNot Nothing AndAlso ibc.RealDataSource IsNot Nothing Then ibc.RealDataSource.UpdateDataSource(ibc)
        Next obj
    End Sub

#End Region

#Region " Align "

    Public Shadows Property Align() As VBRUN.AlignConstants
        Get
            ' Only the four edge DockStyles are mapped; Fill or any other dock style reads as
            ' vbAlignNone.
            Select Case MyBase.Dock
                Case DockStyle.Top
                    Return VBRUN.AlignConstants.vbAlignTop
                Case DockStyle.Bottom
                    Return VBRUN.AlignConstants.vbAlignBottom
                Case DockStyle.Left
                    Return VBRUN.AlignConstants.vbAlignLeft
                Case DockStyle.Right
                    Return VBRUN.AlignConstants.vbAlignRight
                Case Else
                    Return VBRUN.AlignConstants.vbAlignNone
            End Select
        End Get
        Set(ByVal value As VBRUN.AlignConstants)
            Select Case value
                Case VBRUN.AlignConstants.vbAlignNone
                    MyBase.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignTop
                    MyBase.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom
                    MyBase.Dock = DockStyle.Bottom
                Case VBRUN.AlignConstants.vbAlignLeft
                    MyBase.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight
                    MyBase.Dock = DockStyle.Right
                ' An unknown constant is reported through VB6Errors, and this code leaves Dock
                ' unchanged.
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

#End Region

#Region " ToolTipText "

    <System.ComponentModel.Category("Misc")> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            ' The text is also set on each button and on the caption, because those child controls
            ' cover the surface and each needs its own tooltip entry.
            VB6Utils.SetTooltip(Me, Value)
            Me.ToolTip1.SetToolTip(btnMoveFirst, Value)
            Me.ToolTip1.SetToolTip(btnMovePrevious, Value)
            Me.ToolTip1.SetToolTip(btnMoveNext, Value)
            Me.ToolTip1.SetToolTip(btnMoveLast, Value)
            Me.ToolTip1.SetToolTip(lblPosition, Value)
        End Set
    End Property

#End Region

#Region " HelpContextID "

    Private m_HelpContextID As Integer
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("Help"), _
    System.ComponentModel.Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return Me.m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            Me.m_HelpContextID = value
        End Set
    End Property

#End Region

#Region " WhatsThisHelpID "

    Private m_WhatsThisHelpID As Integer
    <System.ComponentModel.Category("Help"), _
    System.ComponentModel.Localizable(True), _
    System.ComponentModel.DefaultValue(0)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return Me.m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            Me.m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base WinForms help handling runs only when VB6Utils.ShowHelp returns False.
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) = False Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region " DragIcon "

    Private m_DragIcon As Bitmap = Nothing
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    <System.ComponentModel.DefaultValue(GetType(Icon), Nothing)> _
    <System.ComponentModel.Category("DragDrop")> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return Me.m_DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            Me.m_DragIcon = Value
        End Set
    End Property

#End Region

#Region " DragMode "

    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
    <System.ComponentModel.Category("DragDrop")> _
    <System.ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return Me.m_DragMode
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            ' The field is not written here; the new and current modes go to VB6Utils.SetDragMode
            ' together with Control_MouseMoveDD, so m_DragMode changes only if that helper updates
            ' it.
            VB6Utils.SetDragMode(Me, Value, Me.m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

#End Region

#Region " Drag "

    ''' <summary>
    ''' Called with no argument, it begins a drag.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

#End Region

#Region " DragDrop "

    Public Shadows Event DragDrop As Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

#End Region

#Region " DragOver "

    Public Shadows Event DragOver As Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

#End Region

#Region " Control_MouseMoveDD "

    ''' <summary>
    ''' Mouse-move handler passed to SetDragMode; it leaves it to VB6Utils to decide whether the
    ''' movement begins an automatic drag.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

End Class
