Imports DorteTia.VB6Library
Imports IxlaLix.Product
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate
Imports ZenteBex.lvSysParamUtil

Partial Friend Class frmLatch32Config

#Region "     CONSTRUCTION"
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Label1 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label1_001, Label1_000})
        optLatchHW = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {optLatchHW_002, optLatchHW_001, optLatchHW_000})
        txtLname = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtLname_000})
        chkActive = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {chkActive_000})
        labelHID = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {labelHID_000})
        hiddenLx = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {hiddenLx_000})
        labelInstalled = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {labelInstalled_000})
        labelLID = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {labelLID_000})
        Me.ObjectIsInitializing = False
    End Sub
#End Region

#Region "     PRIVATE - GENERAL DECS"
    Dim _tooltip As New cTooltip
    Dim JcLocal As New jColDLL.jCollection
    Dim IsEditing As Boolean
    Dim AryScroll() As Short   'array to hold latches needing scroll
    Dim IsAryScrollEmpty As Boolean
    Dim Reshaped As Boolean
    Dim Product As IxlaLix.Product.ILock
    Dim lvu As New lvUpdate.clsUpdate
    '/////// this is a really cheesy way of doing this
    <Obsolete("Use product concept")>
    Private Class MyLock
        Public Shared Property isMetro As Boolean = False
        Public Shared Property isServo As Boolean = False
        Public Shared Property isMultiServo As Boolean = False
        Public Shared Property LSN As String = ""
        Public Shared Property LockType As Byte = 1

        Public Shared Function isGalletec() As Boolean
            ' LockType is a set of bit flags, and each of these functions tests one bit. Init
            ' resets it to 1, which sets none of the bits tested here.
            Return (LockType And 2) <> 0
        End Function
        Public Shared Function isE150() As Boolean
            Return ((LockType And 32) <> 0)
        End Function
        Public Shared Function isCabinet() As Boolean
            ' A lock with the cabinet bit still does not count as a cabinet when IsNarc(LSN) is
            ' true.
            Return ((LockType And 16) <> 0) AndAlso Not (IsNarc(LSN))
        End Function
        Public Shared Function isOEM() As Boolean
            Return ((LockType And 8) <> 0)
        End Function
        Public Shared Function isDortaTro() As Boolean
            Return ((LockType And 4) <> 0)
        End Function
        ''' <summary>
        ''' This lower bound is enforced by txtOpenTime_Validating.
        ''' </summary>
        Public Shared Function minOpenTime() As Integer
            If isDortaTro() Then
                Return 60 'also used as A99 artificial limit
            End If
            Return 0
        End Function

        Friend Shared Sub Init()
            isMetro = False
            isServo = False
            isMultiServo = False
            LSN = ""
            LockType = 1
        End Sub

    End Class
#End Region

#Region "     PRIVATE - CONTROL METHODS  "
    Private Sub chkActive_Click(ByRef Index As Short)
        '    If current row is active, update the jCol
        If chkActive(Index).Checked Then
            ' The Active flag is keyed by the row's hidden "L<n>" label, not by Index. Checking a
            ' box never needs a redraw, because the row can only be hidden by the active-only
            ' filter when it is unchecked.
            JcLocal.qi("LatchFunc").qi("Multilatch").qi( _
                hiddenLx(Index).Caption).qi("Active").i = 1
            Exit Sub
        End If
        '    mark as inactive...
        JcLocal.qi("LatchFunc").qi("Multilatch").qi( _
            hiddenLx(Index).Caption).qi("Active").i = 0

        '  also remove from display list if filtered by active status
        If chkShowActiveOnly.Checked = True Then
            RefreshMLDetail()
        End If


    End Sub
    Private Sub chkShowActiveOnly_Click() Handles chkShowActiveOnly.Click
        ' The filtered list may be shorter than the current scroll position, so scrolling restarts
        ' at the top.
        scrollBar.Value = 1
        RefreshMLDetail()
    End Sub
    Private Sub chkShowInstalledOnly_Click() Handles chkShowInstalledOnly.Click
        scrollBar.Value = 1
        RefreshMLDetail()
    End Sub
    Private Sub ShowHideNoPinReq(ByVal latch2Mode As Integer)
        ' Hiding also clears the check, so UpdateJcLocal writes NoPinReq = 0 for these cases.
        If (latch2Mode = 2) OrElse MyLock.isGalletec OrElse MyLock.isMultiServo Then
            '    This setting has no effect for these cases (latch2mode ++ or azim)
            chkNoPIN.Visible = False
            chkNoPIN.Checked = False
        Else
            chkNoPIN.Visible = True
        End If
    End Sub
    Private Sub cmbLatch2Mode_Click() Handles cmbLatch2Mode.Click
        ' ListIndex 2 is the same mode for which UpdateJcLocal stores L1name, L2name and
        ' RequireCanOpen = 1, and for which LayoutDual shows fraIndi.
        If cmbLatch2Mode.ListIndex = 2 Then
            fraIndi.Visible = True
            If txtL1name.Enabled Then
                txtL1name.SetFocus()
            End If
        Else : fraIndi.Visible = False
        End If
        ' ShowHideNoPinReq takes the 1-based stored mode, which is the same value ShowLatchMode
        ' passes from latch2Mode.
        ShowHideNoPinReq(cmbLatch2Mode.ListIndex + 1)
    End Sub
    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub EnableFormEdit(Optional ByVal enable As Boolean = True)
        '    enable all the frames, etc, needed for editing
        If enable Then
            IsEditing = True
        Else
            cmdSave.Visible = False
            cmdCancel.Caption = "Close"
            IsEditing = False
        End If
        fraNum.Enabled = enable
        fraAB.Enabled = enable
        fraCombos.Enabled = enable
        fraIndi.Enabled = enable
        EnableMyFrame(Me, fraML32, enable, False)
        fraML32.Enabled = True
        chkShowActiveOnly.Enabled = True
        chkShowInstalledOnly.Enabled = True

    End Sub
    Private Sub ShowSettings()
        ShowLatchHW()
        ShowAccessBehavior()
        ShowLatchMode()
    End Sub
    Private Sub ShowLatchHW()
        '    Set the Latch Hardware Option 
        '   Note:  assumes no ML32 if both i and ii are zero
        '    bypass ShowLatchHW for snap.on
        '    set to label "MultiServo" if MS
        If MyLock.isDortaTro Or MyLock.isMultiServo Then
            ' DortaTro and MultiServo are always multi latch whatever is stored, and no focus is
            ' set because fraNum may be hidden.
            optLatchHW(2).Value = True
        ElseIf JcLocal.qi("LatchFunc").Contains("Multilatch") Then
            optLatchHW(2).Value = True
            If optLatchHW(2).Enabled And optLatchHW(2).Visible Then optLatchHW(2).SetFocus()
        ElseIf JcLocal.qi("LatchFunc").qi("Latch2").ii(0) > 0 Then
            optLatchHW(1).Value = True
            If optLatchHW(1).Enabled And optLatchHW(1).Visible Then optLatchHW(1).SetFocus()
        Else : optLatchHW(0).Value = True
            If optLatchHW(0).Enabled And optLatchHW(0).Visible Then optLatchHW(0).SetFocus()
        End If
    End Sub
    Private Sub ShowAccessBehavior()
        '    Show Latch Open Time and NoPIN and Lock Passage indicators

        If JcLocal.qi("LockOpenTime").ii(60) > 0 Then
            txtOpenTime.Text = JcLocal.qi("LockOpenTime").ii(60)
        Else : txtOpenTime.Text = "0"
        End If

        '    Show whether the Lock "Passage Mode" should be selected
        chkLockPassage.Checked = (JcLocal.qi("PassageMode").ii(0) > 0)

        '    Show whether a PIN is required
        chkNoPIN.Checked = (JcLocal.qi("NoPinReq").ii(0) > 0)
    End Sub
    Private Sub ShowLatchMode()
        '    shows the latch mode info for this lock
        '   -----------------------------------

        On Error Resume Next

        '    snap.on uses the +1 mode setting for its slaves
        If optLatchHW(2).Checked Then
            ' Openmode is stored as the 0-based ListIndex (see cmbOpenMode_Click), unlike the
            ' latch types, which are stored 1-based.
            cmbOpenMode.ListIndex = JcLocal.qi("LatchFunc").qi("Multilatch").qi("Openmode").ii(0)
            If MyLock.isGalletec Then
                '///// 'not allow +1 if not all users have access to L1
                If Not IsManufOpen AndAlso Not AllUsersHaveL1Access() Then
                    cmbOpenMode.ToolTipText = "All users must have access to the lock's Main Cart (Hub1-Latch1) to enable Main Cart +1"
                    lblWhyNo1plus1.Visible = True
                End If
            End If
        Else
            '' Not ML, so find out some standard heads bout the latch configuration
            ' the latch types are 1-based, and index is -1 from there
            Dim idx As Integer = JcLocal.qi("LatchFunc").qi("Latch1").ii(1) - 1 'set L1 to type or Standard latch

            ' This mirrors the diagVal shift in UpdateJcLocal. A full-list index of 2 becomes E150
            ' ListIndex 1.
            If MyLock.isE150 AndAlso idx > 0 Then 'deadbolt and diagnostic don't apply here...
                If idx > 0 Then idx -= 1
            End If
            cmbLatch1Type.ListIndex = idx
            If optLatchHW(0).Checked OrElse MyLock.isE150 Then
                '    single latch
                cmbLatch2type.ListIndex = 0  'standard
                cmbLatch2Mode.ListIndex = 0  'both
            Else
                '    Dual Latch
                cmbLatch2type.ListIndex = JcLocal.qi("LatchFunc").qi("Latch2").ii(1) - 1
                cmbLatch2Mode.ListIndex = JcLocal.qi("LatchFunc").qi("latch2Mode").ii(1) - 1
            End If
            txtL1name.Text = JcLocal.qi("LatchFunc").qi("L1name").sst("Latch1")
            txtL2name.Text = JcLocal.qi("LatchFunc").qi("L2name").sst("Latch2")
        End If
        '    No Pin Req - hide this ctrl if necessary
        ShowHideNoPinReq(JcLocal.qi("LatchFunc").qi("latch2Mode").ii(1))
    End Sub
    Private Function LatchPassesFilter(ByVal idx As Short) As Boolean
        Try

            '  check for ML32 latches only
            If MyLock.isMultiServo Then
                ' For MultiServo the checkboxes are ignored and only the index decides. Latches 1
                ' to 3 pass on Dravebex2_Adv and Dravebex2_AdvDigital, and latches 1 to 4 pass on
                ' other MultiServo products.
                Return idx < If(TypeOf Product Is Dravebex2_Adv OrElse TypeOf Product Is Dravebex2_AdvDigital, 4, 5)
            End If

            '   LatchPassesFilter(idx) returns false if the latch should be removed from the display list

            'temp jcol to test contents
            Dim jc As New jColDLL.jCollection
            '   get this latch's detail subcollection & dup it
            jc = JcLocal.qi("LatchFunc").qi("Multilatch").qi("L" & idx).clone

            '    First test active/inactive ...
            If chkShowActiveOnly.Checked And jc.qi("Active").ii(1) = 0 Then Return False

            '    next, test installed status...
            If chkShowInstalledOnly.Checked And jc.qi("LType").ii(0) = 0 Then Return False

            'got this far, must be legit, so return true...
            jc.ZAP()
            jc = Nothing
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        ' A latch whose check threw is logged and still displayed.
        Return True
    End Function
    Private Sub InitScroll()
        '  init AryScroll() to contain indexes of
        '  of iLatches that should be displayed
        Dim idx, ary_idx, max_idx As Short

        Try

            ary_idx = 0         'next available element in array of latches
            idx = 1             '   start with latch 1
            max_idx = 32        '   32 latches only...

            '    clear the array, in case we're reusing it
            ReDim AryScroll(0)
            '    snap.on slaves are numbered 1-31, but need to be 2-32
            '    for display purposes. Latch 1 is interpreted as 32

            '    this specific handling for DortaTro so it works for other
            '    FnL masters that use Latch 1...

            If MyLock.isDortaTro Then
                If LatchPassesFilter(32) Then
                    'add the Latch 1 to end of the array so it doesn't
                    'screw up the mapping of this specific latch

                    ReDim Preserve AryScroll(0)
                    ' For DortaTro, latch 32 goes first in the display order and is labelled "Main"
                    ' in RefreshMLDetail. The remaining entries follow in ascending order.
                    AryScroll(0) = 32
                    ary_idx = 1
                End If
                ' The loop stops at 31 so latch 32 is not listed a second time.
                max_idx = 31
            End If
            '    handle remainder of latches for all lock types
            Do Until idx > max_idx
                If LatchPassesFilter(idx) Then
                    '   Add latch idx to the array
                    ReDim Preserve AryScroll(ary_idx)
                    AryScroll(ary_idx) = idx
                    ary_idx += 1
                End If
                idx += 1
            Loop

            '    set or remove scrollbar depending on whether it is necessary..
            If ary_idx = 0 Then
                '    if no (active) installed latches
                IsAryScrollEmpty = True
                scrollBar.Visible = False
            Else
                IsAryScrollEmpty = False
                ' Only 8 detail rows exist (row 0 from the designer, rows 1 to 7 from
                ' CreateDynamicControls), so with 8 or fewer entries everything fits and Value is
                ' pinned to 1.
                If ary_idx < 9 Then
                    '    Hide the scroll bar if there are 8 or fewer
                    '    rows to display
                    scrollBar.Visible = False
                    scrollBar.Value = 1
                Else
                    '    show the scrollbar
                    scrollBar.Visible = True
                    scrollBar.IgnoreLargeChange = False
                    ' Counting LargeChange, the highest Value a user can reach is Max -
                    ' LargeChange + 1, which here is ary_idx - 7. The last page then starts at
                    ' AryScroll(ary_idx - 8) and ends exactly on the last entry. Example: 20
                    ' latches and LargeChange 8 give Max = 20 - 7 + 7 = 20. The top Value is 13,
                    ' so rows show AryScroll(12) through AryScroll(19).
                    scrollBar.Max = ary_idx - 7 + scrollBar.LargeChange - 1 'default is LrgChg - 1
                End If
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub
#End Region

#Region "     PRIVATE - L32LATCH CONFIGURATION "
    Private Sub RefreshMLDetail()
        '    we MUST use scrollbar to show the correct values
        '    but must have a blank display list for non-ML32 locks

        If Not JcLocal.qi("LatchFunc").Contains("Multilatch") Then Exit Sub


        Try

            'iLat keeps tack of how many latches are being shown
            Dim iLat As Short 'iLat will hold the number of installed latches in the lock so far
            Dim idx As Short 'idx will hold the actual latch number on the hub
            Dim i, first, last As Short 'these will be used for the for & loop
            Dim jc As New jColDLL.jCollection

            iLat = 0

            '   Initialize an array that will contain latches needing to display
            '   accounts for residency and visibility (active vs installed flags)
            InitScroll()


            '    default both set to zero - show all, none are installed
            first = scrollBar.Value - 1  'to get indexes: latch - 1
            last = UBound6(AryScroll)
            If Not IsAryScrollEmpty Then
                ' first is 0-based while scrollBar.Value is 1-based. The loop ends at the end of
                ' the list or after 8 rows, whichever comes first.
                Do Until first > last Or iLat >= 8
                    '   for each latch to be displayed
                    idx = AryScroll(first)

                    '   collect current latch values
                    jc.ZAP()
                    jc = JcLocal.qi("LatchFunc").qi("Multilatch").qi("L" & idx).clone

                    '    Place latch num in hidden label
                    hiddenLx(iLat).Caption = "L" & idx

                    '    latch id already set for non-snapons when latch id included at top of function
                    If MyLock.isDortaTro Then
                        '    set latch id in label
                        '    show dortatro latch numbers as 2-32 instead of 1-31...

                        If (idx) = 32 Then
                            labelLID(iLat).Caption = "Main"
                        Else : labelLID(iLat).Caption = Hex2(idx - 1)
                        End If
                    Else : labelLID(iLat).Caption = Utility.GetHubLatchNumFromLatchNum(idx)
                        '    set HID in label
                        labelHID(iLat).Caption = Utility.GetHubIDFromLatchNum(idx)
                    End If

                    '    checkbox for active state...
                    '    There are special conditions re: enabling/disabling
                    '    the checkbox for active/inactive
                    ' (1) if in "Menu Choice" mode (i.e. cmbOpenMode = 2)
                    ' Then L1 checkbox is always disabled, i.e. Main Cart always active
                    '   (2) all other cases, all checkboxes can be enabled

                    If IsEditing Then
                        '   if editing, check status of L1 checkbox...
                        If idx = 1 AndAlso (optLatchHW(2).Checked AndAlso cmbOpenMode.ListIndex = 2 OrElse MyLock.isMultiServo) Then  'changed this to allow for other combinaiton, not have to share full access for every user
                            '   if menu choice and not Multiservo, L1 = main cart, 
                            ' --> L1 Checkbox enabled and always active. enforce these settings
                            chkActive(iLat).Enabled = False
                            txtLname(iLat).Enabled = False
                            ' L1 is the Main Cart in Menu Choice mode and for MultiServo, so its
                            ' Active box and name stay read-only. cmbOpenMode_Click forces its
                            ' name and Active flag.
                            GoTo SetCheckedState
                        End If
                    End If
                    '   if editing, L1 is not mainCart, if not editing ....
                    chkActive(iLat).Enabled = IsEditing
                    txtLname(iLat).Enabled = IsEditing  'SET THESE TO GREY, can't be modified

' Reached by falling through or by the GoTo above. The jump skips the two lines that would
' otherwise re-enable the locked L1 row.
SetCheckedState:
                    ' A missing Active entry reads as 1, so latches with no flag are shown as
                    ' active.
                    If jc.qi("Active").ii(1) = 1 Then
                        'make it checked
                        chkActive(iLat).Checked = True
                    Else : chkActive(iLat).Checked = False
                    End If


                    '    latch name...

                    If jc.qi("Lname").sst("") <> "" Then
                        txtLname(iLat).Text = jc.qi("Lname").st
                    ElseIf MyLock.isDortaTro Then
                        ' This fallback uses the same Hex2(idx - 1) form as GetTypedLatchNum, so
                        ' error messages name the slave the way the row does.
                        txtLname(iLat).Text = "Slave" & Hex2(idx - 1)
                    Else : txtLname(iLat).Text = "Hub" & labelHID(iLat).Text & " Latch" & labelLID(iLat).Text
                    End If


                    '    Installed Type...
                    labelInstalled(iLat).Caption = GetLatchDescr( _
                      jc.qi("LType").ii(0))
                    ' GetLatchDescr returns "None" for an LType of 0, and that case is shown
                    ' centred as "- None -".
                    If labelInstalled(iLat).Caption = "None" Then
                        labelInstalled(iLat).Caption = "- None -"
                        labelInstalled(iLat).Alignment = VBRUN.AlignmentConstants.VbCenter
                    Else : labelInstalled(iLat).Alignment = VBRUN.AlignmentConstants.VbLeftJustify
                    End If


                    iLat += 1    ' increment the displayed latches counter
                    first += 1 'get the next index of AryScroll
                Loop

            End If


            ' Ensure any excess rows are not visible but still exist 
            For i = 0 To 7
                ' Rows past iLat are hidden rather than unloaded, so indexes 0 to 7 stay valid for
                ' UpdateML32LatchNames and ShowDetailRow.
                If (i < iLat) Then
                    ShowDetailRow(i, True)
                Else : ShowDetailRow(i, False)
                End If
            Next

            jc.ZAP()
            jc = Nothing

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub
    Private Sub ShowDetailRow(ByVal row As Short, Optional ByVal show As Boolean = True)
        ' Hub ID and installed type are hidden for DortaTro and Metro, even on rows that are shown.
        labelHID(row).Visible = show And Not (MyLock.isDortaTro Or MyLock.isMetro)
        labelLID(row).Visible = show
        chkActive(row).Visible = show And (MyLock.isMultiServo OrElse Not MyLock.isMetro)
        txtLname(row).Visible = show
        labelInstalled(row).Visible = show And Not (MyLock.isDortaTro Or MyLock.isMetro)
    End Sub
    Private Function ValidateForm() As Boolean

        Try
            '    if "Menu Choice" selected
            If optLatchHW(2).Value = True Then
                Dim i, j As Short
                Dim str_latch, str_latches As String

                '    there may be blank names
                str_latch = ""
                str_latches = "" 'these become "latch(es)" only when appropriate
                If MyLock.isDortaTro Then
                    str_latch = "slave"
                    str_latches = "slaves"
                Else
                    str_latch = "latch"
                    str_latches = "latches"
                End If

                Dim endId As Short
                If MyLock.isMultiServo Then
                    endId = 4
                Else
                    endId = 32
                End If

                ' MultiServo checks only latches 1 to 4. All other multi-latch locks check all 32.
                For i = 1 To endId
                    ' Names are read from JcLocal, not the textboxes. txtLname_Leave and scrolling
                    ' keep JcLocal in step with the rows.
                    If JcLocal.qi("LatchFunc").qi("Multilatch").qi("L" & i).qi("Lname").sst("") = "" Then
                        FormHelper.ModalMsgError("A " & str_latch & " name cannot be left blank." & vbCrLf & _
                          "Please enter a unique name for " & str_latch & " " & _
                          GetTypedLatchNum(i) & ".")
                        ' If Value actually changes, assigning it raises scrollBar_Change, which
                        ' stores the visible names and redraws. Max caps the value so that a latch
                        ' near the end is reached on the last page.
                        If i < scrollBar.Max Then
                            scrollBar.Value = i
                        Else : scrollBar.Value = scrollBar.Max
                        End If
                        ' The row is taken as latch number minus scroll value. When the list is
                        ' unfiltered, this puts latch i in the top row after scrolling to it.
                        SelectText(txtLname(i - scrollBar.Value))
                        Return False
                    End If

                    '    if not blank, check previous latch (if any) to see if the same name...
                    For j = i - 1 To 1 Step -1
                        If JcLocal.qi("LatchFunc").qi("Multilatch").qi("L" & j).qi("Lname").sst("") = _
                  JcLocal.qi("LatchFunc").qi("Multilatch").qi("L" & i).qi("Lname").sst("") Then

                            FormHelper.ModalMsgError("Two " & str_latches & " cannot use the same name." & vbCrLf & _
                              "Please enter unique names for these " & str_latches & ": " & _
                              GetTypedLatchNum(j) & ", " & GetTypedLatchNum(i))
                            If j < scrollBar.Max Then
                                scrollBar.Value = j
                            Else : scrollBar.Value = scrollBar.Max
                            End If
                            SelectText(txtLname(j - scrollBar.Value))
                            Return False            'sorted the problem 
                        End If
                    Next
                Next
            End If
            Return True
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function
    Private Function GetTypedLatchNum(ByVal lnum As Short) As String
        '   returns the lock type prefix and LATCH id: Hub ID/Latch # for standard
        '    or just LatchID for snap.ons...
        If MyLock.isDortaTro Then
            GetTypedLatchNum = Hex2(lnum - 1)
        Else : GetTypedLatchNum = Utility.GetHubIDFromLatchNum(lnum) & _
            "/" & Utility.GetHubLatchNumFromLatchNum(lnum)
        End If
    End Function
#End Region

#Region "     PRIVATE - FORM CONTROL EVENTS  "
    Private Sub cmdSave_Click() Handles cmdSave.Click
        '///// leaving jcLocal, but also updating global latchToBe.
        'for now, keeping both alive, but may restructure code later to 
        'eliminate jcLocal altogether...

        UpdateJcLocal()        'also leaves jclocal popula4ed w/ current settings

        ' UpdateJcLocal runs first so that validation sees the current settings. If validation
        ' fails, JcLocal keeps the edits but LatchToBe is left untouched.
        If Not ValidateForm() Then Exit Sub

        ' After this copy, JcLocal and LatchToBe are equal. The close that follows should then
        ' find no difference and show no discard prompt.
        LatchToBe = JcLocal.clone()

        'success ...
        Me.Close()

    End Sub
    Private Sub FreezeHW()

        ' Hardware is frozen only with the lock user form open, and only when a product is set or
        ' the lock is checked in.
        If Not IsLockUserOpen Then Exit Sub

        If Product Is Nothing AndAlso Not LockCheckedIn(MyLock.LSN) Then
            Exit Sub
        End If

        ' Freezing stops moves between multi latch and single or dual. Moves between single and
        ' dual stay allowed.
        If optLatchHW(2).Value Then 'if latch hw option is multi-latch32
            'then freeze single or dual latch selections
            optLatchHW(0).Enabled = False
            optLatchHW(1).Enabled = False
        Else : optLatchHW(2).Enabled = False
        End If

    End Sub
    Private Sub PrepareGuiPerLockType()
        '    allows us to avoid duplicating the user interface...
        '    Each aspect of the user interface handled by separate method for clarity...

        '    start with DortaTro, which is the most different type of lock ...
        '    sets initial state of ml32 control for accurate display
        LayoutSingle()

        '    initialize chkShow... checkboxes form global registry entries
        chkShowActiveOnly.Checked = clsSysParamUtil.GetRegistry("ActiveOnly", "0")
        chkShowInstalledOnly.Checked = clsSysParamUtil.GetRegistry("InstalledOnly", "0")

        If MyLock.isDortaTro Then
            '    Snapons only mastered by Slave based keypads
            LayoutDortaTro()
        Else
            '    enable ML32 option if capable
            If MyLock.isCabinet OrElse MyLock.isGalletec Then
                optLatchHW(2).Visible = True
                '    dortatro has no choice...handled above
            Else
                optLatchHW(2).Visible = False
                '    assure  L32 not initielized for non-capable locks
                If JcLocal.qi("LatchFunc").Contains("Multilatch") Then
                    ' A lock that cannot do multi latch drops any Multilatch data and is reset to
                    ' standard latch defaults.
                    LogThisIDE("Ignoring presence of LatchFunc:MultiLatch object in non-ML32-capable Lock SN: " & MyLock.LSN, "", True, "NOTE")
                    EnsureJcLocalInitializedForStdLatch()
                End If
            End If

            '    set up standard labels & values for less-capable locks
            If MyLock.isMetro AndAlso Not MyLock.isOEM Then
                '    for metro only...
                '    only metro single latch is available
                If MyLock.isMultiServo Then
                    '////// this is a bandaid just to get a release outed

                    LayoutMultiLatchMetro()
                Else : '    only metro single latch is available
                    LayoutSingleLatchMetro()
                End If

            Else
                If MyLock.isE150 Then
                    lblLatch1Type.Text = "Latch Type:"
                    optLatchHW(1).Text = "Splitter"
                    'enable or disable menu items if lock is open and we have a locksn:

                    If Product.HasSplitter AndAlso LockCheckedIn(MyLock.LSN) AndAlso IsLockUserOpen Then
                        If Not Product.IsDylan Then
                            'not allow change of Ml32 harwware...may also not allow user to changei f lock is open
                            EnableMyFrame(Me, fraNum, False, False)
                            'no edit of modes
                            EnableMyFrame(Me, fraCombos, False, False)
                        ElseIf optLatchHW(0).Checked Then
                            EnableMyFrame(Me, fraCombos, True, False)
                        Else
                            EnableMyFrame(Me, fraCombos, False, False)
                        End If
                    End If

                Else '    default include cabinets with 2-latch capability
                    lblLatch1Type.Text = "Latch 1 Type:"
                    optLatchHW(1).Text = "Dual Latch"
                End If
                '    only 0 or non-zero is valid choice...
                lblOpenTimeDetail.Text = "seconds (enter 0 for infinite)"
            End If
            If MyLock.isGalletec OrElse MyLock.isMultiServo Then
                '#### per directions give galletec *only* Main Cart +1, so set chkLockPassage to not visible until passage mode is available on galletecs
                chkLockPassage.Visible = False
                chkNoPIN.Visible = False
            End If
        End If
        ' A Tag of "+" opens the form for editing. Any other Tag makes it read-only, hides Save
        ' and renames Cancel to "Close".
        EnableFormEdit(Me.Tag = "+")
    End Sub
    Private Sub Form_Activate() Handles MyBase.Shown
        '   establish the UI features
        '    since more than one type of protein 20-compatible lock 
        '    uses this form, make it configurable here for each type

        PrepareGuiPerLockType()

        '    initialize all ui features per current lock configuration
        ShowSettings()

        '   if editing (owner of lock opened this form from mFSysFunc_click(),
        '    frmLockUser.sLockfunc(), then freeze HW features if appropriate..

        FreezeHW()


    End Sub
    ''' <summary>MyLock and Product from the lock the calling form shows: the manufacturer screen's
    ''' lock to be programmed, else the lock editor's lock.</summary>
    Private Sub InitLockTypeVariables()
        MyLock.Init()
        If IsManufOpen Then
            Product = frmManufacturer.Product
            MyLock.LockType = frmManufacturer.LockToBeProgrammed.byLT()
        Else
            MyLock.LSN = eLock2_frmLockUser.txtLockSN.Text
            Product = IxlaLix.Helper.ProductHelper.GetByLsn(MyLock.LSN)
            MyLock.LockType = eLock2_frmLockUser.LockType
        End If
        If Product IsNot Nothing Then
            MyLock.isMetro = Product.IsMetro
            MyLock.isServo = Product.IsServo
            MyLock.isMultiServo = Product.IsMultiServo
        End If
    End Sub

    Private Sub FormLoad() Handles MyBase.Load
        With _tooltip
            .Create(Me)
            .MaxTipWidth = 240
            .DelayTime(ttDelayTimeConstants.ttDelayShow) = 20000
            .ToolText(txtOpenTime) = "Time in seconds that the lock should remain open after a valid credential has been shown. Enter zero for infinite open time."
            .ToolText(chkLockPassage) = "Check this to make this a Passage Mode lock, meaning the lock will toggle it's state (locked/unlocked)" & vbCrLf & _
                "after a Passage Mode credential is shown." & vbCrLf & _
                "To enable this, the user must push the 'enter' key after the lock opens."
        End With
        _tooltip.ToolText(chkNoPIN) = "This setting overrides the user's Dual Credential setting, allowing them to enter the lock by only showing their primary credential."

        ' fraIndi and fraML32 share one position. LayoutML32 hides fraIndi and LayoutDual hides
        ' fraML32, so the two are never shown together.
        fraIndi.Location = fraML32.Location

        ' The control creation and combo filling below branch on MyLock flags, so those flags must
        ' be current before this point.
        Call InitLockTypeVariables()

        ' Edits go to a clone. LatchToBe changes only when Save succeeds.
        JcLocal = LatchToBe.clone

        '    create additional controls if multiservos
        CreateDynamicControls()


        LoadCmbLatchType(cmbLatch2type)
        LoadCmbLatchType(cmbLatch1Type)
        LoadCmbOpenMode()
        LoadCmbLatch2Mode(cmbLatch2Mode, MyLock.LockType)

    End Sub

#Region "         PRIVATE - RETRIEVE LOCK DATA"
    Private Sub EnsureJcLocalInitializedForMultiLatch()
        '    if setting up a multilatch that does not exist in jcLocal,
        '    create the method definitions and values to save the
        '    configuration without resetting all data elements

        If MyLock.isMultiServo Then
            JcLocal = lvu.jcUnion(JcLocal, lvu.GetDefaultMultiServoLFParams)
        Else : JcLocal = lvu.jcUnion(JcLocal, lvu.GetDefaultLFMLParams(MyLock.LockType))
        End If

        If Not MyLock.isDortaTro Then
            ' Multi latch sets RequireCanOpen for every lock type except DortaTro.
            JcLocal.qi("RequireCanOpen").i = 1
        End If
    End Sub
    Private Sub EnsureJcLocalInitializedForStdLatch()
        '    if making a non-ML32 config, should remove 
        '    the multilatch32 keys if they exist and set standard
        '    latch config keys to their initialiaed values...
        JcLocal.qi("LatchFunc").removeName("Multilatch")
        JcLocal = lvu.jcUnion(JcLocal, lvu.GetDefaultStdLF(MyLock.LockType))
    End Sub
    Private Sub MyFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If IsEditing Then

            If Not lvu.jcDiff(JcLocal, LatchToBe, 3) Is Nothing Then


                ' Answering No cancels the close. The filter checkboxes are still saved to the
                ' registry below, even in that case.
                If FormHelper.ModalYesNo("Do you want to exit and lose your changes?") = System.Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                End If
            End If

        End If
        '    save state of MLhw showActiveOnly if extant
        clsSysParamUtil.SetRegistry("ActiveOnly", chkShowActiveOnly.Value)
        clsSysParamUtil.SetRegistry("InstalledOnly", chkShowInstalledOnly.Value)
    End Sub

    Private Sub MyFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' JcLocal is cleared only after the form is unloaded, and the FormClosing check has
        ' already finished with it.
        Unload6(Me)
        JcLocal.ZAP()
        JcLocal = Nothing
    End Sub

    Private Sub UpdateJcLocal()

        Dim idx As Integer

        '    if snap.on has changed from not ML32 to ML32
        ' or the tablet hardwareType of a normal latch changes from 0 ->1 or 1->0 add
        ' a new field to specify ML32 else ValidateJcLocal will choke
        ' lblUnlockType ~ lblLockFunc, so either 
        If Not optLatchHW(2).Checked Then

            ' ............ user selected Dual or Single Latch Hardware
            ' must make sure even if newly downloaded initialize that jcLocal is initialized so functions dont error
            JcLocal = lvu.jcUnion(JcLocal, lvu.GetDefaultStdLF(MyLock.LockType))

            ' The E150 list has no "Deadbolt Latch", so any index above 0 is moved up one to line
            ' up with the full list. Example: E150 "Heavy Duty Strike" is ListIndex 1 and is
            ' passed as 2, its index in the full list. ShowLatchMode undoes this on the way back.
            Dim diagVal As Integer = If(MyLock.isE150 AndAlso cmbLatch1Type.ListIndex > 0, 1, 0)
            If optLatchHW(0).Checked Then
                SetMyStdLatchFunc(JcLocal, cmbLatch1Type.ListIndex + diagVal, -1, 0)

            ElseIf MyLock.isE150 Then
                SetMyStdLatchFunc(JcLocal, cmbLatch1Type.ListIndex + diagVal, cmbLatch1Type.ListIndex + diagVal, 1)
            Else
                SetMyStdLatchFunc(JcLocal, cmbLatch1Type.ListIndex, cmbLatch2type.ListIndex, cmbLatch2Mode.ListIndex)
            End If

            '    update L namnes
            If optLatchHW(1).Checked And cmbLatch2Mode.ListIndex = 2 Then
                JcLocal.qi("RequireCanOpen").i = 1
                JcLocal.qi("LatchFunc").qi("L1name").st = txtL1name.Text
                JcLocal.qi("LatchFunc").qi("L2name").st = txtL2name.Text
            Else
                JcLocal.qi("RequireCanOpen").i = 0
            End If

        End If
        ' ............ else user selected "ML32" so Latch Function parameters
        '            should never get updated to something other than
        '            MultiLatch if user confirms he should lose everything
        '            by clicking OK  on "are you sure" message
        If MyLock.isGalletec Then
            ' For Galletec, chkNoPIN is hidden, so NoPinReq follows the hardware choice: 1 for
            ' single latch and 0 otherwise.
            If optLatchHW(0).Checked Then
                JcLocal.qi("NoPinReq").i = 1
            Else : JcLocal.qi("NoPinReq").i = 0
            End If
        Else      'this block is for AzimL32 or LvSnap
            If chkNoPIN.Checked Then
                JcLocal.qi("NoPinReq").i = 1
            Else : JcLocal.qi("NoPinReq").i = 0
            End If
        End If

        '    update PassageMode (or no, for that matter)
        If chkLockPassage.Checked Then
            JcLocal.qi("PassageMode").i = 1
        Else : JcLocal.qi("PassageMode").i = 0
        End If


        '    update open time
        idx = CInt(txtOpenTime.Text)
        ' A 0 in the textbox is stored as -1. ShowAccessBehavior shows any stored value of 0 or
        ' less as "0", and shows 60 when the key is missing.
        If idx = 0 Then
            JcLocal.qi("LockOpenTime").i = -1  'infinite open time
        Else : JcLocal.qi("LockOpenTime").i = idx
        End If
    End Sub
#End Region

    Private Sub optLatchHWChange(ByRef Index As Short)
        cmbOpenMode.ToolTipText = ""
        lblWhyNo1plus1.Visible = False
        Select Case Index
            Case 0 'single latch
                LayoutSingle()
            Case 1 'dual Latch
                LayoutDual()
            Case 2 'multi latch
                LayoutML32()

                ' Multi latch defaults must exist in JcLocal before RefreshMLDetail reads the
                ' Multilatch entries.
                EnsureJcLocalInitializedForMultiLatch()
                RefreshMLDetail()
                'this will initialize ML32 settings
        End Select

    End Sub

#End Region

#Region "     PRIVATE - UI CONFIGURATION "
    Private Sub CreateDynamicControls()

        Dim i As Short
        ' Rows 1 to 7 are cloned from row 0, each placed below the previous one. The 8-row page is
        ' what RefreshMLDetail, ShowDetailRow and UpdateML32LatchNames index as 0 to 7.
        For i = 1 To 7
            labelLID.Load(i)
            labelLID(i).Top = labelLID(i - 1).Top + 360
            labelLID(i).Visible = True

            labelHID.Load(i)
            labelHID(i).Top = labelHID(i - 1).Top + 360
            labelHID(i).Visible = Not MyLock.isDortaTro

            chkActive.Load(i)
            chkActive(i).Top = chkActive(i - 1).Top + 360
            chkActive(i).Visible = True
            chkActive(i).TabIndex = chkActive(i - 1).TabIndex + 1
            txtLname.Load(i)
            txtLname(i).Top = txtLname(i - 1).Top + 360
            txtLname(i).Visible = True
            txtLname(i).TabIndex = txtLname(i - 1).TabIndex + 1

            labelInstalled.Load(i)
            labelInstalled(i).Top = labelInstalled(i - 1).Top + 360
            labelInstalled(i).Visible = Not MyLock.isDortaTro

            hiddenLx.Load(i)
            hiddenLx(i).Top = hiddenLx(i - 1).Top + 360
            hiddenLx(i).Visible = False

        Next
        ' Row 0 of hiddenLx holds the "L<n>" key and must never show.
        hiddenLx(0).Visible = False
    End Sub
    Private Sub LayoutDortaTro()
        '    Configuration for dedicated ML32 locks only
        labelLID(0).ToolTipText = "Slave ID: first digit = DIP switch 7 (up=1, down=0); " & _
          "second digit = hex rotary switch."

        ' This text matches minOpenTime(), which returns 60 for DortaTro.
        lblOpenTimeDetail.Text = "seconds (minimum: 60)"
        lblLnameHdr.Text = "Slave Name"
        labelLIDhdr.Text = "Slave ID"
        fraML32.Text = "Independent Slave Details"
        labelHubHdr.Visible = False
        labelInstalledhdr.Visible = False
        labelHID(0).Visible = False
        labelInstalled(0).Visible = False
        fraCombos.Visible = False
        fraNum.Visible = False
        chkShowInstalledOnly.Checked = False
        chkShowInstalledOnly.Visible = False
        '    shift frame to the right...
        fraAB.Location = New System.Drawing.Point(fraAB.Location.X \ 2, fraAB.Location.Y)

        '    and make form smaller...
        Me.Size = New System.Drawing.Size(Me.Size.Width, Me.Size.Height - fraCombos.Size.Height)
        fraML32.Visible = True
    End Sub
    Private Sub LayoutMultiLatchMetro()
        fraNum.Visible = False
        fraIndi.Visible = False
        chkLockPassage.Visible = False
        '/////
        'moved to new code in lvprty
        chkShowActiveOnly.Checked = False
        chkShowActiveOnly.Visible = False
        chkShowInstalledOnly.Checked = True
        chkShowInstalledOnly.Visible = False
        '  /////
        '    for metro only...
        labelHubHdr.Visible = False
        labelInstalledhdr.Visible = False
        fraAB.Location = New System.Drawing.Point(fraAB.Location.X \ 2, fraAB.Location.Y)
    End Sub
    Private Sub LayoutSingleLatchMetro()
        fraNum.Visible = False
        fraCombos.Visible = False
        fraIndi.Visible = False
        fraML32.Visible = False


        ' PrepareGuiPerLockType runs on every Shown event and on every single or dual click. The
        ' guard keeps the frame shift and form shrink from being applied more than once.
        If Not Reshaped Then
            '    only metro single latch is available
            fraAB.Location = New System.Drawing.Point(fraAB.Location.X \ 2, fraAB.Location.Y)
            Me.Size = New System.Drawing.Size(Me.Size.Width, Me.Size.Height - (fraCombos.Size.Height + fraML32.Size.Height))
            Reshaped = True
        End If
    End Sub
    Private Sub LayoutSingle()
        DisplayCmbLatch1Type()
        lblLnameHdr.Text = "Latch Name"
        labelLIDhdr.Text = "Latch NO"
        fraML32.Text = "Multiple Latch Detail"
        fraML32.Visible = False
        fraIndi.Visible = False
        lblLatch2Type.Visible = False
        lblLatch2Mode.Visible = False 'not needed for them...
        cmbLatch2type.Visible = False
        cmbLatch2Mode.Visible = False
    End Sub
    Private Sub DisplayCmbLatch1Type()
        cmbLatch1Type.Visible = True
        lblLatch1Type.Visible = True

        cmbOpenMode.Visible = False
        lblOpenMode.Visible = False
    End Sub
    Private Sub LayoutDual()
        DisplayCmbLatch1Type()
        fraML32.Visible = False

        If Not MyLock.isE150 Then
            lblLatch2Type.Visible = True
            cmbLatch2type.Visible = True
            lblLatch2Mode.Visible = True
            cmbLatch2Mode.Visible = True
            If cmbLatch2Mode.ListIndex = 2 Then
                fraIndi.Visible = True
            End If
        End If
    End Sub
    Private Sub LoadCmbLatchType(ByRef cmbIn As DorteTia.VB6Library.VB6ComboBox)
        cmbIn.Clear()
        cmbIn.AddItem("Standard Latch")
        ' Leaving out "Deadbolt Latch" here shifts every later index for E150. See diagVal in
        ' UpdateJcLocal.
        If Not MyLock.isE150 Then
            'for Galletec or Cabinet
            cmbIn.AddItem("Deadbolt Latch")
        End If
        cmbIn.AddItem("Heavy Duty Strike")
        cmbIn.AddItem("Medium Duty Strike")
        cmbIn.AddItem("Light Duty Strike")
    End Sub
    Private Sub LoadCmbOpenMode()
        cmbOpenMode.Clear()
        ' For MultiServo, index 1 is "Menu Choice". A Galletec gets "Main Cart +1" at index 2 only
        ' when IsManufOpen is set or every user has latch 1 access.
        If MyLock.isMultiServo Then
            cmbOpenMode.AddItem("Open All")
            cmbOpenMode.AddItem("Menu Choice")
        Else : cmbOpenMode.AddItem("Open All")
            cmbOpenMode.AddItem("Single Selectable")
        End If
        'note main cart +1 is available if all users
        'have latch 1 (ie main cart) access
        If MyLock.isGalletec Then
            'All and single selectable available for galletecs
            If IsManufOpen OrElse AllUsersHaveL1Access() Then cmbOpenMode.AddItem("Main Cart +1")
        End If

    End Sub
    Private Sub LayoutML32()
        DisplayCmbOpenMode()
        fraML32.Visible = True
        fraIndi.Visible = False
        lblLatch2Type.Visible = False
        lblLatch2Mode.Visible = False 'not needed for them...
        cmbLatch2type.Visible = False
        cmbLatch2Mode.Visible = False
    End Sub
    Private Sub DisplayCmbOpenMode()
        cmbLatch1Type.Visible = False
        lblLatch1Type.Visible = False
        cmbOpenMode.Visible = True       '///////
        lblOpenMode.Visible = True
    End Sub
    Private Function AllUsersHaveL1Access() As Boolean
        '/////// need to bypass this if there are not users
        '    All checks are done on the SN level

        Dim rsAR As New DorteTia.LightODBC.ADORecordset
        Try
            Dim sql As String = String.Format("SELECT LT.LockSN, UserID, MIN(LatchNum) FROM AccessRights as AR, " & _
                                        "Latch as LT WHERE LT.LatchID = AR.LatchID AND Deleted = 0 AND LT.LockSN = '{0}' " & _
                                        "GROUP BY LT.LockSN, UserID HAVING MIN (LatchNum) > 1", Replace(MyLock.LSN, "'", "''")) 'SHOULD BE FOR MULTILATCH IN GENERAL
            ' The query lists users whose lowest latch number is above 1, that is, users without
            ' latch 1. An empty result, including a lock with no users, means every user has latch
            ' 1 access.
            rsAR = db.ExecuteQuery(sql)

            If rsAR.EOF Then Return True
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            rsAR.Close()
            rsAR = Nothing
        End Try

        ' This is reached when some user lacks latch 1 or when the query threw. Either way, "Main
        ' Cart +1" is withheld.
        Return False
    End Function
#End Region

#Region "     PRIVATE - L32 LATCH DETAIL EVENT HANDLERS"
    Private Sub scrollBar_Change() Handles scrollBar.Change
        ' Names are written back before the redraw. RefreshMLDetail reuses the same 8 rows for
        ' other latches, so without this order the edits in the visible rows would be lost.
        UpdateML32LatchNames()
        RefreshMLDetail()
    End Sub

#End Region

#Region "     PRIVATE - INDEPENDENTT LATCH VALIDATION"

    '    GotFocus and KeyPress (if or if not numeric) events ...
    Private Sub txtL1name_GotFocus() Handles txtL1name.GotFocus
        SelectText(txtL1name)
    End Sub
    Private Sub txtL1name_KeyPress(ByRef key As Short) Handles txtL1name.KeyPress
        key = FilterKeyPressForName(key)
    End Sub
    '////// L2
    Private Sub txtL2name_GotFocus() Handles txtL2name.GotFocus
        SelectText(txtL2name)
    End Sub
    Private Sub txtL2name_KeyPress(ByRef key As Short) Handles txtL2name.KeyPress
        key = FilterKeyPressForName(key)
    End Sub

    '   Validating Events for composite control members...
    Private Sub txtL1name_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtL1name.Validating
        If Not ValidateIndiLatchName(sender) Then
            e.Cancel = True
        End If
    End Sub
    Private Sub txtL2name_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtL2name.Validating
        If Not ValidateIndiLatchName(sender) Then
            e.Cancel = True
        End If
    End Sub

    Private Function ValidateIndiLatchName(ByVal txtLXname As DorteTia.VB6Library.VB6TextBox) As Boolean
        ' Both boxes are trimmed on every check, so the uniqueness test compares trimmed names.
        ' Only the box being validated is tested for blank.
        txtL1name.Text = Trim(txtL1name.Text)
        txtL2name.Text = Trim(txtL2name.Text)
        If txtLXname.Text = "" Then
            FormHelper.ModalMsgError("The latch name may not be blank." & _
              vbCrLf & "Please enter a valid name for the latch.")
            Return False
        ElseIf txtL1name.Text = txtL2name.Text Then
            FormHelper.ModalMsgError("Latch names must be unique." & _
              vbCrLf & "Please enter a unique name for this latch.")
            Return False
        End If
        Return True
    End Function
    
#End Region

#Region "     PRIVATE - L32LATCH NAME VALIDATION"
    '    GotFocus and KeyPress (if or if not numeric) events ...
    Private Sub txtLname_GotFocus(ByRef idx As Short)
        SelectText(txtLname(idx))
    End Sub
    Private Sub txtLname_KeyPress(ByRef idx As Short, ByRef key As Short)
        key = FilterKeyPressForName(key)
    End Sub
    Private Sub txtLname_Change(ByRef idx As Short)
        UpdateML32LatchName(idx)
    End Sub
    Private Sub txtLname_Leave(ByRef idx As Short) Handles txtLname.Leave
        UpdateML32LatchName(idx)
    End Sub
    Private Sub UpdateML32LatchName(ByVal idx As Short)
        ' The key is the "L<n>" text that RefreshMLDetail puts in the hidden label, so a name
        ' reaches the latch shown in the row, not the row number.
        JcLocal.qi("LatchFunc").qi("Multilatch").qi(hiddenLx(idx).Text).qi("Lname").st = _
              Trim(txtLname(idx).Text)
    End Sub
    Private Sub UpdateML32LatchNames()
        '    we MUST UpdateML32LatchName(idx) shooed visible
        '    but must have a blank display list for non-ML32 locks

        Dim i As Integer

        For i = 0 To 7
            ' Hidden rows still hold the key of whatever latch they last showed, so only visible
            ' rows are written.
            If txtLname(i).Visible Then
                UpdateML32LatchName(i)
            End If
        Next
    End Sub
#End Region

#Region "         PRIVATE - OPEN TIME ENTRY VALIDATION"
    Private Sub txtOpenTime_GotFocus() Handles txtOpenTime.GotFocus
        SelectText(txtOpenTime)
    End Sub
    Private Sub txtOpenTime_KeyPress(ByRef KeyAscii As Short) Handles txtOpenTime.KeyPress

        If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
    End Sub
    Private Sub txtOpenTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtOpenTime.Validating

        Dim idx As Integer 'used as var to hold value that will be OpenTime   

        Try

            '    validate input
            If Not Integer.TryParse(txtOpenTime.Text, idx) Then
                ' TryParse fails on empty text, so a blank box is rejected here, not later when
                ' UpdateJcLocal calls CInt.
                Throw New Exception("Lock open time must be a numeric value between " & MyLock.minOpenTime() & " and 64800 seconds (inclusive).")
            End If
            ' The range is minOpenTime() to 64800. For DortaTro the minimum is 60, so 0 (infinite)
            ' is rejected there. Other locks accept 0 to 64800.
            If idx < MyLock.minOpenTime() Or idx > 64800 Then
                '    thus disallows 0, if has to be zero, disallow negative as well
                Throw New Exception("Lock open time must be a value between " & MyLock.minOpenTime() & " and 64800 seconds (inclusive).")
            End If
            ' snap.on does not relock automatically, so allow for infinite open time
            ' snap.on cannot create an open time less than relock alarm time
            If IsLockUserOpen And MyLock.isGalletec Then
                'galletec: if user open and relock time limit is not 0 and locktime is not 0,
                'throw error if relock time is > than locktime
                If Val(eLock2_frmLockUser.txtRelockWarn.Text) > 0 And idx > 0 And Val(eLock2_frmLockUser.txtRelockWarn.Text) > idx Then
                    ' This applies only to Galletec with the lock user form open, and 0 on either
                    ' side skips it. Example: with a relock warning of 30, an open time of 20 is
                    ' rejected while 0 or 30 is accepted.
                    Throw New Exception("The open time cannot be less than the relock alarm warning time (" & eLock2_frmLockUser.txtRelockWarn.Text & " seconds).")
                End If
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
            e.Cancel = True
        End Try

    End Sub
#End Region

#Region "     PRIVATE - MULTILATCH32 OPEN MODE SELECTION"

    Private Sub cmbOpenMode_Click() Handles cmbOpenMode.Click
        '    change in openMode cmbo based on type selected...
        JcLocal.qi("LatchFunc").qi("Multilatch").qi("Openmode").i = cmbOpenMode.ListIndex

        '    if single selectable, L1 is the main cart..
        '    it can never be deactivated, but names may change
        ' /// remaining checkbox values should be preserved for
        'switching between "open all" and "single selectable" (ommitting "Main Cart +1" for now)
        If cmbOpenMode.ListIndex = 2 OrElse MyLock.isMultiServo Then
            ' Open mode index 2 and every MultiServo lock pin L1 as the active "Main Cart".
            ' RefreshMLDetail also locks that row.
            JcLocal.qi("LatchFunc").qi("Multilatch").qi("L1").qi("Lname").st = "Main Cart"
            JcLocal.qi("LatchFunc").qi("Multilatch").qi("L1").qi("Active").i = 1
        End If


        '    change for the four relay keypad merchandisers
        If TypeOf Product Is Dravebex2_Adv OrElse TypeOf Product Is Dravebex2_AdvDigital Then
            ' This runs after the step above, so on these products it replaces the "Main Cart"
            ' name of L1.
            JcLocal.qi("LatchFunc").qi("Multilatch").qi("L1").qi("Lname").st = "Main Cart 1"
            JcLocal.qi("LatchFunc").qi("Multilatch").qi("L4").qi("Lname").st = "Main Cart 2"
        End If

        '    update display
        RefreshMLDetail()

    End Sub

#End Region

#Region "     PRIVATE - LATCH HARDWARE EVENT HANDLERS"
    Private Sub optLatchHW_000_Click() Handles optLatchHW_000.Click
        ' Single and dual rerun the full per-lock setup, including reloading the registry filters
        ' and EnableFormEdit, before applying their layout. Multi latch does not.
        PrepareGuiPerLockType()
        optLatchHWChange(0)
    End Sub
    Private Sub optLatchHW_001_Click() Handles optLatchHW_001.Click
        PrepareGuiPerLockType()
        optLatchHWChange(1)
    End Sub
    Private Sub optLatchHW_002_Click() Handles optLatchHW_002.Click
        optLatchHWChange(2)
    End Sub
#End Region

End Class
