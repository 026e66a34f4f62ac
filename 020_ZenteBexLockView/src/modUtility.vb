' Shared helpers that look up and store lock, latch, user and key/value data through the db
' connection, and build latch display names. Most lookups go through GetSqlScalar, which throws on
' an empty or NULL result, so callers such as GetLatchID and GetUserIDFromName catch that and fall
' back to 0. The DbKeys helpers replace a key's value by deleting and then inserting rows under
' one key name. They log errors rather than raise them, and their readers return the caller's
' default when nothing is found. Latch naming splits a latch number into a hub and a slot within
' groups of eight, with separate forms for DortaTro and Metro locks.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.VB6Library.VB6VariantMethods
Imports ZenteBex.lvUpdate
Imports ZenteBex.JColDLL

Module modUtility
    ''' <summary>
    ''' Returns 0 when no Latch row matches, the value is NULL or the query fails, since
    ''' GetSqlScalar throws in each of those cases; single quotes in the serial are doubled so the
    ''' value stays inside its SQL literal.
    ''' </summary>
    Public Function GetLatchID(ByVal LSN As String, ByVal LNum As Short) As Integer
        Dim iLatchId As Integer
        Try
            iLatchId = GetSqlScalar(String.Format("SELECT LatchID FROM Latch WHERE LockSN = '{0}' AND LatchNum = {1}", Replace(LSN, "'", "''"), LNum))
        Catch ex As Exception
            iLatchId = 0
        End Try
        Return iLatchId
    End Function
    Public Function BoolToInt(ByVal inBool As Boolean) As Integer
        If inBool Then Return 1
        Return 0
    End Function
    Public Function LockIsDortaTro(ByVal LSN As String) As Boolean
        Return New lvUpdate.clsUpdate().LockIsDortaTro(LSN)
    End Function

    Public Function hexToString(ByVal inhex As String) As String
        Return New lvUpdate.clsUpdate().hextopacket(inhex)
    End Function

    ''' <summary>
    ''' True when at least one RecordType 1 row for this serial has PollTime at or after UpdateTime.
    ''' COUNT always returns a row, so only query errors escape, and they are not caught here.
    ''' </summary>
    Public Function LockIsCurrent(sLSN As String) As Boolean
        If GetSqlScalar(String.Format("SELECT COUNT(LockSN) FROM lsLocks WHERE PollTime >= UpdateTime AND RecordType = 1 AND LockSN = '{0}'", Replace(sLSN, "'", "''"))) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function GetUserIDFromName(ByVal sUname As String) As Integer
        Try
            ' The -BLANK- placeholder maps straight to 0 without querying.
            If sUname <> "-BLANK-" Then
                Return GetSqlScalar(String.Format("SELECT UserID FROM UserDef WHERE Username = '{0}'", Replace(sUname, "'", "''")))
            Else
                Return 0
            End If
        Catch ex As Exception
            ' An unknown name also lands here, because GetSqlScalar throws on an empty result, so
            ' it is logged and returns the same 0 as the placeholder.
            LogThisIDE("EOF in GetUserIDFromName on: " & sUname, "", True)
            Return 0
        End Try
    End Function

    Public Sub SetObjectLockout(ByRef jcIn As jCollection, ByVal iBadCnt As Short, ByVal iBaseTimeMins As Short, ByVal iPenaltyMins As Short)
        Call New lvUpdate.clsUpdate().SetObjectLockout(jcIn, iBadCnt, iBaseTimeMins, iPenaltyMins)
    End Sub

    ''' <summary>
    ''' Replaces any existing value by deleting and then inserting; the two steps are caught
    ''' separately, so a failed delete is logged and the insert is still attempted.
    ''' </summary>
    Public Sub SetDbKeyValue(ByVal sKeyname As String, ByVal sKeyval As String)
        Try
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("DELETE FROM DbKeys WHERE DbKeyName='{0}'", Replace(sKeyname, "'", "''")))
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR on DELETE SetDbKeyValue({0}, {1})-->{2}{3}", sKeyname, sKeyval, vbCrLf, ex.ToString), "", True)
        End Try
        Try
            ' TIMEFUNCTION goes into the statement without quotes, so the database reads it as SQL
            ' text rather than as a string value.
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES('{0}','{1}',{2})", Replace(sKeyname, "'", "''"), Replace(sKeyval, "'", "''"), SQLdbHandler.TIMEFUNCTION))
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR on INSERT SetDbKeyValue({0}, {1})-->{2}{3}", sKeyname, sKeyval, vbCrLf, ex.ToString), "", True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns sDefault when no row exists or the query fails; if several rows share the name, only
    ''' the first is read.
    ''' </summary>
    Public Function GetDbKeyValue(ByVal sKeyName As String, Optional ByVal sDefault As String = "") As String
        Dim sKeyVal As String = sDefault
        Try
            Using rsKey As ADORecordset = ADOExtension.ExecuteQuery(db, String.Format("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName='{0}'", Replace(sKeyName, "'", "''")))
                If Not rsKey.EOF Then
                    ' A NULL DbKeyValue makes CStr throw, which is logged and leaves the default
                    ' in place.
                    sKeyVal = CStr(rsKey.Fields("DbKeyValue").Value)
                End If
            End Using
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR in GetDbKeyValue({0}, {1})-->{2}{3}", sKeyName, sDefault, vbCrLf, ex.ToString), "", True)
        End Try
        Return sKeyVal
    End Function
    ''' <summary>
    ''' Follows the same delete-then-insert pattern as SetDbKeyValue, but writes the date as a
    ''' quoted string from DateToStringForDb and leaves the value empty unless one is given.
    ''' </summary>
    Public Sub SetDbKeyDate(ByVal sKeyname As String, ByVal keyDate As Date, Optional ByVal sKeyVal As String = "")
        Try
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("DELETE FROM DbKeys WHERE DbKeyName='{0}'", Replace(sKeyname, "'", "''")))
        Catch ex As Exception
            LogThisIDE(String.Format("<--DELETE FAIL in SetDbKeyDate({0})-->{1}{2}", sKeyname, vbCrLf, ex.ToString), "", True)
        End Try
        Try
            ADOExtension.ExecuteSqlNonQuery(db, String.Format("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES('{0}','{1}','{2}')", Replace(sKeyname, "'", "''"), Replace(sKeyVal, "'", "''"), SQLdbHandler.DateToStringForDb(keyDate)))
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR on INSERT in SetDbKeyDate({0}, {1})-->{2}{3}", sKeyname, sKeyVal, vbCrLf, ex.ToString), "", True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns datDefault when the key is absent, the query fails or the stored value cannot be
    ''' converted to a date.
    ''' </summary>
    Public Function GetDbKeyDate(ByVal sKeyName As String, ByVal datDefault As Date) As Date
        Dim keyDate As Date = datDefault
        Try
            Using rsKey As ADORecordset = ADOExtension.ExecuteQuery(db, String.Format("SELECT DbKeyDate FROM DbKeys WHERE DbKeyName='{0}'", Replace(sKeyName, "'", "''")))
                If Not rsKey.EOF Then
                    keyDate = CDate(rsKey.Fields("DbKeyDate").Value)
                End If
            End Using
        Catch ex As Exception
            LogThisIDE(String.Format("<--ERROR in GetDbKeyDate({0})-->{1}{2}", sKeyName, vbCrLf, ex.ToString), "", True)
        End Try
        Return keyDate
    End Function
    Public Function GetByteLockTypeFromSN(ByVal LSN As String) As Byte
        Return New lvUpdate.clsUpdate().GetByteLockTypeFromSN(LSN)
    End Function

    ''' <summary>
    ''' Clears DTRID on every user, deletes all group definitions, resets group links and then
    ''' grants every user access through clsUpdate. It records the outcome in the EFI_Init key as
    ''' True or Fail, and statements already run before an error stay applied.
    ''' </summary>
    Public Sub InitEFI()
        Dim m_Update As lvUpdate.clsUpdate = New lvUpdate.clsUpdate()
        Dim sStatus As String = ""
        Dim sSQL As String = ""
        On Error GoTo Err_InitEFI

        LogThisIDE("--> BEGIN Initialization of EFI Feature...", "", True)
        sSQL = "UPDATE UserDef SET DTRID = 0"
        ExecuteSqlNonQuery(db, sSQL)

        sSQL = "DELETE FROM GroupDef"
        ExecuteSqlNonQuery(db, sSQL)

        sSQL = "UPDATE UserGroup SET GroupID = 0"
        ExecuteSqlNonQuery(db, sSQL)

        sStatus = m_Update.GiveAllUsersAccess()

        ' GiveAllUsersAccess reports problems only through its returned text, so finding its own
        ' name there counts as failure and is raised as error 4440 into the handler.
        If InStr(1, sStatus, "GiveAllUsersAccess") > 0 Then Err.Raise(4440, "InitEFI", "GiveAllUsersAccess reported issues...")

        SetDbKeyValue("EFI_Init", "True")

Exit_InitEFI:
        ' Resume Next stops an error during cleanup or logging from jumping back into the handler,
        ' which would loop.
        On Error Resume Next
        m_Update = Nothing
        LogThisIDE(sStatus, "", True)
        Exit Sub
Err_InitEFI:
        sStatus &= vbCrLf & "Error Initializing EFI feature: " & Err.Number & " " & Err.Description
        MsgBox6("Error Initializing EFI feature", vbExclamation, "Please Contact LockView Support")
        ' Any failing step reaches this point, including the raised 4440, and afterwards the exit
        ' path still logs the status with the error details appended.
        SetDbKeyValue("EFI_Init", "Fail")
        GoTo Exit_InitEFI
    End Sub

    ''' <summary>
    ''' Gives a latch's 1-to-8 slot within its group of eight. For example, 11 Mod 8 is 3, while 16
    ''' Mod 8 is 0, which maps to 8, and an input of 0 also yields 8.
    ''' </summary>
    Public Function GetHubLatchNumFromLatchNum(ByVal Latchnum As Short) As String
        Dim intHubLatchNum As Short = CShort(Latchnum Mod 8)
        If intHubLatchNum = 0 Then
            Return "8"
        Else
            Return CStr(intHubLatchNum)
        End If
    End Function
    ''' <summary>
    ''' Gives the 1-based group of eight a latch falls in: latch 11 gives (10 \ 8) + 1 = 2, latch 16
    ''' gives 2, latch 17 gives 3.
    ''' </summary>
    Public Function GetHubIDFromLatchNum(ByVal latchNum As Short) As String
        Return CStr(CShort((latchNum - 1) \ 8 + 1))
    End Function

    ''' <summary>
    ''' Without bML32 the name is returned unchanged. bDortaTro is checked before bMetro, so a lock
    ''' with both flags set follows the DortaTro rules.
    ''' </summary>
    Public Function FormatLatchNameForARTree(ByVal lName As String, ByVal lNum As Short, ByVal bML32 As Boolean, ByVal bDortaTro As Boolean, ByVal bMetro As Boolean) As String
        Dim sFormat As String = lName
        Dim sHubID As String
        Dim sHubLatchNum As String
        Dim iFormattedLatchNum As Short

        If bML32 Then
            'MultiLatch 32
            If bDortaTro Then
                'DortaTro
                If lNum = 32 Then
                    'Main latch
                    sFormat &= "-Main"
                Else
                    'Second level latch
                    iFormattedLatchNum = CShort(lNum - 1)
                    ' Second level DortaTro latches are shown from lNum - 1, so latch 11 is
                    ' displayed from the value 10.
                    sFormat = String.Format("{0}-{1}", lName, Hex2(iFormattedLatchNum))
                End If
            Else
                'Metro or Electronic
                If bMetro Then
                    ' Only latches 2 to 4 get a CS suffix, numbered 1 to 3, and every other Metro
                    ' latch keeps the plain name.
                    If lNum > 1 And lNum < 5 Then
                        ' Metro Latch
                        sFormat = String.Format("{0}-CS{1}", lName, lNum - 1)
                    End If
                Else
                    'Our typical Electronic
                    sHubID = GetHubIDFromLatchNum(lNum)
                    sHubLatchNum = GetHubLatchNumFromLatchNum(lNum)
                    ' For example, name Door with latch 11 becomes Door-2/3.
                    sFormat = String.Format("{0}-{1}/{2}", lName, sHubID, sHubLatchNum)
                End If
            End If
        End If

        Return sFormat

    End Function

    ''' <summary>
    ''' Starts from the stored latch name for the serial and applies the same suffix rules as
    ''' FormatLatchNameForARTree, reading the lock type from clsUpdate instead of from flags. Locks
    ''' that are not multilatch return the stored name as is.
    ''' </summary>
    Public Function GetLatchNameForARTree(ByVal LSN As String, ByVal iLnum As Short) As String
        Dim sStr As String = ""
        Dim m_Update As lvUpdate.clsUpdate = New lvUpdate.clsUpdate()
        sStr = m_Update.GetLatchName(LSN, iLnum)
        ' This path has no Metro branch. Every multilatch lock that is not DortaTro gets the
        ' hub/latch form.
        If m_Update.LockIsMultilatch(LSN) Then
            If m_Update.LockIsDortaTro(LSN) Then
                'DortaTro
                If iLnum = 32 Then
                    'Main latch
                    sStr &= "-Main"
                Else
                    'Second level latch
                    Dim iFormattedLatchNum As Short
                    iFormattedLatchNum = CShort(iLnum - 1)
                    sStr = String.Format("{0}-{1}", sStr, Hex2(iFormattedLatchNum))
                End If
            Else
                'Electronic
                Dim sHubID As String = GetHubIDFromLatchNum(iLnum)
                Dim sHubLatchNum As String = GetHubLatchNumFromLatchNum(iLnum)
                sStr = String.Format("{0}-{1}/{2}", sStr, sHubID, sHubLatchNum)
            End If
        End If
        m_Update = Nothing
        Return sStr
    End Function

    Public Function IsElockSys() As Boolean
        Return Not bIsDortaTroSystem
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as Int32. Empty results, NULLs, conversion
    ''' failures and query errors all surface as a plain Exception whose message carries the
    ''' original message and the query, so the original exception type is lost.
    ''' </summary>
    Public Function GetSqlScalar(ByVal sSQL As String, ByVal connDb As ADOConnection) As Integer
        Try
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(connDb, sSQL)
                If rs.EOF Then
                    rs.Close()
                    Throw New Exception("FYI - Empty recordset")
                Else
                    If IsNull6(rs.Fields(0).Value) Then
                        rs.Close()
                        Throw New NullReferenceException("FYI - NULL value returned")
                    Else
                        Dim sOut As Integer = Convert.ToInt32(rs.Fields(0).Value)
                        rs.Close()
                        Return sOut
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("{0} in GetSqlScalar on query:{1} --> {2}", ex.Message, vbCrLf, sSQL))
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, but always runs against the shared db connection.
    ''' </summary>
    Public Function GetSqlScalar(ByVal sSQL As String) As Integer
        Try
            Using rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
                If rs.EOF Then
                    rs.Close()
                    Throw New Exception("FYI - Empty recordset")
                Else
                    If IsNull6(rs.Fields(0).Value) Then
                        rs.Close()
                        Throw New NullReferenceException("FYI - NULL value returned")
                    Else
                        Dim sOut As Integer = Convert.ToInt32(rs.Fields(0).Value)
                        rs.Close()
                        Return sOut
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("{0} in GetSqlScalar on query:{1} --> {2}", ex.Message, vbCrLf, sSQL))
        End Try
    End Function
    ''' <summary>
    ''' String counterpart of GetSqlScalar on the shared db connection, with the same wrapping of
    ''' every failure into an Exception that names the query.
    ''' </summary>
    Public Function GetSqlString(ByVal sSQL As String) As String
        Try
            Dim rs As ADORecordset = ADOExtension.ExecuteQuery(db, sSQL)
            If rs.EOF Then
                rs.Close()
                Throw New NullReferenceException("FYI - Empty recordset")
            Else
                If IsNull6(rs.Fields(0).Value) Then
                    rs.Close()
                    Throw New NullReferenceException("FYI - NULL value returned")
                Else
                    Dim sout As String = Convert.ToString(rs.Fields(0).Value)
                    rs.Close()
                    Return sout
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("{0} in GetSqlString on query:{1} --> {2}", ex.Message, vbCrLf, sSQL))
        End Try
    End Function
End Module
