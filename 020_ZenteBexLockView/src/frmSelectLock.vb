' Lists locks whose status starts with "Z" and whose description mentions USB or COM, then sets
' PickedLsn to the chosen serial, or leaves it empty when cancelled.
Partial Friend Class frmSelectLock
    Inherits DorteTia.VB6Library.VB6Form

    Private Sub CancelButton_Click() Handles CancelButton_RENAMED.Click

        Unload6(Me)

    End Sub

    Private Sub Form_Load() Handles Me.Load

        PickedLsn = ""
        For i As Short = 0 To UBound6(LocksSn, 1)
            If Strings.Left(LocksStatus(i), 1) = "Z" And _
               (InStr(1, LocksDesc(i), "USB") > 0 Or _
                InStr(1, LocksDesc(i), "COM") > 0) Then
                lstLocks.AddItem(LocksSn(i) & "    " & GetLockName(LocksSn(i), True), -1)
            End If
        Next

    End Sub

    Private Sub lstLocks_DblClick() Handles lstLocks.DblClick

        '  to choose locks by double clicking on item

        OkButton_Click()

    End Sub

    Private Sub OkButton_Click() Handles OkButton.Click

        If lstLocks.SelCount > 0 Then
            ' The serial comes from the first 18 characters of the row, and Trim drops the padding
            ' before the name.
            PickedLsn = Trim(Strings.Left(lstLocks.Text, 18))
            Unload6(Me)
        Else
            Helpers.FormHelper.ModalMsgInfo("Please select a lock or 'Cancel'.")
        End If

    End Sub

End Class
