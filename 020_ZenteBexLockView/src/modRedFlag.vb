' Keeps a RedFlag entry, stored in the serialized jCollection in UserDef.MiscObj, in step with
' whether users share a dual PIN. RedFlagUser is the one routine here that rewrites MiscObj and
' triggers a permission refresh. The clearing and reassessment routines read each row's flag and
' call it per user. ReassessRedFlags groups active users by DualPin to flag sharers and clear
' holders of a unique dual, then clears flags on users who are not PIN based or are deleted.
' AddToDualsToReassess builds a quoted list in the form ReassessRedFlags accepts as its argument.
Option Strict Off
Option Explicit On
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.Helpers

Module modRedFlag

    'This module contains procedures and functions to manipulate the RedFlag object
    'in the MiscObj column in UserDef.

    Public sDualsToReassess As String = ""

    ''' <summary>
    ''' Rebuilds the RedFlag entry for the named user from the row's current MiscObj, writes it
    ''' back, then refreshes that user's permissions; exceptions are logged and swallowed.
    ''' </summary>
    Private Sub RedFlagUser(name As String, Optional flag As Boolean = True)

        Try

            Dim jc As New jCollection

            'RedFlag=0 and flag=True => RedFlag Set
            'RedFlag=1 and flag=True => no change
            'RedFlag=0 and flag=False => no change
            'RedFlag=1 and flag=False => RedFlag cleared

            Dim str As String = ""
            Dim rs As ADORecordset = db.ExecuteQuery("SELECT PIN, MiscObj FROM UserDef WHERE UserName='" & Replace(name, "'", "''") & "'")

            If Not rs.EOF Then

                If Not IsNull6(rs.Fields("MiscObj").Value) Then
                    'Already a RedFlag, possibly among other things.

                    jc.importString(rs.Fields("MiscObj").Value)
                    ' Removing first means the entry is rebuilt fresh below, so the collection
                    ' never holds two RedFlag entries whichever way flag goes.
                    jc.removeName("RedFlag")

                End If

                If flag Then
                    str = " : RedFlag SET for " & name
                    jc.AddInt("RedFlag", 1)
                    db.ExecuteSqlNonQuery("UPDATE UserDef SET MiscObj='" & Replace(jc.dumpString, "'", "''") & "' WHERE UserName='" & Replace(name, "'", "''") & "'")
                Else
                    ' With RedFlag removed, an empty collection means RedFlag was its only
                    ' content, so the column goes back to NULL and drops out of the MiscObj IS NOT
                    ' NULL scans elsewhere.
                    If jc.Count < 1 Then
                        db.ExecuteSqlNonQuery("UPDATE UserDef SET MiscObj=NULL WHERE UserName='" & Replace(name, "'", "''") & "'")
                    Else
                        ' Other entries exist, so RedFlag is kept as 0 alongside them; readers in
                        ' this module treat only 1 as flagged.
                        jc.AddInt("RedFlag", 0)
                        db.ExecuteSqlNonQuery("UPDATE UserDef SET MiscObj='" & Replace(jc.dumpString, "'", "''") & "' WHERE UserName='" & Replace(name, "'", "''") & "'")
                    End If
                End If

                ' Runs after whichever update was made, so permissions are refreshed on both set
                ' and clear; it is skipped when no row matches the name.
                HandleUserPermissionChange(GetUserIdFromName(name))
            End If

            ' Any path that did not set the flag, including a name with no UserDef row, is logged
            ' as cleared.
            If str = "" Then str = " : RedFlag CLEARED for " & name

            XLog(str, "", "DEBUG")

            jc.ZAP()
            rs.Close()

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns this user's DualPIN only when MiscObj holds RedFlag equal to 1; a missing user, NULL
    ''' MiscObj, a flag of 0 or a logged exception all give an empty string.
    ''' </summary>
    Public Function GetDualIfRedFlagged(uid As Integer) As String

        Try

            Dim mjc As New jCollection

            Dim rs As ADORecordset = db.ExecuteQuery(String.Format("SELECT DualPin, MiscObj FROM UserDef WHERE UserID = {0}", uid))
            If Not rs.EOF Then
                If Not IsNull6(rs.Fields("MiscObj").Value) Then

                    mjc.importString(rs.Fields("MiscObj").Value)
                    If mjc.qi("RedFlag").ii(0) = 1 Then
                        Dim dual As String = rs.Fields("DualPIN").Value
                        rs.Close()
                        Return dual
                    End If
                End If
            End If
            rs.Close()

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Same lookup as the UserID overload, keyed by UserName with single quotes doubled for the SQL
    ''' literal.
    ''' </summary>
    Public Function GetDualIfRedFlagged(name As String) As String
        Try

            Dim mjc As New jCollection

            Dim rs As ADORecordset = db.ExecuteQuery(String.Format("SELECT DualPin, MiscObj FROM UserDef WHERE Username='{0}'", Replace(name, "'", "''")))
            If Not rs.EOF Then
                If Not IsNull6(rs.Fields("MiscObj").Value) Then

                    mjc.importString(rs.Fields("MiscObj").Value)
                    If mjc.qi("RedFlag").ii(0) = 1 Then
                        Dim dual As String = rs.Fields("DualPIN").Value
                        rs.Close()
                        Return dual
                    End If
                End If
            End If
            rs.Close()

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return ""

    End Function

    Public Sub ClearUniqueDualViolators()

        'As part of the QA scrub of the transition to a unique dual environment,
        'LowerCrust performs a UCA which attempts to fix all the existing UDB errors.

        'This sub only looks at UserDef records with some content in MiscObj
        'and clears the RedFlag of every red-flagged user.

        Try

            Dim jc As New jCollection
            Dim rs As ADORecordset = db.ExecuteQuery("SELECT UserName, MiscObj FROM UserDef WHERE MiscObj IS NOT NULL")

            While Not rs.EOF
                ' Emptying the collection before each import stops entries from the previous row
                ' leaking into this row's check.
                jc.ZAP()
                jc.importString(rs.Fields("MiscObj").Value)
                ' RedFlagUser re-reads the row by name and runs its own queries while this
                ' recordset is still open.
                If jc.qi("RedFlag").ii(0) = 1 Then RedFlagUser(rs.Fields("UserName").Value, False)
                rs.MoveNext()
            End While
            rs.Close()

            jc.ZAP()

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    ''' <summary>
    ''' showResult only suppresses the no-violations message; when any user is flagged, the list is
    ''' always shown.
    ''' </summary>
    Public Sub DisplayUniqueDualViolators(Optional showResult As Boolean = True)
        Dim msg As String
        Dim cnt As Short

        Try

            msg = ""

            Dim jc As New jCollection
            Dim rs As ADORecordset = db.ExecuteQuery("SELECT UserName, MiscObj FROM UserDef WHERE MiscObj IS NOT NULL")

            While Not rs.EOF
                jc.ZAP()
                jc.importString(rs.Fields("MiscObj").Value)
                If jc.qi("RedFlag").ii(0) = 1 Then
                    msg = msg & vbCrLf & rs.Fields("UserName").Value
                    cnt += 1
                End If
                rs.MoveNext()
            End While

            jc.ZAP()
            rs.Close()

            If cnt = 0 Then
                If showResult Then FormHelper.ModalMsgError("There are no violations of the unique dual pin requirement.")

            Else
                ' For example, two flagged users give '2 users violate...' followed by each name
                ' on its own line, because msg adds a line break before every name.
                FormHelper.ModalMsgError(cnt & " users violate the unique dual pin requirement:" & vbCrLf & msg)

            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    Public Sub AddToDualsToReassess(toAdd As String)
        ' Empty input is ignored, so the list never gains an empty literal. Adding A1 then B'2
        ' gives 'A1','B''2'; duplicates are kept.
        If toAdd = "" Then Exit Sub
        If sDualsToReassess = "" Then
            sDualsToReassess = "'" + Replace(toAdd, "'", "''") + "'"
        Else
            sDualsToReassess = sDualsToReassess + ",'" + Replace(toAdd, "'", "''") + "'"
        End If
    End Sub

    Public Sub ReassessRedFlags(Optional str As String = "")

        ' The whole pass is skipped unless IsUniqueDual is true, leaving existing flags as they
        ' are.
        If IsUniqueDual Then

            'Go through the existing dual pins of UserDef records where PinBased=True and Deleted=False,
            'or, if str is passed in, through the duals it lists in single-quotes, comma-separated.
            'Users sharing a dual get RedFlagged; a user with a unique dual gets the RedFlag cleared.

            'Also need to check UserDef records with non-null MiscObj, those with PinBased=False and those
            'which are Deleted; their RedFlags are cleared.

            Try

                Dim jc As New jCollection

                Dim rs As New ADORecordset
                Dim rs2 As New ADORecordset

                Dim where As String = ""
                ' str is inserted into IN(...) as is, so it must already be a quoted,
                ' comma-separated list like the one AddToDualsToReassess builds.
                If str = "" Then
                    where = "PinBased=1"
                Else
                    where = "DualPin IN(" & str & ")"
                End If
                ' Counts active users per dual. Dual X held by two active users gives Dpcnt 2 and
                ' both are flagged, while dual Y held by one gives Dpcnt 1 and that user's flag is
                ' cleared.
                Dim sql As String = "SELECT DualPin, COUNT(DualPin) AS Dpcnt FROM UserDef WHERE " & where & " AND Deleted=0 GROUP BY DualPin"

                rs = db.ExecuteQuery(sql)

                InitPBar(rs.RecordCount, "Seek Dual Cred Violations")

                While Not rs.EOF
                    If rs.Fields("Dpcnt").Value > 1 Then
                        ' This query does not filter on Deleted or PinBased, so inactive holders
                        ' of a shared dual are flagged too; the final pass clears those, so it
                        ' must run after this loop.
                        sql = String.Format("SELECT UserName FROM UserDef WHERE DualPin='{0}'", rs.Fields("DualPIN").Value)
                        rs2 = db.ExecuteQuery(sql)

                        While Not rs2.EOF

                            RedFlagUser(rs2.Fields("UserName").Value, True)
                            rs2.MoveNext()
                        End While
                        rs2.Close()
                    Else
                        ' The count's filter finds the one active user holding this dual.
                        sql = String.Format("SELECT UserName, MiscObj FROM UserDef WHERE DualPin='{0}'", rs.Fields("DualPIN").Value) & " AND " & where & " AND Deleted=0"
                        rs2 = db.ExecuteQuery(sql)
                        If Not rs2.EOF AndAlso Not IsNull6(rs2.Fields("MiscObj").Value) Then
                            jc.ZAP()
                            jc.importString(rs2.Fields("MiscObj").Value)
                            If jc.qi("RedFlag").ii(0) = 1 Then RedFlagUser(rs2.Fields("UserName").Value, False)
                        End If
                        rs2.Close()
                    End If

                    SetPBar(-91)

                    rs.MoveNext()
                End While
                rs.Close()

                ' Clears any RedFlag on users who are not PIN based or are deleted, including ones
                ' flagged moments ago in the shared-dual branch.
                sql = "SELECT UserName, MiscObj FROM UserDef WHERE (PinBased=0 OR Deleted=1) AND MiscObj IS NOT NULL"
                rs2 = db.ExecuteQuery(sql)
                ' Reinitialises the progress bar for this second pass; ClosePBar is called once,
                ' after both passes.
                InitPBar(rs2.RecordCount, "Seeking Dual Credential Violations")
                While Not rs2.EOF

                    jc.ZAP()
                    jc.importString(rs2.Fields("MiscObj").Value)
                    If jc.qi("RedFlag").ii(0) = 1 Then RedFlagUser(rs2.Fields("UserName").Value, False)

                    SetPBar(-91)

                    rs2.MoveNext()
                End While

                ClosePBar()

                jc.ZAP()
                rs2.Close()

            Catch ex As Exception
                LogThisIDE(ex)
            End Try

        End If ' If IsUniqueDual Then

    End Sub


End Module
