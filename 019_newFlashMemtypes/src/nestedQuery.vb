' Supplies a sample querier and a test form for ctlNestView. simpleQuery answers by the first
' character of the query, forming a chain from N to B to P to data rows. nestTestForm.test seeds
' lstData with rows at several levels and shows the control in a modal dialog.
Option Explicit On
Imports ctlNestView

Friend Class simpleQuery
    Implements iQueryCollection
    Public Function queryIt(ByRef theQuery As String) As IEnumerable(Of String) Implements iQueryCollection.queryIt
        Dim x As New List(Of String)
        If String.IsNullOrEmpty(theQuery) Then
            x.Add("*NOTHING")
            Return x
        End If
        ' "N" gives B0 to BF and "B" gives P0 to PF. "P" gives eight "*" data rows, *00: to *E0:,
        ' because i runs 0,2,...,14 and Hex(14) is "E". Any other text is echoed back with a "?"
        ' prefix.
        Select Case theQuery(0)
            Case "B"c
                For i As Integer = 0 To 15
                    x.Add("P" & Hex(i) & " 00000000 00000000 00000000 00000000")
                Next
            Case "N"c
                For i As Integer = 0 To 15
                    x.Add("B" & Hex(i) & " 00000000 00000000 00000000 00000000")
                Next
            Case "P"c
                For i As Integer = 0 To 14 Step 2
                    x.Add("*" & Hex(i) & "0:00000000 00000000 00000000 00000000 00000000 00000000 00000000 00000000")
                Next
            Case Else
                x.Add("?" & theQuery)
        End Select
        Return x
    End Function
End Class
Friend Class nestTestForm
    Inherits Form
    Private WithEvents ctrl As New ctlNestView()
    Public Shared Sub test()
        Dim x As New nestTestForm
        x.ctrl.myQuerier = New simpleQuery
        x.ctrl.Parent = x
        x.ctrl.Dock = DockStyle.Fill
        x.ctrl.lstData.Items.Add(New nestItem("TEST", 0))
        x.ctrl.lstData.Items.Add(New nestItem("TEST1234", 1))
        x.ctrl.lstData.Items.Add(New nestItem("*TEST1234", 2))
        x.ctrl.lstData.Items.Add(New nestItem("TEST4567", 1))
        x.ctrl.lstData.Items.Add(New nestItem("*TEST5678", 2))
        ' Level 20 puts the text at 32 + 20*8 = 192 pixels.
        x.ctrl.lstData.Items.Add(New nestItem("*TEST5678", 20))
        x.ShowDialog()
        x.Dispose()
    End Sub
End Class
