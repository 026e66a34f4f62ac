' Shows each command from MoreWindowsController.Cmds that passes IsInMoreWindows as a link.
' Clicking a link stores its code and closes the form. The code is handed to
' MoreWindowsController.DoIt only when the window handle is destroyed.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers.FormHelper
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts.TopDownFillGroupLayout

Namespace View.Forms
<DesignerCategory("")>
Public Class MoreWindowsForm : Inherits BaseFormTemplate

  Dim _action As String

#Region " Layout Controls "

  ReadOnly _ctrls As New Dictionary(Of String, Control)


#End Region

#Region " Construction "

  Public Overrides ReadOnly Property Title As String
    Get
      Return "More Windows"
    End Get
  End Property

  Public Overrides ReadOnly Property InitSize As Size
    Get
      Return New Size(500, 500)
    End Get
  End Property

  Public Overrides Sub SetupLayout()
    For Each code In MoreWindowsController.Cmds.Where(Function(f) f.IsInMoreWindows())
      Dim lnkCode = PriralixLinkControl(code.Code, code.Code)
      AddHandler lnkCode.Click, AddressOf OnButtonClick
      ' Labels are dictionary keys, so two commands with the same label would throw here.
      _ctrls.Add(code.Label, lnkCode)
    Next

    Init(Lc, New Dictionary(Of String, Dictionary(Of String, Control)) From {{"Codez", _ctrls}}, Nothing, True)

    Controls.Add(Lc)

  End Sub


#End Region

#Region " Control Events "

  Private Sub MeShown() Handles MyBase.Shown
    ' The action is reset each time the form is shown, so closing without a click runs nothing.
    _action = ""
  End Sub

  Private Sub OnButtonClick(s As HyperLinkEdit, e As EventArgs)
    _action = CStr(s.Tag)
    Close()
  End Sub

  Private Sub MeDestroyed() Handles MyBase.HandleDestroyed
    ' An empty action means no link was clicked; otherwise DoIt runs only after this form's handle
    ' is gone.
    If _action = "" Then Exit Sub
    MoreWindowsController.DoIt(_action)
  End Sub

#End Region

  Public Function GetFormName(form As Form) As String
    Return String.Format("Opens ""{0}"" form.", form.Text)
  End Function

End Class
End Namespace
