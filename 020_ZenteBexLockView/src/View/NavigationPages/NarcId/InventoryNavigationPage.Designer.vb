Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers

Namespace View.NavigationPages.NarcId

    <System.ComponentModel.DesignerCategory("")>
    Partial Public Class InventoryNavigationPage : Inherits NavigationPage

        Private ReadOnly btnPrint As BaseButton
        '---GRIDS
        Private ReadOnly _gc1v1Cols() As DevExpress.XtraGrid.Columns.GridColumn =
                    {New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Narc Type",
                                 .FieldName = "NarcType",
                                 .Visible = True
                     },
                    New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Total Tag Count",
                                 .FieldName = "NarcCount",
                                 .Name = "NarcCount",
                                 .Visible = True
                     }}
        Private ReadOnly _gc2v2Cols() As DevExpress.XtraGrid.Columns.GridColumn =
            {New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Tag Number",
                                 .FieldName = "TagNumber",
                                 .Visible = True
                     }}
        Private ReadOnly _date1 = New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Report Date",
                                 .FieldName = "ReportDate",
                                 .Visible = True}

        Private ReadOnly _date2 = New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Last Memory Check",
                                 .FieldName = "LastMemoryCheck",
                                 .UnboundType = DevExpress.Data.UnboundColumnType.DateTime,
                                 .Visible = True}

        Private ReadOnly _gc2v1Cols() As DevExpress.XtraGrid.Columns.GridColumn =
                    {
                    New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Lock Name",
                                 .FieldName = "LockName",
                                 .Visible = True
                     },
                    New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Lock SN",
                                 .FieldName = "LockSN",
                                 .Visible = False
                     },
                    New DevExpress.XtraGrid.Columns.GridColumn With {
                                 .Caption = "Narc Count",
                                 .FieldName = "NarcCount",
                                 .Name = "NarcCount",
                                 .Visible = True
                     },
                    _date1, _date2}
        Private ReadOnly _gc1 As DevExpress.XtraGrid.GridControl = FormHelper.PriralixDataControl(Nothing, False)
        Private ReadOnly _gc2 As DevExpress.XtraGrid.GridControl = FormHelper.PriralixDataControl(Nothing, False)
        Private ReadOnly _gc1v1 As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(_gc1.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        Private ReadOnly _gc2v1 As DevExpress.XtraGrid.Views.Grid.GridView = DirectCast(_gc2.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        Private ReadOnly _gc2V2 As New DevExpress.XtraGrid.Views.Grid.GridView With {
            .ViewCaption = "Lock Tag"
        }

        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
                    {"Overview", _gc1}
        }

        Private ReadOnly _group2 As New Dictionary(Of String, Control) From {
                    {"Grid", _gc2}
        }

        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
                    {"Overview", _group1},
                    {"Narc-iD Cabinet Details", _group2}
        }

        Private ReadOnly _lc As New LayoutControl

    End Class
End Namespace
