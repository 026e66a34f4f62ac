' Manages the access rights that link users and groups to locks and latches, and shows those
' rights in a pair of access and no-access tree views. Operator actions enter through DoAddAccess
' and DoRemoveAccess. These read the first character of the left tree's node key to pick a lock,
' latch, user or group routine. Each routine copies the selection into tables named with a random
' suffix, checks user limits, changes AccessRights and AccessRightsGroup rows, stamps the update
' time of the affected locks and drops the tables in Finally. Removals follow one pattern: rows
' still pending are deleted, and the rest are flagged Deleted = 1, Completed = 0. The Show
' routines rebuild the trees from queries, guarded by bShowAccessIsRunning; SaveTvAppearance and
' RestoreTvAppearance carry expansion and scroll state across rebuilds in module fields.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.MSComctlLib
Imports ZenteBex.LockView.Helpers

Public Module modAccessRights
    ''' <summary>
    ''' Shared update object; RefreshARG calls its UpdateARGTable, so every group-rights refresh
    ''' goes through this one instance.
    ''' </summary>
    Private ReadOnly _lvu As New lvupdate.clsUpdate
    ''' <summary>
    ''' Set by ShowAccessToLatch, ShowAccessToUserGroup and ShowAccessToLock while they fill the
    ''' trees. Each exits at once when it is already True and clears it in Finally, so a second call
    ''' during a fill is ignored.
    ''' </summary>
    Public bShowAccessIsRunning As Boolean
    ''' <summary>
    ''' Keys of expanded first-level nodes that SaveTvAppearance records for each of the three trees
    ''' and RestoreTvAppearance replays; they stay Nothing until the first save.
    ''' </summary>
    Dim colLeftExpand As Collection
    Dim colAccessExpand As Collection
    Dim colNoAccessExpand As Collection
    ''' <summary>
    ''' Top visible node of each tree at save time, assigned back to TopNode so the scroll position
    ''' survives a rebuild.
    ''' </summary>
    Dim tnAccess As TreeNode
    Dim tnNoAccess As TreeNode
    Dim tnLeft As TreeNode
	' fc post phase 3
	Const FcUserLimit As Integer = 12

	' latch config flags
	Const MagicX As String = "X"
	''' <summary>
	''' First character of a tree node key: L marks a lock, X a latch (key
	''' X&lt;num&gt;_&lt;lockname&gt;), U a user and G a group. X is also the LockType value that
	''' GetUserLimitFromLocksTable maps to 6000.
	''' </summary>
	Const MagicL As String = "L"
	Const MagicU As String = "U"
	Const MagicG As String = "G"
    ''' <summary>
    ''' Start value for the last-seen LockSN in the add loops, so the first row always triggers the
    ''' per-lock checks.
    ''' </summary>
    Const Undefined As String = "Undefined"

	' tree check box flags
	Const CheckNone As String = "nocheck"
	''' <summary>
	''' Image keys that GetCheckBoxKey and PlaceRootNodeIntoTree give to tree nodes.
	''' </summary>
	Const CheckGreen As String = "greencheck"
	Const CheckRed As String = "redx"
	Const CheckOrange As String = "orangecheck"

    ''' <summary>
    ''' Moves users out of their group by setting GroupID to 0, the value the rest of the module
    ''' treats as ungrouped. Their access rights are left unchanged, and errors are logged, not
    ''' raised.
    ''' </summary>
    Sub RemoveUsersFromGroup(arr() As Integer)
        Try
            Dim colid As String = MakeCsvFromIntArray(arr)

            Dim sql As String = $"UPDATE UserGroup SET GroupID = 0 WHERE UserID IN({colid})"
            db.ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

	''' <summary>
	''' Puts the users into group gid and makes their latch rights match the group's. If any of the
	''' group's locks would pass its user limit, nothing is written and the operator sees the lock
	''' names instead.
	''' </summary>
	Sub AddUsersToGroup(arr() As Integer, gid As Integer)
		Try
			Dim sql As String = ""
			Dim index As Integer
            Dim sLockOverflows As String
            ' The recordset holds each lock the group has a non-deleted row on; the Using block
            ' disposes it once the overflow names are built.
            Using rsGroupLocks As ADORecordset = GetRsLocksWhereGroupHasAccess(gid)
                sLockOverflows = GetLockNamesOverflowWithAdd(rsGroupLocks, arr)
            End Using

            ' An empty name list means every lock has room for the new users.
            If sLockOverflows <> "" Then
                FormHelper.ModalMsgInfo("These lock(s) would exceed maximum user capacity:" & vbNewLine & sLockOverflows)
                Exit Sub
            End If

			' arrMax is the last index, not the count, and bounds the per-user loop below.
			Dim arrMax As Integer = UBound(arr)
            Dim colid As String = MakeCsvFromIntArray(arr)

            ' Sub1 lists the group's latches and Sub2 every other latch, so the statements below
            ' can treat group latches and other latches differently.
            Dim Sub1 As String = $"SELECT LatchID FROM AccessRightsGroup WHERE GroupID = {gid} AND Deleted = 0"
            Dim Sub2 As String = $"SELECT LatchID FROM Latch WHERE LatchID NOT IN({Sub1})"

            ' First drops every row of these users that is still pending an add, on any latch.
            sql = $"DELETE FROM AccessRights WHERE UserID IN({colid}) AND Completed = 0 AND Deleted = 0"
            db.ExecuteSqlNonQuery(sql)

            'attempt to remove access
            sql = $"DELETE FROM AccessRights WHERE UserID IN({colid}) AND LatchID IN({Sub1}) AND Deleted = 1"
            ' Rows on group latches that were flagged for deletion are removed, so the insert loop
            ' below finds no row there and adds them again as new pending rows.
            db.ExecuteSqlNonQuery(sql)

            'remove access from the others
            sql = $"UPDATE AccessRights SET Completed = 0, Deleted = 1 WHERE UserID IN({colid}) AND LatchID IN({Sub2}) AND Completed = 1"
            ' Completed rights on latches outside the group are kept but flagged Deleted = 1,
            ' Completed = 0, the module's marker for a removal still to be carried out.
            db.ExecuteSqlNonQuery(sql)

            ' The users take the group's DTRID along with its membership.
            Dim dtrid As Integer = GetSqlScalar("SELECT DTRID FROM GroupDef WHERE GroupID = " & gid)
            sql = $"UPDATE UserDef SET DTRID = {dtrid} WHERE UserID IN({colid})"
            db.ExecuteSqlNonQuery(sql)

            'add user to group
            sql = $"UPDATE UserGroup SET GroupID = {gid} WHERE UserID IN({colid})"
            db.ExecuteSqlNonQuery(sql)

			' Every row these users still own is marked Changed.
			sql = $"UPDATE AccessRights SET Changed = 1 WHERE UserID IN({colid})"
			db.ExecuteSqlNonQuery(sql)

			'------------------------
			' update access right tb
			'------------------------
			sql = $"SELECT Count(*) FROM AccessRightsGroup WHERE GroupID = {gid} AND Deleted = 0"
			' Skipped when the group has no non-deleted latch rows; the users then keep only the
			' changes made above.
			If GetSqlScalar(sql) > 0 Then
				Dim uid As String
				Dim newtype As String
                Dim Sub3 As String
                Dim Sub4 As String
                ' mm is used only for RefreshDbLock(0), once per user.
                Dim mm As New lvupdate.clsUpdate

                For index = 0 To arrMax
                    Try
                        ' A user whose PinType cannot be read is treated as EA, which takes the
                        ' group's full latch list.
                        newtype = GetSqlString($"SELECT PinType FROM UserDef WHERE UserID = {arr(index)}")
                    Catch
                        newtype = "EA"
                    End Try

					' uid holds the PinType of the previous user, so Sub3 is rebuilt only when the
					' type changes. A non-EA type keeps only group latches on locks with the
					' matching reader flag; AB keeps locks with Reader_MAG = 1, and an unknown
					' type yields 0 = 1, which matches nothing.
					If newtype <> uid Then
                        If newtype = "EA" Then
                            Sub3 = Sub1
                        Else
                            Sub3 = $"SELECT LatchID FROM AccessRightsGroup as ARG INNER JOIN Locks as L ON L.LockSN = ARG.LockSN WHERE GroupID = {gid} AND Deleted = 0 AND {GetLocksTableFieldNamePerCredType(newtype)} = 1"
                        End If

                        uid = newtype
					End If

					' Sub4 finds the latches the user already has a row for, so only the missing
					' ones are inserted.
					Sub4 = $"SELECT LatchID FROM AccessRights WHERE UserID = {arr(index)} AND LatchID IN({Sub3})"
					sql = $"SELECT LatchID, LockSN FROM Latch WHERE LatchID IN({Sub3}) AND LatchID NOT IN({Sub4})"
					Dim rs As ADORecordset = db.ExecuteQuery(sql)

					Do While rs.EOF = False
                        ' New rows get slot 99999 with Deleted = 0, Completed = 0 and Changed = 1.
                        sql = $"INSERT INTO AccessRights (UserID, LockSN, SlotNum, Deleted, Completed, Changed, LatchID) VALUES({arr(index)}, '{rs.Fields("LockSN").Value}', {99999}, 0, 0, 1, {rs.Fields("LatchID").Value}) "

						db.ExecuteSqlNonQuery(sql)
						rs.MoveNext()
					Loop

                    mm.RefreshDbLock(0)
                    rs.Close()
				Next

                mm = Nothing
			End If

            ' Every lock the users have rows on gets a new update time. The database lock is then
            ' refreshed, and the users' modify stamp records the operator, with any quote in the
            ' name doubled for SQL.
            SetUpdateTimeOfAffectedLockSNs($"SELECT DISTINCT LockSN FROM AccessRights WHERE UserID IN({colid})")
            SqlDb.RefreshDbLock()
            sql = $"UPDATE UserDef SET ModifyDateTime = {SqlDb.TIMEFUNCTION}, ModifyUser = '{Replace(OperatorName, "'", "''")}' WHERE UserID IN({colid})"
            db.ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the IDs with commas for use inside IN(...); {4, 9} gives "4,9", and an empty array
    ''' gives an empty string.
    ''' </summary>
    Function MakeCsvFromIntArray(ByVal arr() As Integer) As String
        Return String.Join(",", arr.Select(Function(i) i.ToString()).ToArray())
    End Function

    ''' <summary>
    ''' Returns the comma-separated names of locks in rs that would pass their user limit if arr
    ''' were added, or an empty string when none would or rs is empty. The recordset is rewound
    ''' before and after the scan, with a progress bar over its rows.
    ''' </summary>
    Private Function GetLockNamesOverflowWithAdd(rs As ADORecordset, arr() As Integer) As String
        Dim lstLockOverflows As New List(Of String)

        With rs
            If .EOF Then Return ""
            .MoveFirst()
            InitPBar(.RecordCount, "Adding group user access to " & .RecordCount & " locks.")

            While .EOF = False
                If LockWillOverflow(.Fields!LockSN.Value, arr) Then
                    lstLockOverflows.Add(.Fields!LockName.Value)
                End If

                SetPBar(-91)
                .MoveNext()
            End While
            ClosePBar()
            .MoveFirst()

            Return String.Join(",", lstLockOverflows)
        End With

    End Function

    ''' <summary>
    ''' Decides whether adding the users in arr would take lock lsn past its limit. It starts from
    ''' the distinct current users plus the full count of arr. Only when that is over the limit does
    ''' it subtract each user in arr who is already on the lock, stopping once the total fits.
    ''' Example with limit 250: 249 users plus 3 new gives 252; if only the first is already there,
    ''' 251 remains and the result is True.
    ''' </summary>
    Private Function LockWillOverflow(lsn As String, arr() As Integer) As Boolean
        Dim index As Short
        ' Here arrMax is the number of users, one more than the upper bound.
        Dim arrMax As Short = UBound(arr) + 1
        Dim sql = $"SELECT DISTINCT UserID FROM AccessRights WHERE LockSN = '{lsn}' and Deleted=0"

        Using rs As ADORecordset = db.ExecuteQuery(sql)
            Dim userQty As Short = rs.RecordCount + arrMax
            Dim userLmt As Short = GetUserLimitFromSN(lsn)

            If userQty > userLmt Then
                ' With no current users the total is only the new users, so nothing can be
                ' subtracted.
                If rs.EOF Then
                    Return True
                Else
                    XLog("Risk overflow in LockWillOverflow.", "", "DEBUG")
                    index = 0
                    Do While index < arrMax And userQty > userLmt
                        ' The filter is cleared before each new one; a non-empty result means that
                        ' user already has a right on the lock.
                        rs.Filter = ""
                        rs.Filter = $"UserID = {arr(index)}"
                        If rs.EOF = False Then userQty -= 1
                        index += 1
                    Loop

                    If userQty > userLmt Then
                        Return True
                    End If
                End If
            End If
        End Using

        Return False
    End Function

	''' <summary>
	''' Maps a PinType to the Locks column that flags the matching reader; AC, FC and FD share
	''' Reader_PRX. Any other value returns "0", which turns the caller's condition into 0 = 1.
	''' </summary>
	Private Function GetLocksTableFieldNamePerCredType(ByVal str As String) As String
		Select Case str
			Case "AC", "FC", "FD"	'PRX
                Return "Reader_PRX"
			Case "AB"	'MAG
                Return "Reader_MAG"
			Case "EB"	'BAR
                Return "Reader_BAR"
			Case "BA"	'XBA
                Return "Reader_XBA"
			Case "EA"	'KBD
                Return "Reader_KBD"
			Case Else
                Return "0"
		End Select
	End Function

	''' <summary>
	''' One row per lock that has at least one non-deleted group row for gid, with the lock's name,
	''' for the overflow check.
	''' </summary>
	Private Function GetRsLocksWhereGroupHasAccess(gid As Integer) As ADORecordset
		Dim sql = $"SELECT DISTINCT L.LockSN, Lockname FROM Locks as L INNER JOIN AccessRightsGroup as ARG ON ARG.LockSN = L.LockSN WHERE GroupID = {gid} AND Deleted = 0"

		Return db.ExecuteQuery(sql)
	End Function

	''' <summary>
	''' Records, for the two access trees and the optional left tree, the top visible node and the
	''' keys of expanded first-level nodes. On Error Resume Next skips any failing step, so a
	''' partial save is possible.
	''' </summary>
	Sub SaveTvAppearance(tvAccess As VB6TreeView, tvNoAccess As VB6TreeView, Optional tvLeft As VB6TreeView = Nothing)
		On Error Resume Next

		tnAccess = tvAccess.TopNode
		colAccessExpand = GetCollExpanded(tvAccess)

		tnNoAccess = tvNoAccess.TopNode
		colNoAccessExpand = GetCollExpanded(tvNoAccess)

		If tvLeft Is Nothing = False Then
			tnLeft = tvLeft.TopNode
			colLeftExpand = GetCollExpanded(tvLeft)
		End If
	End Sub

	''' <summary>
	''' Replays the last SaveTvAppearance onto freshly filled trees: it expands the saved nodes
	''' first, then sets TopNode. Call SaveTvAppearance first; before that the collections are
	''' Nothing and the resulting errors are skipped.
	''' </summary>
	Sub RestoreTvAppearance(tvAccess As VB6TreeView, tvNoAccess As VB6TreeView, Optional tvLeft As VB6TreeView = Nothing)
		On Error Resume Next

		ExpandCollectionNodesInTv(colAccessExpand, tvAccess)
		tvAccess.TopNode = tnAccess

		ExpandCollectionNodesInTv(colNoAccessExpand, tvNoAccess)
		tvNoAccess.TopNode = tnNoAccess

		If tvLeft Is Nothing = False Then
            ExpandCollectionNodesInTv(colLeftExpand, tvLeft)
            tvLeft.TopNode = tnLeft
        End If
    End Sub

	''' <summary>
	''' Walks only the sibling chain that starts at node 1, through Next, so only that level is
	''' captured. Each expanded node is added with its key as both item and collection key.
	''' </summary>
	Private Function GetCollExpanded(ctrl As VB6TreeView) As Collection
		Dim nn As VB6Node
		Dim col As New Collection

        If ctrl.Nodes.Count > 0 Then
            nn = ctrl.Nodes.Item(1)
            Do While nn IsNot Nothing
                If nn.Expanded Then col.Add(nn.Key, nn.Key)
                nn = nn.Next
            Loop
		End If

		Return col
	End Function

	''' <summary>
	''' Expands each node on the same sibling chain whose key is in col, and stops as soon as it has
	''' expanded as many nodes as col holds. An empty tree or collection does nothing.
	''' </summary>
	Private Sub ExpandCollectionNodesInTv(col As Collection, ctrl As VB6TreeView)
		Dim nn As VB6Node
		Dim index As Short = 0

        If ctrl.Nodes.Count > 0 And col.Count > 0 Then
            nn = ctrl.Nodes.Item(1)
            Do While nn IsNot Nothing And (index <> col.Count)
                If CollectionContainsKey(col, nn.Key) Then
                    nn.Expanded = True
                    index += 1
                End If
                nn = nn.Next
            Loop
		End If
    End Sub

    ''' <summary>
    ''' Linear search over the one-based Collection items, so each lookup costs one pass over the
    ''' saved keys.
    ''' </summary>
    Private Function CollectionContainsKey(col As Collection, key As String) As Boolean
        Dim i As Short
        Dim max As Short = col.Count

        For i = 1 To max
            If key = col.Item(i) Then Return True
        Next

        Return False
    End Function

	''' <summary>
	''' Marks the latch inactive and flags its rights for removal, keeping the Latch row.
	''' </summary>
	Private Sub DeactivateLatch(latchId As Integer)
		db.ExecuteSqlNonQuery("UPDATE Latch SET Active = 0 WHERE LatchID = " & latchId)
		DeleteLatchAR(latchId)
	End Sub

	''' <summary>
	''' Removes the Latch row itself, then flags its rights the same way a deactivation does.
	''' </summary>
	Private Sub DeleteLatch(latchId As Integer)
		db.ExecuteSqlNonQuery("DELETE FROM Latch WHERE LatchID = " & latchId)
		DeleteLatchAR(latchId)
	End Sub

	''' <summary>
	''' Removes one user's access to one latch: pending rows are deleted outright and the rest
	''' flagged Deleted = 1, Completed = 0. The same happens to the rows of every group the user
	''' belongs to, so those groups lose the latch too.
	''' </summary>
	Private Sub DeleteUserLatchAR(uid As Integer, latchId As Integer)
		Dim sql As String = $"DELETE FROM AccessRights WHERE LatchID = {latchId} AND UserID = {uid} AND Completed = 0 AND Deleted = 0"
		db.ExecuteSqlNonQuery(sql)

		Dim Sub1 As String = $"SELECT GroupID FROM UserGroup WHERE UserID = {uid}"

		sql = $"DELETE FROM AccessRightsGroup WHERE LatchID = {latchId} AND GroupID IN({Sub1}) AND Completed = 0 AND Deleted = 0"
		db.ExecuteSqlNonQuery(sql)

		sql = $"UPDATE AccessRights SET Deleted = 1, Completed = 0 WHERE LatchID = {latchId} AND UserID = {uid}"
		db.ExecuteSqlNonQuery(sql)

		sql = $"UPDATE AccessRightsGroup SET Deleted = 1, Completed = 0 WHERE LatchID = {latchId} AND GroupID IN({Sub1})"
		db.ExecuteSqlNonQuery(sql)
	End Sub

	''' <summary>
	''' Applies the removal pattern to every right on the latch. Rows still pending (Completed = 0,
	''' Deleted = 0) are deleted, and every remaining row in AccessRights and AccessRightsGroup is
	''' flagged Deleted = 1, Completed = 0. The deletes must run first; otherwise the pending rows
	''' would be flagged instead of removed.
	''' </summary>
	Private Sub DeleteLatchAR(latchId As Integer)
		Dim sql As String = $"DELETE FROM AccessRights WHERE LatchID = {latchId} AND Completed = 0 AND Deleted = 0"
		db.ExecuteSqlNonQuery(sql)

		sql = $"DELETE FROM AccessRightsGroup WHERE LatchID = {latchId} AND Completed = 0 AND Deleted = 0"
		db.ExecuteSqlNonQuery(sql)

		sql = $"UPDATE AccessRights SET Deleted = 1, Completed = 0 WHERE LatchID = {latchId}"
		db.ExecuteSqlNonQuery(sql)

		sql = $"UPDATE AccessRightsGroup SET Deleted = 1, Completed = 0 WHERE LatchID = {latchId}"
		db.ExecuteSqlNonQuery(sql)
    End Sub

	''' <summary>
	''' Switches a latch, found by lock serial and number, off or on. Off goes through
	''' DeactivateLatch and so also flags its rights; on sets only Active = 1 and restores no
	''' rights.
	''' </summary>
	Private Sub AdjustLatchActive(lsn As String, lnum As Short, active As Integer)
		If active = 0 Then
			Dim latchId As Integer = GetLatchID(lsn, lnum)

			DeactivateLatch(latchId)
		Else
			Dim sql As String = $"UPDATE Latch SET Active = 1 WHERE LockSN = '{lsn}' AND LatchNum = {lnum}"

			db.ExecuteSqlNonQuery(sql)
		End If
	End Sub

	''' <summary>
	''' Creates the Latch rows for a newly added lock from its configuration collection and stores
	''' LatchConfig on the lock. Each latch insert has its own Try, so a failing row is logged and
	''' the others are still inserted.
	''' </summary>
	Sub HandleLatchConfigAdd(lsn As String, jc As JColDLL.jCollection)
		Dim sql As String = ""

		Try
			Dim LatchNum As Short
			Dim LatchConfig As Integer
			Dim LatchName As String
			Dim LType As Integer
			Dim Active As Integer

			If jc.qi("LatchFunc").Contains("Multilatch") = True Then
				' Multilatch configurations are stored as OpenMode + 4, so any value of 4 or more
				' means multilatch; OpenMode 0 gives 4. The checks against 3 and 4 elsewhere in
				' the module rest on this.
				LatchConfig = jc.qi("LatchFunc").qi("Multilatch").qi("OpenMode").ii(0) + 4
				For LatchNum = 1 To 32
                    Try
                        ' sst supplies the default name, so latch 7 without an Lname becomes
                        ' "Latch 7".
                        LatchName = jc.qi("LatchFunc").qi("Multilatch").qi("L" & LatchNum).qi("Lname").sst("Latch " & LatchNum)
                        Active = jc.qi("LatchFunc").qi("Multilatch").qi("L" & LatchNum).qi("Active").ii(0)

                        ' Locks for which IsMetro is true use fixed types: latches 1 to 4 get
                        ' LType 6 and the rest get 0, instead of the collection's value.
                        If IsMetro(lsn) Then
                            LType = If(LatchNum > 4, 0, 6)
                        Else
                            LType = jc.qi("LatchFunc").qi("Multilatch").qi("L" & LatchNum).qi("LType").ii(0)
                        End If

                        sql = $"INSERT INTO Latch (LockSN, LatchNum, Ltype, Lname, Active) VALUES('{lsn}', {LatchNum}, {LType}, '{Replace(LatchName, "'", "''")}', {Active})"
                        db.ExecuteSqlNonQuery(sql)
                    Catch ex As Exception
                        LogThisIDE(ex)
                    End Try
				Next
			Else
				' Without Multilatch only two latches exist, and LatchConfig is latch2Mode as it
				' stands.
				LatchConfig = jc.qi("LatchFunc").qi("latch2Mode").ii(0)
                For LatchNum = 1 To 2
                    Try
                        LatchName = jc.qi("LatchFunc").qi($"L{LatchNum}Name").sst("Latch " & LatchNum)
                        ' Latch 1 is always active; latch 2 is active only when LatchConfig is
                        ' above 0.
                        Active = If(LatchNum <> 1 AndAlso LatchConfig <= 0, 0, 1)
                        LType = If(LatchNum = 1, jc.qi("LatchFunc").qi("Latch1").ii(1), jc.qi("LatchFunc").qi("Latch2").ii(0))
                        sql = $"INSERT INTO Latch (LockSN, LatchNum, Ltype, Lname, Active) VALUES('{lsn}', {LatchNum}, {LType}, '{Replace(LatchName, "'", "''")}', {Active})"
                        db.ExecuteSqlNonQuery(sql)
                    Catch ex As Exception
                        LogThisIDE(ex)
                    End Try
                Next
			End If

			sql = $"UPDATE Locks SET LatchConfig = {LatchConfig} WHERE LockSN = '{lsn}'"
			db.ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

	''' <summary>
	''' Moves the Latch rows and rights of lock lsn from the current configuration [is] to the
	''' target toBe. It first adds or removes latches 3 to 32 when the mode crosses the multilatch
	''' boundary, then updates LatchConfig and latch 2. It then applies the name, type and active
	''' changes found by diffing the two LatchFunc sections. The lock's update time is set only if
	''' one of these steps ran.
	''' </summary>
	Sub HandleLatchConfigChange(lsn As String, toBe As JColDLL.jCollection, [is] As JColDLL.jCollection)
		Dim rs As New ADORecordset
		Dim jcDiff As New JColDLL.jCollection

		Try
			Dim sql As String = ""

			Dim tbLatchConfig As Short
			Dim isLatchConfig As Short
            Dim LatchNum As Short
            Dim latchId1 As Integer
            Dim latchId2 As Integer
			Dim changeFlag As Boolean = False

			If toBe.qi("LatchFunc").Contains("Multilatch") = True Then
				tbLatchConfig = toBe.qi("LatchFunc").qi("Multilatch").qi("OpenMode").ii(0) + 4
			Else
				tbLatchConfig = toBe.qi("LatchFunc").qi("Latch2Mode").ii(0)
			End If

			If [is].qi("LatchFunc").Contains("Multilatch") = True Then
				isLatchConfig = [is].qi("LatchFunc").qi("Multilatch").qi("OpenMode").ii(0) + 4
			Else
				isLatchConfig = [is].qi("LatchFunc").qi("Latch2Mode").ii(0)
			End If

			' Moving into multilatch adds bare rows for latches 3 to 32; inserts for rows that
			' already exist fail and are logged one by one.
			If tbLatchConfig > 3 And isLatchConfig < 4 Then '1+1 to multi or disabled. Add unconfig latches
                changeFlag = True

                For LatchNum = 3 To 32
                    Try
                        sql = $"INSERT INTO Latch (LockSN, LatchNum) VALUES('{lsn}', {LatchNum})"
                        db.ExecuteSqlNonQuery(sql)
                    Catch ex As Exception
                        LogThisIDE(ex)
                    End Try
                Next
			ElseIf tbLatchConfig < 4 And isLatchConfig > 3 Then 'multi to 1+1 or disabled. Remove multi latches.
                changeFlag = True

                sql = $"SELECT DISTINCT LatchID FROM Latch WHERE LockSN = '{lsn}' AND LatchNum > 2"

				rs = db.ExecuteQuery(sql)

				Do While rs.EOF = False
					DeleteLatch(rs.Fields("LatchID").Value)
					rs.MoveNext()
				Loop

				rs.Close()
			End If

			If isLatchConfig <> tbLatchConfig Then
                changeFlag = True
                sql = $"UPDATE Locks SET LatchConfig = {tbLatchConfig} WHERE LockSN = '{lsn}'"
                db.ExecuteSqlNonQuery(sql)

				' Config 0 deactivates latch 2 and flags its rights, configs 1 to 3 reactivate it,
				' and multilatch values leave it unchanged.
				If tbLatchConfig = 0 Then
                    AdjustLatchActive(lsn, 2, 0)
                ElseIf tbLatchConfig < 4 Then
					AdjustLatchActive(lsn, 2, 1)
				End If
			End If

			' jcDiff holds only the LatchFunc entries that differ; an empty or missing diff skips
			' the per-latch updates.
			jcDiff = New lvupdate.clsUpdate().jcDiff(toBe.qi("LatchFunc"), [is].qi("LatchFunc"), 3)

			If IsNothing(jcDiff) = False AndAlso VB6SpecialMethods.AutoNew6(jcDiff).Count() > 0 Then
				'this only works for multilatch, the 1+1 should be handled in latch 1 and 2 below
				If tbLatchConfig > 3 Then 'multilatch

					If jcDiff.Contains("Multilatch") = True Then
                        For Each c As JColDLL.jCollection In jcDiff.qi("Multilatch").Nodes()
                            ' Latch diff nodes are named "L" plus the latch number, and Mid
                            ' drops the "L". Example: "L17" gives 17. Other nodes such as
                            ' OpenMode carry no latch number and are skipped.
                            If Not IsNumeric(Mid(c.name, 2)) Then Continue For
                            LatchNum = Mid(c.name, 2)
                            ' An Active change goes through AdjustLatchActive, so switching a
                            ' latch off also flags its rights.
                            If c.Contains("Active") = True Then
                                changeFlag = True
                                AdjustLatchActive(lsn, LatchNum, c.qi("Active").i)
                            End If

                            If c.Contains("LName") = True Then
                                changeFlag = True
                                sql = $"UPDATE Latch SET Lname = '{Replace(c.qi("Lname").st, "'", "''")}' WHERE LatchID = {GetLatchID(lsn, LatchNum)}"
                                db.ExecuteSqlNonQuery(sql)
                            End If
						Next
					End If

				Else 'our 1+1/disabled latch1, latch2
					'now handle 1+1, disabled tb modifications
					latchId1 = GetLatchID(lsn, 1)
					latchId2 = GetLatchID(lsn, 2)

					' For the two-latch layout, a SET list is built for each latch from whichever
					' of type and name changed, so an unchanged latch is not written. A new name
					' and type for latch 1 give SET LType=...,LName='...'.
					Dim sqlList As New List(Of [String])()
					Dim sColList As String = ""

					If jcDiff.Contains("Latch1") = True Then sqlList.Add("LType=" & jcDiff.qi("Latch1").i)
					If jcDiff.Contains("L1Name") = True Then sqlList.Add($"LName='{Replace(jcDiff.qi("L1Name").sst("L1"), "'", "''")}'")

					If sqlList.Count > 0 Then
						changeFlag = True
						sColList = String.Join(",", sqlList.ToArray())
                        sql = $"UPDATE Latch SET {sColList} WHERE LatchID = {latchId1}"
                        db.ExecuteSqlNonQuery(sql)
					End If

					sqlList.Clear()

                    If jcDiff.Contains("Latch2") = True Then sqlList.Add("LType=" & jcDiff.qi("Latch2").i)
					If jcDiff.Contains("L2Name") = True Then sqlList.Add($"LName='{Replace(jcDiff.qi("L2Name").sst("L2"), "'", "''")}'")

					If sqlList.Count > 0 Then
						changeFlag = True

                        sColList = String.Join(",", sqlList.ToArray())
                        sql = $"UPDATE Latch SET {sColList} WHERE LatchID = {latchId2}"
                        db.ExecuteSqlNonQuery(sql)
                    End If

                    ' When the configuration drops from 3 to a lower value, users who hold latch 2
                    ' but not latch 1 lose latch 2 through DeleteUserLatchAR, which also flags
                    ' their groups' rows. Users who hold both latches keep them.
                    If isLatchConfig = 3 And tbLatchConfig < 3 Then
                        changeFlag = True
                        sql = $"SELECT DISTINCT UserID FROM AccessRights WHERE LatchID = {latchId2} AND Deleted = 0 AND UserID NOT IN(SELECT UserID FROM AccessRights WHERE LatchID = {latchId1} AND Deleted = 0)"

                        rs = db.ExecuteQuery(sql)

                        Do While rs.EOF = False
                            DeleteUserLatchAR(rs.Fields("UserID").Value, latchId2)
                            rs.MoveNext()
                        Loop

                        rs.Close()
                    End If
                End If
			End If

			If changeFlag = True Then SetUpdateTime(lsn)

			' The diff collection is cleared with ZAP and released once processing ends.
			VB6SpecialMethods.AutoNew6(jcDiff).ZAP()
			jcDiff = Nothing
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

	''' <summary>
	''' Returns the Index of the first node on the first-level sibling chain whose name starts with
	''' needle, ignoring case. It returns 0 when none match or an error occurs. "ab" matches
	''' "Abbey"; an empty needle matches the first node because both sides become empty.
	''' </summary>
	Function SearchTreeView(tvIn As VB6TreeView, needle As String) As Integer
		Try

			Dim ndeNew As VB6Node
			Dim Length As Integer
			Dim SrchStr As String = ""

			Length = Len(needle)
			SrchStr = UCase(needle)

			If tvIn.Nodes.Count > 0 Then
				ndeNew = tvIn.Nodes.Item(1)
				Do While ndeNew IsNot Nothing
					If SrchStr = UCase(Left(GetNameFromNode(ndeNew), Length)) Then
                        Return ndeNew.Index
					End If
					ndeNew = ndeNew.Next
				Loop
			End If

		Catch ex As Exception
			LogThisIDE(ex)
		End Try

		Return 0
	End Function

    ''' <summary>
    ''' Builds an INSERT of a full AccessRights row or, for any other type value, an UPDATE of the
    ''' row matching lock, user and latch. Every call in this module passes INSERT.
    ''' </summary>
    Private Function GetARRecSetSQL(lsn As String, uid As Integer, slot As Integer, comp As Short, del As Short, chng As Short, latchId As Integer, type As String) As String
        Try
            Dim s As String

            If type = "INSERT" Then
                s = $"INSERT INTO AccessRights (UserID,LockSN,SlotNum,Deleted,Completed,Changed,LatchID) Values({uid},'{lsn}',{slot},{del},{comp},{chng},{latchId})"
            Else
                s = $"UPDATE AccessRights SET UserID = {uid}, LockSN = '{lsn}', SlotNum = {slot}, Deleted = {del}, Completed = {comp}, Changed = {chng}, LatchID = {latchId} WHERE LockSN = '{lsn}' AND UserID = {uid} AND LatchID = {latchId}"
            End If

            Return s
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Creates table `table` and fills it with one row per selected latch, or one per active latch
    ''' of each selected lock, holding LockSN, a PinType string and AcceptFCU (1 when IsMetro is
    ''' true). Returns True if the table exists at the end; on error it drops the table and returns
    ''' False. The progress bar is closed in every case.
    ''' </summary>
    Private Function CreateSelectedLatchTable(ctrl As cTvMultiSel, table As String) As Boolean
        Dim patchFlag As Short
        Dim sql As String

        Try
			If IsAccessDb Then
				sql = $"CREATE TABLE {table} (LatchID LONG, LockSN TEXT(50), PinType TEXT(12), AcceptFCU LONG)"
			Else
				sql = $"CREATE TABLE {table} (LatchID INT, LockSN nvarchar(50), PinType nvarchar(12), AcceptFCU INT)"
			End If

			db.ExecuteSqlNonQuery(sql)

            InitPBar(ctrl.SelCount, "Prep Db for update...")

            For index = 1 To ctrl.SelCount

                SetPBar(index)

                Dim ndeSelected = ctrl.GetSelectedNode(index)

                Dim lsn = GetLsnFromName(GetNameFromNode(ndeSelected))

                patchFlag = If(IsMetro(lsn), 1, 0)

                If NodeIsLatch(ndeSelected) Then
                    'Create SQL to add access by UserID, lsn, latchID
                    sql = $"INSERT INTO {table} (LatchID, LockSN, PinType, AcceptFCU) VALUES({GetLatchIdFromNode(ndeSelected)}, '{lsn}', 'EA', {patchFlag})"
                    db.ExecuteSqlNonQuery(sql)

                ElseIf NodeIsLock(ndeSelected) Then

                    'Create SQL to add access by UserID, lsn, latchID
                    sql = $"INSERT INTO {table} (LatchID, LockSN, PinType, AcceptFCU) SELECT LatchID, LockSN, 'EA', {patchFlag} FROM Latch WHERE LockSN = '{lsn}' AND Active = 1"
                    db.ExecuteSqlNonQuery(sql)
                End If

            Next

            ' PinType ends up as the joined two-letter credential types the lock's readers accept.
            ' The statements run in order, so later ones overwrite or extend earlier ones. A lock
            ' with IsMetro true, Reader_PRX and Reader_XBA goes EA, ACFDFC, ACFDFCBA, then
            ' ACFDFCBAFC. A Reader_BAR lock becomes EB whatever was set before. AddAccessToGroup
            ' orders rows by this value.
            sql = $"UPDATE {table} SET PinType = 'AB' WHERE LockSN IN(SELECT LockSN FROM Locks WHERE Reader_MAG=1)"
            db.ExecuteSqlNonQuery(sql)

            sql = $"UPDATE {table} SET PinType = 'ACFD' WHERE AcceptFCU = 0 AND LockSN IN(SELECT LockSN FROM Locks WHERE Reader_PRX=1)"
            db.ExecuteSqlNonQuery(sql)

            sql = $"UPDATE {table} SET PinType = 'ACFDFC' WHERE AcceptFCU = 1 AND LockSN IN(SELECT LockSN FROM Locks WHERE Reader_PRX=1)"
            db.ExecuteSqlNonQuery(sql)

            sql = $"UPDATE {table} SET PinType = 'EB' WHERE LockSN IN(SELECT LockSN FROM Locks WHERE Reader_BAR=1)"
            db.ExecuteSqlNonQuery(sql)

            sql = $"UPDATE {table} SET PinType = PinType + 'BA' WHERE LockSN IN(SELECT LockSN FROM Locks WHERE Reader_XBA=1)"
            db.ExecuteSqlNonQuery(sql)

            sql = $"UPDATE {table} SET PinType = PinType + 'FC' WHERE AcceptFCU = 1 AND LockSN IN(SELECT LockSN FROM Locks WHERE Reader_PRX=1)"
            db.ExecuteSqlNonQuery(sql)

            Return PatchDb.TableExists(table, db)
        Catch ex As Exception
            LogThisIDE(ex)
            If PatchDb.TableExists(table, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & table)
        Finally
            ClosePBar()
        End Try

        Return False
    End Function

	''' <summary>
	''' Adds AccessRightsGroup rows, with all flags 0, for group gid on each latch matched by subsql
	''' that the group has no row for. subsql must be a LatchID condition, such as "LatchID = 12" or
	''' "LatchID IN(...)", because it filters both Latch and AccessRightsGroup.
	''' </summary>
	Private Sub InsertARGForLTID(gid As Integer, subsql As String)
        Try
            Dim sql = $"SELECT LatchID, LockSN FROM Latch WHERE {subsql} AND LatchID NOT IN (SELECT LatchID FROM AccessRightsGroup WHERE GroupID = {gid} AND {subsql})"
            Dim rs = db.ExecuteQuery(sql)

            While rs.EOF = False
                sql = $"INSERT INTO AccessRightsGroup (GroupID,LatchID,LockSN,Completed,Deleted,Changed) VALUES({gid},{rs.Fields!LatchID.Value},'{rs.Fields("LockSN").Value}',0,0,0)"
                db.ExecuteSqlNonQuery(sql)
                rs.MoveNext()
            End While

            rs.Close()
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

	''' <summary>
	''' Flags the group's rows matching subsql as Deleted = 1; unlike the user-level removals,
	''' pending rows are not deleted and Completed is not reset.
	''' </summary>
	Private Sub DeleteARGForLTID(gid As Integer, subsql As String)
		Dim sql = $"UPDATE AccessRightsGroup SET Deleted = 1 WHERE GroupID = {gid} AND {subsql}"
		db.ExecuteSqlNonQuery(sql)
    End Sub

	''' <summary>
	''' Fills table `table` with UserID and PinType for each selected user and for the members of
	''' each selected group; only group members are filtered by pinTypes. An existing table is
	''' reused as it is. On error the table is dropped and False is returned.
	''' </summary>
	Private Function CreateSelectedCompatUserTable(mseltv As cTvMultiSel, pinTypes As String, table As String) As Boolean
		Try
			Dim sql As String

			If PatchDb.TableExists(table, db) Then Return True

			If IsAccessDb Then
                sql = $"CREATE TABLE {table} (UserID LONG, PinType TEXT(2))"
            Else
				sql = $"CREATE TABLE {table} (UserID INT, PinType nvarchar(2))"
			End If

			db.ExecuteSqlNonQuery(sql)

			Dim ndeSelected As VB6Node
			Dim itemname As String = ""

            InitPBar(mseltv.SelCount(), "Prepare Db for update...")
            Dim mm As New lvupdate.clsUpdate

            For index = 1 To mseltv.SelCount
                SetPBar(index)
                ndeSelected = mseltv.GetSelectedNode(index)
                itemname = GetNameFromNode(ndeSelected)

                ' Any node that is not a group is treated as a user and copied without the PinType
                ' filter.
                If NodeIsGroup(ndeSelected) Then
                    InsertGroupCompatUsersIntoTable(GetGroupIDFromName(itemname), pinTypes, table)
                Else 'Must be a user
                    sql = $"INSERT INTO {table} (UserID, PinType) SELECT UserID, PinType FROM UserDef WHERE UserID = {lvupdate.Controllers.UserController.GetUserIdByName(itemname)}"
                    db.ExecuteSqlNonQuery(sql)
                End If
            Next

            ClosePBar()
            Return PatchDb.TableExists(table, db)
        Catch ex As Exception
            LogThisIDE(ex)
            If PatchDb.TableExists(table, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & table)
        End Try

        Return False
	End Function

    ''' <summary>
    ''' Add compatible users to this new table.
    ''' </summary>
    Private Function CreateGroupCompatUserTable(GID As Integer, PinTypes As String, tableName As String) As Boolean
        Try
            Dim sql As String

			' Returns True at once if the table exists; otherwise it creates the table, fills it
			' through InsertGroupCompatUsersIntoTable and returns whether the table exists. Errors
			' drop the table and return False.
			If PatchDb.TableExists(tableName, db) = True Then Return True

			If IsAccessDb Then
				sql = $"CREATE TABLE {tableName} (UserID LONG, PinType TEXT(2))"
			Else
				sql = $"CREATE TABLE {tableName} (UserID INT, PinType nvarchar(2))"
			End If

			db.ExecuteSqlNonQuery(sql)
            InsertGroupCompatUsersIntoTable(GID, PinTypes, tableName)
            Return PatchDb.TableExists(tableName, db)
        Catch ex As Exception
            LogThisIDE(ex)
            If PatchDb.TableExists(tableName, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableName)
            Return False
        End Try
	End Function

	''' <summary>
	''' Copies the members of gid with their PinType; a non-empty pinTypes such as "ACFD" limits
	''' them to PinType IN('AC','FD').
	''' </summary>
	Private Sub InsertGroupCompatUsersIntoTable(gid As Integer, pinTypes As String, table As String)
		Dim sql As String

        If pinTypes = "" Then
            sql = $"INSERT INTO {table} (UserID, PinType) SELECT UG.UserID, PinType FROM UserGroup as UG, UserDef as UD WHERE GroupID = {gid} AND UG.UserID = UD.UserID"
        Else 'filtered
            sql = $"INSERT INTO {table} (UserID, PinType) SELECT UG.UserID, PinType FROM UserGroup as UG, UserDef as UD WHERE UG.UserID = UD.UserID AND GroupID = {gid} AND PinType IN({MakeQuotedPinTypeCSV(pinTypes)})"
        End If

        db.ExecuteSqlNonQuery(sql)
	End Sub

	''' <summary>
	''' Splits a string of two-letter codes into a quoted CSV; "ACFD" gives 'AC','FD'. The loop runs
	''' while index is below the length, so an odd trailing letter is dropped ("ACF" gives 'AC'),
	''' and a string of length 0 or 1 gives an empty result.
	''' </summary>
	Private Function MakeQuotedPinTypeCSV(types As String) As String
		Dim index As Short = 1
		Dim max As Short = Len(types)
		Dim csv As String = ""

        Do While index < max
            If index = 1 Then
                csv = $"'{Mid(types, 1, 2)}'"
            Else
                csv &= $",'{Mid(types, index, 2)}'"
            End If
            index += 2
        Loop

        Return csv
	End Function

	''' <summary>
	''' Tells the operator which locks were skipped for capacity. Over 10 locks it shows only the
	''' count, for exactly one it shows the name, and for 2 to 10 it shows a list with one name per
	''' line. An empty list shows nothing.
	''' </summary>
	Private Sub ReportLockOverflows(lstLockOverflows As List(Of String))
		Dim lockCount As Long = lstLockOverflows.Count()

        Try
            If lockCount > 10 Then
                FormHelper.ModalMsgError($"{lockCount} locks were not allowed new user access to avoid exceeding user limits.")
            ElseIf lockCount = 1 Then
                FormHelper.ModalMsgError($"Lock {lstLockOverflows(0)} was not allowed new user access to avoid exceeding user limits.")
            ElseIf lockCount > 1 Then
                Dim lstLocks As String = ""

                For Each lock As String In lstLockOverflows
                    If lstLocks = "" Then
                        lstLocks = lock
                    Else
                        lstLocks &= vbNewLine & lock
                    End If
                Next

                FormHelper.ModalMsgError($"The following {lockCount} locks were not allowed new user access to avoid exceeding user limits: {vbNewLine}{lstLocks}")
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
	End Sub

    ''' <summary>
    ''' Stamps the update time of every distinct lock listed in a latch table.
    ''' </summary>
    Private Sub SetUpdateTimeFromTableNameLT(table As String)
        SetUpdateTimeOfAffectedLockSNs($"SELECT DISTINCT LockSN FROM {table}")
    End Sub

    ''' <summary>
    ''' Counts the distinct FC users that hold a non-deleted right on the lock.
    ''' </summary>
    Private Function GetFcUserQtyInLock(lsn As String) As Integer
        Return GetSqlScalar($"SELECT COUNT(*) FROM (SELECT DISTINCT UD.UserID FROM UserDef as UD, AccessRights as AR WHERE LockSN = '{lsn}' AND PinType = 'FC' AND AR.Deleted = 0 AND AR.UserID = UD.UserID) as FCUsers")
    End Function

	''' <summary>
	''' Only FC users are checked, and only when metro locks exist. There is room while fewer than
	''' FcUserLimit (12) FC users are on the lock, so the 12th is accepted and the 13th refused.
	''' </summary>
	Private Function RoomForFcUser(lsn As String, uid As Integer) As Boolean
		If MetroLocksExist = True AndAlso GetSqlScalar($"SELECT Count(*) FROM UserDef WHERE UserID = {uid} AND PinType ='FC'") > 0 Then
			Return GetFcUserQtyInLock(lsn) < FcUserLimit
		End If

		Return True

	End Function

	''' <summary>
	''' Gives user uid access to the selected locks and latches. Pending removals become completed
	''' rights again. Every selected latch the user has no row for then gets one, lock by lock,
	''' using the user's lowest slot on that lock. Locks without room are collected and reported,
	''' and the latch table is always dropped.
	''' </summary>
	Private Sub AddAccessToUser(mseltv As cTvMultiSel, uid As Integer)
		Dim sql As String = ""
		Dim rs As ADORecordset
		Dim newSlot As Integer = 99999
		Dim lsn As String = Undefined
		Dim listOverflowLocks As New List(Of String)
		Dim writeFlag As Boolean
		Dim tableName As String = "SelectedLatch" & GetRandom(6)

		Try

			If CreateSelectedLatchTable(mseltv, tableName) = True Then
				'gets us rid of any carts where would be purged for time expiration
				sql = "SELECT COUNT(*) FROM " & tableName

                XLog("AA2U " & uid & " to " & GetSqlScalar(sql) & " latches", "", "DEBUG")

				' Rows flagged for removal are restored to Completed = 1, Deleted = 0 rather than
				' re-inserted; the NOT IN query below then skips them.
				sql = $"UPDATE AccessRights SET Completed = 1, Deleted = 0 WHERE Deleted = 1 AND UserID = {uid} AND LatchID IN(SELECT LatchID FROM {tableName})"
				db.ExecuteSqlNonQuery(sql)

				sql = $"SELECT LatchID, LockSN FROM {tableName} WHERE LatchID NOT IN (SELECT LatchID FROM AccessRights WHERE UserID = {uid})"
				rs = db.ExecuteQuery(sql)

				InitPBar(rs.RecordCount, "")

				Do While rs.EOF = False
					SetPBar(-91)
					' The capacity checks and slot lookup run whenever LockSN differs from the
					' previous row, and their result applies to the following rows of the same
					' lock.
					If lsn <> rs.Fields!LockSN.Value Then
                        lsn = rs.Fields!LockSN.Value

                        If RoomForFcUser(lsn, uid) AndAlso LockHasCapacity(lsn, uid) Then
                            writeFlag = True
                            newSlot = GetUserSlot(lsn, uid)
                        Else
                            writeFlag = False
                        End If
                    End If

                    If writeFlag = True Then
                        'create sql to add a user
                        sql = GetARRecSetSQL(lsn, uid, newSlot, 0, 0, 0, rs.Fields!LatchID.Value, "INSERT")

                        db.ExecuteSqlNonQuery(sql)
                        rs.MoveNext()
                    Else
                        ' For a full lock the name is recorded once, and all following rows of
                        ' that lock are skipped; this skip also advances the outer loop.
                        listOverflowLocks.Add(GetLockName(lsn, True))

                        While rs.EOF = False AndAlso rs.Fields!LockSN.Value = lsn
                            rs.MoveNext()
                        End While

                    End If
                Loop

                ClosePBar()
                rs.Close()

                SetUpdateTimeFromTableNameLT(tableName)
                ReportLockOverflows(listOverflowLocks)
            End If

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            If PatchDb.TableExists(tableName, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableName)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the user's access to the selected latches with the usual pattern: pending adds are
    ''' deleted and the rest flagged Deleted = 1, Completed = 0. The affected locks get a new update
    ''' time, and the latch table is dropped in Finally.
    ''' </summary>
    Sub RemoveAccessFromUser(mseltv As cTvMultiSel, username As String)
        Dim uid = GetUserIdFromName(username)
        Dim sql As String = ""
        Dim tableName As String = "SelectedLatch" & GetRandom(6)

        Try
            If CreateSelectedLatchTable(mseltv, tableName) Then
                sql = $"DELETE FROM AccessRights WHERE Completed = 0 AND Deleted = 0 AND UserID = {uid} AND LatchID IN(SELECT LatchID FROM {tableName})"
                db.ExecuteSqlNonQuery(sql)

                sql = $"UPDATE AccessRights SET Deleted = 1, Completed = 0 WHERE UserID = {uid} AND LatchID IN(SELECT LatchID FROM {tableName})"
                db.ExecuteSqlNonQuery(sql)

                SetUpdateTimeFromTableNameLT(tableName)
            End If

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            If PatchDb.TableExists(tableName, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableName)
        End Try
    End Sub

    ''' <summary>
    ''' Adds group rows for those latches of one lock in the table that the group has no row for
    ''' yet.
    ''' </summary>
    Private Sub InsertARGForTableLTID(gid As Integer, table As String, lsn As String)
        Dim sql As String = ""
        Dim rs As ADORecordset

        Try
            ' the subquery removes latches made redundant of an earlier update to the ARG table
            sql = $"SELECT LatchID FROM {table} WHERE LatchID NOT IN(SELECT LatchID FROM AccessRightsGroup WHERE GroupID = {gid} AND LockSN = '{lsn}') AND LockSN = '{lsn}'"
            rs = db.ExecuteQuery(sql)

            Do While rs.EOF = False
                sql = $"INSERT INTO AccessRightsGroup (GroupID,LatchID,LockSN,Completed,Deleted,Changed)VALUES({gid},{rs.Fields("LatchID").Value},'{lsn}',0,0,0)"
                db.ExecuteSqlNonQuery(sql)
                rs.MoveNext()
            Loop

            rs.Close()
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

	''' <summary>
	''' Gives group groupName access to the selected locks and latches while holding the database
	''' lock. Each lock is checked against the group members whose PinType it accepts. If they fit,
	''' group rows are added, pending removals are restored, and each selected latch gets a row for
	''' each such member who lacks one. Afterwards slots are aligned, the group table is refreshed
	''' and overflows are reported.
	''' </summary>
	Private Sub AddAccessToGroup(mseltv As cTvMultiSel, groupName As String)
		Dim gid As Integer = GetGroupIDFromName(groupName)
		Dim sql As String = ""
		Dim lsn As String = Undefined
		Dim pintypes As String = ""
		Dim listOverflowLocks As New List(Of String)
		Dim writeFlag As Boolean
		Dim tableGroupCompat As String = "GroupCompat" & GetRandom(6)
		Dim tableNameSLT As String = "SelectedLatch" & GetRandom(6)

		Try
			If CreateSelectedLatchTable(mseltv, tableNameSLT) AndAlso CreateGroupCompatUserTable(gid, "", tableGroupCompat) Then
				' Rows are ordered by PinType and LockSN. All latches of one lock share a PinType,
				' so each lock's rows are contiguous and the per-lock block below runs once per
				' lock.
				sql = $"SELECT * FROM {tableNameSLT} ORDER BY PinType, LockSN"

                Using rsLocksSelected As ADORecordset = db.ExecuteQuery(sql)
                    If SqlDb.GetDbLock("", True) = True Then
                        Dim mu As New lvupdate.clsUpdate
                        Dim rs As New ADORecordset

                        InitPBar(rsLocksSelected.RecordCount, "Update in progress...")

                        Do While rsLocksSelected.EOF = False
                            SetPBar(-91)
                            If lsn <> rsLocksSelected.Fields!LockSN.Value Then 'make sure we do all the necessary work once per lock.

                                lsn = rsLocksSelected.Fields!LockSN.Value
                                ' pintypes is the lock's accepted credential types as a quoted
                                ' CSV; it drives both the capacity count and the choice of members
                                ' who get rows.
                                pintypes = MakeQuotedPinTypeCSV(lvupdate.modUpdate.GetCredTypesByLsn(lsn))

                                If LockHasCapacity(lsn, tableGroupCompat, pintypes) Then
                                    writeFlag = True

                                    InsertARGForTableLTID(gid, tableNameSLT, lsn)

                                    sql = $"UPDATE AccessRights SET Completed = 1, Deleted = 0 WHERE Deleted = 1 AND UserID IN(SELECT UserID FROM {tableGroupCompat}) AND LatchID IN(SELECT LatchID FROM {tableNameSLT} WHERE LockSN = '{lsn}')"
                                    db.ExecuteSqlNonQuery(sql)
                                Else
                                    writeFlag = False
                                    listOverflowLocks.Add(GetLockName(lsn, True))
                                End If
                            End If
                            If writeFlag = True Then

                                ' Members whose PinType fits and who have no row on this latch get
                                ' a row with slot 99999; SyncUserSlots later lowers it to any
                                ' smaller slot the user has on the same lock.
                                sql = $"SELECT * FROM {tableGroupCompat} WHERE Pintype IN({pintypes}) AND UserID NOT IN(SELECT UserID FROM AccessRights WHERE LatchID = {rsLocksSelected.Fields!LatchID.Value})"
                                rs = db.ExecuteQuery(sql)

                                Do While rs.EOF = False

                                    Try
                                        sql = GetARRecSetSQL(lsn, rs.Fields!UserID.Value, 99999, 0, 0, 0, rsLocksSelected.Fields!LatchID.Value, "INSERT")
                                        db.ExecuteSqlNonQuery(sql)
                                    Catch ex As Exception
                                        ' A failed insert, such as a duplicate user and latch
                                        ' pair, is logged and the loop moves on.
                                        XLog("Note: Attempted to INSERT duplicate UserID:LatchID to AR in AddAccessToGroup " & rs.Fields!UserID.Value & ":" & rsLocksSelected.Fields!LatchID.Value, "", "DEBUG")
                                    End Try

                                    rs.MoveNext()
                                Loop

                                rs.Close()

                                rsLocksSelected.MoveNext()
                            Else

                                While rsLocksSelected.EOF = False AndAlso rsLocksSelected.Fields!LockSN.Value = lsn
                                    rsLocksSelected.MoveNext()
                                End While
                            End If

                            ' Called once per pass, as in the module's other long update loops.
                            mu.RefreshDbLock(0)
                        Loop

                        mu = Nothing
                        ClosePBar()
                        If rs.State = 1 Then rs.Close()
                        SyncUserSlots()
                        RefreshARG(gid)
                        ReportLockOverflows(listOverflowLocks)
                        SetUpdateTimeFromTableNameLT(tableNameSLT)
                    End If
                End Using
			End If
		Catch ex As Exception
			FormHelper.ModalMsgError(ex)
        Finally
            ' DropDbLock and the table drops run even when GetDbLock failed or was never reached.
            SqlDb.DropDbLock("")
            If PatchDb.TableExists(tableNameSLT, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableNameSLT)
            If PatchDb.TableExists(tableGroupCompat, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableGroupCompat)
        End Try
	End Sub

    ''' <summary>
    ''' For each user and lock whose rows carry different SlotNum values, sets every row to the
    ''' smallest one. A user with slots 3 and 99999 on a lock ends with 3 on both, and the number of
    ''' fixes is logged.
    ''' </summary>
    Sub SyncUserSlots()
        Dim sql As String = ""
        Dim rs As ADORecordset
        Dim counter As Integer = 0

        Try
            sql = "SELECT UserID, LockSN, MIN(SlotNum) as NewSlot, MAX(SlotNum) FROM AccessRights GROUP BY UserID, LockSN HAVING MIN(SlotNum) < MAX(SlotNum)"

            rs = db.ExecuteQuery(sql)
            InitPBar(rs.RecordCount, "Sync User slots...")

            Do While rs.EOF = False
                SetPBar(-91)
                sql = $"UPDATE AccessRights SET SlotNum = {rs.Fields!NewSlot.Value} WHERE UserID = {rs.Fields!UserID.Value} AND LockSN = '{rs.Fields!LockSN.Value}'"
                db.ExecuteSqlNonQuery(sql)
                counter += 1
                rs.MoveNext()
            Loop

            ClosePBar()
            rs.Close()
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            If counter > 0 Then XLog("Note: Fixed " & CStr(counter) & " slots in SyncUserSlots", "", "DEBUG")
        End Try
    End Sub

	''' <summary>
	''' Flags the group's rows for every latch in the table as Deleted = 1.
	''' </summary>
	Private Sub DeleteARGForTableLTID(gid As Integer, table As String)
		Dim sql As String = ""
		Dim Sub1 As String = $"SELECT LatchID FROM {table}"

		sql = $"UPDATE AccessRightsGroup SET Deleted = 1 WHERE GroupID = {gid} AND LatchID IN({Sub1})"
		db.ExecuteSqlNonQuery(sql)
	End Sub

	''' <summary>
	''' Removes the group and all of its current members from the selected latches while holding the
	''' database lock. Members' pending rows are deleted and the rest flagged, and the group rows
	''' are flagged. The group table is then refreshed and the update times of the affected locks
	''' are set.
	''' </summary>
	Sub RemoveAccessFromGroup(mseltv As cTvMultiSel, groupName As String)
		Dim gid As Integer = GetGroupIDFromName(groupName)
		Dim sql As String = ""
		Dim Sub1 As String
		Dim Sub2 As String
		Dim tableUserCompat As String = "UserCompat" & GetRandom(6)
		Dim tableSelectedLatch As String = "SelectedLatch" & GetRandom(6)

        Try

            If CreateSelectedLatchTable(mseltv, tableSelectedLatch) Then
                If CreateGroupCompatUserTable(gid, "", tableUserCompat) Then
                    If SqlDb.GetDbLock("", True) = True Then

                        Sub1 = "SELECT LatchID FROM " & tableSelectedLatch
                        Sub2 = "SELECT UserID FROM " & tableUserCompat

                        sql = $"DELETE FROM AccessRights WHERE Completed = 0 AND Deleted = 0 AND UserID IN({Sub2}) AND LatchID IN({Sub1})"
                        db.ExecuteSqlNonQuery(sql)

                        sql = $"UPDATE AccessRights SET Deleted = 1, Completed=0 WHERE UserID IN({Sub2}) AND LatchID IN({Sub1})"
                        db.ExecuteSqlNonQuery(sql)

                        DeleteARGForTableLTID(gid, tableSelectedLatch)
                        RefreshARG(gid)
                        SetUpdateTimeFromTableNameLT(tableSelectedLatch)
                    End If
                End If
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            SqlDb.DropDbLock("")
            If PatchDb.TableExists(tableSelectedLatch, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableSelectedLatch)
            If PatchDb.TableExists(tableUserCompat, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableUserCompat)
        End Try
    End Sub

	''' <summary>
	''' Errors from the update are logged, so a failed refresh does not stop the caller.
	''' </summary>
	Sub RefreshARG(gid As Integer)
        Try
            _lvu.UpdateARGTable(gid)
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
	End Sub

	''' <summary>
	''' Returns the user's lowest slot on the lock, or 99999 if the query throws.
	''' </summary>
	Private Function GetUserSlot(lsn As String, uid As Integer) As Integer
		Dim sql As String

		Try

            sql = $"SELECT MIN(SlotNum) FROM AccessRights WHERE LockSN = '{lsn}' AND UserID = {uid}"

            Return GetSqlScalar(sql)
        Catch ex As Exception
        End Try

        Return 99999
    End Function

    ''' <summary>
    ''' True when the number of other users with a non-deleted right on the lock is below its limit;
    ''' with limit 250, 249 others pass and 250 fail. The user itself is excluded, so a user already
    ''' on the lock is never refused. Access SQL has no COUNT(DISTINCT), hence the nested query.
    ''' </summary>
    Private Function LockHasCapacity(lsn As String, uid As Integer) As Boolean
        Dim sql As String

        If IsAccessDb Then
            sql = "SELECT COUNT(*) FROM (SELECT DISTINCT UserID from AccessRights WHERE UserID <> " & uid & " AND Deleted = 0 AND LockSN = '" & lsn & "')"
        Else
            sql = "SELECT COUNT(DISTINCT UserID) from AccessRights WHERE UserID <> " & uid & " AND Deleted = 0 AND LockSN = '" & lsn & "'"
        End If

        Return GetSqlScalar(sql) < GetUserLimitFromSN(lsn)
	End Function

	''' <summary>
	''' Locks whose serial carries a listed product id take that product's MaxUsers; all others use
	''' the LockType column.
	''' </summary>
	Function GetUserLimitFromSN(lsn As String) As Short

		If IsSsn(lsn) Then
			Return GetUserLimitFromSmartSN(lsn)
		Else
			Return GetUserLimitFromLocksTable(lsn)
		End If

	End Function

	''' <summary>
	''' Reads two characters starting at length minus FcUserLimit (12). A 16-character serial is
	''' read at zero-based index 4, the pair that GetWhereCompatFilter reads with MID(LockSN, 5, 2).
	''' Serials shorter than 12 characters return False.
	''' </summary>
	Private Function IsSsn(lsn As String) As Boolean
        Dim len As Integer = lsn.Length
        If len >= FcUserLimit Then Return IxlaLix.Helper.ProductHelper.LockProducts.Exists(Function(e) e.Ssn = lsn.Substring(len - FcUserLimit, 2))

		Return False
	End Function

    ''' <summary>
    ''' An id missing from the product list gives 6000.
    ''' </summary>
    Private Function GetUserLimitFromSmartSN(lsn As String) As Short
        Dim ssnId As String = GetSsnIdFromLsn(lsn)
        Dim mode = IxlaLix.Helper.ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = ssnId)

        If mode Is Nothing Then Return 6000

        Return mode.MaxUsers
    End Function

    ''' <summary>
    ''' Maps LockType to a limit: a missing lock or X gives 6000, A 5000, S 999, B 250 and any other
    ''' value 3000. A failing query also gives 6000.
    ''' </summary>
    Private Function GetUserLimitFromLocksTable(lsn As String) As Short
        Try
            Dim sql As String = $"SELECT LockType From Locks WHERE LockSN ='{lsn}'"

            Using rs As ADORecordset = db.ExecuteQuery(sql)
                If rs.EOF OrElse rs.Fields!LockType.Value = MagicX Then Return 6000
                If rs.Fields!LockType.Value = "A" Then Return 5000
                If rs.Fields!LockType.Value = "S" Then Return 999
                If rs.Fields!LockType.Value = "B" Then Return 250

                Return 3000
            End Using
        Catch ex As Exception
            LogThisIDE(ex)
            Return 6000
        End Try
	End Function

    ''' <summary>
    ''' Checks that the current distinct users plus the table's users not yet on the lock fit the
    ''' limit, equality allowed; with limit 250, 240 current and 10 new pass. Table rows are counted
    ''' one per row, so a user listed twice counts twice. When given, pintypes counts only table
    ''' rows with those PinTypes.
    ''' </summary>
    Private Function LockHasCapacity(lsn As String, table As String, Optional pintypes As String = "") As Boolean
        Dim sql As String

        If IsAccessDb Then
			sql = "SELECT COUNT(*) FROM (SELECT DISTINCT UserID FROM AccessRights WHERE LockSN = '" & lsn & "' AND Deleted = 0)"
		Else
			sql = "SELECT COUNT(DISTINCT UserID) FROM AccessRights WHERE LockSN = '" & lsn & "' AND Deleted = 0"
		End If

        Dim userCount As Short = GetSqlScalar(sql)

        If pintypes = "" Then
            sql = $"SELECT COUNT(UserID) FROM {table} WHERE UserID NOT IN(SELECT DISTINCT UserID FROM AccessRights WHERE LockSN = '{lsn}' AND Deleted = 0)"
        Else
            sql = $"SELECT COUNT(UserID) FROM {table} WHERE Pintype IN({pintypes}) AND UserID NOT IN(SELECT DISTINCT UserID FROM AccessRights WHERE LockSN = '{lsn}' AND Deleted = 0)"
        End If

        Dim groupCount As Short = GetSqlScalar(sql)

        Return ((userCount + groupCount) <= GetUserLimitFromSN(lsn))
    End Function

    ''' <summary>
    ''' When metro locks exist, the FC users in the table plus the lock's current FC users must not
    ''' exceed FcUserLimit: 10 on the lock plus 2 new passes, plus 3 fails. A table user who is
    ''' already on the lock is counted in both terms.
    ''' </summary>
    Private Function RoomForFCUsers(lsn As String, table As String) As Boolean
		If MetroLocksExist = True Then
			Dim fcCount = GetSqlScalar($"SELECT Count(*) FROM {table} WHERE PinType ='FC'")

            Return fcCount = 0 OrElse GetFcUserQtyInLock(lsn) + fcCount <= FcUserLimit
		End If

		Return True
	End Function

    ''' <summary>
    ''' Grants access on one latch (LTID &gt; 0) or on every active latch of the lock to the
    ''' selected users and to the compatible members of the selected groups. The FC and capacity
    ''' checks run before the database lock for lsn is taken; if they fail, nothing is written.
    ''' Finally drops the lock and the user table, also when the lock was never taken.
    ''' </summary>
    Private Sub AddAccessToLockLatch(mseltv As cTvMultiSel, lockname As String, Optional LTID As Integer = 0)
        Dim sql As String = ""
        Dim lsn As String = GetLsnFromName(lockname)
        Dim listOverflowLocks As New List(Of String)
        Dim listGid As New List(Of Integer)
        Dim tableUserCompat As String = "UserCompat" & GetRandom(6)
        Dim sSubLTID As String
        Dim sSubLTLSN As String
        Dim sSubUserCompat As String

        Try

            ' Members of the selected groups are kept only when the lock accepts their PinType.
            If CreateSelectedCompatUserTable(mseltv, GetCompatCredTypes(lsn), tableUserCompat) Then

                If RoomForFCUsers(lsn, tableUserCompat) AndAlso LockHasCapacity(lsn, tableUserCompat) Then
                    If SqlDb.GetDbLock(lsn, True) = True Then
                        sSubLTLSN = $"SELECT LatchID FROM Latch WHERE Active = 1 AND LockSN = '{lsn}'"
                        If LTID > 0 Then
                            sSubLTID = "LatchID = " & LTID
                        Else
                            sSubLTID = $"LatchID IN({sSubLTLSN})"
                        End If

                        FillGroupIDList(mseltv, listGid)
                        sSubUserCompat = $"SELECT UserID FROM {tableUserCompat}"

                        'get rid of carts that would be purged because of time expiration
                        sql = $"UPDATE AccessRights SET Completed = 1, Deleted = 0 WHERE Deleted = 1 AND UserID IN({sSubUserCompat}) AND {sSubLTID}"
                        db.ExecuteSqlNonQuery(sql)

                        ' The left join gives each selected user their lowest slot on any latch of
                        ' this lock, or NULL when they have none. NULL becomes 99999 below, so
                        ' each user gets one slot for all latches of a lock.
                        sql = $"SELECT TMP.UserID, MySlot FROM {tableUserCompat} as TMP LEFT OUTER JOIN (SELECT UserID, MIN(SlotNum) as MySlot FROM AccessRights WHERE LatchID IN(SELECT LatchID From Latch WHERE LockSN = '{lsn}') GROUP BY UserID) AS AR ON TMP.UserID = AR.UserID"

                        Dim rsSlots = db.ExecuteQuery(sql)
                        Dim rsLatches As ADORecordset
                        Dim slot As Integer

                        InitPBar(rsSlots.RecordCount, "Perform update...")
                        Dim mm As New lvupdate.clsUpdate

                        Do While rsSlots.EOF = False
                            SetPBar(-91)

                            'Need to search for LatchID that are not already in the users AR table.
                            sql = $"SELECT LatchID From Latch WHERE {sSubLTID} AND LatchID NOT IN (SELECT LatchID FROM AccessRights WHERE {sSubLTID} AND UserID = {rsSlots.Fields!UserID.Value})"
                            ' Only latches matched by the LTID condition that the user has no row
                            ' for are inserted, all with the same slot.
                            rsLatches = db.ExecuteQuery(sql)

                            If IsNull(rsSlots.Fields!MySlot.Value) Then
                                slot = 99999
                            Else
                                slot = rsSlots.Fields!MySlot.Value
                            End If

                            Do While rsLatches.EOF = False
                                sql = GetARRecSetSQL(lsn, rsSlots.Fields!UserID.Value, slot, 0, 0, 0, rsLatches.Fields!LatchID.Value, "INSERT")

                                db.ExecuteSqlNonQuery(sql)
                                rsLatches.MoveNext()
                            Loop

                            rsLatches.Close()
                            rsSlots.MoveNext()
                            mm.RefreshDbLock(0)
                        Loop
                        mm = Nothing
                        ClosePBar()
                        rsSlots.Close()

                        InitPBar(listGid.Count, "Update Group data...")
                        For Each gid As Integer In listGid
                            SetPBar(-91)

                            ' Each selected group also gets group rows on the same latches, and
                            ' then its group table is refreshed.
                            InsertARGForLTID(gid, sSubLTID)
                            RefreshARG(gid)
                        Next
                        ClosePBar()

                        SetUpdateTime(lsn)
                    End If
                Else
                    FormHelper.ModalMsgError("Lock would exceed user limit.")
                End If
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            SqlDb.DropDbLock(lsn)
            If PatchDb.TableExists(tableUserCompat, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableUserCompat)
        End Try
    End Sub

	''' <summary>
	''' Appends the group ID of each selected group node; user nodes are ignored.
	''' </summary>
	Private Sub FillGroupIDList(selected As cTvMultiSel, groups As List(Of Integer))
        For index = 1 To selected.SelCount
            Dim node = selected.GetSelectedNode(index)
            If NodeIsGroup(node) Then groups.Add(GetGroupIDFromName(GetNameFromNode(node)))
        Next
	End Sub

	''' <summary>
	''' Removes the selected users, and the members of the selected groups, from one latch or from
	''' every latch of the lock, active or not; users are not filtered by credential type here.
	''' Pending rows are deleted and the rest flagged. The selected groups' rows are then flagged
	''' and refreshed, all while holding the database lock for lsn.
	''' </summary>
	Sub RemoveAccessFromLockLatch(mseltv As cTvMultiSel, lockname As String, Optional LTID As Integer = 0)
		Dim listGid As New List(Of Integer)
		Dim sql As String = ""
		Dim Sub1 As String
		Dim Sub2 As String
		Dim Sub4 As String
		Dim lsn As String = GetLsnFromName(lockname)
		Dim tableUserCompat As String = "UserCompat" & GetRandom(6)

        Try
            If CreateSelectedCompatUserTable(mseltv, "", tableUserCompat) Then
                If SqlDb.GetDbLock(lsn, True) = True Then

                    Sub1 = $"SELECT LatchID FROM Latch WHERE LockSN = '{lsn}'"
                    If LTID > 0 Then
                        Sub2 = "LatchID = " & LTID
                    Else
                        Sub2 = "LatchID IN(" & Sub1 & ")"
                    End If

                    FillGroupIDList(mseltv, listGid)
                    Sub4 = $"SELECT UserID FROM {tableUserCompat}"

                    sql = $"DELETE FROM AccessRights WHERE Completed = 0 AND Deleted = 0 AND UserID IN({Sub4}) AND {Sub2}"
                    db.ExecuteSqlNonQuery(sql)

                    sql = $"UPDATE AccessRights SET Deleted = 1, Completed = 0 WHERE UserID IN({Sub4}) AND {Sub2}"
                    db.ExecuteSqlNonQuery(sql)

                    InitPBar(listGid.Count, "Update Group data...")
                    For Each gid In listGid
                        SetPBar(-91)
                        DeleteARGForLTID(gid, Sub2)
                        RefreshARG(gid)
                    Next
                    ClosePBar()

                    SetUpdateTime(lsn)
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
            FormHelper.ModalMsgError("See log files for details.")
        Finally
            SqlDb.DropDbLock(lsn)
            If PatchDb.TableExists(tableUserCompat, db) Then db.ExecuteSqlNonQuery("DROP TABLE " & tableUserCompat)
        End Try
    End Sub

	''' <summary>
	''' Looks up the ID of latch 1 of the lock.
	''' </summary>
	Private Function GetLatchOneID(lsn As String) As Integer
        Return GetSqlScalar($"SELECT LatchID FROM LATCH Where Latchnum = 1 AND LockSN ='{lsn}'")
	End Function

    ''' <summary>
    ''' Adds the items selected in the no-access tree to the item selected in the left tree; the
    ''' first character of the left node's key picks the routine. Nothing happens when nodeLeft is
    ''' Nothing, and an empty selection only shows a message. The lock-user form's user list is
    ''' marked for refresh.
    ''' </summary>
    Sub DoAddAccess(noAccess As cTvMultiSel, nodeLeft As VB6Node)
        Try
            If IsNothing(nodeLeft) = False Then
                If noAccess.SelCount > 0 Then
                    XLog("Adding " & noAccess.SelCount & " items to " & nodeLeft.Key, "", "INFO")
                    eLock2_frmLockUser.UsersNeedRefresh = True
                    Dim sName = GetNameFromNode(nodeLeft)
                    Dim name = Left(nodeLeft.Key, 1)

                    Select Case name
                        Case MagicL, MagicX
                            Dim nodeLatchId = GetLatchIdFromNode(nodeLeft)
                            Dim num = GetLatchNumFromNode(nodeLeft)
                            Dim lsn = GetLsnFromName(sName)
                            ' For a latch other than 1 on a lock where IsMainCartPlus is true,
                            ' access to latch 1 is granted first. A lock node yields latch ID 0,
                            ' so AddAccessToLockLatch covers every active latch.
                            If nodeLatchId <> 0 AndAlso num <> 1 AndAlso IsMainCartPlus(lsn) Then
                                Dim mainLatchId = GetLatchOneID(lsn)
                                LogThisIDE($"Operator A2LL-MAIN: {sName} {mainLatchId}", "", True, "INFO")
                                AddAccessToLockLatch(noAccess, sName, mainLatchId)
                            End If
                            LogThisIDE($"Operator A2LL: {sName} {nodeLatchId}", "", True, "INFO")
                            AddAccessToLockLatch(noAccess, sName, nodeLatchId)
                        Case MagicU
                            LogThisIDE($"Operator A2U: {sName}", "", True, "INFO")
                            AddAccessToUser(noAccess, GetUserIdFromName(sName))
                        Case MagicG
                            LogThisIDE($"Operator A2G: {sName}", "", True, "INFO")
                            AddAccessToGroup(noAccess, sName)
                    End Select

                Else
                    FormHelper.ModalMsgInfo("Please select an item to add.")
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of DoAddAccess for removal, acting on the items selected in the access tree.
    ''' </summary>
    Sub DoRemoveAccess(yesAccess As cTvMultiSel, nodeLeft As VB6Node)
        Try

            If IsNothing(nodeLeft) = False Then
                If yesAccess.SelCount > 0 Then
                    XLog("REMOVING " & yesAccess.SelCount & " items from " & nodeLeft.Key, "", "DEBUG")
                    Dim sName = GetNameFromNode(nodeLeft)
                    Dim name = Left(nodeLeft.Key, 1)

                    Select Case name
                        Case MagicL, MagicX
                            Dim num = GetLatchNumFromNode(nodeLeft)
                            ' Removing from latch 1 of a lock where IsMainCartPlus is true removes
                            ' from the whole lock. A lock node has latch number 0, so it takes the
                            ' else branch with latch ID 0 and also covers the whole lock.
                            If num = 1 AndAlso IsMainCartPlus(GetLsnFromName(sName)) Then
                                LogThisIDE($"Operator RFLL 1+1: {sName} 0", "", True, "INFO")
                                RemoveAccessFromLockLatch(yesAccess, sName)
                            Else
                                LogThisIDE($"Operator RFLL: {sName} {num}", "", True, "INFO")
                                RemoveAccessFromLockLatch(yesAccess, sName, GetLatchIdFromNode(nodeLeft))
                            End If
                        Case MagicU
                            LogThisIDE($"Operator RFU: {sName}", "", True, "INFO")
                            RemoveAccessFromUser(yesAccess, sName)
                        Case MagicG
                            LogThisIDE($"Operator RFG: {sName}", "", True, "INFO")
                            RemoveAccessFromGroup(yesAccess, sName)
                    End Select
                Else
                    FormHelper.ModalMsgInfo("Please select an item to remove.")
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
	End Sub

	''' <summary>
	''' Extracts the name from a node key: for X keys everything after the first underscore, for U,
	''' L and G keys everything after the first character; "X17_Front Door" gives "Front Door". A
	''' Nothing node with ignoreNull, an unknown prefix or any error gives an empty string, since
	''' the raised errors are caught and logged here.
	''' </summary>
	Public Function GetNameFromNode(mNode As VB6Node, Optional ignoreNull As Boolean = False) As String
		Try
			If mNode Is Nothing Then
				If ignoreNull = True Then Return ""

				Err.Raise(4453, "GetNameFromNode", "mNode is NOTHING in GetNameFromNode")
			Else
				Select Case Left(mNode.Key, 1)
					Case MagicX
						Return Mid(mNode.Key, InStr(1, mNode.Key, "_") + 1)

					Case MagicU, MagicL, MagicG
						Return Mid(mNode.Key, 2)
					Case Else
						Err.Raise(4455, "GetNameFromNode", "Invalid mNode.key: " & mNode.Key)
				End Select
			End If
		Catch ex As Exception
			LogThisIDE(ex)
		End Try

		Return ""
	End Function

	''' <summary>
	''' Reads the two characters after X and parses them with Val, which stops at the first
	''' non-digit: "X17_Door" gives 17 and "X5_Door" gives 5. Non-latch nodes give 0.
	''' </summary>
	Function GetLatchNumFromNode(node As VB6Node) As Short
        Try
            If node Is Nothing Then
                LogThisIDE("In GetLatchNumFromNode: node is Nothing", "", True, "WARNING")
                Return 0
            End If

            If NodeIsLatch(node) = True Then Return Val(Mid(node.Key, 2, 2))

            Return 0 'must be a latch node
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Resolves the latch ID from the lock named in the key and the latch number; a Nothing or
    ''' non-latch node gives 0.
    ''' </summary>
    Function GetLatchIdFromNode(node As VB6Node) As Integer
        Try
            Dim latchId As Integer = 0

            If node Is Nothing Then
                LogThisIDE("In GetLatchIdFromNode: node is Nothing!", "", True, "WARNING")
            ElseIf NodeIsLatch(node) = True Then
                latchId = GetLatchID(GetLsnFromName(GetNameFromNode(node)), Val(Mid(node.Key, 2, 2)))
            End If

            Return latchId
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Fills the two access trees for one latch: first every group with its rights on that latch,
    ''' then every ungrouped user whose PinType the lock accepts. The progress bar total is
    ''' ungrouped users plus groups.
    ''' </summary>
    Sub ShowAccessToLatch(lockName As String, latchId As Integer, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView)
        Dim sql As String
        Dim item As String = ""
        Dim tmpstr As String = ""
        Dim lsn As String
        Dim colInUsers As Integer

        Dim params As New AccessParams
        Dim rs As New ADORecordset

        ' The running check comes before Try, so an early exit does not reach the Finally that
        ' clears the flag.
        If bShowAccessIsRunning = True Then Exit Sub

        Try

			Application.UseWaitCursor = True
			bShowAccessIsRunning = True

			tvAccess.LineStyle = TreeLineStyleConstants.tvwTreeLines
			tvNoAccess.LineStyle = TreeLineStyleConstants.tvwTreeLines

            lsn = GetLsnFromName(lockName)

            If IsAccessDb Then
                sql = "SELECT COUNT(*) FROM (SELECT DISTINCT UserID FROM UserGroup WHERE GroupID = 0)"
            Else
                sql = "SELECT COUNT(DISTINCT UserID) FROM UserGroup WHERE GroupID = 0"
            End If

            colInUsers = GetSqlScalar(sql)
            sql = "SELECT COUNT(Groupname) FROM GroupDef"

            InitPBar(colInUsers + GetSqlScalar(sql), "Updating Access Lists...")

            sql = "SELECT GD.GroupID, GroupName, COUNT(UG.GroupID) as GUCnt FROM GroupDef as GD "
            sql = sql & "LEFT JOIN UserGroup as UG ON UG.GroupID = GD.GroupID "
            sql = sql & "WHERE GD.GroupID > 0 "
            sql = sql & "GROUP BY GD.GroupID, GroupName ORDER BY GroupName"

            rs.Open(sql, db, 3, 1, -1)

            Do While rs.EOF = False
                ' Group text is the name, an asterisk and the member count, for example "Staff*
                ' (5)".
                tmpstr = rs.Fields!Groupname.Value & "* (" & rs.Fields!GUCnt.Value & ")"
                item = "G" & rs.Fields!Groupname.Value
                SetGroupAccessParams(rs.Fields!GroupID.Value, lsn, params, latchId)
                PlaceRootNodeIntoTree(item, tmpstr, params, tvAccess, tvNoAccess)
                rs.MoveNext()
                SetPBar(-91)
            Loop

            rs.Close()
            ' The user query left-joins only the rights on this latch, so LockSN is NULL for users
            ' without a row. Ordering by name, then Completed and Changed, keeps each user's rows
            ' together.
            sql = "SELECT UD.UserID, UD.UserName, UD.PINType, UD.Deleted AS UDeleted, AR.Deleted AS ARDeleted, AR.Completed, AR.Changed, AR.LockSN "
            sql = sql & "FROM (UserDef as UD "
            sql = sql & "INNER JOIN UserGroup ON UD.UserID = UserGroup.UserID) "

            sql = sql & "LEFT OUTER JOIN (SELECT AR1.* FROM AccessRights AS AR1, Latch AS LT "
            sql = sql & $"WHERE LT.LatchID=AR1.LatchID AND LT.LatchID = {latchId}) "
            sql = sql & "as AR ON AR.UserID = UD.UserID "

            sql = sql & $"WHERE UserGroup.GroupID = 0 AND PinType IN({MakeQuotedPinTypeCSV(GetCompatCredTypes(lsn))}) "

            sql = sql & "ORDER BY UD.UserName, AR.Completed, AR.Changed DESC"

            rs = db.ExecuteQuery(sql)

            Do While rs.EOF = False
                tmpstr = rs.Fields!Username.Value
                item = "U" & rs.Fields!Username.Value
                params.Compatible = True

                ' Users without a row who are deleted are skipped; users with a row are shown even
                ' when deleted, marked red through the last argument.
                If IsNull(rs.Fields!LockSN.Value) = True Then
                    params.HasAccess = False
                    If rs.Fields!Udeleted.Value Then
                        rs.MoveNext()
                        SetPBar(-91)
                        Continue Do
                    End If
                Else
                    params.HasAccess = True
                    params.Changed = Not (rs.Fields!Changed.Value = False)
                    params.Deleted = Not (rs.Fields!ARdeleted.Value = False)
                    params.Completed = Not (rs.Fields!Completed.Value = False)
                End If
                PlaceRootNodeIntoTree(item, tmpstr, params, tvAccess, tvNoAccess, rs.Fields!Udeleted.Value)
                rs.MoveNext()
                SetPBar(-91)
            Loop

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            bShowAccessIsRunning = False
            Application.UseWaitCursor = False
            ClosePBar()
            ' The recordset is closed in Finally, so it is released on error as well.
            rs.Close()
        End Try
    End Sub

    Private Function GetPinFromUsername(name As String) As String
        Dim sql = $"SELECT PIN FROM UserDef WHERE Username = '{Replace(name, "'", "''")}'"

        Try
            Return GetSqlString(sql)
        Catch
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' The credential type comes from the user's PIN; an unreadable PIN passes an empty string to
    ''' GetCredTypeFromPin.
    ''' </summary>
    Sub ShowAccessToUser(username As String, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView)
        ShowAccessToUserGroup(True, GetUserIdFromName(username), GetCredTypeFromPin(GetPinFromUsername(username)), tvAccess, tvNoAccess)
    End Sub

    ''' <summary>
    ''' The EA argument has no effect, because ShowAccessToUserGroup applies the credential filter
    ''' only for users.
    ''' </summary>
    Sub ShowAccessToGroup(sGroupName As String, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView)
        ShowAccessToUserGroup(False, GetGroupIDFromName(sGroupName), "EA", tvAccess, tvNoAccess)
    End Sub

    ''' <summary>
    ''' Quoted, comma-separated product ids of every product with IsMetro set, for an IN list.
    ''' </summary>
    Function MakeMetroSsnIdCsv() As String
        Return String.Join(",", IxlaLix.Helper.ProductHelper.LockProducts.Where(Function(e) e.IsMetro).Select(Function(e) $"'{e.Ssn}'").ToList())
    End Function

    ''' <summary>
    ''' Builds the WHERE clause that keeps only latches on locks with a reader for the credential
    ''' type. FC also needs a metro product id at characters 5 and 6 of the serial, read with MID on
    ''' Access and SUBSTRING otherwise. Unknown types get WHERE 1=0 and list no latch.
    ''' </summary>
    Private Function GetWhereCompatFilter(str As String) As String
        Dim Filter = " WHERE 1=0 "

        Select Case UCase(str)
            Case "EB"
                Filter = " WHERE Reader_BAR = 1 "
            Case "AB"
                Filter = " WHERE Reader_MAG = 1 "
            Case "AC", "FD"
                Filter = " WHERE Reader_PRX = 1 "
            Case "FC"
                If IsAccessDb Then
                    Filter = " WHERE Reader_PRX = 1 AND MID(LT.LockSN, 5, 2) IN(" _
                        & MakeMetroSsnIdCsv() & ")"
                Else
                    Filter = " WHERE Reader_PRX = 1 AND SUBSTRING(LT.LockSN, 5, 2) IN(" _
                        & MakeMetroSsnIdCsv() & ")"
                End If
            Case "BA"
                Filter = " WHERE Reader_XBA = 1 "
            Case "EA"
                Filter = " WHERE Reader_KBD = 1 "
        End Select

        Return Filter
    End Function

	''' <summary>
	''' Fills the trees with every latch or lock and the user's or group's rights on it; for users
	''' the list is cut to locks with a compatible reader. Rows come ordered by lock name and latch
	''' number. Each helper consumes all rows of one lock and leaves the cursor on the next lock,
	''' which is why this loop has no MoveNext.
	''' </summary>
	Private Sub ShowAccessToUserGroup(bUser As Boolean, showID As Integer, CredType As String, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView)
        Dim rs As New ADORecordset
		Dim sql As String = ""
		Dim mm As New lvupdate.clsUpdate

        If bShowAccessIsRunning = True Then Exit Sub

		Try
            bShowAccessIsRunning = True

			Application.UseWaitCursor = True

            tvAccess.LineStyle = TreeLineStyleConstants.tvwRootLines
            tvNoAccess.LineStyle = TreeLineStyleConstants.tvwRootLines

            Dim sWhereFilter As String = ""
            Dim table As String
            Dim field As String

            If bUser Then
                table = "AccessRights"
                field = "UserID"
                sWhereFilter = GetWhereCompatFilter(CredType)
            Else
                table = "AccessRightsGroup"
                field = "GroupID"
            End If

            sql = "SELECT LT.*, L.Lockname, AR.Deleted, AR.Changed, AR.Completed, AR.LockSN as ARLSN "
            sql = sql & "FROM ((Latch as LT INNER JOIN Locks as L ON L.LockSN = LT.LockSN) "
            sql = sql & "LEFT OUTER JOIN "
            sql = sql & $"(SELECT LockSN, LatchID, Deleted, Changed, Completed FROM {table} WHERE {field} = {showID}) "
            sql = sql & "AS AR ON AR.LatchID = LT.LatchID) "
            sql = sql & $"{sWhereFilter} ORDER BY Lockname, LatchNum"

            rs = db.ExecuteQuery(sql)
			InitPBar(rs.RecordCount, "Updating Access Lists...")

            Do While rs.EOF = False
				' Indi-latch and multilatch locks show each latch as a child node; other locks
				' appear as a single node.
				If (mm.LockIsIndiLatch(rs.Fields!LockSN.Value) = True) OrElse (mm.LockIsMultilatch(rs.Fields!LockSN.Value) = True) Then
					PutLatchesIntoAccessTrees(rs, tvAccess, tvNoAccess)
				Else
					PutLockIntoAccessTree(rs, tvAccess, tvNoAccess)
				End If
                SetPBar(-91)
            Loop

            rs.Close()
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ClosePBar()
			Application.UseWaitCursor = False
            mm = Nothing
			bShowAccessIsRunning = False
		End Try
    End Sub

    ''' <summary>
    ''' Places one lock's latches under a parent node in whichever tree each latch belongs to. It
    ''' then sets each parent's image to the worst state among its latches and appends a count when
    ''' the lock is split between trees. hasAccessFlg tracks the parent in the no-access tree and
    ''' noAccessFlg the one in the access tree.
    ''' </summary>
    Private Sub PutLatchesIntoAccessTrees(rs As ADORecordset, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView)
        Dim lname As String = ""
        Dim item As String
        Dim tmpstr As String
        Dim accessCntr As Short
        Dim noAccessCntr As Short
        Dim total As Short
        Dim params As New AccessParams
        Dim paramsLock As New AccessParams
        Dim paramsLockNoAccess As New AccessParams
        Dim hasAccessFlg As Boolean
        Dim noAccessFlg As Boolean

        Try

            item = ""
            tmpstr = ""

            Dim jc As New lvupdate.clsUpdate
            Dim bMulti As Boolean = jc.LockIsMultilatch(rs.Fields!LockSN.Value)
            Dim bSnap As Boolean = jc.LockIsDortaTro(rs.Fields!LockSN.Value)
            Dim bMetro As Boolean = IsMetro(rs.Fields!LockSN.Value)
            Dim bSnapMain As Boolean = False

            params.Compatible = True
            lname = rs.Fields!lockname.Value
            item = "L" & lname

            paramsLock.Changed = False
            paramsLock.Deleted = False
            paramsLock.Completed = True
            paramsLockNoAccess.Changed = False
            paramsLockNoAccess.Deleted = False
            paramsLockNoAccess.Completed = True
            paramsLock.HasAccess = True
            paramsLockNoAccess.HasAccess = True

            Do While rs.EOF = False AndAlso (lname = rs.Fields!lockname.Value)
                Dim AddLatch As Boolean

                ' A latch without a row is listed only if active; a latch with a row is always
                ' listed, and an inactive one is logged as an error.
                If IsNull(rs.Fields!ARLSN.Value) = True Then
                    params.HasAccess = False
                    AddLatch = CBool(rs.Fields!Active.Value)
                Else
                    params.HasAccess = True
                    AddLatch = True
                End If

                If AddLatch Then
                    SetAccessParams(params, rs)

                    If params.Deleted = True Then
                        ' Each parent is created lazily, once per tree, on the first latch that
                        ' lands there.
                        If hasAccessFlg = False Then hasAccessFlg = PlaceParentNodeIntoTree(MagicL & lname, lname, params, tvAccess, tvNoAccess)
                        SetWorstCaseParams(paramsLockNoAccess, params)
                    Else
                        If Not rs.Fields!Active.Value Then LogThisIDE($"A User has access to INACTIVE latch {rs.Fields!LatchNum.Value} of lock {lname}", "", True, "ERROR")
                        If noAccessFlg = False Then noAccessFlg = PlaceParentNodeIntoTree(MagicL & lname, lname, params, tvAccess, tvNoAccess)
                        SetWorstCaseParams(paramsLock, params)
                    End If

                    ' A child is added only when its parent exists; PlaceParentNodeIntoTree
                    ' returns False for an incompatible item.
                    If ((params.Deleted = True) And (hasAccessFlg = True)) Or ((params.Deleted = False) And (noAccessFlg = True)) Then
                        tmpstr = FormatLatchNameForARTree(rs.Fields!Lname.Value, rs.Fields!LatchNum.Value, bMulti, bSnap, bMetro)
                        Dim latchKey As String = $"{MagicX}{rs.Fields!LatchNum.Value}_{lname}"

                        ' On DortaTro locks latch 32 is placed first under its parent. Rows are
                        ' ordered by LatchNum, so it is the last row of the lock.
                        If rs.Fields!LatchNum.Value = 32 Then
                            If bSnap Then bSnapMain = True
                        End If

                        PlaceChildNodeIntoTree(latchKey, tmpstr, params, tvAccess, tvNoAccess, MagicL & lname, bSnapMain)

                        If params.Deleted = True Then
                            noAccessCntr += 1
                        Else
                            accessCntr += 1
                        End If
                    End If
                End If
                rs.MoveNext()
            Loop

            ' The count appears only when the lock is split: with 3 of 5 latches granted, the
            ' access tree shows "Door (3/5)" and the no-access tree "Door (2/5)".
            total = noAccessCntr + accessCntr

            If noAccessFlg = True Then
                tvAccess.Nodes(item).Image = GetCheckBoxKey(paramsLock)
                If accessCntr <> total Then tvAccess.Nodes(item).Text = $"{tvAccess.Nodes(item).Text} ({accessCntr}/{total})"
            End If

            If hasAccessFlg Then
                tvNoAccess.Nodes(item).Image = GetCheckBoxKey(paramsLockNoAccess)
                If noAccessCntr <> total Then tvNoAccess.Nodes(item).Text = $"{tvNoAccess.Nodes(item).Text} ({noAccessCntr}/{total})"
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ' Finally skips any unread rows of this lock, for example after an error, so the
            ' caller's loop resumes at the next lock.
            MoveRsPointerToNextLock(rs, lname)
        End Try
    End Sub

    ''' <summary>
    ''' Advances past every row whose lock name equals name, stopping at the first row of another
    ''' lock or at end of file.
    ''' </summary>
    Private Sub MoveRsPointerToNextLock(rs As ADORecordset, name As String)
        Dim bDone As Boolean

        Do Until (rs.EOF = True) Or bDone = True
            If rs.Fields("lockname").Value = name Then
                rs.MoveNext()
            Else
                bDone = True
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Shows a lock as one root node, with access decided from the lock's first row. If that row
    ''' has a right, SetAccessParamsPerRS folds all the lock's rows and advances the cursor; Finally
    ''' skips any rows that remain.
    ''' </summary>
    Private Sub PutLockIntoAccessTree(rs As ADORecordset, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView)
        Dim lname As String = rs.Fields!lockname.Value
        Dim params As New AccessParams

        Try
            params.Compatible = True
            If IsNull(rs.Fields!ARLSN.Value) = True Then
                params.HasAccess = False
            Else
                params.HasAccess = True
                SetAccessParamsPerRS(params, rs)
            End If

            PlaceRootNodeIntoTree("L" & lname, lname, params, tvAccess, tvNoAccess)
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            MoveRsPointerToNextLock(rs, lname)
        End Try
    End Sub

    ''' <summary>
    ''' Folds one latch's state into the lock total: any Changed sets Changed, any Deleted with
    ''' access sets Deleted, and any incomplete latch clears Completed.
    ''' </summary>
    Private Sub SetWorstCaseParams(ByRef param1 As AccessParams, ByRef param2 As AccessParams)
        If param2.Changed = True Then param1.Changed = True
        If (param2.Deleted = True) And (param2.HasAccess = True) Then param1.Deleted = True
        If param2.Completed = False Then param1.Completed = False
    End Sub

    ''' <summary>
    ''' Without a row, a latch counts as Deleted and Completed with no change, which routes it to
    ''' the no-access tree; with a row, the flags come from the row.
    ''' </summary>
    Private Sub SetAccessParams(ByRef param As AccessParams, rs As ADORecordset)
        param.Changed = False
        param.Deleted = True
        param.Completed = True

        If IsNull(rs.Fields!ARLSN.Value) = False Then
            param.Changed = False
            param.Deleted = True
            param.Completed = True

            If rs.Fields!Changed.Value Then param.Changed = True
            If rs.Fields!Deleted.Value = False Then param.Deleted = False
            If rs.Fields!Completed.Value = False Then param.Completed = False
        End If
    End Sub

    ''' <summary>
    ''' Folds all rows of the current lock: any row that is changed, not deleted or not completed
    ''' sets the matching flag. It always moves past at least one row and stops at end of file or at
    ''' the first row of another lock, stepping the progress bar once per row.
    ''' </summary>
    Private Sub SetAccessParamsPerRS(ByRef param As AccessParams, rs As ADORecordset)
        Dim lname = rs.Fields!lockname.Value
        param.Changed = False
        param.Deleted = True
        param.Completed = True
        Dim bDone As Boolean
        Do Until bDone = True
            If IsNull(rs.Fields!ARLSN.Value) = False Then
                If rs.Fields!Changed.Value Then param.Changed = True
                If rs.Fields!Deleted.Value = False Then param.Deleted = False
                If rs.Fields!Completed.Value = False Then param.Completed = False
            End If
            rs.MoveNext()
            SetPBar(-91)
            If rs.EOF = True Then
                bDone = True
                ' exit loop
            ElseIf rs.Fields("lockname").Value <> lname Then
                bDone = True
                ' exit loop
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns ungrouped users whose PinType is in creds, left-joined to their rights on active
    ''' latches of the lock; DISTINCT collapses the repeats that the LockSN join with Latch
    ''' produces. On Access the two halves are built as views ARView and UDView and removed after
    ''' the query, and removal failures are only logged.
    ''' </summary>
    Private Function GetAccessToLockRS(lsn As String, creds As String) As ADORecordset
        Dim rs As ADORecordset
        Dim sql As String = ""

        If IsAccessDb Then
            sql = "CREATE VIEW ARView AS "
            sql = sql & "SELECT UserID, Deleted, Completed, Changed, AR.LockSN "
            sql = sql & "FROM AccessRights as AR, Latch as LT "
            sql = sql & $"WHERE AR.LockSN = LT.LockSN And Active = 1 And AR.LockSN = '{lsn}'"

            db.ExecuteSqlNonQuery(sql)

            sql = "CREATE VIEW UDView AS "
            sql = sql & "SELECT UD.UserID, UD.UserName, UD.PINType, UD.Deleted "
            sql = sql & "FROM UserDef as UD, UserGroup as UG "
            sql = sql & "WHERE UD.UserID = UG.UserID AND "
            sql = sql & $"UG.GroupID = 0 AND PinType IN({MakeQuotedPinTypeCSV(creds)}) "
            db.ExecuteSqlNonQuery(sql)

            sql = "SELECT DISTINCT UD.UserID, UD.UserName, UD.PINType, UD.Deleted AS UDeleted, "
            sql = sql & "AR.Deleted AS ARDeleted, AR.Completed, AR.Changed, AR.LockSN "
            sql = sql & "FROM UDView as UD "
            sql = sql & "LEFT OUTER JOIN ARView as AR ON AR.UserID = UD.UserID "
            sql = sql & "ORDER BY UD.UserName, AR.Completed, AR.Changed DESC"

        Else
            sql = "SELECT DISTINCT UD.UserID, UD.UserName, UD.PINType, UD.Deleted AS UDeleted, AR.Deleted AS ARDeleted, AR.Completed, AR.Changed, AR.LockSN "
            sql = sql & "FROM UserDef as UD "
            sql = sql & "INNER JOIN UserGroup ON UD.UserID = UserGroup.UserID "

            sql = sql & "LEFT OUTER JOIN (SELECT UserID, Deleted, Completed, Changed, AR.LockSN "
            sql = sql & "FROM AccessRights as AR, Latch as LT "
            sql = sql & $"WHERE AR.LockSN = LT.LockSN AND Active = 1 AND AR.LockSN = '{lsn}') "
            sql = sql & "as AR ON AR.UserID = UD.UserID "

            sql = sql & $"WHERE UserGroup.GroupID = 0 AND PinType IN({MakeQuotedPinTypeCSV(creds)}) "
            sql = sql & "ORDER BY UD.UserName, AR.Completed, AR.Changed DESC"
        End If

        rs = db.ExecuteQuery(sql)

        If IsAccessDb Then
            Try
                db.ExecuteSqlNonQuery("DROP TABLE ARView")
                db.ExecuteSqlNonQuery("DROP TABLE UDView")
            Catch ex As Exception
                LogThisIDE(ex)
            End Try
        End If

        Return rs
	End Function

	''' <summary>
	''' Fills the trees for a whole lock: first the groups, with their rights aggregated over all of
	''' the lock's latches, then the ungrouped compatible users, with FC users suffixed *FC. Deleted
	''' users without a right are skipped; deleted users with one are shown red.
	''' </summary>
	Sub ShowAccessToLock(lockname As String, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView)
		If (bShowAccessIsRunning = True) Then Exit Sub

		Try

			Dim item As String = ""
			Dim tmpstr As String = ""
			Dim credstr As String = ""
			Dim lsn As String = ""
			Dim params As New AccessParams
			Dim colInUsers As Integer
			Dim sql As String = ""

            bShowAccessIsRunning = True
			tvAccess.LineStyle = TreeLineStyleConstants.tvwTreeLines
            tvNoAccess.LineStyle = TreeLineStyleConstants.tvwTreeLines

            lsn = GetLsnFromName(lockname)
            credstr = GetCompatCredTypes(lsn)

            If IsAccessDb Then
                sql = "SELECT COUNT(*) FROM (SELECT DISTINCT UD.UserID FROM UserDef as UD, UserGroup as UG WHERE UG.UserID = UD.UserID AND GroupID = 0)"
            Else
                sql = "SELECT COUNT(DISTINCT UD.UserID) FROM UserDef as UD, UserGroup as UG WHERE UG.UserID = UD.UserID AND GroupID = 0"
            End If

            colInUsers = GetSqlScalar(sql)
            sql = "SELECT COUNT(Groupname) FROM GroupDef"

            InitPBar(colInUsers + GetSqlScalar(sql), "Updating Access Lists...")
			sql = "SELECT GD.GroupID, GroupName, COUNT(UserID) as GrpCnt FROM GroupDef as GD LEFT OUTER JOIN UserGroup as UG ON GD.GroupID = UG.GroupID WHERE GD.GroupID > 0"
            sql = sql & " GROUP BY GD.GroupID, GroupName ORDER BY GroupName"

			Using rs = db.ExecuteQuery(sql)
				Do While (rs.EOF = False)
					tmpstr = rs.Fields!Groupname.Value & "*" & " (" & rs.Fields!GrpCnt.Value & ")"
                    item = "G" & rs.Fields!Groupname.Value
                    SetGroupAccessParams(rs.Fields!GroupID.Value, lsn, params)
                    PlaceRootNodeIntoTree(item, tmpstr, params, tvAccess, tvNoAccess)
                    rs.MoveNext()
                    SetPBar(-91)
                Loop
			End Using

            Using rs = GetAccessToLockRS(lsn, credstr)
                Do While rs.EOF = False
                    If rs.Fields!PinType.Value = "FC" Then
                        tmpstr = rs.Fields!UserName.Value & "*FC"
                    Else
                        tmpstr = rs.Fields!UserName.Value
                    End If

                    item = "U" & rs.Fields!Username.Value
                    params.Compatible = True

                    If IsNull(rs.Fields!LockSN.Value) = True Then
                        params.HasAccess = False
                        If rs.Fields!Udeleted.Value = False Then
                            PlaceRootNodeIntoTree(item, tmpstr, params, tvAccess, tvNoAccess)
                        End If
                    Else
                        params.HasAccess = True
                        params.Changed = Not (rs.Fields!Changed.Value = False)
                        params.Deleted = Not (rs.Fields!ARdeleted.Value = False)
                        params.Completed = Not (rs.Fields!Completed.Value = False)
                        PlaceRootNodeIntoTree(item, tmpstr, params, tvAccess, tvNoAccess, rs.Fields!Udeleted.Value)
                    End If
                    rs.MoveNext()
                    SetPBar(-91)
                Loop
            End Using
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            bShowAccessIsRunning = False
            ClosePBar()
        End Try
	End Sub

	''' <summary>
	''' Sets a group's state on one latch (LTID &gt; 0) or on the whole lock. For a whole lock the
	''' rows are aggregated: any deleted row sets Deleted, any incomplete row clears Completed, any
	''' changed row sets Changed. On non-Access databases the bit columns are cast to tinyint so MAX
	''' and MIN can aggregate them. With no rows the aggregates are NULL, and HasAccess stays False.
	''' </summary>
	Private Sub SetGroupAccessParams(gid As Integer, lsn As String, ByRef param As AccessParams, Optional LTID As Integer = 0)
		Dim sql As String = ""
		Dim rs As New ADORecordset

		Try
			param.Compatible = True

			If (LTID > 0) Then
				sql = "SELECT Deleted as aDeleted, Completed as aCompleted, Changed as aChanged"
				sql &= $" FROM AccessRightsGroup WHERE GroupID = {gid} AND LatchID = {LTID}"
			ElseIf IsAccessDb Then
				sql = "SELECT MAX(Deleted) as aDeleted, MIN(Completed) as aCompleted, MAX(Changed) as aChanged"
				sql &= $" FROM AccessRightsGroup WHERE GroupID = {gid} AND LockSN = '{lsn}'"
			Else
				sql = "SELECT MAX(CAST(Deleted AS tinyint)) as aDeleted, MIN(CAST(Completed AS tinyint)) as aCompleted, MAX(CAST(Changed AS tinyint)) as aChanged"
				sql &= $" FROM AccessRightsGroup WHERE GroupID = {gid} AND LockSN = '{lsn}'"
			End If

			rs.Open(sql, db, 3, 1, -1)

			param.Changed = False
			param.Deleted = False
            param.Completed = True
            param.HasAccess = False

            If rs.EOF = False AndAlso VB6VariantMethods.IsNull6(rs.Fields!aDeleted) = False Then
                param.HasAccess = True
                If rs.Fields("aChanged").Value Then param.Changed = True
                If rs.Fields!aDeleted.Value Then param.Deleted = True
                If rs.Fields!aCompleted.Value = False Then param.Completed = False
            End If

            rs.Close()
		Catch ex As Exception
            LogThisIDE(ex)
        End Try
	End Sub

	''' <summary>
	''' No access gives green, and a right flagged for removal gives no check. A completed right
	''' gives orange when changed and green otherwise, and an incomplete right gives no check.
	''' </summary>
	Private Function GetCheckBoxKey(ByRef param As AccessParams) As String
        If param.HasAccess = False Then Return CheckGreen

        If param.Deleted = True Then Return CheckNone

        If param.Completed = True Then
            If param.Changed Then Return CheckOrange
            Return CheckGreen
        End If

        Return CheckNone
    End Function

	''' <summary>
	''' Adds a latch node under its parent: in the access tree for a live right, or in the no-access
	''' tree for no right or a right flagged for removal, the latter only when compatible.
	''' </summary>
	Sub PlaceChildNodeIntoTree(key As String, name As String, ByRef param As AccessParams, tvAccess As VB6TreeView,
                               tvNoAccess As VB6TreeView, sParentKey As String, Optional IsSnapMain As Boolean = False)
        Try
            Dim tempstr As String = ""
            Dim bAccess As Boolean
            Dim bNoAccess As Boolean
            Dim sRelativeKey As String = ""
            Dim iRelative As Short

            tempstr = GetCheckBoxKey(param)
            If param.HasAccess = False Then
                ' Green checked
                If param.Compatible Then bNoAccess = True
            ElseIf param.Deleted = True Then
                If param.Compatible Then bNoAccess = True
            Else
                ' have access
                bAccess = True
            End If

            sRelativeKey = sParentKey
            ' Relationship 4 is tvwChild and appends under the parent. Relationship 0 is tvwFirst
            ' relative to the existing first child, which puts the DortaTro main latch at the top.
            ' If the parent has no children yet, it is added as an ordinary child.
            iRelative = 4

            If IsSnapMain = True Then
                If bAccess = True Then
                    If tvAccess.Nodes(sParentKey).Children > 0 Then
                        sRelativeKey = tvAccess.Nodes(sParentKey).Child.Key
                        iRelative = 0
                    End If
                ElseIf bNoAccess = True Then
                    If tvNoAccess.Nodes(sParentKey).Children > 0 Then
                        sRelativeKey = tvNoAccess.Nodes(sParentKey).Child.Key
                        iRelative = 0
                    End If
                End If
            End If

            If bAccess Then
                tvAccess.Nodes.Add(sRelativeKey, iRelative, key, name, tempstr, 0)
            ElseIf bNoAccess Then
                tvNoAccess.Nodes.Add(sRelativeKey, iRelative, key, name, tempstr, 0)
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a root parent node with no image to the access or no-access tree by the same rules,
    ''' returning False only for an incompatible no-access item. A failing Add, such as a duplicate
    ''' key, is logged and still returns True.
    ''' </summary>
    Function PlaceParentNodeIntoTree(key As String, name As String, ByRef param As AccessParams, tvAccess As VB6TreeView, tvNoAccess As VB6TreeView) As Boolean
        'Set parent node
        Try

            If param.HasAccess = False Then
                If param.Compatible Then
                    tvNoAccess.Nodes.Add(, 2, key, name, 0, 0)
                Else
                    Return False
                End If
            ElseIf param.Deleted = True Then
                If param.Compatible Then
                    tvNoAccess.Nodes.Add(, 2, key, name, 0, 0)
                Else
                    Return False
                End If
            ElseIf param.Completed Then
                If param.Changed Then
                    tvAccess.Nodes.Add(, 2, key, name, 0, 0)
                Else
                    tvAccess.Nodes.Add(, 2, key, name, 0, 0)
                End If
            Else
                tvAccess.Nodes.Add(, 2, key, name, 0, 0)
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Adds a root node with its check image. A deleted user always goes to the no-access tree in
    ''' red. Otherwise no access gives green and a pending removal no check, both in the no-access
    ''' tree and only when compatible. Completed rights give orange if changed and green if not, and
    ''' incomplete ones no check, all in the access tree.
    ''' </summary>
    Sub PlaceRootNodeIntoTree(key As String, name As String, ByRef param As AccessParams,
                              tvAccess As VB6TreeView, tvNoAccess As VB6TreeView, Optional UserInRB As Boolean = False)

        Try

            If UserInRB = True Then
                tvNoAccess.Nodes.Add(, 2, key, name, CheckRed, 0)

            ElseIf param.HasAccess = False Then
                If param.Compatible Then
                    tvNoAccess.Nodes.Add(, 2, key, name, CheckGreen, 0)
                End If
            ElseIf param.Deleted = True Then
                If param.Compatible Then
                    tvNoAccess.Nodes.Add(, 2, key, name, CheckNone, 0)
                End If
            ElseIf param.Completed Then
                If param.Changed Then
                    tvAccess.Nodes.Add(, 2, key, name, CheckOrange, 0)
                Else
                    tvAccess.Nodes.Add(, 2, key, name, CheckGreen, 0)
                End If
            Else
                tvAccess.Nodes.Add(, 2, key, name, CheckNone, 0)
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

	''' <summary>
	''' Selects the node keyed name, or the first node when name is empty; an unknown key raises,
	''' and the handler falls back to the first node.
	''' </summary>
	Sub DoSelectInTvLeft(ctrl As VB6TreeView, Optional name As String = "")
		Try
			If ctrl.Nodes.Count > 0 Then
				If name = "" Then
                    ctrl.Nodes.Item(1).Selected = True
				Else
                    ctrl.Nodes.Item(name).Selected = True
                    ctrl.Nodes.Item(name).EnsureVisible()
                End If
			End If
		Catch ex As Exception
            ctrl.Nodes.Item(1).Selected = True
        End Try
	End Sub

	''' <summary>
	''' Rebuilds the left tree with one L node per lock in name order, adding latch children when
	''' LatchConfig is 3 or more. Redrawing is suspended until EndUpdate runs in Finally.
	''' </summary>
	Sub FillTvLeftWithLocks(ByRef ctrl As VB6TreeView)
		Dim sql As String
		Dim item As String

		Try

			ctrl.BeginUpdate()
			ClearTreeView(ctrl)
			ctrl.LineStyle = 1

			sql = "SELECT LockSN, Lockname, LatchConfig FROM Locks ORDER BY Lockname"

			Using rs As ADORecordset = db.ExecuteQuery(sql)
				Do While rs.EOF = False
					item = "L" & rs.Fields!LockName.Value
                    ctrl.Nodes.Add(, 2, item, rs.Fields!LockName.Value, 0, 0)
                    If rs.Fields!LatchConfig.Value >= 3 Then AddLatchesToTvLeft(item, ctrl, rs.Fields!LockSN.Value)
                    rs.MoveNext()
                Loop
            End Using
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ctrl.EndUpdate()
        End Try
	End Sub

	''' <summary>
	''' Adds the lock's active latches as X&lt;num&gt;_&lt;lockname&gt; children, the key form
	''' GetNameFromNode parses, and returns how many were added. When value 4 is set in the lock's
	''' type byte, latch 32, if active, is added first and the rest are capped at 31 so it is not
	''' added twice.
	''' </summary>
	Function AddLatchesToTvLeft(key As String, ByRef ctrl As VB6TreeView, lsn As String) As Short
        Dim latchnum As Short
		Dim limit As Short
        Dim counter As Short = 0

		Dim sql As String = $"SELECT * FROM Latch WHERE Active = 1 AND LockSN = '{lsn}' ORDER BY LatchNum"

		Using rs As ADORecordset = db.ExecuteQuery(sql)

			If rs.EOF = False Then

				If (GetByteLockTypeFromSN(lsn) And 4) <> 0 Then
					' Rows are ordered by LatchNum, so the last row is latch 32 whenever that
					' latch is active.
					rs.MoveLast()

					' see if lock has an active x32
					If rs.Fields!latchnum.Value = 32 Then
                        ctrl.Nodes.Add(key, 4, MagicX & "32_" & Mid(key, 2), rs.Fields!LName.Value, 0, 0)
                        counter = 1
                    End If
                    limit = 31
					rs.MoveFirst()
				Else
					limit = 32
				End If

				Do While rs.EOF = False
                    latchnum = rs.Fields!latchnum.Value
                    If latchnum <= limit Then
                        ctrl.Nodes.Add(key, 4, MagicX & latchnum & "_" & Mid(key, 2), rs.Fields!LName.Value, 0, 0)
                        counter += 1
                    End If
                    rs.MoveNext()
                Loop
            End If
        End Using

		Return counter
	End Function

	''' <summary>
	''' Rebuilds the left tree with groups (G keys, shown as name, asterisk and member count)
	''' followed by ungrouped, non-deleted users (U keys); FC users get a *FC suffix.
	''' </summary>
	Sub FillTvLeftWithUsers(ctrl As VB6TreeView)
		Dim item As String = ""
		Dim tmpstr As String = ""
		Dim sql As String = ""

		Try

			ctrl.BeginUpdate()
			ClearTreeView(ctrl)
			ctrl.LineStyle = TreeLineStyleConstants.tvwTreeLines

			sql = "SELECT GD.GroupID, GroupName, COUNT(UserID) as GrpCnt FROM GroupDef as GD LEFT OUTER JOIN UserGroup as UG ON GD.GroupID = UG.GroupID WHERE GD.GroupID > 0 GROUP BY GD.GroupID, GroupName ORDER BY GroupName"

			Using rs As ADORecordset = db.ExecuteQuery(sql)
				Do While rs.EOF = False
					item = "G" & rs.Fields!Groupname.Value
                    tmpstr = rs.Fields!Groupname.Value & "*" & " (" & rs.Fields!GrpCnt.Value & ")"
                    ctrl.Nodes.Add(, 2, item, tmpstr, 0, 0)
                    rs.MoveNext()
                Loop
            End Using

            sql = "SELECT UD.UserID, PinType, Username FROM UserDef as UD INNER JOIN UserGroup as UG ON UG.UserID = UD.UserID WHERE Deleted = 0 AND GroupID = 0 ORDER BY UserName"

            Using rs As ADORecordset = db.ExecuteQuery(sql)
                Do While rs.EOF = False
                    If rs.Fields!PINType.Value = "FC" Then
                        tmpstr = rs.Fields!UserName.Value & "*FC"
                    Else
                        tmpstr = rs.Fields!UserName.Value
                    End If

                    item = "U" & rs.Fields!UserName.Value
                    ctrl.Nodes.Add(, 2, item, tmpstr, 0, 0)
                    rs.MoveNext()
                Loop
            End Using
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ctrl.EndUpdate()
        End Try
	End Sub

	Sub PreventFalseHighlight(ByVal mTV As VB6TreeView, ByVal mMS As cTvMultiSel)
		'This prevents a faulty highlight from outside the app. if the
		'trick is not employed the last item in the list is faultibly
		'highlighted from an adjacent app.
		If (mMS.SelCount = 0) And (mTV.Nodes.Count > 0) Then
			mTV.Nodes.Item(1).Selected = True
			mTV.Nodes.Item(1).Selected = False
		End If
	End Sub

	''' <summary>
	''' Node kinds are told apart by the first character of the key: L lock, U user, G group, X
	''' latch. Nothing gives False.
	''' </summary>
	Function NodeIsLock(ByVal mode As VB6Node) As Boolean
		If mode Is Nothing = False Then
			If Left(mode.Key, 1) = "L" Then Return True
		End If

		Return False
	End Function

	Function NodeIsUser(ByVal mode As VB6Node) As Boolean
		If mode Is Nothing = False Then
			If Left(mode.Key, 1) = "U" Then Return True
		End If

		Return False
	End Function

	Function NodeIsGroup(ByVal mode As VB6Node) As Boolean
		If mode Is Nothing = False Then
			If Left(mode.Key, 1) = "G" Then Return True
		End If

		Return False
	End Function

	Function NodeIsLatch(ByVal mode As VB6Node) As Boolean
		If mode Is Nothing = False Then
			If Left(mode.Key, 1) = "X" Then Return True
		End If

		Return False
	End Function

End Module
