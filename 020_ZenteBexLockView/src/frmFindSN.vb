Friend Class frmFindSN
    Inherits DorteTia.VB6Library.VB6Form
    ''' <summary>The serial number (or part of it) to find; empty when closed without Find.</summary>
    Public Shared sFindSN As String = ""
    Private Sub cmdFindNext_Click() Handles cmdFindNext.Click
		'this will find the next record that has a
		'partial match of the serial number
		
		sFindSN = txtFind.Text
        Me.Close()

    End Sub
	Private Sub Form_Load() Handles MyBase.Load
		' Cleared on load, so closing the dialog without Find leaves sFindSN empty.
		sFindSN = ""
	End Sub

    Private Sub Form_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub
End Class
