' Builds and shows a lock's user-slot table on a read/write form, and handles the form's archive
' settings, resize and button events. RefreshSlotArrays runs the slot pipeline in a fixed order:
' hide the boxes, read the user limit, fill slots from the lock, then from the database, condense,
' and redraw. The shared _slots array carries data between these steps. FillArrayDbSlots first
' vacates slots left by deleted users, using either an Access query or a SQL query. It then reads
' AccessRights one user at a time. IsReadWriteOpen is set on load and cleared on QueryUnload, and
' it gates the refresh and resize work.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Data.OleDb
Imports System.IO.File
Imports DevExpress.XtraLayout

Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VB6Library.FileHelpers
Imports DorteTia.LightODBC
Imports ZenteBex
Imports ZenteBex.lvupdate.Helpers.LockHelper
Imports ZenteBex.lvupdate.Helpers
Imports ixlaLix.lvFramework.DataEntities
Imports lvCred.Credential
Imports ZenteBex.LockView.Helpers
Imports lvSysParamUtil
Imports ZenteBex.LockView.Modal.ModalMsg

Partial Friend Class eLock2_frmReadWrite
    Inherits DorteTia.VB6Library.VB6Form


#Region "Private methods"

    ''' <summary>
    ''' Does nothing unless the form is open. The steps must run in this order: FillArrayDbSlots
    ''' relies on _lockUserLimit, and the scrollbar range can only be set after condensing has
    ''' shrunk the array.
    ''' </summary>
    Private Sub RefreshSlotArrays()
        Try
            If Not IsReadWriteOpen Then
                Exit Sub
            End If
            fraSlots.Caption = "Slots for: " & _lockname
            Me.Cursor = Cursors.WaitCursor
            ' The tab control stays disabled during the rebuild. The Finally block restores it,
            ' the cursor and the progress bar even when a step throws.
            SSTab1.Enabled = False

            InitPBar(6, "Produce Slot Data...")
            Dim indexSlot As Integer
            ' Boxes 0 to 24 are all 25 slot boxes on the form; the same range is hidden again in
            ' RebuildSlotDisplay.
            For indexSlot = 0 To 24
                HideSlotBox(indexSlot)
            Next indexSlot
            SetPBar(-91)

            _lockUserLimit = GetUserLimitFromSN(_selectedLsn)
            FillArrayLockSlots()
            SetPBar(-91)

            FillArrayDbSlots()
            SetPBar(-91)

            CondenseArraySlots()
            SetPBar(-91)
            ' If condensing left no occupied slots, the array is empty, so the upper bound is -1
            ' and the scrollbar maximum keeps its previous value.
            If _slots.GetUpperBound(0) >= 0 Then vsbSlots.Maximum = _slots.GetUpperBound(0)

            If vsbSlots.Value <> 0 Then
                vsbSlots.Value = 0 'Triggers RebuildSlotDisplay().
            Else
                RebuildSlotDisplay() 'The scrollbar value is already 0 so RebuildSlotDisplay() will not be triggered.
            End If
            SetPBar(-91)

            ShowUserCounts()
            SetPBar(-91)

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            Me.Cursor = Cursors.Default
            ClosePBar()
            SSTab1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Compacts occupied slots toward index 0 and keeps their order. Example: NotEmpty flags
    ''' [F,T,F,T] move entry 1 to 0 and entry 3 to 1, which leaves highestUnusedSlot = 2. The array
    ''' is then cut to two entries.
    ''' </summary>
    Private Sub CondenseArraySlots()
        'This subroutine shifts all user Slots either to the left or up, depending on where earlier user slots
        '  were deleted from the database and add- or withdrawn from the Lock.
        Dim highestUnusedSlot As Integer
        Dim indexSlot As Integer
        While indexSlot < _slots.Count
            If _slots(indexSlot).NotEmpty Then
                _slots(highestUnusedSlot) = _slots(indexSlot)
                highestUnusedSlot += 1
            End If
            indexSlot += 1
        End While
        ' With preserve and a smaller bound, ReDimSlotsArray only truncates and creates no new
        ' Slot objects. An all-empty array becomes ReDim(-1), which is an empty array.
        ReDimSlotsArray(highestUnusedSlot - 1, True)
    End Sub

    ''' <summary>
    ''' Clears all slot boxes and resets the first row of header labels to blank or dash
    ''' placeholders. It then refills the boxes from _slots, starting at the current scroll
    ''' position.
    ''' </summary>
    Private Sub RebuildSlotDisplay()
        Try
            For i As Short = 0 To 24
                HideSlotBox(i)
            Next
            fraSlots.Refresh()
            lblU(0).Caption = Blank
            lblRU(0).Caption = Blank
            lblAT(0).Caption = Blank
            lblRAT(0).Caption = Blank
            lblSuper(0).Caption = "-"
            lblRSuper(0).Caption = "-"
            lblGp(0).Caption = "- - -"

            lblSlotGroupHdr.Visible = True
            Label6.Visible = True
            Label3.Visible = True
            Label18.Visible = True

            ShowVsbSlots()

            FillSlotsDisplayFromSlotsArray()

            ColorizeFinalizeSlotsDisplay()

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            fraSlots.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' upperBound is the last index, so the array holds upperBound + 1 entries. With preserve,
    ''' lowerBound is the old count, so only newly added positions get a fresh Slot built with its
    ''' 1-based number. Without preserve, every position gets one.
    ''' </summary>
    Private Sub ReDimSlotsArray(ByVal upperBound As Integer, ByVal preserve As Boolean)
        Dim lowerBound As Integer
        If preserve = True Then
            lowerBound = _slots.Count
            ReDim Preserve _slots(upperBound)
        Else
            lowerBound = 0
            ReDim _slots(upperBound)
        End If
        For z = lowerBound To upperBound
            _slots(z) = New Slot(z + 1)
        Next
    End Sub

#Region "Fill _slots data typed array"

    ''' <summary>
    ''' Each user gets one slot, taken from the user's first row, which has the lowest SlotNum
    ''' because of the ORDER BY. The user's other rows are read only to decide the Rest flag. Single
    ''' quotes in the lock serial are doubled so it can sit inside the SQL literal.
    ''' </summary>
    Private Sub FillArrayDbSlots()

        'Check that the current data in AccessRights conforms to expectation.
        Dim lastTakenSlot As Integer
        VacateDeletedUserSlots()

        Try
            Dim sqlQuery As String = String.Format("SELECT DISTINCT AR.UserID, LU.Username, LU.PinType AS AccessType, LU.Pin, " _
                                                   & "LU.SuperLevel, SlotNum, Changed " _
                                                   & "FROM AccessRights AS AR LEFT OUTER JOIN " _
                                                   & "(SELECT UserID, Username, Pin, PINType, SuperLevel FROM UserDef) AS LU ON LU.UserID = AR.UserID " _
                                                   & "WHERE LockSN = '{0}' AND Deleted=0 ORDER BY AR.UserID, SlotNum", _
                                                   Strings.Replace(_selectedLsn, "'", "''"))

            Using recsAR = db.ExecuteQuery(sqlQuery)
                ' With no rows, _slots keeps whatever the vacate step and the lock data already
                ' put there.
                If recsAR.EOF Then Exit Sub 'No slots are returned. There are no valid user slots.

                'Verify that our _slots data typed array can accommodate the highest possible SlotNum for this _selectedLsn.
                '  Increase the size of the _slots data typed array if necessary.
                Try
                    ' Grows the array so that index SlotNum - 1 is valid for the highest stored
                    ' slot below 99999. Example: with 10 entries and a maximum of 14, ReDim(13,
                    ' True) adds Slot(11) to Slot(14).
                    sqlQuery = String.Format("SELECT MAX(SlotNum) FROM AccessRights " _
                                           & "WHERE LockSN ='{0}' AND Deleted = 0 AND SlotNum < {1}", Strings.Replace(_selectedLsn, "'", "''"), 99999)
                    Dim maxSlotNum As Integer = Utility.GetSqlScalar(sqlQuery)
                    ' A maximum above the user limit is only logged; rows above the limit are
                    ' moved to free slots further down.
                    If maxSlotNum > _lockUserLimit Then
                        LogThisIDE(String.Format("WARNING: For LockSN {2}, the AR.Max(SlotNum) ({0}) is greater than " _
                                                & "iRWUserLimit ({1})???", maxSlotNum, _lockUserLimit, _selectedLsn), _
                                   "", True, "ERROR")
                    End If

                    If maxSlotNum > _slots.Count Then
                        ReDimSlotsArray(maxSlotNum - 1, True)
                    End If

                Catch ex As Exception
                    ' If this lookup fails the array is not grown, and the rows are still read.
                    XLog("In FillArrayDbSlots, every User SlotNum = INVALID_SLOTNUM", "", "DEBUG")
                End Try

                Dim lockUserID As Integer
                Dim slotNum As Integer
                Dim index As Integer
                Dim hasRest As Boolean

                While Not recsAR.EOF
                    lockUserID = recsAR.Fields("UserID").Value
                    ' A null Username comes from the LEFT JOIN when UserDef has no row for the
                    ' user. The affected locks' update time is set from AccessRights before the
                    ' DELETE, while those rows still exist. Any further rows of the same user take
                    ' this same branch.
                    If IsNull6(recsAR.Fields("Username").Value) Then
                        'Delete this user's slots from the current AR.
                        LogThisIDE(String.Format("DB DISCREPANCY! UserID '{0}' in AR table but NOT in UserDef table? Correcting...", _
                                                 lockUserID), "", True, "ERROR")
                        SetUpdateTimeOfAffectedLockSNs(String.Format("SELECT DISTINCT LockSN FROM AccessRights " _
                                                                     & "WHERE UserID = {0}", lockUserID))
                        db.ExecuteSqlNonQuery("DELETE FROM AccessRights WHERE UserID = " & lockUserID)
                        recsAR.MoveNext()
                        Continue While
                    End If

                    slotNum = recsAR.Fields("SlotNum").Value
                    ' A stored slot above the limit is moved to the first available slot at or
                    ' after lastTakenSlot, which starts at 0. Example: with limit 10, slot 15 and
                    ' index 3 as the first free one, the user gets slot 4, and the next search
                    ' starts at slot 5. Slots within the limit are used as stored, without an
                    ' availability check.
                    If slotNum > _lockUserLimit Then
                        slotNum = GetAvailableSlotNum(lastTakenSlot)
                        lastTakenSlot = slotNum
                    End If

                    index = slotNum - 1
                    _slots(index).Vacated = False
                    _slots(index).DbSlotDetail.AccessType = GetCredDescrFromCredType(recsAR.Fields("AccessType").Value, True)
                    _slots(index).DbSlotDetail.PIN = recsAR.Fields("PIN").Value
                    _slots(index).DbSlotDetail.Supervisor = recsAR.Fields("SuperLevel").Value
                    _slots(index).DbSlotDetail.Username = recsAR.Fields("Username").Value

                    hasRest = False
                    ' Consumes every remaining row of this user, so the outer loop resumes at the
                    ' next user. Rest is True if any of those rows has Changed set.
                    While Not recsAR.EOF AndAlso lockUserID = recsAR.Fields("UserID").Value
                        If recsAR.Fields("Changed").Value Then hasRest = True
                        recsAR.MoveNext()
                    End While
                    _slots(index).DbSlotDetail.Rest = hasRest
                End While
            End Using

        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Groups by PIN across all users and picks PINs that have no active rows on this lock but at
    ''' least one deleted row. Only each PIN's lowest slot below 99999 is vacated, and only if it
    ''' lies inside the array.
    ''' </summary>
    Private Sub VacateDeletedUserSlotsSql()
        Dim sqlQuery As String = ""
        Try
            'Find slots that appear to have become vacant due to a user deletion.
            sqlQuery = String.Format("SELECT PIN, MIN(SlotNum) as SlotNum FROM AccessRights AS AR, UserDef AS UD " _
                                   & "WHERE LockSN = '{0}' " _
                                   & "AND AR.UserID = UD.UserID " _
                                   & "GROUP BY PIN " _
                                   & "HAVING COUNT(case when AR.Deleted = 0 then 1 end) = 0 " _
                                   & "AND COUNT(case when AR.Deleted = 1 then 1 end) > 0 " _
                                   & "AND MIN(SlotNum) < {1}", Strings.Replace(_selectedLsn, "'", "''"), 99999)

            Using recsToVacate = db.ExecuteQuery(sqlQuery)
                While Not recsToVacate.EOF
                    Dim vacatedSlot = CInt(recsToVacate.Fields("SlotNum").Value)
                    If vacatedSlot <= _slots.Count Then
                        _slots(vacatedSlot - 1).VacateSlot(recsToVacate.Fields("PIN").Value)
                    End If
                    recsToVacate.MoveNext()
                End While
            End Using
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' IsAccessDb chooses the query dialect. Both versions must run before the AccessRights rows
    ''' are read so that vacated slots are marked first.
    ''' </summary>
    Private Sub VacateDeletedUserSlots()

        If IsAccessDb Then
            VacateDeletedUserSlotsMsAccess()
            Exit Sub
        Else
            VacateDeletedUserSlotsSql()
        End If
    End Sub
    ''' <summary>
    ''' The Access version groups per user, PIN and slot and counts active rows with IIF. The
    ''' zero-count filter runs in code, so every such slot below 99999 is vacated, not only the
    ''' lowest one per PIN.
    ''' </summary>
    Private Sub VacateDeletedUserSlotsMsAccess()
        'Find slots that appear to have become vacant due to an actual user deletion.

        Dim sqlQuery As String = ""
        Try
            sqlQuery = String.Format("SELECT PIN, SlotNum, SUM(IIF(AR.Deleted = 0, 1, 0)) AS ActiveARCnt " _
                                     & "FROM AccessRights AS AR, UserDef AS UD " _
                                     & "WHERE LockSN = '{0}' " _
                                     & "AND AR.UserID = UD.UserID " _
                                     & "AND SlotNum < {1} " _
                                     & "GROUP BY UD.UserID, Username, PIN, Slotnum", Strings.Replace(_selectedLsn, "'", "''"), 99999)
            Using recsToVacate = db.ExecuteQuery(sqlQuery)
                While Not recsToVacate.EOF
                    If recsToVacate.Fields("ActiveARCnt").Value = 0 Then
                        Dim vacatedSlot = CInt(recsToVacate.Fields("SlotNum").Value)
                        If vacatedSlot <= _slots.Count Then
                            _slots(vacatedSlot - 1).VacateSlot(recsToVacate.Fields("PIN").Value)
                        End If
                    End If
                    recsToVacate.MoveNext()
                End While
            End Using
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' lastTakenSlot is a 1-based slot number used as a 0-based start index, so the search begins
    ''' just after the last slot handed out. The result is 1-based. If no slot is available, the
    ''' array grows by one entry and the new last slot's number, the new count, is returned.
    ''' </summary>
    Private Function GetAvailableSlotNum(ByVal lastTakenSlot As Integer) As Integer
        Dim index As Integer = lastTakenSlot
        While index <= _slots.GetUpperBound(0)
            If _slots(index).IsAvailable Then Return index + 1
            index += 1
        End While
        ReDimSlotsArray(_slots.Count, True)
        Return _slots.Count
    End Function
#End Region

#End Region


#Region "cmd button handlers"

    Private Sub cmdViewArchive_Click() Handles cmdViewArchive.Click

        Try
            ' Controls are disabled while the archive form opens and re-enabled in Finally even if
            ' Show throws.
            EnableClickableControls(False, True)
            AuditArchiveForm.Show()

        Catch ex As Exception
            LogThisIDE(ex)

        Finally
            EnableClickableControls(True, True)
        End Try

    End Sub


    Private Sub cmdViewTempLogs_Click() Handles cmdViewTempLogs.Click

        'This button is only enabled when 1) there is something to view and 2) we are on an Access Lock.
        '  There is a corresponding command button in eLock3_fraTempLog
        Try
            EnableClickableControls(False, True)

            Dim cmdText As String '| 16 digits | (V10 locks) + " File 8"
            ' The first 16 characters of the selected entry-log line, trimmed, are looked up to
            ' get the lock serial passed to the graph form through its Tag.
            cmdText = Trim(Strings.Left(lstEntryLog.Text, 16))

            elock3_TGraph.Tag = GetLsnFromName(cmdText)
            elock3_TGraph.Show(1, Nothing)

        Catch ex As Exception
            LogThisIDE(ex)

        Finally
            EnableClickableControls(True, True)

        End Try

    End Sub


#End Region


#Region "form methods"

    Private Sub Form_Load() Handles MyBase.Load

        ' Set first, because Form_Resize and RefreshSlotArrays exit early while the flag is False.
        IsReadWriteOpen = True
        _slotNumDigits = 4
        lvLocks.SmallIcons = imgSmall

        SSTab1.Tab = 0
        Me.Cursor = Cursors.WaitCursor
        ' When lacl is nonzero, two tabs are hidden. The eReport button appears only when lacl is
        ' 0 on a non-Access database of that system type.
        If lacl Then
            SSTab1.TabVisible(StabMain.UeLock) = False
            SSTab1.TabVisible(StabMain.TempLogs) = False
        End If
        Me.Top = 230
        Me.Left = 230
        LoadLocks()
        LoadSlotBoxes()
        If IsDortaTroSystem AndAlso Not IsAccessDb AndAlso lacl = 0 Then cmdEReport.Visible = True
        fraWLANTimes.Visible = Not IsAccessDb

        Me.Show()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles Me.QueryUnload
        ' Clearing the flag stops later resize and refresh work from touching the closing form.
        IsReadWriteOpen = False
    End Sub

    Private Sub Form_Resize() Handles Me.Resize
        If Not IsReadWriteOpen Then Exit Sub

        ' Slot rows fit as (height - 1005) \ 600 + 1. Example: a height of 2300 gives 1295 \ 600 =
        ' 2, plus 1, so 3 rows. Anything under 1005 gives 0.
        If fraSlots.Height < 1005 Then
            _maxRowsDisplayable = 0
        Else
            _maxRowsDisplayable = (fraSlots.Height - 1005) \ 600 + 1
        End If

        ' The rebuild is deferred through the timer and happens only while the UeLock tab is
        ' showing.
        If IsReadWriteOpen AndAlso SSTab1.Tab = StabMain.UeLock Then
            StartRebuildTimer(100)
        End If
    End Sub

    ''' <summary>
    ''' Disabling and re-enabling restarts the countdown, so a stream of resize events keeps
    ''' postponing the rebuild until they pause for the full interval.
    ''' </summary>
    Private Sub StartRebuildTimer(ByVal ms As Integer)
        tmrDelayRebuildSlots.Enabled = False 'Never let it occur to rebuild the screen until the user is done with his resizing actions.
        tmrDelayRebuildSlots.Interval = ms 'Give some time for the next form event to stop this timer and reset.
        tmrDelayRebuildSlots.Enabled = True
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        ' The archive interval is saved only if its tab is the one showing at unload. Locks are
        ' released in every case.
        If SSTab1.Tab = StabMain.AutoArchive Then
            SaveAutoArchiveInterval()
        End If

        ReleaseAllLocks()
    End Sub

#End Region


#Region "FraArchive methods"

    Private Sub ShowAutoArchive()
        Try
            ' The stored AAInterval is signed. The textbox gets Abs6 of it, and the checkbox is
            ' ticked only when it is positive. Example: -30 shows 30, unticked.
            Dim autoArchiveInterval As Short = Val(DbKeyUpsert("AAInterval", AAINTERVAL_DEFAULT))
            txtAutoArchive.Text = Abs6(autoArchiveInterval)
            If Val(autoArchiveInterval) > 0 Then chkAutoArchive.Checked = True Else chkAutoArchive.Checked = False

            Dim autoArchiveLast = SettingsHelper.DbGetDate("AALast", lvMinDate)
            ' lvMinDate is the stored value meaning no archive has run yet.
            If autoArchiveLast = lvMinDate() Then
                lblLastArchive.Caption = Never
            Else
                lblLastArchive.Caption = ShowDate(autoArchiveLast, False, False)
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub SaveAutoArchiveInterval()
        Try
            ' Reverses ShowAutoArchive: 0 or non-numeric text becomes the default, and the value
            ' is negated when unchecked, so the text 14 unticked stores -14. The redisplay then
            ' shows what was actually saved.
            Dim autoArchiveInterval As Short = Abs6(Val(txtAutoArchive.Text))
            If autoArchiveInterval = 0 Then autoArchiveInterval = AAINTERVAL_DEFAULT
            If Not chkAutoArchive.Checked Then autoArchiveInterval = -autoArchiveInterval

            SettingsHelper.DbSet("AAInterval", autoArchiveInterval)
            ShowAutoArchive()

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub SetArchiveNowToolTip()
        ' The tooltip uses half the interval, rounded down by integer division. Example: 30 gives
        ' 15 days, and 1 gives 0, which is raised to 1. A negative entry such as -10 gives -5 and
        ' clears the tooltip.
        Dim days = CShort(Val(txtAutoArchive.Text) \ 2)
        If days = 0 Then days = 1
        If days > 0 Then
            cmdArchiveNow.ToolTipText = "Move audit data older than " & days & " days from the main viewer to the archive viewer."
        Else
            cmdArchiveNow.ToolTipText = ""
        End If
    End Sub

#End Region


#Region "fraUelock methods"

    Private Function TempLogsExist() As Boolean
        ' Counts all TempLog rows, not only those of the selected lock.
        Dim numRecs = Utility.GetSqlScalar("SELECT COUNT(*) FROM TempLog")
        Return numRecs > 0
    End Function

    Private Sub AlterMyLooks()
        ' _lockType is tested as bit flags. With bit value 4 set, only the snapshot frame is shown
        ' and the rest of the layout is skipped.
        If (_lockType And 4) <> 0 Then
            fraSnap.Visible = True
            fraUelock.Visible = False
            cmdViewTempLogs.Visible = False
            Exit Sub
        Else
            If TempLogsExist Then
                cmdViewTempLogs.Visible = True
            Else
                cmdViewTempLogs.Visible = False
            End If

            fraUelock.Visible = True
            fraSnap.Visible = False
            ' WLAN times are hidden when bit value 32 is set or the lock is on the local network.
            If (_lockType And 32) <> 0 Then
                fraWLANTimes.Visible = False
            ElseIf (GetNetStateFromSn(_selectedLsn) = NetState.State0_LocalNetwork) Then
                fraWLANTimes.Visible = False
            Else
                fraWLANTimes.Visible = True
            End If

            Dim notNarc = Not IsNarc(_selectedLsn)
            ' The not-arm settings frame also needs bit value 2 clear. The labels that follow
            ' depend only on the IsNarc result.
            fraNotArmSettings.Visible = notNarc AndAlso (_lockType And 2) = 0
            Label25.Visible = notNarc
            Label12.Visible = notNarc
            Label4.Visible = notNarc
            Label2.Visible = notNarc
            Label1.Visible = notNarc
            lblDoorSw.Visible = notNarc
            lblOT.Visible = notNarc
            lblLK.Visible = notNarc
            lblPwrSave.Visible = notNarc
            lblLowBatt.Visible = notNarc
            lblSwitchYN.Visible = notNarc
            lblLatch.Visible = notNarc

            lblDOT.Visible = notNarc
            lblDLK.Visible = notNarc
            lblDPwrSave.Visible = notNarc
            lblDLowBatt.Visible = notNarc
            lblDSwitchYN.Visible = notNarc
            lblDLatch.Visible = notNarc
        End If
    End Sub

    'This function is only called when a user has clicked on a different lock listview item.
    Private Function SetMyLockTypeByte(ByVal [byte] As Byte) As Boolean
        ' SetDefaultLanTimesValues receives the new type before _lockType is overwritten, so
        ' during that call the field still holds the old type.
        Dim isDiffLock As Boolean = False
        ' Tests for equality. Only the same type keeps its LAN times; two zero types count as
        ' the same.
        If _lockType = [byte] Then                   'Switching to the same lock type?
        Else
            isDiffLock = True

            'When switching to a different lock type, correct any lan times to be valid
            SetDefaultLanTimesValues([byte])           'No, SetDefaultLanTimesValues will alter the valid table
        End If

        ' Stored in both cases. The result is True only when the old and new types differ.
        _lockType = [byte]
        Return isDiffLock
    End Function

#End Region


End Class
