' Marks users in UserDef with a RedFlag entry in their serialized MiscObj collection when their
' dual PIN is shared by more than one active user, and clears it when the PIN becomes unique
' again. RedFlagUser does the read-modify-write for one user. ReassessRedFlags runs it over the
' grouped PINs, either for all of them or for the quoted list that AddToDualsToReassess collects
' in the shared DualsToReassess string.
Option Explicit On
Imports System.Security.Cryptography
Imports System.Data.Common
Imports DorteTia.VBLibrary
Imports ZenteBex.lvCred
Imports ZenteBex.JColDLL
Imports DorteTia.LightODBC
Imports ZenteBex.lvAppLogging
Imports ZenteBex.lvSysParamUtil
Imports DorteTia.VB6Library

Module modRedFlag
''' <summary>
''' Comma-separated list of SQL-quoted PINs, ready to be placed inside IN(...) by ReassessRedFlags.
''' </summary>
Public DualsToReassess As String = ""

Public Sub RedFlagUser(name As String, Optional setFlag As Boolean = True)
  Try
    Dim JC As New jCollection
    Dim rds As ADORecordset
    Dim logMsg As String = ""

    rds = Db.ExecuteSqlRS("SELECT UserID, MiscObj FROM UserDef WHERE UserName='" & Replace(name, "'", "''") & "'")
    If Not rds.EOF Then
    ' Any existing RedFlag is removed first, so the Add below never leaves two entries.
    If Not IsNull6(rds("MiscObj").Value) Then JC.importString(rds("MiscObj").Value) : JC.removeName("RedFlag")
    If setFlag Then
      logMsg = " : RedFlag SET for " & name
      JC.AddInt("RedFlag",1)
      Db.ExecuteSqlNonQuery("UPDATE UserDef SET MiscObj='" & Replace(JC.dumpString, "'", "''") & "' WHERE UserName='" & Replace(name, "'", "''") & "'")
    Else
      ' When RedFlag was the only entry, the column is set to NULL instead of holding an empty
      ' collection; otherwise the flag stays as 0 beside the other entries.
      If JC.Count <1 Then
        Db.ExecuteSqlNonQuery("UPDATE UserDef SET MiscObj=NULL WHERE UserName='" & Replace(name, "'", "''") & "'")
      Else
        JC.AddInt("RedFlag",0)
        Db.ExecuteSqlNonQuery("UPDATE UserDef SET MiscObj='" & Replace(JC.dumpString, "'", "''") & "' WHERE UserName='" & Replace(name, "'", "''") & "'")
      End If
    End If
    ' Runs after both setting and clearing, once for each user that was found.
    modLockServ.HandleUserPermissionChange(rds("UserID").Value, name, "")
    End If
    rds.Close
    ' A name with no UserDef row is still logged as cleared.
    If logMsg = "" Then logMsg = " : RedFlag CLEARED for " & name
    Xlog(logMsg)
  Catch ex As Exception
    LogThisIDE_LVU(ex)
  End Try
End Sub

Public Sub AddToDualsToReassess(str As String)
  If str <> "" Then
    If DualsToReassess = "" Then
      DualsToReassess = "'" & Replace(str, "'", "''") & "'"
    else
      ' For example, adding A and then O'B gives 'A','O''B'.
      DualsToReassess = DualsToReassess & ",'" & Replace(str, "'", "''") & "'"
    End If
  End If
End Sub

Public Sub ReassessRedFlags(Optional str As String = "")
  If isUniqueDual Then
  Dim JC As New jCollection
  Dim rds,rds2 As New ADORecordset
  Dim whereCls As String = ""
  Try
    ' A non-empty str must already be a quoted list such as DualsToReassess; an empty str means
    ' every PinBased user.
    If str = "" Then LogThisIDE_LVU("Reassessing ALL Dual Pins",False):whereCls = "PinBased=1" Else LogThisIDE_LVU("Reassessing Dual Pins: " & str,False): whereCls = "DualPin IN(" & str & ")"
    rds = Db.ExecuteSqlRS("SELECT DualPin, COUNT(DualPin) AS Dpcnt FROM UserDef WHERE " & whereCls & " AND Deleted=0 GROUP By DualPin")
    Do While Not rds.EOF
    ' A PIN counted more than once flags every user who carries it; the name query below has no
    ' Deleted filter.
    If rds("Dpcnt").Value > 1 Then
      rds2=Db.ExecuteSqlRS("SELECT UserName FROM UserDef WHERE DualPin='" & Replace(CStr(rds("DualPIN").Value & ""), "'", "''") & "'")
      Do while not rds2.eof
      RedFlagUser(rds2("UserName").Value,true)
      rds2.Movenext
      Loop
      rds2.Close
    Else
      rds2=Db.ExecuteSqlRS("SELECT UserName, MiscObj FROM UserDef WHERE DualPin='" & Replace(CStr(rds("DualPIN").Value & ""), "'", "''") & "' AND Deleted=0")
      If not IsNull6(rds2("MiscObj").Value) Then
        JC.ZAP
        JC.importString(rds2("MiscObj").value)
        ' Only a user currently flagged 1 is cleared, so unflagged rows are not rewritten and no
        ' permission change is raised for them.
        If JC.qi("RedFlag").ii(0) = 1 Then
          RedFlagUser(rds2("UserName").Value,false)
        End if
      End If
      rds2.Close
    End If
    rds.MoveNext
    RefreshDbLockLVU(MyDbOwner)
    Loop
    rds.Close
    'clean up the user defs that are not pin based or not active
    rds2=Db.ExecuteSqlRS("SELECT UserName, MiscObj FROM UserDef WHERE (PinBased=0 OR Deleted=1) AND MiscObj IS NOT NULL")
    Do while not rds2.eof
    JC.ZAP
    JC.importString(rds2("MiscObj").value)
    If JC.qi("RedFlag").ii(0) = 1 Then
      RedFlagUser(rds2("UserName").Value,false)
    End if
    rds2.Movenext
    RefreshDbLockLVU(MyDbOwner)
    Loop
    rds2.Close

  Catch ex As Exception
    LogThisIDE_LVU(ex)
  End Try
  End if
End Sub

End Module
