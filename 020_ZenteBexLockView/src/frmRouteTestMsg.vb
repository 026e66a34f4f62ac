' Lets the user pick which of a recipient's active devices to test, and hands the choice to
' frmMsgServiceConfig through that form's Tag. Load sets that Tag to "CANX", and only OK
' overwrites it with a digit string of the checked devices. This form's own Tag must hold the
' recipient ID before it activates.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.Events
Imports DorteTia.LightODBC

Friend Class frmRouteTestMsg
	Inherits VB6Form
	
	Private Sub cmdCancel_Click() Handles cmdCancel.Click
		frmMsgServiceConfig.Tag = "CANX"
		Unload6(Me)
	End Sub
	
	Private Sub cmdOK_Click() Handles cmdOK.Click
		
		Dim strSelect As String
		
		strSelect = MakeSelectString
		
		' With nothing checked, OK reports the same "CANX" as Cancel.
		If strSelect = "" Then
			strSelect = "CANX"
		End If
		
		frmMsgServiceConfig.Tag = strSelect
		Unload6(Me)
		
	End Sub

    Private Sub Form_Activate() Handles Me.Activate

        Dim adoRSDevice As New ADORecordset

        ' Val turns the Tag into the recipient ID, giving 0 for a non-numeric Tag.
        adoRSDevice.Open("SELECT DeviceType FROM RecipDevice WHERE RecipID=" & Val(Tag) & " AND DeviceActive='True'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)

        If adoRSDevice.EOF Then
            adoRSDevice.Close()
            MsgBox6("Edit this user if you want active devices available for testing.", MsgBoxStyle.OkOnly, "This User Has No Active Devices")
            Unload6(Me)
            Exit Sub
        End If

        Do Until adoRSDevice.EOF

            ' Device types not matched here leave every check box unchanged.
            Select Case UCase(adoRSDevice.Fields(0).Value)

                Case "EMAIL"
                    chkEmail.Enabled = True

                Case "SMS"
                    chkSMS.Enabled = True

                Case "VOX1"
                    chkVox1.Enabled = True

                Case "VOX2"
                    chkVox2.Enabled = True

                Case "PAGER"
                    chkPager.Enabled = True
            End Select

            adoRSDevice.MoveNext()
        Loop

        adoRSDevice.Close()

    End Sub
	
	Private Sub Form_Load() Handles MyBase.Load
		
		' Closing the form without OK therefore reads as cancelled.
		frmMsgServiceConfig.Tag = "CANX"
		
	End Sub
	
	''' <summary>
	''' Appends one digit per checked box in fixed order, so Email plus Pager gives "05".
	''' </summary>
	Private Function MakeSelectString() As String
		
		Dim strReturn As String
		
		strReturn = ""
		
		If chkEmail.Checked Then
			strReturn = strReturn & "0"
		End If
		
		If chkSMS.Checked Then
			strReturn = strReturn & "1"
		End If
		
		If chkVox1.Checked Then
			strReturn = strReturn & "2"
		End If
		
		If chkVox2.Checked Then
			strReturn = strReturn & "3"
		End If
		
		If chkPager.Checked Then
			strReturn = strReturn & "5"
		End If
		
		MakeSelectString = strReturn
		
	End Function
End Class
