' Builds an incident entry panel with a details memo and a date editor, each preceded by a label,
' placed through TopDownFillLayout and docked to fill its parent.
Imports System.Collections.Generic
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Layouts
Imports DevExpress.XtraEditors
Namespace View.Dialogs

''' <summary>
''' Dialog for adding incidents
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class IncidentDetailDialog
   Inherits XtraUserControl

   Public ReadOnly [Date] As DateEdit = FormHelper.PriralixDateControl("d")
   Public ReadOnly Details As MemoEdit = FormHelper.PriralixMemoControl(New Drawing.Size(0, 140), False)
   ''' <summary>
   ''' Declared after Details and Date, so their initializers have already run; moving this line
   ''' above them would put Nothing into the list.
   ''' </summary>
   Private ReadOnly _controls As New List(Of Windows.Forms.Control) From {FormHelper.PriralixLabelControl("Incident Details:"), Details, FormHelper.PriralixLabelControl("Incident Date:"), [Date]}

   ''' <summary>
   ''' Constructor
   ''' </summary>
   Public Sub New()
      Me.Dock = Windows.Forms.DockStyle.Fill
      Me.Controls.Add(New TopDownFillLayout().Init(_controls))
   End Sub

End Class
End Namespace
