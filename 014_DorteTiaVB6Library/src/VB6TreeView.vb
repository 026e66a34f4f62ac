' Makes a WinForms TreeView behave like the VB6 TreeView control by mapping VB6-style properties
' such as Style, LineStyle, LabelEdit and coordinate values onto the base TreeView members. Nodes
' are reached through a VB6Nodes wrapper collection, and FindVB6Item turns each WinForms TreeNode
' from a base event back into its VB6Node before a handler sees it. Base-class overrides re-raise
' their events under VB6 names through the VB6 event dispatchers, sometimes with extra work such
' as swapping node images or collapsing other branches. The ShowImages flag links the Style and
' ImageList setters. The saved mouse pointer and icon fields link the custom drag icon to every
' path that restores the cursor.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
<ToolboxItem(True)>
<DefaultEvent("BeforeLabelEdit")>
<VB6Object("MSComctlLib.TreeView", AlternateName:="MSComctlLib.TreeCtrl.2", DefaultPropertyValues:="Indentation=566.9291,LabelEdit=0,LineStyle=0,Style=0", IgnoreMembers:="Negotiate")>
Public Class VB6TreeView
   Inherits TreeView
   Implements IVB6Control, IVB6CopyProperties, IVB6DragDropSource
   Implements IClassicDragDrop

   ''' <summary>
   ''' Copies the properties, image list and whole node tree of another VB6TreeView into this one;
   ''' any other argument type is ignored and nothing changes.
   ''' </summary>
   Public Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom
      Dim ctlSource As VB6TreeView = TryCast(control, VB6TreeView)
      If ctlSource Is Nothing Then Return

      ' Copies general properties first, so the image list assigned next can resolve the Image
      ' keys or indexes the copied nodes refer to.
      VB6Utils.CopyProperties(ctlSource, Me)
      Me.ImageList = ctlSource.ImageList

      ' Maps each source node to the node created for it, so that a child can find its new parent
      ' by looking up the source parent.
      Dim nodeMapNewSource As New Dictionary(Of VB6Node, VB6Node)()
      ' The loop relies on the source collection listing each parent before its children, because
      ' the dictionary lookup for a child would fail if its parent had not been copied yet.
      For Each nodeSource As VB6Node In ctlSource.Nodes
         Dim nodeDest As VB6Node = Nothing
         ' Root nodes are appended after the last root; any other node is added as the last child
         ' of its parent's copy.
         If nodeSource.Parent Is Nothing Then
            nodeDest = Me.Nodes.Add(Nothing, MSComctlLib.TreeRelationshipConstants.tvwNext, nodeSource.Key, nodeSource.Text, nodeSource.Image, nodeSource.SelectedImage)
         Else
            nodeDest = Me.Nodes.Add(nodeMapNewSource(nodeSource.Parent), MSComctlLib.TreeRelationshipConstants.tvwChild, nodeSource.Key, nodeSource.Text, nodeSource.Image, nodeSource.SelectedImage)
         End If
         nodeDest.ExpandedImage = nodeSource.ExpandedImage
         nodeDest.BackColor = nodeSource.BackColor
         nodeDest.ForeColor = nodeSource.ForeColor
         nodeDest.Bold = nodeSource.Bold
         nodeDest.Checked = nodeSource.Checked
         ' Every copied node takes the expanded state of its source node.
         nodeDest.Expanded = nodeSource.Expanded
         nodeDest.Tag = nodeSource.Tag
         ' The map is filled only after the node is fully set up, so later children find a parent
         ' that is complete.
         nodeMapNewSource.Add(nodeSource, nodeDest)
      Next
   End Sub

#Region "IVB6Control and IVB6Component related code"
   Public Overloads Property Name As String Implements IVB6Component.Name
      Get
         Return MyBase.Name
      End Get
      Set(value As String)
         MyBase.Name = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
   Public ReadOnly Property Index As Short Implements IVB6Component.Index
      Get
         ' The index comes from VB6Utils.GetControlIndex rather than being stored, so it follows
         ' the control's current place in its control array.
         Return VB6Utils.GetControlIndex(Me)
      End Get
   End Property

   <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
   <Browsable(False)>
   Public Shadows Property Container As Object Implements IVB6Control.Container
      Get
         Return VB6Utils.GetControlContainer(Me)
      End Get
      Set(value As Object)
         VB6Utils.ChangeContainer(Me, value)
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
   Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
      Get
         Return VB6Utils.GetControlParent(Me)
      End Get
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
   Public Shadows ReadOnly Property NetObject As TreeView
      Get
         Return Me
      End Get
   End Property

#End Region

#Region "The ImageList property"
   ''' <summary>
   ''' Holds the VB6 image list even while images are hidden, so that turning images back on can
   ''' restore it.
   ''' </summary>
   Private m_ImageList As VB6ImageList
   ''' <summary>
   ''' Images are shown by default; the Style setter changes this flag, and SetImageList reads it.
   ''' </summary>
   Private ShowImages As Boolean = True
   <Category("Behavior")>
   <DefaultValue(GetType(VB6ImageList), Nothing)>
   <Localizable(True)>
   Public Shadows Property ImageList As VB6ImageList
      Get
         Return m_ImageList
      End Get
      Set(value As VB6ImageList)
         m_ImageList = value
         SetImageList()
      End Set
   End Property

   ''' <summary>
   ''' Gives the base TreeView the inner WinForms list only when images are enabled and a list is
   ''' set; otherwise it clears the base list but keeps m_ImageList.
   ''' </summary>
   Private Sub SetImageList()
      If ShowImages AndAlso m_ImageList IsNot Nothing Then
         MyBase.ImageList = m_ImageList.ImageList
      Else
         MyBase.ImageList = Nothing
      End If
   End Sub
#End Region

#Region "Properties inherited from System.Windows.Forms.TreeView"

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property Indentation As Single
      Get
         ' Indent is stored in pixels; the getter and setter convert with the size flag set to
         ' True, as the Width property does.
         Return VB6Utils.FromPixelX(Me, Indent, True)
      End Get
      Set(value As Single)
         Indent = VB6Utils.ToPixelX(Me, value, True)
      End Set
   End Property

   <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
   Public Shadows Property LabelEdit As MSComctlLib.LabelEditConstants
      Get
         ' The base boolean has only two states, so any read returns either tvwManual or
         ' tvwAutomatic.
         Dim value As Boolean = MyBase.LabelEdit
         If Not value Then
            Return MSComctlLib.LabelEditConstants.tvwManual
         End If
         Return MSComctlLib.LabelEditConstants.tvwAutomatic
      End Get
      Set(value As MSComctlLib.LabelEditConstants)
         Select Case value
            Case MSComctlLib.LabelEditConstants.tvwManual : MyBase.LabelEdit = False
            Case MSComctlLib.LabelEditConstants.tvwAutomatic : MyBase.LabelEdit = True
            ' Values other than the two known constants go to VB6Errors.InvalidPropertyValue, and
            ' the base LabelEdit stays as it was.
            Case Else
               VB6Errors.InvalidPropertyValue(Nothing)
         End Select
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property Scroll As Boolean
      Get
         Return MyBase.Scrollable
      End Get
      Set(value As Boolean)
         MyBase.Scrollable = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property LineStyle As MSComctlLib.TreeLineStyleConstants
      Get
         ' LineStyle is kept only in ShowRootLines: False reads as tvwTreeLines and True reads as
         ' tvwRootLines.
         Dim value As Boolean = MyBase.ShowRootLines
         If Not value Then
            Return MSComctlLib.TreeLineStyleConstants.tvwTreeLines
         End If
         Return MSComctlLib.TreeLineStyleConstants.tvwRootLines
      End Get
      Set(value As MSComctlLib.TreeLineStyleConstants)
         Select Case value
            Case MSComctlLib.TreeLineStyleConstants.tvwTreeLines : MyBase.ShowRootLines = False
            Case MSComctlLib.TreeLineStyleConstants.tvwRootLines : MyBase.ShowRootLines = True
            ' Unknown constants go to the error helper and leave ShowRootLines unchanged.
            Case Else
               VB6Errors.InvalidPropertyValue(Nothing)
         End Select
      End Set
   End Property

#End Region

#Region "The nodes collection"
   ''' <summary>
   ''' The wrapper collection is built around this control at construction, so Nodes never returns
   ''' Nothing.
   ''' </summary>
   Private m_Nodes As VB6Nodes = New VB6Nodes(Me)
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Overloads ReadOnly Property Nodes As VB6Nodes
      Get
         Return m_Nodes
      End Get
   End Property
   ''' <summary>
   ''' Exposes the raw WinForms node collection next to the VB6 wrapper that shadows Nodes.
   ''' </summary>
   Public ReadOnly Property Nodes_ As TreeNodeCollection
      Get
         Return MyBase.Nodes
      End Get
   End Property
#End Region

#Region "The SelectedItem property"
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property SelectedItem As VB6Node
      Get
         ' With no selection the getter returns Nothing at once; otherwise FindVB6Item maps the
         ' selected TreeNode to its wrapper.
         If Me.SelectedNode Is Nothing Then Return Nothing
         Return Nodes.FindVB6Item(Me.SelectedNode)
      End Get
      Set(value As VB6Node)
         If (value Is Nothing) Then
            Me.SelectedNode = Nothing
         Else
            ' The wrapped TreeNode is reached through the node's Object property.
            Me.SelectedNode = value.Object
         End If
      End Set
   End Property
#End Region

#Region "The DropHighlight property"
   ''' <summary>
   ''' The node currently drawn as the drop target, and its back color as it was before
   ''' highlighting.
   ''' </summary>
   Private m_DropHighlight As VB6Node
   Private SaveDropHighlightBackColor As Color
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property DropHighlight As VB6Node
      Get
         Return m_DropHighlight
      End Get
      Set(value As VB6Node)
         ' Assigning the node that is already highlighted does nothing; without this check, the
         ' highlight color would be saved as the node's own color.
         If m_DropHighlight Is value Then Return
         If m_DropHighlight IsNot Nothing Then
            ' Try restoring backgroundcolor
            If m_DropHighlight.BackColor = SystemColors.Highlight Then
               m_DropHighlight.BackColor = SaveDropHighlightBackColor
            End If
         End If
         ' Save backgroundcolor
         If value IsNot Nothing Then
            ' The color is saved before it is replaced. Example: a white node becomes
            ' SystemColors.Highlight, and white comes back when another node or Nothing is
            ' assigned.
            SaveDropHighlightBackColor = value.BackColor
            value.BackColor = SystemColors.Highlight
         End If
         m_DropHighlight = value
      End Set
   End Property
#End Region

#Region "The SingleSel property"
   Private m_SingleSel As Boolean
   <Category("Behavior")>
   <DefaultValue(False)>
   <Localizable(True)>
   Public Property SingleSel As Boolean
      Get
         Return m_SingleSel
      End Get
      Set(value As Boolean)
         m_SingleSel = value
      End Set
   End Property

   ''' <summary>
   ''' When SingleSel is on, every branch except the path to the new selection is collapsed, and
   ''' then the selected node is expanded.
   ''' </summary>
   Private Sub ProcessSingleSel(selectedNode As TreeNode)
      If SingleSel Then
         CollapseAllNodesExceptSelected(MyBase.Nodes, selectedNode)
         selectedNode.Expand()
      End If
   End Sub

   ''' <summary>
   ''' Recurses only into expanded nodes, because collapsed branches have nothing open to close.
   ''' Children are handled before their parent is tested.
   ''' </summary>
   Private Sub CollapseAllNodesExceptSelected(nodeCollection As TreeNodeCollection, selectedNode As TreeNode)
      For Each node As TreeNode In nodeCollection
         ' The selected node is skipped and not descended into, so the open or closed state of its
         ' subtree is kept.
         If node Is selectedNode Then
            Continue For
         End If
         If node.IsExpanded Then
            CollapseAllNodesExceptSelected(node.Nodes, selectedNode)
         End If
         ' Ancestors of the selection stay expanded so the selected node remains visible; all
         ' other nodes that were visited are collapsed.
         If IsAncestor(selectedNode, node) Then
            Continue For
         End If
         node.Collapse()
      Next
   End Sub

   ''' <summary>
   ''' Walks up from currentNode and returns True only if ancestorNode is a proper ancestor; a node
   ''' is never its own ancestor, and a root node gives False.
   ''' </summary>
   Private Function IsAncestor(currentNode As TreeNode, ancestorNode As TreeNode) As Boolean
      While currentNode.Parent IsNot Nothing
         If currentNode.Parent Is ancestorNode Then
            Return True
         End If
         currentNode = currentNode.Parent
      End While
      Return False
   End Function
#End Region

#Region "The Style property"
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property Style As MSComctlLib.TreeStyleConstants
      Get
         ' Packs the three base flags into a VB6 style value. Example: images and lines shown
         ' without plus/minus gives 1 + 4 = 5.
         Dim value As Integer = 0
         If ShowImages Then value += 1
         If ShowPlusMinus Then value += 2
         If ShowLines Then value += 4
         Return CType(value, MSComctlLib.TreeStyleConstants)
      End Get
      Set(value As MSComctlLib.TreeStyleConstants)
         ' Values outside 0 to 8 go to the error helper, and the method returns without changing
         ' any flag.
         If value < 0 OrElse value > 8 Then
            VB6Errors.InvalidPropertyValue(Nothing)
            Return
         End If
         ' ShowRootLines is saved and then restored, so a Style assignment leaves LineStyle as it
         ' was.
         Dim saveShowRootLines As Boolean = MyBase.ShowRootLines
         ShowImages = ((value And MSComctlLib.TreeStyleConstants.tvwPictureText) <> 0)
         ShowPlusMinus = ((value And MSComctlLib.TreeStyleConstants.tvwPlusMinusText) <> 0)
         ShowLines = ((value And MSComctlLib.TreeStyleConstants.tvwTreelinesText) <> 0)
         ' Reapplies the image list so that the new ShowImages value shows or hides node images at
         ' once.
         Me.SetImageList()
         MyBase.ShowRootLines = saveShowRootLines
      End Set
   End Property
#End Region

#Region "Other public functions"
   Public Function GetVisibleCount() As Integer
      Return MyBase.VisibleCount
   End Function
   ''' <summary>
   ''' Converts the twip coordinates to a pixel point, finds the TreeNode there and returns its VB6
   ''' wrapper.
   ''' </summary>
   Public Function HitTest(x As Single, y As Single) As VB6Node
      Dim relMousePos As Point = VB6Utils.TwipsToPixelPoint(x, y)
      Dim hNode As TreeNode = GetNodeAt(relMousePos.X, relMousePos.Y)
      Return Nodes.FindVB6Item(hNode)
   End Function
   <VB6Translate("StartLabelEdit", VB6WarningID.TreeView_StartLabelEdit)>
   Public Sub StartLabelEdit()
      ' Editing starts only when a node is selected and LabelEdit is tvwAutomatic; otherwise the
      ' call does nothing.
      Dim node As TreeNode = Me.SelectedNode
      If node Is Nothing Then Return
      Dim vb6LabelEdit As Boolean = (LabelEdit = MSComctlLib.LabelEditConstants.tvwAutomatic)
      If Not vb6LabelEdit Then Return
      node.BeginEdit()
   End Sub

#End Region

#Region "VB6TreeView Events"
   Public Event AfterLabelEdit As VB6AfterLabelEditEventHandler
   Public Event BeforeLabelEdit As VB6ByrefShortEventHandler
   Public Event Collapse As VB6TreeNodeEventHandler
   Public Event Expand As VB6TreeNodeEventHandler
   Public Event NodeCheck As VB6TreeNodeEventHandler
   ''' <summary>
   ''' When True, OnAfterCheck returns without raising NodeCheck; the check itself still takes
   ''' place.
   ''' </summary>
   Friend DisableNodeCheckEvent As Boolean
   Public Event NodeClick As VB6TreeNodeEventHandler

   Protected Overrides Sub OnAfterLabelEdit(e As NodeLabelEditEventArgs)
      MyBase.OnAfterLabelEdit(e)
      If e.Label Is Nothing Then Return 'no editing was done. unlike VB6, but same as .net, label nothing means no modifications
      ' CShort turns the base flag into the short that VB6 handlers set; True becomes -1, and any
      ' nonzero value a handler leaves cancels the edit.
      Dim cancel As Short = CShort(e.CancelEdit)
      VB6AfterLabelEditEventDispatcher.Raise(Me, "AfterLabelEdit", cancel, e.Label)
      e.CancelEdit = (cancel <> 0)
   End Sub
   Protected Overrides Sub OnBeforeLabelEdit(e As NodeLabelEditEventArgs)
      MyBase.OnBeforeLabelEdit(e)
      ' Same round trip as AfterLabelEdit: a nonzero cancel value from the handler stops the edit
      ' before it begins.
      Dim cancel As Short = CShort(e.CancelEdit)
      VB6ByrefShortEventDispatcher.Raise(Me, "BeforeLabelEdit", cancel)
      e.CancelEdit = (cancel <> 0)
   End Sub

   ''' <summary>
   ''' Collapse is raised before the node actually collapses, whereas Expand is raised only after
   ''' the node has expanded.
   ''' </summary>
   Protected Overrides Sub OnBeforeCollapse(e As TreeViewCancelEventArgs)
      MyBase.OnBeforeCollapse(e)
      Dim node As VB6Node = Nodes.FindVB6Item(e.Node)
      VB6TreeNodeEventDispatcher.Raise(Me, "Collapse", node)
   End Sub

   Protected Overrides Sub OnAfterCollapse(e As TreeViewEventArgs)
      MyBase.OnAfterCollapse(e)
      ' The image is updated after the collapse, so SetNodeImage sees IsExpanded as False and goes
      ' back to the normal Image.
      SetNodeImage(Nodes.FindVB6Item(e.Node))
   End Sub

   Protected Overrides Sub OnAfterExpand(e As TreeViewEventArgs)
      MyBase.OnAfterExpand(e)
      Dim node As VB6Node = Nodes.FindVB6Item(e.Node)
      VB6TreeNodeEventDispatcher.Raise(Me, "Expand", node)
      SetNodeImage(node)
   End Sub

   ''' <summary>
   ''' The image is updated first, then SingleSel collapsing runs, and then NodeClick is raised.
   ''' </summary>
   Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
      MyBase.OnAfterSelect(e)
      Dim node As VB6Node = Nodes.FindVB6Item(e.Node)
      SetNodeImage(node)
      ProcessSingleSel(e.Node)
      ' Only keyboard selections raise NodeClick here; mouse clicks raise it in OnNodeMouseClick,
      ' so each click gives one event.
      If e.Action = TreeViewAction.ByKeyboard Then
         VB6TreeNodeEventDispatcher.Raise(Me, "NodeClick", Nodes.FindVB6Item(e.Node))
      End If
   End Sub

   ''' <summary>
   ''' Picks ExpandedImage for an expanded node that has one, else Image. A string is used as an
   ''' image key; any other value is a VB6 one-based index.
   ''' </summary>
   Private Sub SetNodeImage(vb6node As VB6Node)
      Dim node As TreeNode = vb6node.Object
      Dim imageRef As Object = vb6node.Image
      If node.IsExpanded AndAlso vb6node.ExpandedImage IsNot Nothing Then
         imageRef = vb6node.ExpandedImage
      End If
      If TypeOf imageRef Is String Then
         node.ImageKey = CStr(imageRef)
      Else
         ' VB6 indexes start at 1 and WinForms indexes start at 0. Example: Image = 3 gives
         ' ImageIndex 2.
         node.ImageIndex = CInt(imageRef) - 1
      End If
      ' The whole tree is redrawn so that the changed image shows at once.
      node.TreeView.Refresh()
   End Sub

   Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
      MyBase.OnAfterCheck(e)
      If DisableNodeCheckEvent Then Return
      VB6TreeNodeEventDispatcher.Raise(Me, "NodeCheck", Nodes.FindVB6Item(e.Node))
   End Sub

   Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
      MyBase.OnNodeMouseClick(e)

      ' Bounds covers only the label text, so the test area is widened to the left when the node
      ' draws an image.
      Dim imageArea As Rectangle = e.Node.Bounds
      If (e.Node.ImageIndex <> -1 OrElse Not String.IsNullOrEmpty(e.Node.ImageKey)) AndAlso e.Node.TreeView.ImageList IsNot Nothing Then
         ' Example: a 16-pixel image gives a width of 20; bounds at X=40, W=60 become X=20, W=80.
         Dim imageWidth As Integer = e.Node.TreeView.ImageList.ImageSize.Width + 4
         imageArea = New Rectangle(imageArea.X - imageWidth, imageArea.Y, imageArea.Width + imageWidth, imageArea.Height)
      End If

      ' Clicks outside the label and image, such as on the plus/minus box or empty row space,
      ' raise no NodeClick.
      If Not imageArea.Contains(e.Location) Then
         Return
      End If

      ' Selects the clicked node if it is not already selected. The selection raises no NodeClick
      ' by itself, because the action is not from the keyboard, so the event below is the only
      ' one.
      If SelectedNode IsNot e.Node Then
         SelectedNode = e.Node
      End If

      VB6TreeNodeEventDispatcher.Raise(Me, "NodeClick", Nodes.FindVB6Item(e.Node))
   End Sub

#End Region

#Region "Mouse and other misc properties"

   Private m_Cursor As Cursor
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Overrides Property Cursor As Cursor
      Get
         ' A cursor set through this property wins; otherwise the parent control's cursor is
         ' returned.
         If m_Cursor IsNot Nothing Then
            Return m_Cursor
         Else
            Return CType(Me.Parent, Control).Cursor
         End If
      End Get
      Set(value As Cursor)
         ' A non-null cursor is also pushed to the parent control. Assigning Nothing restores the
         ' saved VB6 mouse pointer and icon instead.
         m_Cursor = value
         If value IsNot Nothing Then
            If Parent IsNot Nothing Then
               CType(Me.Parent, Control).Cursor = value
            End If
         Else
            RestoreMouseCursor()
         End If
      End Set
   End Property


   ''' <summary>
   ''' Applies a custom drag icon while a drag passes over the control; ccOver calls, Nothing and
   ''' non-bitmap icons are ignored.
   ''' </summary>
   Public Sub SetCOMDragOverIcon(icon As Object, state As MSComctlLib.DragOverConstants)
      If state = MSComctlLib.DragOverConstants.ccOver Then
         Return
      End If

      If icon Is Nothing Then
         Return
      End If

      If Not TypeOf (icon) Is Bitmap Then
         Return
      End If

      Dim bm As Bitmap = CType(icon, Bitmap)
      If state = MSComctlLib.DragOverConstants.ccEnter Then
         ' On enter, the current pointer and icon are saved so that RestoreMouseCursor can bring
         ' them back on leave or drop.
         saveMousePointer = MousePointer
         saveMouseIcon = MouseIcon
         MousePointer = MSComctlLib.MousePointerConstants.ccCustom
         ' The bitmap becomes an icon handle; the icon is cloned so the handle can be destroyed at
         ' once while the clone stays usable.
         Dim hIcon As IntPtr = bm.GetHicon()
         MouseIcon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), Icon)
         APIWrappers.DestroyIconHandle(hIcon)
      ElseIf state = MSComctlLib.DragOverConstants.ccLeave Then
         RestoreMouseCursor()
      End If

   End Sub

   Private Sub Control_DragDrop(ByRef source As Control, ByRef x As Single, ByRef y As Single) Handles Me.DragDrop
      'The icon might have been set to custom because a DragOver constant was the Drag source.
      RestoreMouseCursor()
   End Sub

   Private saveMouseIcon As Object = Nothing
   Private saveMousePointer As MSComctlLib.MousePointerConstants

   ''' <summary>
   ''' Puts back the pointer and icon saved on drag enter and clears the saved icon. The setters
   ''' call VB6Utils.SetMouseCursor again each time.
   ''' </summary>
   Private Sub RestoreMouseCursor()
      MousePointer = saveMousePointer
      MouseIcon = CType(saveMouseIcon, Icon)
      saveMouseIcon = Nothing
   End Sub

   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)>
   <Browsable(False)>
   <Obsolete("The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")>
   Public Shadows Property BorderStyle As Integer
      Get
         ' Always reports 1; assigning 1 is accepted without effect, and any other value goes to
         ' VB6Errors.UnsupportedMember.
         Return 1
      End Get
      Set(value As Integer)
         If value <> 1 Then
            VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")
         End If
      End Set
   End Property

   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
   <Browsable(False)>
   <Obsolete("The Appearance property isn't supported. Assigning a zero value throws an exception.")>
   Public Shadows Property Appearance As MSComctlLib.AppearanceConstants
      Get
         Return MSComctlLib.AppearanceConstants.cc3D
      End Get
      Set(value As MSComctlLib.AppearanceConstants)
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Overloads Property Left As Single
      Get
         ' Position properties call the VB6Utils conversions with the size flag False, and Width
         ' and Height pass True, so positions and sizes can be converted differently.
         Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
      End Get
      Set(value As Single)
         MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Overloads Property Top As Single
      Get
         Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
      End Get
      Set(value As Single)
         MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Overloads Property Width As Single
      Get
         Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
      End Get
      Set(value As Single)
         MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Overloads Property Height As Single
      Get
         Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
      End Get
      Set(value As Single)
         MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
      End Set
   End Property

   ''' <summary>
   ''' Single.MinValue marks an argument that was left out. Example: Move(100) keeps the current
   ''' Top, Width and Height and changes only Left.
   ''' </summary>
   Public Shadows Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
      If top = Single.MinValue Then top = Me.Top
      If width = Single.MinValue Then width = Me.Width
      If height = Single.MinValue Then height = Me.Height
      ' The bounds are set in one SetBounds call after converting each value, rather than through
      ' four property sets.
      Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
   End Sub
   Public Sub ZOrder(Optional ByVal position As Integer = 0)
      VB6Utils.ZOrder(Me, position)
   End Sub

   <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")>
   <Browsable(False)>
   Public Property MousePointer As MSComctlLib.MousePointerConstants
      Get
         Return m_MousePointer
      End Get
      Set(value As MSComctlLib.MousePointerConstants)
         ' Each setter passes the other property's current value to SetMouseCursor, so the cursor
         ' always matches both the pointer and the icon.
         VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
         m_MousePointer = value
      End Set
   End Property
   ''' <summary>
   ''' The default is ccDefault, so RestoreMouseCursor returns to it when a drag starts before any
   ''' pointer was set.
   ''' </summary>
   Dim m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault

   <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
   <DefaultValue(GetType(Icon), Nothing)>
   <Browsable(False)>
   Public Overloads Property MouseIcon As Icon
      Get
         Return m_MouseIcon
      End Get
      Set(value As Icon)
         VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
         m_MouseIcon = value
      End Set
   End Property
   Dim m_MouseIcon As Icon

#End Region

#Region "Mouse Events"
   Public Event Click As VB6EventHandler
   ''' <summary>
   ''' Click and DblClick are raised after the base handling and carry no coordinates; MouseDown,
   ''' MouseUp and MouseMove pass the event data to VB6Utils.DispatchMouseEvent.
   ''' </summary>
   Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
      MyBase.OnMouseClick(e)
      VB6EventDispatcher.Raise(Me, "Click")
   End Sub
   Public Event DblClick As VB6EventHandler
   Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
      MyBase.OnMouseDoubleClick(e)
      VB6EventDispatcher.Raise(Me, "DblClick")
   End Sub
   Public Event MouseDown As VB6MouseEventHandler
   Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      MyBase.OnMouseDown(e)
      VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
   End Sub
   Public Event MouseUp As VB6MouseEventHandler
   Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
      MyBase.OnMouseUp(e)
      VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
   End Sub
   Public Event MouseMove As VB6MouseEventHandler
   Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
      MyBase.OnMouseMove(e)
      VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
   End Sub
#End Region

#Region "KeyBoard Events and other low-level functions not related to keyboard"
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public ReadOnly Property hWnd As Integer
      Get
         ' The window handle comes from VB6Utils as an Integer, the width VB6 code expects.
         Return VB6Utils.GetControlHandle(Me)
      End Get
   End Property

   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <Browsable(False)>
   Public Shadows Property ToolTipText As String
      Get
         ' The tooltip text is kept by VB6Utils rather than in a field of this class.
         Return VB6Utils.GetTooltip(Me)
      End Get
      Set(value As String)
         VB6Utils.SetTooltip(Me, value)
      End Set
   End Property

   Public Event KeyDown As VB6KeyEventHandler
   ''' <summary>
   ''' Each key override runs the base handler first and then passes the WinForms arguments to
   ''' VB6Utils for the VB6 event.
   ''' </summary>
   Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
      MyBase.OnKeyDown(e)
      VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
   End Sub

   Public Event KeyUp As VB6KeyEventHandler
   Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
      MyBase.OnKeyUp(e)
      VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
   End Sub

   Public Event KeyPress As VB6KeyPressEventHandler
   Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
      MyBase.OnKeyPress(e)
      VB6Utils.DispatchKeyPressEvent(Me, e)
   End Sub

#End Region

#Region "other methods and events not related to mouse or keyboard"
   Public Overloads Sub SetFocus()
      Focus()
   End Sub
   Public Event GotFocus As VB6EventHandler
   Protected Overrides Sub OnGotFocus(e As EventArgs)
      MyBase.OnGotFocus(e)
      VB6EventDispatcher.Raise(Me, "GotFocus")
   End Sub
   Public Event LostFocus As VB6EventHandler
   Protected Overrides Sub OnLostFocus(e As EventArgs)
      MyBase.OnLostFocus(e)
      VB6EventDispatcher.Raise(Me, "LostFocus")
   End Sub
   Public Event Validate As VB6CancelEventHandler
   ''' <summary>
   ''' Validate is raised through VB6Utils.DispatchValidate after the base Validating handling, with
   ''' the same CancelEventArgs.
   ''' </summary>
   Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
      MyBase.OnValidating(e)
      VB6Utils.DispatchValidate(Me, e)
   End Sub


   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <VB6Annotation(WarningID:=VB6WarningID.Object)>
   <Browsable(False)>
   <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
   Public ReadOnly Property [Object] As Object
      Get
         Return Me
      End Get
   End Property
#End Region

#Region "Help"

   <Category("Help")>
   <DefaultValue(0)>
   <Localizable(True)>
   Public Property HelpContextID As Integer
      Get
         Return m_HelpContextID
      End Get
      Set(value As Integer)
         m_HelpContextID = value
      End Set
   End Property
   Dim m_HelpContextID As Integer

   <Category("Help")>
   <DefaultValue(0)>
   <Localizable(True)>
   Public Property WhatsThisHelpID As Integer
      Get
         Return m_WhatsThisHelpID
      End Get
      Set(value As Integer)
         m_WhatsThisHelpID = value
      End Set
   End Property
   Dim m_WhatsThisHelpID As Integer

   Public Sub ShowWhatsThis()
      VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
   End Sub

   Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
      ' When VB6Utils.ShowHelp returns True, help has been handled and the base HelpRequested
      ' event is skipped.
      If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then Return
      MyBase.OnHelpRequested(e)
   End Sub

#End Region

#Region "OLEDrag and OLEDrop"
   <Localizable(True)>
   <Category("Behavior")>
   <DefaultValue(GetType(VBRUN.OLEDragConstants), "0")>
   Public Property OLEDragMode As VBRUN.OLEDragConstants
      Get
         Return m_OLEDragMode
      End Get
      Set(value As VBRUN.OLEDragConstants)
         ' VB6Utils.SetOLEDragMode stores the new mode in m_OLEDragMode and is given
         ' Control_MouseMove for automatic drags.
         VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Control_MouseMove)
      End Set
   End Property
   Dim m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

   Public Event OLEStartDrag As VB6OLEStartDragEventHandler
   Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
   Public Event OLEDragOver As VB6OLEDragOverEventHandler
   Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
   Public Event OLEDragDrop As VB6OLEDragDropEventHandler
   Public Event OLESetData As VB6OLESetDataEventHandler

   Public Sub OLEDrag()
      VB6Utils.StartOLEDragDrop(Me, Nothing)
   End Sub

   <Localizable(True)>
   <Category("Behavior")>
   <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
   Public Property OLEDropMode As VBRUN.OLEDropConstants
      Get
         Return m_OLEDropMode
      End Get
      Set(value As VBRUN.OLEDropConstants)
         m_OLEDropMode = value
         ' Any drop mode except vbOLEDropNone turns on the base AllowDrop, so the drag overrides
         ' below are called only when dropping is enabled.
         AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
      End Set
   End Property
   Dim m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

   Protected Overrides Sub OnDragEnter(e As DragEventArgs)
      MyBase.OnDragEnter(e)
      ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
   End Sub

   Protected Overrides Sub OnDragOver(e As DragEventArgs)
      MyBase.OnDragOver(e)
      ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
   End Sub

   Protected Overrides Sub OnDragLeave(e As EventArgs)
      MyBase.OnDragLeave(e)
      ' DragLeave gives only EventArgs, so an empty DragEventArgs is built and the same dispatcher
      ' can serve enter, over and leave.
      Dim eLeave As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
      ProcessDragOver(eLeave, VBRUN.DragOverConstants.vbLeave)
   End Sub

   Protected Overrides Sub OnDragDrop(e As DragEventArgs)
      MyBase.OnDragDrop(e)
      ProcessDragDrop(e)
   End Sub

   Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
      VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
   End Sub

   Private Sub ProcessDragDrop(e As DragEventArgs)
      VB6Utils.DispatchOLEDragDropEvent(Me, e)
   End Sub


   Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
      VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
   End Sub

   ''' <summary>
   ''' Supplies the selected node's text as drag data; with no selection, data and effects are left
   ''' as the caller passed them.
   ''' </summary>
   Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
      If SelectedNode IsNot Nothing Then
         data.SetData(SelectedNode.Text, 1)
         effects = 7
      End If
   End Sub

   Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
      effects = 7
   End Sub

   Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
   End Sub
#End Region

#Region "Classic Drag and Drop"
    <Category("DragDrop")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <DefaultValue(GetType(Icon), Nothing)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Dim m_DragIcon As Bitmap = Nothing

    <Category("DragDrop")>
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' VB6Utils.SetDragMode stores the new mode and gets Control_MouseMoveDD so it can
            ' start classic drags automatically.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Dim m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    ''' <summary>
    ''' The default action starts a drag; other DragConstants values are passed on to
    ''' VB6Utils.StartDragDrop as they are.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' These conversions let the control be stored in and read back from a VB6Variant without an
    ''' explicit cast.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(var As VB6Variant) As VB6TreeView
        Return VB6Variant.ConvertToType(Of VB6TreeView)(var)
    End Operator
    Public Overloads Shared Widening Operator CType(obj As VB6TreeView) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
#End Region

End Class
