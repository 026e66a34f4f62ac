Imports System.Data.Common
Imports System.Data.SqlClient
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.LockView.Helpers

<Obsolete("Since v5.6.7. Convert these method to lvupdate methods.")> Friend Module Utility

    ''' <summary>
    ''' CALL AT YOUR OWN RISK. No checks are made. Just updates lvDb.
    ''' </summary>
    Private ReadOnly _lvu As New lvupdate.clsUpdate

#Region "SQL"

    ''' <summary>
    ''' Returns 0 on any failure, including no matching latch, because GetSqlScalar throws on an
    ''' empty result.
    ''' </summary>
    Public Function GetLatchID(lsn As String, num As Short) As Integer
        Try
            Return GetSqlScalar(String.Format("SELECT LatchID FROM Latch WHERE LockSN = '{0}' AND LatchNum = {1}", Replace(lsn, "'", "''"), num))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Use this if you already know this lock has beens reset to the respective SA. No lvDb query.
    ''' If you don't already know, use GetLockStyle or GetLockStyleFromSN, but those are SLOW. We need to replace these with something fast.
    ''' </summary>
    Public Function LockIsDortaTro(ByVal lsn As String) As Boolean
        Return _lvu.LockIsDortaTro(lsn)
    End Function

#End Region

    Public Function HexToString(ByVal str As String) As String
        Return _lvu.hextopacket(str)
    End Function

    Public Function LockIsCurrent(ByVal lsn As String) As Boolean
        ' True when at least one type-1 row was polled no earlier than its last update.
        Return GetSqlScalar(String.Format("SELECT COUNT(LockSN) FROM lsLocks WHERE PollTime >= UpdateTime AND RecordType = 1 AND LockSN = '{0}'", Replace(lsn, "'", "''"))) <> 0
    End Function

    ''' <summary>
    ''' Given a username, return the UserID for that user.
    ''' Will return 0 if username = "-BLANK-" or name is not found. Handles error internally.
    ''' </summary>
    Public Function GetUserIdFromName(ByVal name As String) As Integer

        Try
            ' "-BLANK-" returns 0 without a query. A name that is not found makes GetSqlScalar
            ' throw, and that is logged before returning 0.
            If name <> "-BLANK-" Then
                Return GetSqlScalar(String.Format("SELECT UserID FROM UserDef WHERE Username = '{0}'", Replace(name, "'", "''")))
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Given Setup time and count and penalty time from wiz panels, set default Lockouts Object. Assigns in memory. Does not write to DB.
    ''' </summary>
    Public Sub SetObjectLockout(ByRef jc As JColDLL.jCollection, ByVal cnt As Short, ByVal timeMins As Short, ByVal penaltyMins As Short)
        _lvu.SetObjectLockout(jc, cnt, timeMins, penaltyMins)
    End Sub

    Public Function GetByteLockTypeFromSN(lsn As String) As Byte
        Return _lvu.GetByteLockTypeFromSN(lsn)
    End Function

    ''' <summary>
    ''' Initializes the system from a fresh EFI. 
    ''' For safety, be sure not to run this method from any VB6 related code or on any other existing database. 
    ''' Remember that the new MDF needs to have a different name or SQL Server will get confused.
    ''' </summary>
    Public Sub InitEfi()
        ' Each statement runs on its own. A failure partway sets EFI_Init to "False", but steps
        ' already run stay applied.
        Dim result As String = ""
        Dim sql As String = ""
        Try
            'Remove all current DTR-user preferences
            sql = "UPDATE UserDef SET DTRID = 0"
            ADOExtension.ExecuteSqlNonQuery(db, sql)

            'Remove all groups (groups will just become operators with access to all locks)
            sql = "DELETE FROM GroupDef"
            ADOExtension.ExecuteSqlNonQuery(db, sql)
            'Also if any operator is in any group, remove that relationship.
            sql = "UPDATE UserGroup SET GroupID = 0"
            ADOExtension.ExecuteSqlNonQuery(db, sql)

            'Give ALL operators access to ALL locks
            result = _lvu.GiveAllUsersAccess()
            ' Failure is detected only by the method name appearing in the returned text.
            If result.Contains("GiveAllUsersAccess") Then
                Throw New Exception("GiveAllUsersAccess error: " & result)
            End If

            'Mark as completed
            SettingsHelper.DbSet("EFI_Init", "True")
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            SettingsHelper.DbSet("EFI_Init", "False")
        End Try
    End Sub

    ''' <summary>
    ''' Function to return the hub latch number value (1-8), given a latch number (1-32). 
    ''' Use hid function to get the hubid that goes along with this latch number, or use specific latch name to get latch num and hubid info.
    ''' </summary>
    Public Function GetHubLatchNumFromLatchNum(ByVal num As Short) As String
        Dim iFoo As Short
        ' Maps 1-32 onto 1-8: 9 gives 1, and 16 gives 0, which is reported as "8".
        iFoo = num Mod 8
        If iFoo = 0 Then
            GetHubLatchNumFromLatchNum = "8"
        Else
            GetHubLatchNumFromLatchNum = iFoo
        End If
    End Function

    ''' <summary>
    ''' For multilatch locks, a latch name typically looks something like this: LATCH12/24 where the last digits 
    ''' are the Latch number/Hub ID. Function takes passed Latch number and returns the hubid portion of the name.
    ''' </summary>
    Public Function GetHubIDFromLatchNum(ByVal latchNum As Short) As String
        ' Hubs hold 8 latches each, so 1-8 gives 1, 9-16 gives 2 and 32 gives 4. The integer is
        ' returned as a String.
        Return ((latchNum - 1) \ 8) + 1
    End Function

    ''' <summary>
    ''' Given latch number and if DortaTro, MetroLock and MultiLatch32, return latch name formatted appropriately for DortaTro or ML32.
    ''' Use this function only for insertion into AR tree for now.
    ''' </summary>
    Public Function FormatLatchNameForARTree(ByVal name As String, ByVal num As Short, bML32 As Boolean, isDortaTro As Boolean, isMetro As Boolean) As String
        ' Name and name are the same parameter because VB ignores case. Without bML32 the name
        ' comes back unchanged.
        FormatLatchNameForARTree = Name
        If bML32 Then
            If isDortaTro Then
                If num = 32 Then
                    FormatLatchNameForARTree &= "-Main"
                Else
                    ' DortaTro suffixes count from 0 in hex, so latch 1 gets Hex2(0). Latch 32 gets
                    ' "-Main" instead.
                    FormatLatchNameForARTree = Name & "-" & Hex2(num - 1)
                End If
            ElseIf isMetro Then
                ' Only Metro latches 2-4 get a suffix (-CS1 to -CS3); the rest keep the bare name.
                If num > 1 And num < 5 Then
                    FormatLatchNameForARTree = Name & "-CS" & num - 1
                End If
            Else
                ' Latch 12 becomes "Name-2/4": hub 2, hub latch 4.
                FormatLatchNameForARTree = Name & "-" & GetHubIDFromLatchNum(num) & "/" & GetHubLatchNumFromLatchNum(num)
            End If
        End If
    End Function
    ''' <summary>
    ''' Unlike FormatLatchNameForARTree, this reads the lock type from the serial and has no Metro
    ''' branch.
    ''' </summary>
    Public Function GetLatchNameForARTree(lsn As String, idx As Short) As String
        GetLatchNameForARTree = _lvu.GetLatchName(lsn, idx)
        If _lvu.LockIsMultilatch(lsn) Then
            If _lvu.LockIsDortaTro(lsn) Then
                If idx = 32 Then
                    GetLatchNameForARTree = GetLatchNameForARTree & "-Main"
                Else
                    GetLatchNameForARTree = String.Format("{0}-{1}", GetLatchNameForARTree, Hex2(idx - 1))
                End If
            Else
                GetLatchNameForARTree = String.Format("{0}-{1}/{2}", GetLatchNameForARTree, GetHubIDFromLatchNum(idx), GetHubLatchNumFromLatchNum(idx))
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the first column of the first row. It throws when there are no rows or the value is
    ''' NULL, and also when Convert.ToInt32 cannot convert. The SQL text becomes the outer
    ''' exception's message.
    ''' </summary>
    Public Function GetSqlScalar(ByVal sql As String, ByVal conn As ADOConnection) As Integer
        Try
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(conn, sql)
                If rs.EOF Then
                    rs.Close()
                    Throw New Exception("Empty recordset")
                End If
                If VB6VariantMethods.IsNull6(rs.Fields(0).Value) Then
                    rs.Close()
                    Throw New NullReferenceException("NULL value returned")
                End If
                Dim result As Integer = Convert.ToInt32(rs.Fields(0).Value)
                rs.Close()
                Return result
            End Using
        Catch ex As Exception
            Throw New Exception(sql, ex)
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, but runs on the shared db connection.
    ''' </summary>
    Public Function GetSqlScalar(ByVal sql As String) As Integer
        Try
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sql)
                If rs.EOF Then
                    rs.Close()
                    Throw New Exception("Empty recordset")
                End If
                If VB6VariantMethods.IsNull6(rs.Fields(0).Value) Then
                    rs.Close()
                    Throw New NullReferenceException("NULL value returned")
                End If
                Dim result As Integer = Convert.ToInt32(rs.Fields(0).Value)
                rs.Close()
                Return result
            End Using
        Catch ex As Exception
            Throw New Exception(sql, ex)
        End Try
    End Function

    Public Function GetSqlString(ByVal sql As String) As String
        Try
            Dim rs As ADORecordset = ADOExtension.ExecuteQuery(db, sql)
            If rs.EOF Then
                rs.Close()
                Throw New Exception("Empty recordset.")
            End If
            If VB6VariantMethods.IsNull6(rs.Fields(0).Value) Then
                rs.Close()
                Throw New Exception("Null value returned.")
            End If
            Dim result As String = Convert.ToString(rs.Fields(0).Value)
            rs.Close()
            Return result
        Catch ex As Exception
            ' Unlike GetSqlScalar, the message keeps the inner error text rather than the SQL.
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

End Module
