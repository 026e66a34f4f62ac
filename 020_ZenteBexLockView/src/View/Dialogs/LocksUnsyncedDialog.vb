' Shows locks in a grid with two visible columns, lock name and serial number, inside a 400 by 400
' panel docked to the top; Dg1 is public and gets no data source here.
Imports System.Collections.Generic
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Layouts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Namespace View.Dialogs

''' <summary>
''' Shows Locks that aren't synced
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class LocksUnsyncedDialog
   Inherits XtraUserControl

   Public Dg1 As GridControl = FormHelper.PriralixDataControl(Nothing, True)
   ''' <summary>
   ''' DirectCast requires the main view to be a GridView; any other view type throws
   ''' InvalidCastException when the dialog is created.
   ''' </summary>
   Private ReadOnly _dg1v1 As GridView = DirectCast(Dg1.MainView, GridView)
   Private ReadOnly _controls As New List(Of Control) From {Dg1}

   Public Sub New()
      ' Each FieldName must match a property name on the rows later bound to Dg1.
      Dim gridCols As New List(Of GridColumn) From {
                     New GridColumn() With {
                        .Caption = "Lock Name",
                        .FieldName = "LockName",
                        .Visible = True
                        },
                     New GridColumn() With {
                        .Caption = "Lock SN",
                        .FieldName = "LockSN",
                        .Visible = True
                        }
                  }
      _dg1v1.OptionsView.ShowGroupPanel = False
      _dg1v1.Columns.AddRange(gridCols.ToArray())
      Controls.Add(New TopDownFillLayout().Init(_controls))
      Dock = DockStyle.Top
      Size = New Size(400, 400)
   End Sub


End Class
End Namespace
