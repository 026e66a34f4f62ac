Imports System.Threading

Public Class frmWait
    Implements iUpdateMsg

    Public MsgText As String
    Dim myMsg As String
    Public fracDone As Integer
    Public totalDone As Integer

    Dim myProc As frmWaitGo  'my procedure to call
    Dim myParam As Object
    ''' <summary>
    ''' Per-thread target of the shared updateMsg calls. dummyFrmWait ignores every update.
    ''' </summary>
    <ThreadStatic()> Public Shared myFrmWait As iUpdateMsg = New dummyFrmWait()

    Private Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Public Sub New(proc As frmWaitGo, NewText As String, param As Object)
        Me.New(proc, NewText, param, False)
    End Sub
    Public Sub New(ByVal proc As frmWaitGo, ByVal NewText As String, param As Object, initDefault As Boolean)
        ' Registering before ShowDialog lets updateMsg calls made inside proc reach this form.
        If initDefault Then
            myFrmWait = Me
        End If
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        MsgText = NewText
        totalDone = 0
        fracDone = 0
        myProc = proc
        myParam = param
        updateMessage()
        ' Blocks until the Load handler has run proc and closed the form, so the constructor
        ' returns only after the work is done.
        Me.ShowDialog()
    End Sub
    ''' <summary>
    ''' A positive total shows "text frac/total" (e.g. "Import 3/10"). A negative total shows "text
    ''' N done", or "text done" when frac is 0. A zero total shows only the text.
    ''' </summary>
    Sub updateMessage()
        Dim st As String
        If totalDone > 0 Then
            st = MsgText & " " & fracDone.ToString & "/" & totalDone.ToString
        ElseIf totalDone < 0 Then
            If fracDone > 0 Then
                st = MsgText & " " & fracDone.ToString & " done"
            Else
                st = MsgText & " done"
            End If
        Else
            st = MsgText
        End If
        ' Repaints only on a change. Refresh is needed because proc occupies the UI thread, so
        ' normal painting doesn't run.
        If st <> myMsg Then
            Me.Text = st
            txtMessage.Text = st
            myMsg = st
            txtMessage.Refresh()
        End If
        If totalDone < 0 Then
            If pBar.Maximum <> 0 Then pBar.Maximum = 0
        Else
            If totalDone <> pBar.Maximum Then pBar.Maximum = totalDone
        End If
        ' Clamps to Maximum because ProgressBar rejects a Value above it.
        If fracDone < pBar.Maximum Then
            pBar.Value = fracDone
        Else
            pBar.Value = pBar.Maximum
        End If
        ' Any display deferred by setFraction is now done.
        Timer1.Enabled = False
    End Sub
    Sub updateMessage(frac As Integer, total As Integer) Implements iUpdateMsg.updateMessage
        'IMPLEMENTS INTERFACE
        fracDone = frac
        totalDone = total
        updateMessage()
    End Sub
    Sub updateMessage(newText As String, frac As Integer, total As Integer) Implements iUpdateMsg.updateMessage
        'IMPLEMENTS INTERFACE
        MsgText = newText
        fracDone = frac
        totalDone = total
        updateMessage()
    End Sub

    Sub setFraction(newFrac As Integer)
        fracDone = newFrac
        ' Defers the repaint to the next 250 ms tick instead of redrawing on every call.
        Timer1.Enabled = True 'then have the timer tick and set things in motion
    End Sub

    ''' <summary>
    ''' This thread's target. The field's initializer runs on the first thread only, so any other
    ''' thread (a lock's, a TCP client's) starts with the dummy here.
    ''' </summary>
    Private Shared Function threadTarget() As iUpdateMsg
        If myFrmWait Is Nothing Then myFrmWait = New dummyFrmWait()
        Return myFrmWait
    End Function
    Public Shared Sub updateMsg(frac As Integer, total As Integer)
        threadTarget.updateMessage(frac, total)
    End Sub
    Public Shared Sub updateMsg(newText As String, frac As Integer, total As Integer)
        threadTarget.updateMessage(newText, frac, total)
    End Sub
    Public Shared Sub updateMsg(newText As String)
        threadTarget.updateMessage(newText, 0, 0)
    End Sub

    Private Sub frmWait_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Forces the form onto the screen before proc takes over the UI thread.
            Me.Visible = True
            Me.Refresh()
            myProc(Me, myParam)
        Finally
            Close()
        End Try
    End Sub
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        updateMessage()
    End Sub

    Public Delegate Sub frmWaitGo(theForm As frmWait, param As Object)

    'Routine: doFrmWait
    'Purpose: create a WAIT form and call a procedure to do importing in that form's thread.
    'usage: proc must be defined with a single parameter:
    '"Sub YourProcName(theForm as frmWait, params as Object)". 
    'Whereever you want, call:
    ' frmWait.doFrmWait(New frmWait.frmWaitGo(AddressOf YourProcName), "message text at top of form", params)
    'where params are the parameters you want called into yourProName
    'All routines using frmWait can just call frmWait.updateMsg(fraction,total).
    Public Shared Sub doFrmWait(proc As frmWaitGo, NewText As String, param As Object)
        myFrmWait = New frmWait(proc, NewText, param, True)
    End Sub

End Class

Public Class dummyFrmWait
    Implements iUpdateMsg

    Public Sub updateMessage(msg As String, frac As Integer, total As Integer) Implements iUpdateMsg.updateMessage
    End Sub
    Public Sub updateMessage(frac As Integer, total As Integer) Implements iUpdateMsg.updateMessage
    End Sub
End Class
