Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary.VBExtension

Partial Friend Class frmMyMsgBox
    Public cmd As VB6ControlArray(Of VB6CommandButton)

    Shared Sub New()
        EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        ObjectIsInitializing = True
        InitializeComponent()
        cmd = New VB6ControlArray(Of VB6CommandButton)(New VB6CommandButton() {cmd_001, cmd_000})
        ObjectIsInitializing = False
    End Sub

    '+------------------------------------------------------------------------------+
    '|
    '| Parameters: short Index
    '|  Index = 0 clicked
    '|  Index = 1 clicked
    '|
    '+------------------------------------------------------------------------------+
    Private Sub cmd_Click(ByRef Idx As Short)
        Select Case Idx
            Case 0
                MyMsgBoxResponse = vbYes
                DoShowNoMore()
            Case 1
                MyMsgBoxResponse = vbNo
            Case Else ' if they hit the red X:
                MyMsgBoxResponse = vbCancel
        End Select

        Unload6(Me)
    End Sub

    '+------------------------------------------------------------------------------+
    Private Sub DoShowNoMore()
        If chkNoMore.Checked Then
            ' This runs only for Yes/OK, and only when the box is checked.
            Db.ExecuteSqlNonQuery("DELETE FROM DbKeys WHERE DbKeyName <> 'DbAlertMsgBox' AND DbKeyValue like '%" & Replace(Caption, "'", "''") & "'")
        End If
    End Sub
    '> Called from: cmd_Click

    '+------------------------------------------------------------------------------+
    Private Sub SetShowNoMore()
        Try
            '+------------
            ' Check if we need to show the "No More" CheckBox
            '| As the form first loads; always uncheck it:
            '+------------
            chkNoMore.Checked = False

            ' Keys whose value ends with the caption are counted, apart from DbAlertMsgBox;
            ' doubling single quotes lets captions with apostrophes through the SQL literal.
            Dim lDbKeyCount As Integer = Utility.GetSqlScalar(String.Format("SELECT Count(DbKeyName) FROM DbKeys WHERE DbKeyName <> 'DbAlertMsgBox' AND DbKeyValue LIKE '%{0}'", Replace(Caption, "'", "''")))

            If lDbKeyCount > 1 Then
                ' The current message is one of the counted keys, so 4 matches show "3 remain".
                chkNoMore.Caption = "Quit showing similar messages (" & (lDbKeyCount - 1) & " remain)"
                chkNoMore.Visible = True
            Else
                chkNoMore.Visible = False
            End If
        Catch ex As Exception
            ' Any failure leaves the box hidden and unchecked, so DoShowNoMore deletes nothing.
            chkNoMore.Checked = False
            chkNoMore.Visible = False
        End Try
    End Sub
    '> Called from: frmMyMsgBox_Shown

    '+------------------------------------------------------------------------------+
    Private Sub Form_Load() Handles MyBase.Load
        ' (This runs before Activate)
        Dim iFormNum As Short = Forms6.Count
        ' Each open form cascades the box, so with 2 forms open it sits at Top 600 and Left 1000.
        Top = iFormNum * 300
        Left = iFormNum * 500
        Text = "MyMsgBox Loaded"
    End Sub

    '+------------------------------------------------------------------------------+
    Private Sub frmMyMsgBox_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Text = "MyMsgBox Activating"
            ' A comma inside the message text shifts the fields. Fewer than three parts fails at
            ' the next line and is logged below.
            Dim msgParams() As String = Split6(CStr(Me.Tag), ",", -1, CompareMethod.Binary) ' MessageText,YesNo,Caption
            Text = msgParams(2)

            ' Set default response (just in case we come next w/ no choice
            MyMsgBoxResponse = 0

            ' set Yes/no command buttons, Btn 1 is the only button: center it:
            If CInt(msgParams(1)) = 2 Then 'vbyesno
                cmd(1).Caption = "Cancel"
                cmd(1).Visible = True
                cmd(1).Left = (Me.Width - cmd(1).Width) \ 2
            Else
                cmd(0).Caption = "OK"
                cmd(0).Visible = True
                ' This uses integer division, so a width of 400 with a 75-wide button gives Left
                ' 162.
                cmd(0).Left = (Me.Width - cmd(0).Width) \ 2
            End If

            ' rtf Message text:
            ' Gets cutoff if message is too big .. but that's for the coder to test...
            rtbMyMsg.Text = msgParams(0)
            '+ Check if we need to show the "No More" CheckBox
            SetShowNoMore()
        Catch ex As Exception
            LogThisIDE("In frmMyMsgBox Activate: " & ex.Message & ", on .Tag: " & Me.Tag)
            Unload6(Me)
        End Try
    End Sub

End Class
