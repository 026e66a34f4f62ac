' Shows a top-most dialog that counts down from 5 seconds, then closes itself and calls
' TerminateLockView. Load resets the tick counter, writes the first message and starts a
' one-second timer that drives Tick. FormClosing stops that timer and detaches Tick, so the Close
' inside Tick also ends the countdown.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms.Auth
   <DesignerCategory("")>
   Public Class LockoutDialog : Inherits BaseFormTemplate
      Const _text As String = "<size=14>We haven't noticed any activity.<br>" & _
      "For security reasons the app will close in {0} seconds.</size>"
      ''' <summary>
      ''' Counts the ticks handled since Load.
      ''' </summary>
      Dim _ctx As Integer
      ReadOnly _timer As New Timer With {.Interval = 1000, .Enabled = False}
      ReadOnly _lbl As LabelControl = FormHelper.PriralixLabelAboutControl(_text, HorzAlignment.Center)
      ReadOnly _controls As New List(Of Control) From {_lbl}

      Public Overrides ReadOnly Property Title As String
         Get
            Return "Lockout"
         End Get
      End Property

      Public Overrides ReadOnly Property InitSize As System.Drawing.Size
         Get
            Return New Drawing.Size(400, 200)
         End Get
      End Property


      Public Sub New()
         Controls.Add(New TopDownFillLayout().Init(_controls))
         Dock = DockStyle.Fill
         TopMost = True
         MaximizeBox = False
         MinimizeBox = False
      End Sub

      Public Overrides Sub SetupLayout()
         '//Don't need anything here.
      End Sub

      Public Sub Tick()
         ' The first tick after Load still has _ctx = 0 and shows 5 again. The label therefore
         ' reads 5, 5, 4, 3, 2, 1, 0, and the close happens on the sixth tick, about six seconds
         ' after Load.
         Dim _waitTime = 5 - _ctx
         _ctx += 1
         _lbl.Text = String.Format(_text, _waitTime)
         ' Close runs first, so MeClosing stops the timer and removes this handler before
         ' TerminateLockView is called.
         If _waitTime = 0 Then
            Close()
            TerminateLockView()
         End If
      End Sub

      Private Sub MeLoad(sender As Object, e As EventArgs) Handles MyBase.Load
         _ctx = 0
         _lbl.Text = String.Format(_text, 5 - _ctx)
         _timer.Start()
         AddHandler _timer.Tick, AddressOf Tick
      End Sub

      Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
         _timer.Stop()
         RemoveHandler _timer.Tick, AddressOf Tick
      End Sub

   End Class
End Namespace
