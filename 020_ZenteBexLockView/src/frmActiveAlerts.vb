' Lists the notifications whose Status begins with REPEAT, lets the operator squelch one, and
' keeps the controls sized to the window. On activation, FillList loads each row's Body as a list
' entry and stores its NotifyID in ItemData. If there are no rows or an error occurs, the form
' unloads. Squelching marks the selected row SQUELCH, which removes it from the REPEAT filter, and
' then reloads the list.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers


Partial Friend Class frmActiveAlerts
    Inherits VB6Form


    '******************************************************************************************************
    'Resize form and repaint objects
    '******************************************************************************************************
    Private Const FRM_START_HEIGHT As Short = 6015
    ''' <summary>
    ''' These start sizes are the baseline Form_Resize measures growth from, and Form_Activate
    ''' restores them on each successful load.
    ''' </summary>
    Private Const FRM_START_WIDTH As Short = 13020
    Private Const LST_START_HEIGHT As Short = 3960
    Private Const LST_START_WIDTH As Short = 12015
    Private Const CMD_START_TOP As Short = 4740


    '******************************************************************************************************
    'Close alert window
    '******************************************************************************************************
    Private Sub cmdClose_Click() Handles cmdClose.Click
        Unload6(Me)
    End Sub

    '******************************************************************************************************
    'Squelch selected alert by setting the alerts status to SQUELCH
    '******************************************************************************************************
    Private Sub cmdSquelch_Click() Handles cmdSquelch.Click


        Dim sUpdateText As String = ""
        Dim sSql As String = ""


        ' A ListIndex of -1 means nothing is selected, so there is no NotifyID to update.
        If lstAlerts.ListIndex < 0 Then Exit Sub

        cmdSquelch.Enabled = False

        ' notify operator who squelched an alert
        sUpdateText = "Alert SQUELCHED by " & OperatorName & ":" & vbCrLf
        ' Doubling quotes keeps the operator name inside the SQL literal. Setting Status to
        ' SQUELCH makes the row fail FillList's LIKE 'REPEAT%' test, so the reload drops it.
        sSql = "UPDATE Notifications SET " _
            & "Subject='SQUELCHED: '+Subject, " _
            & "Body='" & sUpdateText.Replace("'", "''") & "'+Body, " _
            & "Status='SQUELCH', " _
            & "RepeatTime=GETDATE() " _
            & "WHERE NotifyID=" & lstAlerts.ItemData(lstAlerts.ListIndex)
        db.ExecuteSqlNonQuery(sSql)

        FillList()

        cmdSquelch.Enabled = True

    End Sub

    '******************************************************************************************************
    'Populate list
    '******************************************************************************************************
    Private Function FillList() As Boolean


        Dim I As Short


        Try

            ' The list is cleared before the query, so stale entries go even when no rows come
            ' back.
            Dim rs As ADORecordset = New ADORecordset
            lstAlerts.Clear()
            ' fetch active alerts
            Call rs.Open("SELECT * FROM Notifications WHERE Status LIKE 'REPEAT%'", db)

            If rs.EOF Then
                FormHelper.ModalMsgInfo("There are no alerts taking place at this time")
                Return False
            End If

            ' AddItem places each row at index I, so ItemData(I) pairs that entry with its own
            ' NotifyID.
            I = 0
            While Not rs.EOF

                ' add body to list
                lstAlerts.AddItem(CStr(rs.Fields("Body").Value), I)
                ' notification id stored in ItemData
                lstAlerts.ItemData(I) = CInt(rs.Fields("NotifyID").Value)
                I = I + 1

                rs.MoveNext()

            End While

            ' Preselecting the first entry gives Squelch a target without a click.
            lstAlerts.Selected(0) = True
            FillList = True

        Catch e As Exception
            Call FormHelper.ModalMsgError(e)
            Return False
        End Try

    End Function

    '******************************************************************************************************
    'form load triggers this proc
    '******************************************************************************************************
    Private Sub Form_Activate() Handles MyBase.Activate

        ' This reloads the list on every activation, and resets size and position only when alerts
        ' exist.
        If Not FillList() Then
            Unload6(Me)
        Else
            Height = FRM_START_HEIGHT
            Width = FRM_START_WIDTH
            Top = 500
            Left = 500
        End If

    End Sub

    '******************************************************************************************************
    'Event will fire when window is resized
    '******************************************************************************************************
    Private Sub Form_Resize() Handles MyBase.Resize

        ' Errors from assigning the derived sizes are ignored. For example, a form height of 5000
        ' gives VertOffset -1015 and a list height of 2945.
        On Error Resume Next

        Dim VertOffset As Integer
        Dim HorzOffset As Integer

        VertOffset = Height - FRM_START_HEIGHT
        HorzOffset = Width - FRM_START_WIDTH

        lstAlerts.Height = LST_START_HEIGHT + VertOffset
        lstAlerts.Width = LST_START_WIDTH + HorzOffset

        cmdSquelch.Top = CMD_START_TOP + VertOffset
        cmdClose.Top = CMD_START_TOP + VertOffset

        ' Close stays 300 units inside the right edge, and Squelch is centred using integer
        ' division.
        cmdClose.Left = Width - 300 - cmdClose.Width
        cmdSquelch.Left = Width \ 2 - cmdSquelch.Width \ 2

    End Sub

End Class
