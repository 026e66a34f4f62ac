Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate.modErrorLogging
Imports ZenteBex.lvupdate.modUpdate
Imports ZenteBex.lvupdate.modLockServ
Imports ZenteBex.lvupdate.modJcProxy
Imports ZenteBex.lvupdate.modTime
Imports ZenteBex.lvupdate.LvuUtility

Module modEFI


    ''' <summary>
    ''' Builds the image to send to the lock. It always sets isNewLock, and for a lock that is in
    ''' the Locks table it replaces dbIs with the database image. Exceptions are logged and
    ''' rethrown.
    ''' </summary>
    Public Function GetNewLockImageEfi(lsn As String, ByRef lockIs As jCollection, ByRef dbIs As jCollection, ByRef isNewLock As Boolean) As jCollection
        Try
            Dim lockType As Byte = GetByteLockType(lsn, lockIs)   '   Get the LockType   from the current lock image.

            Dim userCnt = 0
            If lockIs.Contains("Users") Then userCnt = lockIs.qi("Users").Count
            Xlog($"Lock begins with {userCnt} USERS in GetNewLockImageEFI()")


            '
            '   LENEL15KUSERFW      Test the current lock image for the 15K User FW Lockset bug...
            '
            Dim lenel15KUserFwDetected As Boolean
            If userCnt > 0 Then
                Dim usersToTest As Integer

                If userCnt < 5 Then
                    usersToTest = userCnt
                Else
                    usersToTest = 4
                End If

                Dim loopCnt As Integer = 0
                For Each user As jCollection In lockIs.qi("Users").Nodes
                    loopCnt += 1
                    ' The length check runs before Substring, so names shorter than 4 characters
                    ' do not throw. A missing NameText reads as empty.
                    If user.qi("NameText").sst("").Length >= 4 _
                                        AndAlso user.qi("NameText").st.Substring(0, 4) = "@@@@" _
                                        Then
                        lenel15KUserFwDetected = True
                        LogThisIDE_LVU("NOTE: *** USER ACCESS IS BEING REBUILT after 15K Users FW Conversion ***", False)
                    End If

                    If loopCnt > usersToTest _
                                            OrElse lenel15KUserFwDetected Then
                        Xlog("NOTE: *** EXIT 15K User CORRUPTION TEST ***")
                        Exit For
                    End If

                Next
            End If


            Dim prevDataJc As jCollection

            '   
            '   For very old sites where the Locks table is not populated (often bc of old data conversions)...
            '       ...has the LockSn in the Locks table?
            If GetSqlScalar($"SELECT COUNT(*) from Locks WHERE LockSN='{Replace(lsn, "'", "''")}'") = 0 Then

                isNewLock = True
                dbIs = New jCollection   'Empty db image means new lock.
                '

                '
                ' --------------- LENEL15KUSERFW ------------
                '
                '   ReAct bug fix for new users not added to new locks.
                '
                If lenel15KUserFwDetected Then
                    ' Drop the corrupted user list so none of its users is carried into the image
                    ' for the new lock.
                    lockIs.removeName("Users")
                    lockIs.AddList("Users", New jCollection) 'Users node, and then the nodes for each user.
                End If


                LogThisIDE_LVU($"Evaluating New Lock SN {lsn} in GetNewLockImageEFI", False)

                ' Scrub a clone so lockIs keeps what the lock actually reported.
                prevDataJc = lockIs.clone

                Dim cx = prevDataJc.qi("Users").Count


                '
                '   Remove cards that are not configured to operate at this lock.  This fixes a problem when using a ReAct Template.
                '
                ScrubLockImage(lsn, prevDataJc, lockType, False)

                Dim cy = prevDataJc.qi("Users").Count
                If cx <> cy Then
                    LogThisIDE_LVU($"WARN: new lock user(s) were denied: UserCnt before: {cx} after: {cy}", False)
                End If

                '
                '   end of new lock
                '------------------------------------------------------------------------------------------
            Else

                isNewLock = False

                ' For a known lock, the lock's own image is scrubbed in place before any
                ' comparison.
                ScrubLockImage(lsn, lockIs, lockType, True)   '   LENEL15KUSERFW

                '
                '   Get the lock object saved after the previous update.
                '
                Dim lockWas As jCollection = GetLockObject(lsn, "WAS")

                ' Fewer than 10 entries counts as having no usable saved image. The lock's current
                ' report becomes the baseline.
                If lockWas.Count < 10 Then
                    LogThisIDE_LVU("FIRST TIME CONNECTION FOR LOCK MANUALLY ADDED TO DB... " & lsn, False)

                    If lenel15KUserFwDetected Then
                        lockIs.removeName("Users")
                        lockIs.AddList("Users", New jCollection)
                    End If

                    lockWas = lockIs.clone

                    If (lockType And 32) <> 0 AndAlso Not IsDylan(lsn) Then
                        lockWas.removeName("LatchFunc")
                    End If

                    ' These are dropped from the baseline only. lockIs still has them.
                    lockWas.removeName("HardNetEnable")
                    lockWas.removeName("HardTempEnable")
                Else
                    If lenel15KUserFwDetected Then
                        ' The corrupted user list is never compared. The users saved after the
                        ' previous update take its place, so the comparison sees no user change
                        ' coming from the lock.
                        lockIs.removeName("Users")
                    End If

                    '
                    '   Copy the user array from the previous update.
                    '
                    If lockWas.Contains("Users") Then
                        Xlog($"Lock had {lockWas.qi("Users").Count} users after previous update.")
                        If lenel15KUserFwDetected Then
                            lockIs.AddList("Users", lockWas.qi("Users"))
                        End If
                    Else
                        Xlog("Lock had zero users after previous update.")
                        If lenel15KUserFwDetected Then
                            lockIs.AddList("Users", New jCollection)
                        End If
                    End If
                End If

                ' prevDataJc is a clone, so the edits and merges below leave dbIs as the plain
                ' database image.
                dbIs = MakeLockObjectFromTables(lsn)
                prevDataJc = dbIs.clone

                If LogAll Then
                    If prevDataJc.Contains("Users") Then
                        LogThisIDE_LVU($"Database begins with {prevDataJc.qi("Users").Count} users in GetNewLockImageEFI()", False)
                    Else
                        LogThisIDE_LVU("Database begins with zero users in GetNewLockImageEFI()", False)
                    End If
                End If

                ValidateLatchFunc(lockIs, prevDataJc, lockWas, lsn)

                If lockIs.Contains("VerInfo") Then
                    ' Whenever the lock reports these, they are removed from the database copy.
                    ' They reach the result only through Adds or Edits.
                    prevDataJc.removeName("VerInfo")
                    lockWas.removeName("VerInfo")
                End If

                If (lockIs.Contains("CardAccessType")) Then
                    prevDataJc.removeName("CardAccessType")
                    lockWas.removeName("CardAccessType")
                End If

                Dim Adds As jCollection = GetYourAdds(lockIs, prevDataJc, lockWas)

                ' After PreProcessUserAddsEfi, Adds has no Users node. Slot values may already
                ' have been written into prevDataJc before Removes and Edits are computed.
                If DorteTia.VB6Library.VB6SpecialMethods.AutoNew6(Adds).Count > 0 Then

                    '
                    '   Remove UseCanOpen and RequireCanOpen from the Time group 
                    '
                    Adds.removeName("UseCanOpen")
                    Adds.removeName("RequireCanOpen")

                    PreProcessUserAddsEfi(Adds, prevDataJc)
                End If

                Dim Removes As jCollection = GetYourRemovals(lockIs, prevDataJc, lockWas)

                If DorteTia.VB6Library.VB6SpecialMethods.AutoNew6(Removes).Count > 0 Then

                    '
                    '   Never allow NetworkLock to be removed.
                    '
                    If Removes.Contains("NetworkLock") Then
                        LogThisIDE_LVU("WARN: lock tried to remove NetworkLock parameter - DENIED!", False)
                        Removes.removeName("NetworkLock")
                    End If

                    '
                    '   Remove normally protected latchtimes removes from the Time group - Don't let a lock change these values.
                    '   Also remove UseCanOpen and RequireCanOpen from the Time group 
                    '   Also remove Alerts, LatchFunc and Users from Lock.
                    '
                    Removes.removeName("LanTimes")
                    ' Names removed from Removes survive the difference step. The lock can never
                    ' delete latch times, Time, Alerts, LatchFunc or Users.
                    Removes.removeName("LockOpenTime")
                    Removes.removeName("Time")
                    Removes.removeName("UseCanOpen")
                    Removes.removeName("RequireCanOpen")
                    Removes.removeName("Alerts")

                    Removes.removeName("LatchFunc")
                    Removes.removeName("Users")
                End If

                Dim Edits As jCollection = GetYourEdits(lockIs, prevDataJc, lockWas)

                If DorteTia.VB6Library.VB6SpecialMethods.AutoNew6(Edits).Count > 0 Then


                    ' This runs before UseCanOpen, RequireCanOpen and Users are stripped, so it
                    ' sees the full edit set.
                    ProcessLatchEdits(prevDataJc, Edits, lsn)


                    '
                    '   Remove UseCanOpen and RequireCanOpen from the Time group 
                    '
                    Edits.removeName("UseCanOpen")
                    Edits.removeName("RequireCanOpen")

                    PreProcessUserEditsEfi(Edits, prevDataJc)

                    '
                    '   See if the user changed the Time.Timezone.  If so then update the TimezoneName.
                    '
                    If Edits.Contains("Time") _
                        AndAlso Edits.qi("Time").Contains("Timezone") Then
                        ' CShort throws OverflowException if the value is outside the Int16 range.
                        ' " Changed" is appended to the name built from the bias.
                        prevDataJc.qi("Time").qi("TimezoneName").st = MakeTzNameFromBias(CShort(Edits.qi("Time").qi("Timezone").ii(-6))) & " Changed"
                    End If

                End If


                ' Order matters. Additions are merged, then removals are subtracted, then edits
                ' are merged last, so a removal in this pass cannot discard an edit.
                prevDataJc = jcUnionLVU(Adds, prevDataJc)

                prevDataJc = jcDiffLVU(prevDataJc, Removes, 1)

                prevDataJc = jcUnionLVU(Edits, prevDataJc)

            End If


            If LogAll Then
                If prevDataJc.Contains("Users") Then
                    Xlog($"GetNewLockImageEFI() sending {prevDataJc.qi("Users").Count} users to lock")
                Else
                    Xlog("GetNewLockImageEFI() sending 0 users to lock")
                End If
            End If

            Return prevDataJc


        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' jc is changed in place. Only users present in both lists get the lock's Slot value.
    ''' </summary>
    Private Sub PreProcessUserAddsEfi(add As jCollection, ByRef jc As jCollection)
        Try

            '
            '   Prevent accidental change of user slot.  Lockset MTU's do not know which slot to add, so strip these from the list and ignore on the server in lv!!
            '
            If add.Contains("Users") _
            AndAlso jc.Contains("Users") Then

                For Each user As jCollection In add.qi("Users").Nodes
                    If user.Contains("Slot") _
                        AndAlso jc.qi("Users").Contains(user.name) Then
                        jc.qi("Users").qi(user.name).qi("Slot").i = user.qi("Slot").ii(99999)
                        Xlog("EFI lock added a user slot in PreProcessUserAddsEFI")
                    End If
                Next

            End If


        Catch ex As Exception
            ' Errors are logged and swallowed here. The caller goes on with whatever was merged
            ' before the failure.
            LogThisIDE_LVU(ex)
        Finally
            ' This runs in Finally, so Users is stripped even after an error. User additions
            ' reported by the lock never reach the merge below. Only Slot values of users already
            ' in the database image are taken.
            add.removeName("Users")
        End Try
    End Sub


    Private Sub PreProcessUserEditsEfi(from As jCollection, ByRef [to] As jCollection)
        Try

            '
            '   Prevent accidental change of user slot.  Lockset MTU's do not know which slot to add, so strip these from the list and ignore on the server in lv!!
            '
            If from.Contains("Users") AndAlso [to].Contains("Users") Then

                For Each user As jCollection In from.qi("Users").Nodes
                    If user.Contains("Slot") _
                        AndAlso [to].qi("Users").Contains(user.name) Then
                        [to].qi("Users").qi(user.name).qi("Slot").i = user.qi("Slot").ii(99999)
                        Xlog("EFI Lock edited a user slot in PreProcessUserEditsEFI")
                    End If
                Next

            End If

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            ' As with adds, Users is always stripped, so lock-side user edits only ever change
            ' Slot values of users already in the database image.
            from.removeName("Users")
        End Try
    End Sub



End Module
