''' <summary>
''' Lists archived entry-log history records and lets the user open one or delete the selected ones.
''' Form_Load and the delete handler call Refresh_Archive, which rebuilds lstHistLog and stores each
''' row's RecordID in ItemData. Open and delete turn that RecordID into a session ID through
''' GetELHSessionID. Opening puts "L" plus the session ID in frmEntryLog's Tag before showing it
''' modally, and double-clicking the list does the same as the Open button.
''' </summary>
Friend Class frmArchive
    Inherits DorteTia.VB6Library.VB6Form
	Private Sub cmdClose_Click() Handles cmdClose.Click
        Unload6(Me)
    End Sub
	Private Function GetELHSessionID(recID As Integer) As String

		On Error GoTo GetELHSessionID_Error

		GetELHSessionID = GetSqlString("SELECT SessionID FROM EntryLogHistory WHERE RecordID = " & recID)
		Exit Function

GetELHSessionID_Error: 
		' Any error in the lookup gives "0", which callers then use as the session ID without
		' checking.
		GetELHSessionID = "0" 'no such Session ID

	End Function
	Private Sub cmdDelete_Click() Handles cmdDelete.Click
		'this will delete the history

        Dim extElhSessionID as String = ""
		
		If lstHistLog.SelCount = 0 Then
			MsgBox6("Please select a log before using this feature.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
		Else

            If MsgBox6("Are you sure you want to permanently delete the selected history log(s)?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                For i As Integer = 0 To lstHistLog.ListCount - 1
                    If lstHistLog.Selected(i) = True Then
                        ' Deletes go by session ID, so every archive and history row sharing that
                        ' session is removed, not only the selected record.
                        extElhSessionID = GetELHSessionID(lstHistLog.ItemData(i))

                        'delete it!
                        db.ExecuteSqlNonQuery("DELETE FROM EntryLogArchive WHERE SessionID = '" & Replace(extElhSessionID, "'", "''") & "'")
                        db.ExecuteSqlNonQuery("DELETE FROM EntryLogHistory WHERE SessionID = '" & Replace(extElhSessionID, "'", "''") & "'")

                    End If
                Next
            End If

			'after the delete, update the list
			Call Refresh_Archive()
			
		End If
		
	End Sub
	Private Sub cmdOpen_Click() Handles cmdOpen.Click
		Dim extElhSessionID as String = ""
		'this procedure will open the selected history log
		If lstHistLog.SelCount = 0 Then
			MsgBox6("Please select a log before using this feature.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
		Else
			If lstHistLog.SelCount > 1 Then
				MsgBox6("You can view only one log at a time.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
			Else
				' Exactly one item is selected here, so SelectedIndex names it.
				extElhSessionID = GetELHSessionID(lstHistLog.ItemData(lstHistLog.SelectedIndex))
                frmEntryLog.Tag = "L" & extElhSessionID
                frmEntryLog.Show(1, Nothing)
			End If
		End If
		Exit Sub
		
	End Sub
	Private Sub Form_Load() Handles MyBase.Load
		Call Refresh_Archive()
	End Sub

    Public Sub Refresh_Archive()

        'this sub will refresh the list of history logs that
        'are in the archive

        Dim archRS as New DorteTia.LightODBC.ADORecordset

        lstHistLog.Clear()
        ' Only rows with Archived = 1 are listed, newest DateTimeRead first.
        archRs.Open("SELECT RecordID, DateTimeRead, Lockname FROM EntryLogHistory AS ELH WHERE Archived = 1 ORDER BY DateTimeRead DESC", modGlobal.db, DorteTia.LightODBC.ADOCursorTypeEnum.adOpenStatic, DorteTia.LightODBC.ADOLockTypeEnum.adLockReadOnly, -1)

        Do While Not archRs.EOF
            lstHistLog.AddItem(modGlobal.PadString(CStr(archRs.Fields("LockName").Value), 16, " ", 1) & "  " & _
                    modGlobal.ShowDate(CType(archRs.Fields("DateTimeRead").Value, Date), True, True), -1)
            ' NewIndex is the index of the item just added, so its ItemData gets the RecordID that
            ' GetELHSessionID needs later.
            lstHistLog.ItemData(lstHistLog.NewIndex()) = archRs.Fields("RecordID").Value
            archRs.MoveNext()
        Loop
        archRs.Close
        archRS = Nothing


    End Sub
	Private Sub lstHistLog_DblClick() Handles lstHistLog.DblClick
		cmdOpen_Click()
	End Sub
End Class
