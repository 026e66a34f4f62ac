' Helper routines for lock updates: a stored global alert settings object, scalar and string
' queries against the lock tables, credential calls that wrap clsCrypt, binary-string and parity
' building, and latch naming. GetSqlScalar and GetSqlString are the query core. They rethrow any
' failure with the SQL text appended, and callers such as GetLatchConfig and GetLatchNameLVU catch
' these to fall back to defaults. Latch naming runs from GetLatchNameLVU through
' LockIsMultilatchLVU and LockIsDortaTroLVU into GetDefaultLatchNameLVU and the hub and slave
' helpers.
Imports Windows.IxlaLix
Imports Windows.LvSysParamUtil
Imports System.Data.Odbc
Imports Windows.TagIdManager
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL
Imports ZenteBex.lvCred
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Models
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.lvupdate.Services

Public Module LvuUtility
	''' <summary>
	''' "X" marks a missing setting. In that case defaults are built with BattAlertArmed removed and
	''' Global set to 1, then saved, so later calls import the stored string instead.
	''' </summary>
	Public Function GetGlobalAlertsObjectLVU() As jCollection
		Dim globalAlertsObject = New JColDLL.jCollection()
		Dim tmpData = SettingsHelper.DbGet("GlobalAlert", "X")

		If tmpData = "X" Then
			globalAlertsObject = GetDefaultAlertsObject()
			globalAlertsObject.qi("Alerts").removeName("BattAlertArmed")
			globalAlertsObject.qi("Alerts").qi("Global").i = 1
			SettingsHelper.DbSet("GlobalAlert", globalAlertsObject.dumpString())
		Else
			globalAlertsObject.importString(tmpData)
		End If

		Return globalAlertsObject.clone()
	End Function

	''' <summary>
	''' Six alert flags default to 0, except BattAlertArmed at 1. Repeat level 1 fires every 10
	''' minutes, 2 times, and levels 2 and 3 are zero.
	''' </summary>
	Private Function GetDefaultAlertsObject() As jCollection
		Dim myObject As JColDLL.jCollection = New JColDLL.jCollection()

		myObject.AddList("Alerts", New JColDLL.jCollection())
		myObject.qi("Alerts").AddInt("BreakIn", 0)
		myObject.qi("Alerts").AddInt("Ajar", 0)
		myObject.qi("Alerts").AddInt("BattAlert", 0)
		myObject.qi("Alerts").AddInt("OverDue", 0)
		myObject.qi("Alerts").AddInt("Global", 0)
		myObject.qi("Alerts").AddInt("TempAlert", 0)
		myObject.qi("Alerts").AddInt("BattAlertArmed", 1)

		myObject.qi("Alerts").AddList("AlertRepeats", New JColDLL.jCollection())
		myObject.qi("Alerts").qi("AlertRepeats").AddInt("MinsLevel1", 10)
		myObject.qi("Alerts").qi("AlertRepeats").AddInt("TimesLevel1", 2)
		myObject.qi("Alerts").qi("AlertRepeats").AddInt("MinsLevel2", 0)
		myObject.qi("Alerts").qi("AlertRepeats").AddInt("TimesLevel2", 0)
		myObject.qi("Alerts").qi("AlertRepeats").AddInt("MinsLevel3", 0)
		myObject.qi("Alerts").qi("AlertRepeats").AddInt("TimesLevel3", 0)

		Return myObject.clone()
	End Function

	''' <summary>
	''' Counts type-1 lsLocks rows for the serial whose PollTime has reached UpdateTime. Single
	''' quotes are doubled to keep the literal intact, and query errors propagate from GetSqlScalar.
	''' </summary>
	Public Function LockIsCurrent(lsn As String) As Boolean
		Return GetSqlScalar(String.Format("SELECT COUNT(LockSN) FROM lsLocks WHERE PollTime >= UpdateTime AND RecordType = 1 AND LockSN = '{0}'",
						  Replace(lsn, "'", "''"))) > 0
	End Function

	''' <summary>
	''' Same check as LockIsCurrent, but it compares IsTime against UpdateTime.
	''' </summary>
	Public Function DbIsCurrent(lsn As String) As Boolean
		Return GetSqlScalar(String.Format("SELECT COUNT(LockSN) FROM lsLocks WHERE IsTime >= UpdateTime AND RecordType = 1 AND LockSN = '{0}'",
										  Replace(lsn, "'", "''"))) <> 0
	End Function

	Public Function GetCredTypeFromPin(pin As String) As String
		Dim crypto As New clsCrypt
		Return crypto.GetCredType(pin)
	End Function

	Public Function ValidCred(plain As String, type As String) As Boolean
		Dim crypto As New clsCrypt
		Return crypto.ValidCred(plain, type)
	End Function

	Public Function decodeString(encoded As String) As String
		Dim decoded As String
		Dim crypto As New clsCrypt
		decoded = crypto.decrypt_password(encoded)
		Return decoded
	End Function

	Public Function EncryptCredType(ByRef pin As String, type As String) As String
		Dim crypto As New clsCrypt
		Return crypto.EncryptCredType(pin, type)
	End Function

	''' <summary>
	''' Invalid input returns a message in parentheses instead of throwing, and ParityFix passes
	''' such strings through. Because And binds tighter than Or, Val giving 0 for text other than
	''' "0" counts as not a number. Bits are built from least significant upward: "5" with 4 bits
	''' gives 1, 0, 1, 0, which reads "0101".
	''' </summary>
	Public Function Binn(data As String, bits As Short, msg As String) As String
		' converts to binary string
		Dim temp As Double
		Dim i As Short
		Dim s As String = ""
		temp = Val(data)

		If data = "" Then
			Return "(Please type in " & msg & ")"
		ElseIf temp <> Int(temp) Or temp = 0 And data <> "0" Then
			Return "(" & msg & " is not a number)"
		ElseIf temp > (2 ^ bits) - 1 Then
			Return "(" & msg & " must be 0 to" & (2 ^ bits) - 1 & ")"
		End If
		s = ""
		For i = 1 To bits
			If temp / 2 <> Int(temp / 2) Then
				s = "1" & s
			Else : s = "0" & s
			End If
			temp = Int(temp / 2)
		Next
		Return s
	End Function

	''' <summary>
	''' In tmpl, "1" marks the data bits to count and "*" marks the parity bit position. For
	''' example, data "0101" with tmpl "*111" counts two ones, so even parity leaves "0101" and odd
	''' parity gives "1101".
	''' </summary>
	Public Sub ParityFix(ByRef data As String, tmpl As String, Optional isEvenParity As Boolean = True) ' adjusts for parity
		Dim i As Short
		Dim p As Short
		Dim even As Boolean
		Dim cnt As Short

		If InStr(data, "(") <> 0 Then
			Return
		End If
		If Len6(data) <> Len6(tmpl) Then
			data = "(Internal length mismatch)"
			Return
		End If
		p = InStr(tmpl, "*")
		For i = 1 To Len6(data)
			If Mid$(data, i, 1) = "1" And Mid$(tmpl, i, 1) = "1" Then
				cnt = cnt + 1
			End If
		Next
		If cnt / 2 <> Int(cnt / 2) Then
			even = False
		Else
			even = True
		End If
		If (isEvenParity And even) Or (Not isEvenParity And Not even) = True Then
			Mid$(data, p, 1) = "0"
		Else
			Mid$(data, p, 1) = "1"
		End If
	End Sub

	''' <summary>
	''' Adding 256 forces at least three hex digits, so Right keeps a zero-padded pair. For example,
	''' 10 becomes 266, "10A", then "0A".
	''' </summary>
	Public Function hex2(n As Short) As String
		Return Right(Hex(n + 256), 2)
	End Function

	Public Function LockIsDortaTroLVU(lsn As String) As Boolean
		Return GetSqlScalar(String.Format("SELECT Count(*) FROM Locks WHERE LockType = 'S' AND LockSN = '{0}'", Replace(lsn, "'", "''"))) > 0
	End Function

	''' <summary>
	''' A stored Lname wins. Any lookup failure, including a missing row or a null, falls back to a
	''' generated name. Dortatro multilatch locks use type 4 and other multilatch locks use type 1.
	''' </summary>
	Public Function GetLatchNameLVU(lsn As String, num As Short) As String
		Dim type As Byte
		Try
			Return GetSqlString(String.Format("SELECT Lname FROM Latch WHERE LockSN = '{0}' AND LatchNum = {1}",
											  Replace(lsn, "'", "''"), num))
		Catch ex As Exception
		End Try
		' Only the Lname lookup is guarded. A failure inside LockIsDortaTroLVU still throws, while
		' a LatchConfig of 3 or lower, or one that cannot be read, yields "Latch n".
		If LockIsMultilatchLVU(lsn) Then
			If LockIsDortaTroLVU(lsn) Then
				type = 4
			Else
				type = 1
			End If
			Return GetDefaultLatchNameLVU(type, num)
		Else : Return "Latch " & num
		End If
	End Function

	Public Function GetDefaultLatchNameLVU(type As Byte, num As Short) As String
		' Bit 4 of type selects slave naming. For example, 32 gives "Main" and 3 gives "Slave02",
		' while hub naming turns 11 into "Hub2 Latch3".
		If type And 4 Then
			If num = 32 Then
				Return "Main"
			Else : Return "Slave" & GetSlaveHexFromLatchNumLVU(num)
			End If
		Else : Return "Hub" & GetHubIDFromLatchNum(num) & " Latch" & GetHubLatchNumFromLatchNum(num)
		End If
	End Function

	''' <summary>
	''' Reads the first column of the first row as Int32. An empty result, a null, or a conversion
	''' error is rethrown as a plain Exception whose message is the original text, a line break, and
	''' the SQL.
	''' </summary>
	Public Function GetSqlScalar(ByVal sql As String) As Integer
		Try
			Using rs = Db.ExecuteSqlRS(sql)
				If rs.EOF Then
					rs.Close()
					Throw New Exception("Empty recordset")
				End If
				If IsNull6(rs.Fields(0).Value) Then
					rs.Close()
					Throw New NullReferenceException("Null value returned")
				End If
				Dim val = Convert.ToInt32(rs.Fields(0).Value)
				rs.Close()
				Return val
			End Using
		Catch ex As Exception
			Throw New Exception(String.Format("{0}{1}{2}", ex.ToString, vbCrLf, sql))
		End Try
	End Function

	''' <summary>
	''' Works like GetSqlScalar but converts to String, and relies on Using to close the recordset.
	''' </summary>
	Public Function GetSqlString(ByVal sql As String) As String
		Try
			Using rs = Db.ExecuteSqlRS(sql)
				If rs.EOF OrElse IsNull6(rs.Fields(0).Value) Then
					Throw New NullReferenceException("Empty or Null value")
				End If

				Return Convert.ToString(rs.Fields(0).Value)
			End Using
		Catch ex As Exception
			Throw New Exception(String.Format("{0}{1}{2}", ex.ToString, vbCrLf, sql))
		End Try
	End Function

	''' <summary>
	''' Any failure, including an unknown serial, yields 0, which counts as neither multilatch nor
	''' individual latch.
	''' </summary>
	Public Function GetLatchConfig(lsn As String) As Short
		Try
			Return GetSqlScalar(String.Format("SELECT LatchConfig FROM Locks WHERE LockSN = '{0}'",
											  Replace(lsn, "'", "''")))
		Catch ex As Exception
			Return 0
		End Try
	End Function

	Public Function LockIsMultilatchLVU(lsn As String) As Boolean
		Return GetLatchConfig(lsn) > 3
	End Function

	Public Function LockIsIndiLatchLVU(lsn As String) As Boolean
		Return GetLatchConfig(lsn) = 3
	End Function

	''' <summary>
	''' Integer division groups latches in eights: 1–8 are hub 1 and 9 is hub 2.
	''' </summary>
	Public Function GetHubIDFromLatchNum(num As Short) As String
		Return CStr(CShort(((num - 1) \ 8) + 1))
	End Function

	''' <summary>
	''' Multiples of 8 map to "8" rather than 0.
	''' </summary>
	Public Function GetHubLatchNumFromLatchNum(num As Short) As String
		Dim i As Short = num Mod 8
		If i = 0 Then
			Return "8"
		Else : Return CStr(i)
		End If
	End Function

	''' <summary>
	''' Slave indexes start at zero, so latch 1 gives "00".
	''' </summary>
	Public Function GetSlaveHexFromLatchNumLVU(num As Short) As String
		Return hex2(num - 1)
	End Function
End Module
