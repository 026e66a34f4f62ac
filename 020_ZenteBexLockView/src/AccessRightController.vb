' Reassigns users between access-right groups by rewriting their AccessRight, UserGroup and
' UserDef rows directly in the database. Both shared methods open their own ContextSql and use raw
' SQL or EFBatchOperation statements instead of tracked entities. AddUserToGroup resolves the
' target group's latches, clears or soft-deletes the users' existing rights and points the users
' at the group. It then adds missing rights and stamps the affected locks and user records.
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports System.Data.Entity
Imports EntityFramework.Utilities

''' <summary>
''' Holds only shared methods; the private constructor throws, so no instance can be created.
''' </summary>
Public NotInheritable Class AccessRightController

    Private Sub New()
        Throw New Exception("Can't initialize this class.")
    End Sub

    ''' <summary>
    ''' Moves one user to group 0 with one parameterised UPDATE; the IN list holds only that ID, and
    ''' the function always returns Nothing.
    ''' </summary>
    Public Shared Function RemoveUserFromGroup(UID As Integer)
        Using db = New ContextSql()
            db.Database.ExecuteSqlCommand("UPDATE UserGroup SET GroupID = 0 WHERE UserID IN(@id)", New Data.SqlClient.SqlParameter("@id", UID))
        End Using
        Return Nothing
    End Function

    Public Shared Sub AddUserToGroup(UIDs() As Integer, GID As Integer)
        Using db = New ContextSql()
            ' With no non-deleted AccessRightsGroups row for GID, nothing is changed for any user.
            If db.AccessRightsGroups.Include("Lock").Count(Function(e) e.GroupID = GID And e.Deleted = False) = 0 Then
                'NO ACCESS RIGHT GOUP FOUND
                Exit Sub
            End If

            ' Change tracking stays off during the batch work and is switched back on before the
            ' context is disposed.
            db.Configuration.AutoDetectChangesEnabled = False
            Dim groupLatchIds As List(Of Integer) = db.AccessRightsGroups.Where(Function(e) e.GroupID = GID And e.Deleted = False).Select(Function(e) e.LatchID).ToList
            ' Latches listed for any group, deleted rows included, minus the target group's; e.g.
            ' group 5 on latches 10 and 11 and another group on 12 give groupLatchIds {10, 11} and
            ' otherLatchIds {12}.
            Dim otherLatchIds As List(Of Integer) = db.AccessRightsGroups.Where(Function(e) Not groupLatchIds.Contains(e.LatchID)).Select(Function(e) e.LatchID).ToList

            ' Order matters: pending undeleted rights go first, then deleted rights on the group's
            ' latches, so rights left on other latches are flagged Completed = False, Deleted =
            ' True as pending removals.
            EFBatchOperation.For(db, db.AccessRights).Where(Function(e) UIDs.Contains(e.UserID) And e.Completed = False And e.Deleted = False).Delete()
            EFBatchOperation.For(db, db.AccessRights).Where(Function(e) UIDs.Contains(e.UserID) And groupLatchIds.Contains(e.LatchID) And e.Deleted = True).Delete()
            EFBatchOperation.For(db, db.AccessRights).Where(Function(e) UIDs.Contains(e.UserID) And otherLatchIds.Contains(e.LatchID)).Update(Function(f) f.Completed, Function(g) False)
            EFBatchOperation.For(db, db.AccessRights).Where(Function(e) UIDs.Contains(e.UserID) And otherLatchIds.Contains(e.LatchID)).Update(Function(f) f.Deleted, Function(g) True)

            Dim tGD As GroupDef = db.GroupDefs.FirstOrDefault(Function(e) e.GroupID = GID)
            If tGD IsNot Nothing Then
                ' DTRID is copied only when a GroupDef row exists; otherwise the users keep their
                ' own.
                EFBatchOperation.For(db, db.UserDefs).Where(Function(e) UIDs.Contains(e.UserID)).Update(Function(f) f.DTRID, Function(g) tGD.DTRID)
            End If

            EFBatchOperation.For(db, db.UserGroups).Where(Function(e) UIDs.Contains(e.UserID)).Update(Function(f) f.GroupID, Function(g) GID)
            EFBatchOperation.For(db, db.AccessRights).Where(Function(e) UIDs.Contains(e.UserID)).Update(Function(f) f.Changed, Function(g) True)

            ' This count ignores Deleted, so any incomplete row of the group starts the insert
            ' stage.
            If db.AccessRightsGroups.Count(Function(e) e.GroupID = GID And e.Completed = False) > 0 Then
                For Each uid As Integer In UIDs
                    ' A user with no UserDef row is treated as PIN type EA.
                    Dim userPinType As String = "EA"
                    Dim userDefRow As UserDef = db.UserDefs.FirstOrDefault(Function(e) e.UserID = uid)
                    If userDefRow IsNot Nothing Then
                        userPinType = userDefRow.PINType
                    End If
                    Dim candidateLatchIds As List(Of Integer)
                    ' EA users take candidates from their own rights on other latches; other types
                    ' take the group's non-deleted latches that have a Lock.
                    If userPinType = "EA" Then
                        candidateLatchIds = db.AccessRights.Where(Function(e) e.UserID = uid And otherLatchIds.Contains(e.LatchID)).Select(Function(f) f.LatchID).ToList()
                    Else
                        candidateLatchIds = db.AccessRightsGroups.Include("Lock").Where(Function(e) e.GroupID = GID And e.Deleted = False And e.Lock IsNot Nothing).Select(Function(f) f.LatchID).ToList()
                    End If
                    Dim heldLatchIds As List(Of Integer) = (db.AccessRights.Where(Function(e) e.UserID = uid And candidateLatchIds.Contains(e.LatchID)).Select(Function(f) f.LatchID)).ToList
                    ' Only latches the user holds no right on get a new row, so a repeat call adds
                    ' no duplicates.
                    Dim latchesToAdd As List(Of Latch) = db.Latches.Where(Function(e) candidateLatchIds.Contains(e.LatchID) And Not heldLatchIds.Contains(e.LatchID)).ToList
                    Dim acrTooAdd As New List(Of AccessRight)
                    For Each cdo As Latch In latchesToAdd
                        acrTooAdd.Add(New AccessRight With {.UserID = uid, .LockSN = cdo.LockSN, .SlotNum = 99999, .LatchID = cdo.LatchID, .Deleted = False, .Completed = False, .Changed = True})
                    Next
                    EFBatchOperation.For(db, db.AccessRights).InsertAll(acrTooAdd)
                Next

                ' Stamps RecordType 1 locks whose LockSN appears in any right of the moved users.
                EFBatchOperation.For(db, db.lsLocks).Where(Function(e) e.RecordType = 1 And db.AccessRights.Where(Function(g) UIDs.Contains(g.UserID)).Select(Function(f) f.LockSN).Distinct().Contains(e.LockSN)).Update(Function(f) f.UpdateTime, Function(g) Now)
                Dim allTBud As List(Of UserDef) = db.UserDefs.Where(Function(e) UIDs.Contains(e.UserID)).ToList()
                For Each uDef As UserDef In allTBud
                    uDef.ModifyDateTime = Now
                    uDef.ModifyUser = "TEST"
                Next
                ' Writes back only ModifyDateTime and ModifyUser from the loaded list.
                EFBatchOperation.For(db, db.UserDefs).UpdateAll(allTBud, Sub(f) f.ColumnsToUpdate(Function(t) t.ModifyDateTime, Function(t) t.ModifyUser))

            End If
            db.Configuration.AutoDetectChangesEnabled = True
        End Using
    End Sub


End Class
