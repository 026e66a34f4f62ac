' Lets the user pick a printer and copy count, leaving them in sSelectedPrinter and iCopies before
' unloading; Cancel or zero copies leaves the printer name empty.
Imports DorteTia.VB6Library

Imports DorteTia.VBPowerPack

Partial Friend Class frmPrinters
	Inherits DorteTia.VB6Library.VB6Form
	Private pr As VB6PrinterPP
	
    Private Sub cmdCancel_Click() Handles cmdCancel.Click
		sSelectedPrinter = ""
		iCopies = 0
		Unload6 (Me)
	End Sub
	
	
	Private Sub cmdOK_Click() Handles cmdOK.Click
		' The caption is filled only by UpDown1_Change, and Val gives 0 for blank or non-numeric
		' text, so OK then acts like Cancel.
		iCopies = CShort(Val(lblCopies.Caption))
		If iCopies = 0 Then
			sSelectedPrinter = ""
		Else
			sSelectedPrinter = cmbPrinters.Text
		End If
		Unload6 (Me)
	End Sub

    Private Sub Form_Load() Handles MyBase.Load
        For Each pr In Printers6
            cmbPrinters.AddItem(pr.DeviceName, -1)
        Next
        ' Preselects the current default printer.
        cmbPrinters.Text = Printer6.DeviceName
    End Sub


    Private Sub UpDown1_Change() Handles UpDown1.Change
        Me.lblCopies.Caption = CStr(UpDown1.Value)
    End Sub
End Class
