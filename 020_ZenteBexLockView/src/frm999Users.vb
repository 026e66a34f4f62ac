' Bulk-creates test user accounts and deletes them again by user-name prefix. Adding builds each
' PIN from two typed leading digits plus a four-digit counter, builds a name from the prefix (or
' six random characters) and saves each user through SaveUserDef. Deleting clears the rows tied to
' matching users in the related tables first, then the UserDef rows themselves.
Imports DorteTia.VB6Library

Partial Class frm999Users
    Inherits VB6Form

  Shared Sub New()
    VisualBasic6_Support.EnsureVB6LibraryInitialization()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    InitializeComponents()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
    Me.ObjectIsInitializing = True
    InitializeComponent()
    Label1 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label1_002, Label1_001, Label1_000})
    Me.ObjectIsInitializing = False
  End Sub

  Private Function RandString(Optional iLen As Short = 6) As String
    'Return a random alphanumeric string of iLen characters
    Dim sRtn As String = ""
    Dim iChr As Short
    For i As Short = 1 To iLen 'have to do it one char at a time since needed to eliminate the 7 junk chars between 9 and A
      ' Rnd()*36 gives 0..35, so iChr is 48..83; codes above 57 ('9') shift by 7, e.g. 58 becomes
      ' 65 ('A') and 83 becomes 90 ('Z').
      iChr = Int(Rnd() * 36) + 48
      If iChr > 57 Then iChr = iChr + 7
      sRtn = sRtn & Chr(iChr)
    Next
    RandString = sRtn
  End Function

  Private Sub cmdAdd_Click() Handles cmdAdd.Click
    Dim ctr As Short
    Dim UName As String = ""
    Dim sPIN As String = ""
    Dim Qty As Short = Val(txtQty.Text)
    Dim bDualPIN As Boolean
    Dim sDualPIN As String = ""
    ' Val yields 0 for non-numeric quantity text, so the loop then runs zero times yet still
    ' reports DONE.
    If IsNumeric6(txtFirst2.Text) And Len6(txtPrefix.Text) > 0 Then
      bDualPIN = chkDualPIN.Checked 'got to be sure cease to reference these controls before unload
      For ctr = 1 To Qty
        Dim UserID As Integer = 0
        ' ctr=7 gives "0007"; counters above 9999 keep only the last four digits.
        sPIN = txtFirst2.Text & Strings.Right("000" & CStr(ctr), 4)
        If txtPrefix.Text = "random" Then
          UName = RandString(6) & sPIN
        Else
          UName = txtPrefix.Text & sPIN
        End If
        If bDualPIN Then
          ' The second PIN is the first PIN with "1" appended.
          sDualPIN = EncryptCredType(sPIN & "1", "EA")
        End If
        ' The display name ends with the last four characters of UName, which are the counter
        ' digits.
        SaveUserDef(UserID, UName, "Guy " & Strings.Right(UName, 4), "PRIRALIX", EncryptCredType(sPIN, "EA"), "EA", 1, False, bDualPIN, sDualPIN, "ManyUsersTool", True)
      Next ctr

      MsgBox6("DONE")

    Else
      MsgBox6("Invalid input")
    End If

  End Sub

  Private Sub cmdDel_Click() Handles cmdDel.Click

    Try
      ADOExtension.ExecuteSqlNonQuery(db, (String.Format("DELETE FROM AccessRights WHERE UserID IN(SELECT UserID FROM UserDef WHERE UserName Like '{0}%')", Replace(txtPrefix.Text, "'", "''"))))
      ADOExtension.ExecuteSqlNonQuery(db, (String.Format("DELETE FROM LockUserReminders WHERE UserID IN(SELECT UserID FROM UserDef WHERE UserName Like '{0}%')", Replace(txtPrefix.Text, "'", "''"))))
      ADOExtension.ExecuteSqlNonQuery(db, (String.Format("DELETE FROM UserHistory WHERE UserID IN(SELECT UserID FROM UserDef WHERE UserName Like '{0}%')", Replace(txtPrefix.Text, "'", "''"))))
      ADOExtension.ExecuteSqlNonQuery(db, (String.Format("DELETE FROM UserGroup WHERE UserID IN(SELECT UserID FROM UserDef WHERE UserName Like '{0}%')", Replace(txtPrefix.Text, "'", "''"))))
      ' UserDef goes last because each earlier delete finds its UserIDs through it.
      ADOExtension.ExecuteSqlNonQuery(db, (String.Format("DELETE FROM UserDef WHERE UserName Like '{0}%'", Replace(txtPrefix.Text, "'", "''"))))

      MessageBox.Show("YAY -YAY - YAY", "Success!")
    Catch ex As Exception
      MessageBox.Show(ex.ToString, "Something went wrong...")
    End Try
  End Sub
End Class
