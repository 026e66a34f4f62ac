Imports DevExpress.XtraEditors
Partial Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents navFrame As DevExpress.XtraBars.Navigation.NavigationFrame
    Friend WithEvents pgDrugTagEditor As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents picBigLogo As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents tbarPanelNav As DevExpress.XtraBars.Navigation.TileBar
    Friend WithEvents tbgPanelNav As DevExpress.XtraBars.Navigation.TileBarGroup
    Friend WithEvents tbiDrugTagEditor As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents tbiDrugTagAT As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents tbiIncidentEditor As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents tbiNarcIdSetup As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents pgIncidentEditor As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents pgNarcIdSetup As DevExpress.XtraBars.Navigation.NavigationPage
    Friend WithEvents gcDrugTagEditor As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvDrugTagEditor As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents tbarAddEditDelete As DevExpress.XtraBars.Navigation.TileBar
    Friend WithEvents TileBarGroup2 As DevExpress.XtraBars.Navigation.TileBarGroup
    Friend WithEvents tbiAdd As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents tbiEdit As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents tbiDelete As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents lcDrugTagEditor As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents lcgDrugTagEditor As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents dteModifyDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents dteAddDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents dteExpirationDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents txtModifyBy As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtAddBy As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtLot As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtManufacturer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtTagNumber As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents btnSaveTag As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancelTag As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItemSave As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemCancel As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DsDrugAT As ZenteBex.LockView.dsDrugAT
    Friend WithEvents DrugLogsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents DrugLogsTableAdapter As dsDrugATTableAdapters.DrugLogsTableAdapter
    Friend WithEvents lcIncident As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents lcgIncident As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents gcIncident As DevExpress.XtraGrid.GridControl
End Class
