' Collects the 999-locks settings into shared fields: copy quantity, name prefix and four SSN
' digits. Checking OFF clears the quantity and the mode flag with no validation. Otherwise OK
' stores the input only after Validated accepts it. Cancel always zeroes the quantity.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library

Partial Friend Class frm999Locks
    ''' <summary>The "999 locks" settings this form sets: how many copies of the next described lock
    ''' to create, their name prefix and SSN digits, and whether the mode is on.</summary>
    Public Shared i999LockQtyToAdd As Short
    Public Shared s999LockNamePrefix As String = ""
    Public Shared s999SSNDigits As String = ""
    Public Shared b999Locks As Boolean

    ''' <summary>
    ''' Runs once before the class is first used, so the VB6 library is ready for the shared fields
    ''' and MsgBox6 calls.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        If Me.chkOFF.Checked Then
            b999Locks = False
            MsgBox6("Added locks will be saved once", , "999Locks Turned OFF")
        End If
        i999LockQtyToAdd = 0
        Me.Close()
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click
        ' The OFF branch returns before validation, so a blank prefix or bad quantity doesn't
        ' block turning the mode off.
        If Me.chkOFF.Checked Then i999LockQtyToAdd = 0 : b999Locks = False : MsgBox6("Added locks will be saved once", , "999Locks Turned OFF") : Me.Close() : Exit Sub
        If Validated() Then
            i999LockQtyToAdd = CShort(Me.txtQty.Text)
            s999LockNamePrefix = Me.txtPrefix.Text
            ' Pads and then truncates to exactly four characters: "12" becomes "1200", "12345"
            ' becomes "1234", and blank becomes "0000".
            s999SSNDigits = Me.txtSSNDigits.Text + "0000"
            s999SSNDigits = s999SSNDigits.Substring(0, 4)
            MsgBox6("The lock you now describe will be created " & i999LockQtyToAdd & " times", , "999Locks is ON")
            Me.Close()
        End If
    End Sub

    Private Function Validated() As Boolean
        Dim rs      As New ADORecordset

        If Me.txtPrefix.Text = "" Then
            MsgBox6("Prefix cannot be left blank!")
        ElseIf Not IsNumeric6(Me.txtQty.Text) Then
            MsgBox6("Please provide a quantity!")
        Else
            ' Single quotes are doubled so the prefix stays inside the SQL literal; any existing
            ' lock name starting with the prefix makes the count nonzero and rejects it.
            rs.Open("SELECT COUNT(LockName) FROM LOCKS WHERE Lockname LIKE '" & Replace(Me.txtPrefix.Text, "'", "''") & "%'",
                    db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
            If rs.Fields(0).Value > 0 Then
                rs.Close()
                MsgBox6("Choose another prefix; this one already exists in the DB!")
            Else
                rs.Close()
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub Form_Load() Handles MyBase.Load
        ' Defaults the quantity to one copy.
        Me.txtQty.Text = "1"
    End Sub

    Private Sub Form_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub
End Class
