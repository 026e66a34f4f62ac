' Hidden form that runs the notifier on a timer. Each tick calls DoYourThing unless an earlier run
' is still active, and each successful run stores the current time under NotifierPing.
Partial Class Startup

    Shared Sub New()
        EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        ' Set before the timer starts because ConnectToDSN derives its connection timeout from
        ' this value.
        TIMER_INTERVAL_MILLISECONDS = 5000

        tmrNotify.Interval = TIMER_INTERVAL_MILLISECONDS
        tmrNotify.Enabled = True

    End Sub

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
        LogThisIDE("Query Unload mode: " & UnloadMode & " - Cancel: " & Cancel)
        SaveLog()
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload

        On Error Resume Next

        db.Close()
        db = Nothing

    End Sub

    Private Sub tmrNotify_Timer() Handles tmrNotify.Timer

        If bInDoYourThing Then
            Return
        Else
            If DoYourThing() Then
                SetDbKeyDate("NotifierPing", Date.Now, "")
            End If
        End If

    End Sub

End Class
