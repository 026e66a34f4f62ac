' Builds a log-in panel whose layout control holds one group, captioned Log-In, with labelled rows
' for a database lookup, a username box and a password box. The constructor lays out the groups,
' then fills the database lookup from EnvHelper.GetDsns and preselects the DSN stored in the ini
' settings.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms.Auth
   <DesignerCategory("")>
   Public Class LogInDialog : Inherits XtraUserControl
      ReadOnly _lc As New LayoutControl
      ReadOnly _dsns = FormHelper.PriralixLookUpControl(New Object() {}, DefaultBoolean.Default)
      ReadOnly _user = FormHelper.PriralixTextControl("", False)
      ReadOnly _pass = FormHelper.PriralixTextControl("", False)
      ReadOnly _keep As New CheckEdit With {.Text = "Keep me signed in"}

      ''' <summary>
      ''' Each key is a row caption paired with its editor. _groups nests this map under the caption
      ''' Log-In, and the constructor hands it to TopDownFillGroupLayout.Init.
      ''' </summary>
      ReadOnly _group1 As New Dictionary(Of String, Control) From {
         {"Database: ", _dsns},
        {"Username: ", _user},
        {"Password: ", _pass}
      }

      ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
         {"Log-In", _group1}
     }

      Public Sub New()
         TopDownFillGroupLayout.Init(_lc, _groups, New List(Of Integer) From {3}, False)
         Controls.Add(_lc)
         Size = New Size(400, 150)
         ' The rows from GetDsns must expose Display and Value members. The single visible column
         ' and the edit text show Display, while EditValue holds Value.
         _dsns.Properties.Columns.AddRange(New LookUpColumnInfo() {
                New LookUpColumnInfo With {.Caption = "Connection Name", .FieldName = "Display", .Visible = True}})
         _dsns.Properties.DisplayMember = "Display"
         _dsns.Properties.ValueMember = "Value"
         _dsns.Properties.DataSource = EnvHelper.GetDsns()
         ' EditValue is matched against Value, so the ini key DSN preselects the row whose Value
         ' equals it.
         _dsns.EditValue = lvSysParamUtil.clsSysParamUtil.GetIni("DSN", "")
      End Sub
   End Class
End Namespace
