' Stores the chosen network module type ("w" or "e") and the twice flag in frmManufacturer's
' shared fields, then closes the form.
Option Strict Off
Option Explicit On

Imports ZenteBex.LockView.Helpers

Friend Class frmManufNetwMod
    Inherits DorteTia.VB6Library.VB6Form
    Private Sub CancelButton_Click() Handles CancelButton_RENAMED.Click
        Unload6(Me)
    End Sub

    Private Sub cmdContinue_Click() Handles cmdContinue.Click
        If optWireless.Value Then
            ' Wireless  Module 
            frmManufacturer.NetType = "w"
        ElseIf optEthernet.Value Then
            'Ethernet Module
            frmManufacturer.NetType = "e"
        Else
            ' If neither option is chosen, nothing is written to frmManufacturer and the form
            ' stays open so the user can choose.
            FormHelper.ModalMsgError("You must select the module type!")
            Exit Sub
        End If

        'Decide where to send for programming
        If chkTwice.Checked Then
            frmManufacturer.NetTwice = True
        Else
            frmManufacturer.NetTwice = False
        End If

        Unload6(Me)
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        ' Unloading shows the wait cursor, and Form_Activate sets the default cursor whenever the
        ' form is activated.
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
    End Sub
End Class
