Imports DorteTia.VB6Library

Public Class cTvMultiSel      '* created Jan2017
    '
    '* a simple class to manage "pseudo" multi-select use in lvuser treeview(s)
    '   offers tricky way to mimic Shift & Control clicks

    Private m_LVmode As Short = 0               ' Magic Number standing for LockView's usage mode.

    ''' <summary>
    ''' Holds node indexes keyed "K" &amp; index, so the same node cannot be added twice. Entries
    ''' are positional and 1-based.
    ''' </summary>
    Private m_coltvMultisel As New Collection                 '* treeview Nod.key(s) array-as-collection
    Private m_LasttvMSkey As Integer = 0                    '* starting tvMultisel.key for range/+ctrl
    Private m_LastParentIdx As Integer = 0                    '* last-selected-item's Parent node.Idx
    Private m_tv As VB6TreeView
    Private m_AllowMultiLevelSelect As Boolean = False

    '-------------------------------------------------------------------------------------------------

    Public Sub Init(ByVal tv As VB6TreeView)
        Clear(False)
        m_tv = tv
    End Sub

    Public WriteOnly Property LVmode As mstvMode
        Set(ByVal Value As mstvMode)
            '   init() must be used first
            If m_tv Is Nothing Then Return
            m_LVmode = Value
        End Set
    End Property

    Public Property AllowDifferentFolders() As Boolean   '* Added Feb2017 per request
        Get
            '   init() must be used first
            If m_tv Is Nothing Then Return False
            Return m_AllowMultiLevelSelect
        End Get
        Set(ByVal Value As Boolean)
            '   init() must be used first
            If m_tv Is Nothing Then Exit Property
            m_AllowMultiLevelSelect = Value
        End Set
    End Property

    ReadOnly Property SelCount As Short
        Get
            '   init() must be used first
            If m_tv Is Nothing Then Return -1

            Return m_coltvMultisel.Count
        End Get
    End Property

    Public Function GetSelectedNode(selIdx As Short) As VB6Node
        '   init() must be used first
        If m_tv Is Nothing Then Return Nothing
        If m_coltvMultisel.Count = 0 Then Return Nothing
        ' selIdx is 1-based. It returns Nothing outside 1..SelCount.
        If selIdx < 1 Or selIdx > m_coltvMultisel.Count Then Return Nothing
        Return m_tv.Nodes(m_coltvMultisel(selIdx))
    End Function

    '* needed by mnuPopupClick() for TV_PREVIOUS clipboard processing
    Public Function GetFirstRootNode() As VB6Node              '* made Public Jan2017
        '   init() must be used first          
        If m_tv Is Nothing Then Return Nothing

        Dim nodx As VB6Node
        ' Needs at least one node. Climbs to the root, then back to the first root sibling.
        nodx = m_tv.Nodes(1)
        While Not IsNothing(nodx.Parent)
            nodx = nodx.Parent
        End While
        While Not IsNothing(nodx.Previous)
            nodx = nodx.Previous
        End While
        Return nodx
    End Function

    '* added Nov2016 for use with Ctrl-/ (Select All)
    Public Sub SelectAllRootNodes()
        '   init() must be used first          
        If m_tv Is Nothing Then Return

        'we only want to select all root nodes (for now)
        Dim nodx As VB6Node       '* 1st top sibling lock node of any tree

        ' Only root-level siblings are selected; their children are not.
        Clear(True)

        nodx = GetFirstRootNode()
        m_LastParentIdx = GetParentIndex(nodx)
        m_coltvMultisel.Add(nodx.Index, "K" & nodx.Index)
        m_tv.Nodes(nodx.Index).BackColor = SystemColors.Highlight
        nodx = nodx.Next

        While Not IsNothing(nodx)
            m_coltvMultisel.Add(nodx.Index, "K" & nodx.Index)
            m_tv.Nodes(nodx.Index).BackColor = SystemColors.Highlight
            nodx = nodx.Next
        End While
    End Sub

    '* CENTRALIZED handler for tvuser's simple Click events, mimicing Shift & Control clicks for multiselect
    Public Sub NodeClick(ByVal nodeClicked As VB6Node)
        On Error GoTo errHandler

        '   init() must be used first          
        If m_tv Is Nothing Then Return

        Dim CNidx As Integer
        Dim LNidx As Short                    '* VB6.index of previously-selected node using shift/crtl, for range/+ctrl
        Dim fwd As Boolean
        Dim nodx As VB6Node                       '* generic node ref
        Dim DiffParent As Boolean = False
        Dim NeedToSetCnid As Boolean = False        '* to de-Highlight the clicked node if ctrl & already selected & there are other selections
        ' This value records the path taken and is shown in the error message. Hundreds give the
        ' branch (1 Shift, 2 Ctrl, 3 plain), tens give the sub-branch, and units count the steps.
        ' For example, 124 means a Shift range that failed after the sibling scan.
        Dim errpt As Short = 0

        ' Records the parent on the first selection, because Clear leaves 0, which matches no
        ' node's parent.
        If m_coltvMultisel.Count = 0 Then m_LastParentIdx = GetParentIndex(nodeClicked)

        '------------               '* shift+click for range

        If System.Windows.Forms.Control.ModifierKeys = Keys.Shift Then

            errpt += 100
            '* need check if tvSelectedNode has same parent node as cnid before enacting shift+click on children
            LNidx = Abs6(m_LasttvMSkey)
            errpt += 1
            If CBool(LNidx) Then
                If GetParentIndex(m_tv.Nodes(LNidx)) <> GetParentIndex(nodeClicked) Then
                    LNidx = 0
                End If
            End If
            If CBool(LNidx) Then                    '* shift-click for range
                errpt += 20
                ' Clear resets m_LasttvMSkey to 0, so the anchor must already be copied into LNidx
                ' before this point.
                Clear(True)
                CNidx = nodeClicked.Index
                nodx = nodeClicked.FirstSibling     '* for opt comparison only, so start at FirstSibling not nodx.Parent.Child
                errpt += 1
                ' The scan walks the siblings from the first one. Whichever of the clicked node or
                ' the anchor it meets first sets the direction of the walk that fills the range.
                While Not IsNothing(nodx.Next) AndAlso nodx.Next.Index <> 0
                    If nodx.Index = CNidx Then fwd = True : Exit While      '* current node is aft prev, so fwd range
                    If nodx.Index = LNidx Then fwd = False : Exit While  '* current prev'd lock index is aft cnid's, goBkwd to prev'd
                    nodx = nodx.Next
                End While
                '------ still in original parent's child scope ------
                errpt += 2
                nodx = nodeClicked
                ' The range includes both ends. The clicked node is added first, then the walk
                ' stops after adding the anchor.
                m_coltvMultisel.Add(nodx.Index, "K" & nodx.Index)
                m_tv.Nodes(CNidx).BackColor = SystemColors.Highlight
                '* mimic the current highlighting as well
                While nodx.Index <> LNidx
                    If fwd Then nodx = nodx.Next Else nodx = nodx.Previous
                    m_coltvMultisel.Add(nodx.Index, "K" & nodx.Index)
                    m_tv.Nodes(nodx.Index).BackColor = SystemColors.Highlight
                End While
                errpt += 4
                ' The next Shift-click ranges from this clicked node, not from the earlier anchor.
                m_LasttvMSkey = nodeClicked.Index
                m_LastParentIdx = GetParentIndex(nodeClicked)

                '* end of: prev node is sibling of current (cnid)
            Else                                    '* beg of: prev node has diff parent. NOT key value 0
                errpt += 40
                Clear(True)
                m_LasttvMSkey = nodeClicked.Index
                errpt += 1
                m_LastParentIdx = GetParentIndex(nodeClicked)
                errpt += 2
                m_coltvMultisel.Add(m_LasttvMSkey, "K" & m_LasttvMSkey)
                errpt += 4
                m_tv.Nodes(m_LasttvMSkey).BackColor = SystemColors.Highlight
            End If
            ' Every path sets this except a Ctrl-click that removes a node. It is passed on as
            ' bSelected.
            DiffParent = True           '* for arm1+ and fullV     '* done the expensive comparisons
            '------------               '* ctrl+click for additive selection

        ElseIf System.Windows.Forms.Control.ModifierKeys = Keys.Control Then
            errpt += 200
            CNidx = nodeClicked.Index
            errpt += 1
            ' With multi-level selection on, the parent is taken from the clicked node, so the
            ' check below never clears the selection.
            If m_AllowMultiLevelSelect Then m_LastParentIdx = GetParentIndex(m_tv.Nodes(CNidx))
            errpt += 1
            If GetParentIndex(m_tv.Nodes(CNidx)) <> m_LastParentIdx Then
                Clear(True)             '* new from vs2013, otherwise clicking different parents child leaves previous parents foregound colored as do
                m_LastParentIdx = GetParentIndex(m_tv.Nodes(CNidx))
            End If
            errpt += 1
            On Error Resume Next
            ' Adding a key that is already present raises an error, so the error itself marks a
            ' Ctrl-click on a node that is already selected. That click turns into a deselect
            ' instead of an add.
            m_coltvMultisel.Add(CNidx, "K" & CStr(CNidx))
            If Err.Number Then
                errpt += 20
                ' The handler is restored before UnselectNode, so later errors still reach
                ' errHandler.
                Err.Clear() : On Error GoTo errHandler
                errpt += 1
                UnselectNode(nodeClicked)           '* cannot add an existing key, extant cnid was clicked
                ' This reaches DoMainCartPlusClick as bDeselected. It is True only when a
                ' Ctrl-click removes a node.
                NeedToSetCnid = True                '* so the initial (& any other) selections will also be cleared
            Else
                errpt += 40
                On Error GoTo errHandler
                ' A parent and its children are not kept selected together. Selecting a parent
                ' drops its children, and selecting a child drops its parent.
                If m_tv.Nodes(CNidx).Children > 0 Then      '* ucUserAdmin GetCnid returns parent when child is selected
                    errpt += 1              '* deselect all children 
                    nodx = m_tv.Nodes(CNidx).Child
                    Do
                        UnselectNode(nodx)
                        nodx = nodx.Next
                    Loop While Not IsNothing(nodx)
                ElseIf GetParentIndex(m_tv.Nodes(CNidx)) >= 0 Then
                    errpt += 2
                    UnselectNode(m_tv.Nodes(GetParentIndex(m_tv.Nodes(CNidx))))       '* deselect parent when child is selected
                End If
                DiffParent = True           '* for arm1+ and fullV
                errpt += 4
                nodeClicked.BackColor = SystemColors.Highlight          '* only unselect updn can't mimic, and be part of a mulitple selectoin for tree edit actions
            End If
            m_LasttvMSkey = CNidx
            '------------               '* a simple click (single select), unselect any previously-clicked items

        Else
            errpt += 300
            Clear(True)
            m_LastParentIdx = GetParentIndex(nodeClicked)       '* added Oct2016
            errpt += 1
            m_LasttvMSkey = nodeClicked.Index
            m_coltvMultisel.Add(nodeClicked.Index, "K" & nodeClicked.Index)
            errpt += 1
            nodeClicked.BackColor = SystemColors.Highlight
            DiffParent = True           '* for arm1+ and fullV
        End If

        '-------------   '* only switch the door when selecting its' doorout...in pro mode
        If NodeIsLock(nodeClicked) Or NodeIsLatch(nodeClicked) Then
            errpt += 50
            ' The related-latch handling applies only to lock and latch nodes.
            If IsMainCartPlus(GetLsnFromName(GetNameFromNode(nodeClicked, False))) Then DoMainCartPlusClick(nodeClicked, DiffParent, NeedToSetCnid)
        End If
        Exit Sub

errHandler:
        Dim msg As String = Err.Number & " " & Err.Description & vbCrLf & "*** errpt = " & errpt & " ***"
        MsgBox6(msg, MsgBoxStyle.Exclamation, "Treeview Click Error")
        LogThisIDE("In NodeClick: " & msg, "", True, "ERROR")
    End Sub

    ''' <summary>
    ''' handles MainCartPlus treeview University mode (arm1+ and UnivAdmin) rules checking
    ''' </summary>
    ''' <param name="clickedNode"></param>
    ''' <param name="bSelected">identity of Clicked node(s)</param>
    ''' <param name="bDeselected">identity of clicked node(s)' relatives (opposite of selected) </param>
    Private Sub DoMainCartPlusClick(ByVal clickedNode As VB6Node, ByVal bSelected As Boolean, ByVal bDeselected As Boolean)
        Dim LatchNum As Short
        Dim n As VB6Node            '* generic treeview node (node index) for holding temp ref to tv.Nodes(index)

        On Error GoTo errHandler
        LatchNum = GetLatchNumFromNode(clickedNode)
        ' In mode 2, selecting a latch after the first also adds sibling latch 1. Removing latch 1
        ' removes every sibling after it.
        If m_LVmode = 2 Then       '* UnivAdmin - wants only to select the ref-counted 1st latch:
            If bSelected And LatchNum > 1 Then      '*---- > 1, check for selecting 1st latch
                n = clickedNode
                While Not IsNothing(n.Previous)
                    n = n.Previous
                End While
                If GetLatchNumFromNode(n) = 1 Then      '* 1st latch exists
                    ' Siblings already in the collection raise a duplicate-key error, which is
                    ' skipped here.
                    On Error Resume Next
                    m_coltvMultisel.Add(n.Index, "K" & CStr(n.Index))
                    n.BackColor = SystemColors.Highlight
                End If
            ElseIf bDeselected And LatchNum = 1 Then        '*---- == 1, check for de-selecting or clearing selection 
                n = clickedNode
                While Not IsNothing(n.Next)
                    n = n.Next
                    UnselectNode(n)
                End While
            End If
        ElseIf m_LVmode = 3 Then   '* mainCartPlusAdmin - wants to select/de-select all
            If bSelected And LatchNum = 1 Then         '*---- == 1, check only for POSITIVE (+ctrl) Click (else just want to add the clicked lock)
                n = clickedNode
                On Error Resume Next
                While Not IsNothing(n.Next)
                    n = n.Next
                    m_coltvMultisel.Add(n.Index, "K" & CStr(n.Index))
                    n.BackColor = SystemColors.Highlight
                End While
            ElseIf bDeselected And LatchNum > 1 Then        '*---- > 1, assure works for de/selecting 1st latch as well
                n = clickedNode
                While Not IsNothing(n.Previous)
                    n = n.Previous
                End While
                If GetLatchNumFromNode(n) = 1 Then      '* 1st latch exists
                    UnselectNode(n)
                Else
                    LogThisIDE("in DoArm1plus1Click: Failed to locate LatchNum 1 for De-selection;" & vbNewLine _
                               & " - - - Lock: " & GetNameFromNode(clickedNode, False), "", True, "ERROR")
                End If
            End If
        End If
        Exit Sub

errHandler:
        Dim msg As String = Err.Number & " " & Err.Description
        MsgBox6(msg, MsgBoxStyle.Exclamation, "DoArm1plus1Click Error")
        LogThisIDE("In DoArm1plus1Click: " & msg, "", True, "ERROR")
    End Sub

    '* was formerly = tvuser.Nodes.Remove() <<< DO NOT do that in vb6treeview, causes execution error!!!
    Private Sub UnselectNode(ByVal nodx As VB6Node)
        Dim i As Integer

        For i = 1 To m_coltvMultisel.Count
            ' Searches by value, since entries are addressed by position. A node not in the
            ' collection still has its colour reset.
            If m_coltvMultisel(i) = nodx.Index Then
                m_coltvMultisel.Remove(i)
                Exit For
            End If
        Next
        nodx.Selected = False
        nodx.BackColor = SystemColors.Window
    End Sub

    '* new parent-key check for Breaking a tvuser multiselect: use ParentNode.key to detect new folder
    Private Function GetParentIndex(ByVal inNode As VB6Node) As Integer
        ' Roots give -1, while node indexes start at 1.
        If IsNothing(inNode.Parent) Then
            Return -1
        Else
            Return inNode.Parent.Index
        End If
    End Function

    '* globals.tvMultisel.Clear()
    Public Sub Clear(Optional bClearSelections As Boolean = True)    '* since the lockview tree is always visible, we do have to bClear selections unless the op is sudden
        '   init() must be used first      
        If m_tv Is Nothing Then Return

        m_LasttvMSkey = 0
        m_LastParentIdx = 0
        ' Clears the treeview's own selection so that it does not show alongside the mimicked
        ' highlight.
        If bClearSelections Then If Not IsNothing(m_tv.SelectedItem) Then m_tv.SelectedItem.Selected = False
        Dim i As Short
        With m_coltvMultisel
            While Not .Count = 0
                ' With bClearSelections False, as from Init, entries are dropped without touching
                ' node colours.
                If bClearSelections And m_tv.Nodes.Count <> 0 Then
                    i = .Item(1)
                    ' Indexes beyond the current node count are skipped rather than recoloured.
                    If i <= m_tv.Nodes.Count Then
                        m_tv.Nodes.Item(i).BackColor = SystemColors.Window
                    End If
                End If
                .Remove(1)
            End While
        End With
    End Sub
End Class
