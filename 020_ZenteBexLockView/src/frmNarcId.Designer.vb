Partial Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TileItemElement1 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement2 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement3 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement4 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement5 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNarcId))
        Dim TileItemElement6 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement7 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement8 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement9 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement10 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim TileItemElement11 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.tbarQuick = New DevExpress.XtraBars.Navigation.TileBar()
        Me.TileBarGroup1 = New DevExpress.XtraBars.Navigation.TileBarGroup()
        Me.tbiQuickAT = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiQuickInc = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.btnNarcColorDoc = New DevExpress.XtraEditors.SimpleButton()
        Me.tbarAddEditDelete = New DevExpress.XtraBars.Navigation.TileBar()
        Me.TileBarGroup2 = New DevExpress.XtraBars.Navigation.TileBarGroup()
        Me.tbiAdd = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiEdit = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiDelete = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.picBigLogo = New DevExpress.XtraEditors.PictureEdit()
        Me.navFrame = New DevExpress.XtraBars.Navigation.NavigationFrame()
        Me.pgDrugTagEditor = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.lcDrugTagEditor = New DevExpress.XtraLayout.LayoutControl()
        Me.lnkLastKnownLocation = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.btnSaveNTE = New DevExpress.XtraEditors.SimpleButton()
        Me.dteModifyDate = New DevExpress.XtraEditors.DateEdit()
        Me.dteAddDate = New DevExpress.XtraEditors.DateEdit()
        Me.dteExpirationDate = New DevExpress.XtraEditors.DateEdit()
        Me.txtModifyBy = New DevExpress.XtraEditors.TextEdit()
        Me.txtAddBy = New DevExpress.XtraEditors.TextEdit()
        Me.txtLot = New DevExpress.XtraEditors.TextEdit()
        Me.txtManufacturer = New DevExpress.XtraEditors.TextEdit()
        Me.txtTagNumber = New DevExpress.XtraEditors.TextEdit()
        Me.btnSaveTag = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancelTag = New DevExpress.XtraEditors.SimpleButton()
        Me.luNarcName = New DevExpress.XtraEditors.LookUpEdit()
        Me.luIncidentNumber = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridLookUpEdit1View = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colIncidentNumber2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.txtWaste = New DevExpress.XtraEditors.TextEdit()
        Me.btnBatchEdit = New DevExpress.XtraEditors.SimpleButton()
        Me.luContainer = New DevExpress.XtraEditors.GridLookUpEdit()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colContainerName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lcgDrugTagEditor = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemSave = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemCancel = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciSaveNTE = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem20 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem21 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.lciBatchEdit = New DevExpress.XtraLayout.LayoutControlItem()
        Me.gcDrugTagEditor = New DevExpress.XtraGrid.GridControl()
        Me.DrugsBindingSource = New System.Windows.Forms.BindingSource()
        Me.DsNarcDef = New ZenteBex.LockView.dsNarcDef()
        Me.gvDrugTagEditor = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colTagNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colIncidentNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDrugTypeID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colContainerID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colActive = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colManufacturer = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colLot = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colExpirationDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colAddBy = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colAddDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colModifyBy = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colModifyDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEPC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCurrentState = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDeleted = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.pgIncidentEditor = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.lcIncident = New DevExpress.XtraLayout.LayoutControl()
        Me.btnCancelInc = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSaveInc = New DevExpress.XtraEditors.SimpleButton()
        Me.dteAddDate2 = New DevExpress.XtraEditors.DateEdit()
        Me.txtDetails = New DevExpress.XtraEditors.TextEdit()
        Me.dteIncidentDate = New DevExpress.XtraEditors.DateEdit()
        Me.txtIncidentNumber2 = New DevExpress.XtraEditors.TextEdit()
        Me.dteModifyDate2 = New DevExpress.XtraEditors.DateEdit()
        Me.txtAddBy2 = New DevExpress.XtraEditors.TextEdit()
        Me.txtModifyBy2 = New DevExpress.XtraEditors.TextEdit()
        Me.btnSaveIE = New DevExpress.XtraEditors.SimpleButton()
        Me.lcgIncident = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem14 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem15 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem16 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem17 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem18 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemSaveInc = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemCancelInc = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.lciSaveIE = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.gcIncident = New DevExpress.XtraGrid.GridControl()
        Me.gvIncident = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.pgNarcIdSetup = New DevExpress.XtraBars.Navigation.NavigationPage()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.grdContainers = New DevExpress.XtraGrid.GridControl()
        Me.GridViewContainers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridContainersName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.chklstAtLockIndicators = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.chklstFates = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.chkIncidentOn = New DevExpress.XtraEditors.CheckEdit()
        Me.DrugTypesBindingSource = New System.Windows.Forms.BindingSource()
        Me.ContainersBindingSource = New System.Windows.Forms.BindingSource()
        Me.lcNAT = New DevExpress.XtraLayout.LayoutControl()
        Me.btnPrintNAT = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSaveNAT = New DevExpress.XtraEditors.SimpleButton()
        Me.btnToggleNAT = New DevExpress.XtraEditors.SimpleButton()
        Me.chkLessDetails = New DevExpress.XtraEditors.CheckEdit()
        Me.lcgPrintSaveNAT = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lciPrintNAT = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciSaveNAT = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciToggleNAT = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem19 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.gcDrugAT = New DevExpress.XtraGrid.GridControl()
        Me.gvDrugAT = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colTagNumber1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colIncidentNumber1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colLockSN = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colUsername = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTypeOfAccess = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEventDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colInsertDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colLockName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lcNBI = New DevExpress.XtraLayout.LayoutControl()
        Me.btnPrintNBI = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSaveNBI = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lciPrintNBI = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciSaveNBI = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.gcNarcBoxInventory = New DevExpress.XtraGrid.GridControl()
        Me.gvNarcBoxInventory = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.txtNBIHeader = New DevExpress.XtraEditors.TextEdit()
        Me.DsIncidents1BindingSource = New System.Windows.Forms.BindingSource()
        Me.DsIncidents1 = New ZenteBex.LockView.dsIncidents()
        Me.DrugLogsBindingSource = New System.Windows.Forms.BindingSource()
        Me.DsDrugAT = New ZenteBex.LockView.dsDrugAT()
        Me.DsNarcDef1 = New ZenteBex.LockView.dsNarcDef()
        Me.tbarPanelNav = New DevExpress.XtraBars.Navigation.TileBar()
        Me.tbgPanelNav = New DevExpress.XtraBars.Navigation.TileBarGroup()
        Me.tbiDrugTagEditor = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiDrugTagAT = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiIncidentEditor = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiNarcBoxInventory = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiConsumedReport = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.tbiNarcIdSetup = New DevExpress.XtraBars.Navigation.TileBarItem()
        Me.DrugLogsTableAdapter = New ZenteBex.LockView.dsDrugATTableAdapters.DrugLogsTableAdapter()
        Me.DrugsTableAdapter = New ZenteBex.LockView.dsNarcDefTableAdapters.DrugsTableAdapter()
        Me.TableAdapterManager = New ZenteBex.LockView.dsNarcDefTableAdapters.TableAdapterManager()
        Me.DrugTypesTableAdapter = New ZenteBex.LockView.dsNarcDefTableAdapters.DrugTypesTableAdapter()
        Me.ContainersTableAdapter = New ZenteBex.LockView.dsNarcDefTableAdapters.ContainersTableAdapter()
        Me.IncidentsTableAdapter1 = New ZenteBex.LockView.dsIncidentsTableAdapters.IncidentsTableAdapter()
        Me.tmrRefresh = New System.Windows.Forms.Timer()
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager()
        Me.ContainersBindingSource1 = New System.Windows.Forms.BindingSource()
        Me.ContainersTableAdapter1 = New ZenteBex.LockView.dsNarcDefTableAdapters.ContainersTableAdapter()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlItem22 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlItem23 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ContainerBindingSource = New System.Windows.Forms.BindingSource()
        Me.colReasonInactive = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.picBigLogo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.navFrame, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.navFrame.SuspendLayout()
        Me.pgDrugTagEditor.SuspendLayout()
        CType(Me.lcDrugTagEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lcDrugTagEditor.SuspendLayout()
        CType(Me.dteModifyDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteModifyDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteAddDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteAddDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteExpirationDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteExpirationDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtModifyBy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAddBy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLot.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtManufacturer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTagNumber.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.luNarcName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.luIncidentNumber.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLookUpEdit1View, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWaste.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.luContainer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgDrugTagEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciSaveNTE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciBatchEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcDrugTagEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrugsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsNarcDef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvDrugTagEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgIncidentEditor.SuspendLayout()
        CType(Me.lcIncident, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lcIncident.SuspendLayout()
        CType(Me.dteAddDate2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteAddDate2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDetails.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteIncidentDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteIncidentDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIncidentNumber2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteModifyDate2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteModifyDate2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAddBy2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtModifyBy2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgIncident, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemSaveInc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemCancelInc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciSaveIE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcIncident, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvIncident, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgNarcIdSetup.SuspendLayout()
        CType(Me.grdContainers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewContainers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chklstAtLockIndicators, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chklstFates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkIncidentOn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrugTypesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContainersBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcNAT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lcNAT.SuspendLayout()
        CType(Me.chkLessDetails.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgPrintSaveNAT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciPrintNAT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciSaveNAT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciToggleNAT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcDrugAT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvDrugAT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcNBI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lcNBI.SuspendLayout()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciPrintNBI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciSaveNBI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcNarcBoxInventory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvNarcBoxInventory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNBIHeader.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsIncidents1BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsIncidents1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrugLogsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsDrugAT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsNarcDef1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContainersBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContainerBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.btnRefresh)
        Me.PanelControl1.Controls.Add(Me.tbarQuick)
        Me.PanelControl1.Controls.Add(Me.btnNarcColorDoc)
        Me.PanelControl1.Controls.Add(Me.tbarAddEditDelete)
        Me.PanelControl1.Controls.Add(Me.picBigLogo)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(122, 522)
        Me.PanelControl1.TabIndex = 1
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(10, 492)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(103, 23)
        Me.btnRefresh.TabIndex = 9
        Me.btnRefresh.Text = "Refresh"
        '
        'tbarQuick
        '
        Me.tbarQuick.AllowDrag = False
        Me.tbarQuick.AppearanceItem.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarQuick.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.tbarQuick.AppearanceItem.Normal.Options.UseFont = True
        Me.tbarQuick.AppearanceItem.Normal.Options.UseForeColor = True
        Me.tbarQuick.AppearanceItem.Normal.Options.UseTextOptions = True
        Me.tbarQuick.AppearanceItem.Normal.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tbarQuick.AppearanceItem.Normal.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Bottom
        Me.tbarQuick.AppearanceItem.Normal.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.tbarQuick.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbarQuick.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.tbarQuick.Groups.Add(Me.TileBarGroup1)
        Me.tbarQuick.HorizontalContentAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tbarQuick.ItemBorderVisibility = DevExpress.XtraEditors.TileItemBorderVisibility.Never
        Me.tbarQuick.ItemImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopCenter
        Me.tbarQuick.Location = New System.Drawing.Point(0, 295)
        Me.tbarQuick.MaxId = 8
        Me.tbarQuick.Name = "tbarQuick"
        Me.tbarQuick.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.tbarQuick.Padding = New System.Windows.Forms.Padding(6, 2, 2, 2)
        Me.tbarQuick.ScrollMode = DevExpress.XtraEditors.TileControlScrollMode.ScrollBar
        Me.tbarQuick.ShowGroupText = False
        Me.tbarQuick.Size = New System.Drawing.Size(117, 161)
        Me.tbarQuick.TabIndex = 8
        Me.tbarQuick.Text = "TileBar2"
        Me.tbarQuick.VerticalContentAlignment = DevExpress.Utils.VertAlignment.Center
        Me.tbarQuick.WideTileWidth = 110
        '
        'TileBarGroup1
        '
        Me.TileBarGroup1.Items.Add(Me.tbiQuickAT)
        Me.TileBarGroup1.Items.Add(Me.tbiQuickInc)
        Me.TileBarGroup1.Name = "TileBarGroup1"
        '
        'tbiQuickAT
        '
        Me.tbiQuickAT.AppearanceItem.Normal.BackColor = System.Drawing.Color.Transparent
        Me.tbiQuickAT.AppearanceItem.Normal.Options.UseBackColor = True
        Me.tbiQuickAT.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement1.ImageOptions.Image = My.Resources.Resources.quick_audit_trail
        TileItemElement1.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TileItemElement1.Text = ""
        TileItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.BottomCenter
        Me.tbiQuickAT.Elements.Add(TileItemElement1)
        Me.tbiQuickAT.Id = 5
        Me.tbiQuickAT.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiQuickAT.Name = "tbiQuickAT"
        '
        'tbiQuickInc
        '
        Me.tbiQuickInc.AppearanceItem.Normal.BackColor = System.Drawing.Color.Transparent
        Me.tbiQuickInc.AppearanceItem.Normal.Options.UseBackColor = True
        Me.tbiQuickInc.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement2.ImageOptions.Image = My.Resources.Resources.quick_incident
        TileItemElement2.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TileItemElement2.Text = ""
        TileItemElement2.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.BottomCenter
        Me.tbiQuickInc.Elements.Add(TileItemElement2)
        Me.tbiQuickInc.Id = 6
        Me.tbiQuickInc.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiQuickInc.Name = "tbiQuickInc"
        '
        'btnNarcColorDoc
        '
        Me.btnNarcColorDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNarcColorDoc.Location = New System.Drawing.Point(10, 463)
        Me.btnNarcColorDoc.Name = "btnNarcColorDoc"
        Me.btnNarcColorDoc.Size = New System.Drawing.Size(103, 23)
        Me.btnNarcColorDoc.TabIndex = 7
        Me.btnNarcColorDoc.Text = "Narc Colors"
        '
        'tbarAddEditDelete
        '
        Me.tbarAddEditDelete.AllowDrag = False
        Me.tbarAddEditDelete.BackColor = System.Drawing.Color.Transparent
        Me.tbarAddEditDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbarAddEditDelete.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.tbarAddEditDelete.Groups.Add(Me.TileBarGroup2)
        Me.tbarAddEditDelete.HorizontalContentAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tbarAddEditDelete.ItemBorderVisibility = DevExpress.XtraEditors.TileItemBorderVisibility.Never
        Me.tbarAddEditDelete.ItemImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopCenter
        Me.tbarAddEditDelete.Location = New System.Drawing.Point(0, 67)
        Me.tbarAddEditDelete.MaxId = 8
        Me.tbarAddEditDelete.Name = "tbarAddEditDelete"
        Me.tbarAddEditDelete.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.tbarAddEditDelete.Padding = New System.Windows.Forms.Padding(6, 2, 2, 2)
        Me.tbarAddEditDelete.ScrollMode = DevExpress.XtraEditors.TileControlScrollMode.ScrollBar
        Me.tbarAddEditDelete.ShowGroupText = False
        Me.tbarAddEditDelete.Size = New System.Drawing.Size(117, 227)
        Me.tbarAddEditDelete.TabIndex = 6
        Me.tbarAddEditDelete.Text = "TileBar2"
        Me.tbarAddEditDelete.VerticalContentAlignment = DevExpress.Utils.VertAlignment.Center
        Me.tbarAddEditDelete.WideTileWidth = 110
        '
        'TileBarGroup2
        '
        Me.TileBarGroup2.Items.Add(Me.tbiAdd)
        Me.TileBarGroup2.Items.Add(Me.tbiEdit)
        Me.TileBarGroup2.Items.Add(Me.tbiDelete)
        Me.TileBarGroup2.Name = "TileBarGroup2"
        '
        'tbiAdd
        '
        Me.tbiAdd.AppearanceItem.Normal.BackColor = System.Drawing.Color.Transparent
        Me.tbiAdd.AppearanceItem.Normal.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.tbiAdd.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.tbiAdd.AppearanceItem.Normal.Options.UseBackColor = True
        Me.tbiAdd.AppearanceItem.Normal.Options.UseFont = True
        Me.tbiAdd.AppearanceItem.Normal.Options.UseForeColor = True
        Me.tbiAdd.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement3.ImageOptions.Image = My.Resources.Resources.add_NARC_tag
        TileItemElement3.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TileItemElement3.Text = ""
        TileItemElement3.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopLeft
        Me.tbiAdd.Elements.Add(TileItemElement3)
        Me.tbiAdd.Id = 5
        Me.tbiAdd.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiAdd.Name = "tbiAdd"
        '
        'tbiEdit
        '
        Me.tbiEdit.AppearanceItem.Normal.BackColor = System.Drawing.Color.Transparent
        Me.tbiEdit.AppearanceItem.Normal.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.tbiEdit.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.tbiEdit.AppearanceItem.Normal.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.tbiEdit.AppearanceItem.Normal.Options.UseBackColor = True
        Me.tbiEdit.AppearanceItem.Normal.Options.UseFont = True
        Me.tbiEdit.AppearanceItem.Normal.Options.UseForeColor = True
        Me.tbiEdit.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement4.ImageOptions.Image = My.Resources.Resources.edit_NARC_tag
        TileItemElement4.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TileItemElement4.Text = ""
        TileItemElement4.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopLeft
        Me.tbiEdit.Elements.Add(TileItemElement4)
        Me.tbiEdit.Id = 6
        Me.tbiEdit.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiEdit.Name = "tbiEdit"
        '
        'tbiDelete
        '
        Me.tbiDelete.AppearanceItem.Normal.BackColor = System.Drawing.Color.Transparent
        Me.tbiDelete.AppearanceItem.Normal.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.tbiDelete.AppearanceItem.Normal.ForeColor = System.Drawing.Color.Black
        Me.tbiDelete.AppearanceItem.Normal.Options.UseBackColor = True
        Me.tbiDelete.AppearanceItem.Normal.Options.UseFont = True
        Me.tbiDelete.AppearanceItem.Normal.Options.UseForeColor = True
        Me.tbiDelete.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement5.ImageOptions.Image = My.Resources.Resources.delete_NARC_tag
        TileItemElement5.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TileItemElement5.Text = ""
        TileItemElement5.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopLeft
        Me.tbiDelete.Elements.Add(TileItemElement5)
        Me.tbiDelete.Id = 7
        Me.tbiDelete.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiDelete.Name = "tbiDelete"
        '
        'picBigLogo
        '
        Me.picBigLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBigLogo.EditValue = My.Resources.Resources.BrasaLor_narcid_logo
        Me.picBigLogo.Location = New System.Drawing.Point(10, 5)
        Me.picBigLogo.Name = "picBigLogo"
        Me.picBigLogo.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.picBigLogo.Properties.Appearance.Options.UseBackColor = True
        Me.picBigLogo.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.picBigLogo.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.picBigLogo.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.picBigLogo.Size = New System.Drawing.Size(103, 60)
        Me.picBigLogo.TabIndex = 5
        '
        'navFrame
        '
        Me.navFrame.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.navFrame.Controls.Add(Me.pgDrugTagEditor)
        Me.navFrame.Controls.Add(Me.pgIncidentEditor)
        Me.navFrame.Controls.Add(Me.pgNarcIdSetup)
        Me.navFrame.Location = New System.Drawing.Point(122, 68)
        Me.navFrame.Name = "navFrame"
        Me.navFrame.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.pgDrugTagEditor, Me.pgIncidentEditor, Me.pgNarcIdSetup})
        Me.navFrame.SelectedPage = Me.pgNarcIdSetup
        Me.navFrame.Size = New System.Drawing.Size(884, 454)
        Me.navFrame.TabIndex = 2
        Me.navFrame.Text = "navFrame"
        Me.navFrame.TransitionAnimationProperties.FrameCount = 500
        Me.navFrame.TransitionAnimationProperties.FrameInterval = 5000
        '
        'pgDrugTagEditor
        '
        Me.pgDrugTagEditor.Caption = "pgDrugTagEditor"
        Me.pgDrugTagEditor.Controls.Add(Me.lcDrugTagEditor)
        Me.pgDrugTagEditor.Controls.Add(Me.gcDrugTagEditor)
        Me.pgDrugTagEditor.Name = "pgDrugTagEditor"
        Me.pgDrugTagEditor.Size = New System.Drawing.Size(884, 454)
        '
        'lcDrugTagEditor
        '
        Me.lcDrugTagEditor.Controls.Add(Me.lnkLastKnownLocation)
        Me.lcDrugTagEditor.Controls.Add(Me.btnSaveNTE)
        Me.lcDrugTagEditor.Controls.Add(Me.dteModifyDate)
        Me.lcDrugTagEditor.Controls.Add(Me.dteAddDate)
        Me.lcDrugTagEditor.Controls.Add(Me.dteExpirationDate)
        Me.lcDrugTagEditor.Controls.Add(Me.txtModifyBy)
        Me.lcDrugTagEditor.Controls.Add(Me.txtAddBy)
        Me.lcDrugTagEditor.Controls.Add(Me.txtLot)
        Me.lcDrugTagEditor.Controls.Add(Me.txtManufacturer)
        Me.lcDrugTagEditor.Controls.Add(Me.txtTagNumber)
        Me.lcDrugTagEditor.Controls.Add(Me.btnSaveTag)
        Me.lcDrugTagEditor.Controls.Add(Me.btnCancelTag)
        Me.lcDrugTagEditor.Controls.Add(Me.luNarcName)
        Me.lcDrugTagEditor.Controls.Add(Me.luIncidentNumber)
        Me.lcDrugTagEditor.Controls.Add(Me.txtWaste)
        Me.lcDrugTagEditor.Controls.Add(Me.btnBatchEdit)
        Me.lcDrugTagEditor.Controls.Add(Me.luContainer)
        Me.lcDrugTagEditor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lcDrugTagEditor.Location = New System.Drawing.Point(0, 248)
        Me.lcDrugTagEditor.Name = "lcDrugTagEditor"
        Me.lcDrugTagEditor.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(1036, 126, 650, 400))
        Me.lcDrugTagEditor.Root = Me.lcgDrugTagEditor
        Me.lcDrugTagEditor.Size = New System.Drawing.Size(884, 206)
        Me.lcDrugTagEditor.TabIndex = 5
        Me.lcDrugTagEditor.Text = "LayoutControl1"
        '
        'lnkLastKnownLocation
        '
        Me.lnkLastKnownLocation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkLastKnownLocation.Location = New System.Drawing.Point(12, 156)
        Me.lnkLastKnownLocation.Name = "lnkLastKnownLocation"
        Me.lnkLastKnownLocation.Size = New System.Drawing.Size(98, 13)
        Me.lnkLastKnownLocation.StyleController = Me.lcDrugTagEditor
        Me.lnkLastKnownLocation.TabIndex = 17
        Me.lnkLastKnownLocation.Text = "Last Known Location"
        '
        'btnSaveNTE
        '
        Me.btnSaveNTE.Location = New System.Drawing.Point(12, 173)
        Me.btnSaveNTE.Name = "btnSaveNTE"
        Me.btnSaveNTE.Size = New System.Drawing.Size(76, 22)
        Me.btnSaveNTE.StyleController = Me.lcDrugTagEditor
        Me.btnSaveNTE.TabIndex = 16
        Me.btnSaveNTE.Text = "Print/Export"
        '
        'dteModifyDate
        '
        Me.dteModifyDate.EditValue = Nothing
        Me.dteModifyDate.Location = New System.Drawing.Point(508, 132)
        Me.dteModifyDate.Name = "dteModifyDate"
        Me.dteModifyDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteModifyDate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteModifyDate.Properties.DisplayFormat.FormatString = "f"
        Me.dteModifyDate.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteModifyDate.Properties.EditFormat.FormatString = "f"
        Me.dteModifyDate.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteModifyDate.Properties.Mask.EditMask = "f"
        Me.dteModifyDate.Properties.ReadOnly = True
        Me.dteModifyDate.Size = New System.Drawing.Size(347, 20)
        Me.dteModifyDate.StyleController = Me.lcDrugTagEditor
        Me.dteModifyDate.TabIndex = 13
        Me.dteModifyDate.TabStop = False
        '
        'dteAddDate
        '
        Me.dteAddDate.EditValue = Nothing
        Me.dteAddDate.Location = New System.Drawing.Point(508, 108)
        Me.dteAddDate.Name = "dteAddDate"
        Me.dteAddDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteAddDate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteAddDate.Properties.DisplayFormat.FormatString = "f"
        Me.dteAddDate.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteAddDate.Properties.EditFormat.FormatString = "f"
        Me.dteAddDate.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteAddDate.Properties.Mask.EditMask = "f"
        Me.dteAddDate.Properties.ReadOnly = True
        Me.dteAddDate.Size = New System.Drawing.Size(347, 20)
        Me.dteAddDate.StyleController = Me.lcDrugTagEditor
        Me.dteAddDate.TabIndex = 12
        Me.dteAddDate.TabStop = False
        '
        'dteExpirationDate
        '
        Me.dteExpirationDate.EditValue = Nothing
        Me.dteExpirationDate.Location = New System.Drawing.Point(709, 60)
        Me.dteExpirationDate.Name = "dteExpirationDate"
        Me.dteExpirationDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteExpirationDate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteExpirationDate.Properties.CalendarTimeProperties.DisplayFormat.FormatString = "d"
        Me.dteExpirationDate.Properties.CalendarTimeProperties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteExpirationDate.Properties.CalendarTimeProperties.EditFormat.FormatString = "d"
        Me.dteExpirationDate.Properties.CalendarTimeProperties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteExpirationDate.Properties.CalendarTimeProperties.Mask.EditMask = "d"
        Me.dteExpirationDate.Properties.ReadOnly = True
        Me.dteExpirationDate.Size = New System.Drawing.Size(146, 20)
        Me.dteExpirationDate.StyleController = Me.lcDrugTagEditor
        Me.dteExpirationDate.TabIndex = 6
        '
        'txtModifyBy
        '
        Me.txtModifyBy.Location = New System.Drawing.Point(98, 132)
        Me.txtModifyBy.Name = "txtModifyBy"
        Me.txtModifyBy.Properties.ReadOnly = True
        Me.txtModifyBy.Size = New System.Drawing.Size(320, 20)
        Me.txtModifyBy.StyleController = Me.lcDrugTagEditor
        Me.txtModifyBy.TabIndex = 10
        Me.txtModifyBy.TabStop = False
        '
        'txtAddBy
        '
        Me.txtAddBy.Location = New System.Drawing.Point(98, 108)
        Me.txtAddBy.Name = "txtAddBy"
        Me.txtAddBy.Properties.ReadOnly = True
        Me.txtAddBy.Size = New System.Drawing.Size(320, 20)
        Me.txtAddBy.StyleController = Me.lcDrugTagEditor
        Me.txtAddBy.TabIndex = 9
        Me.txtAddBy.TabStop = False
        '
        'txtLot
        '
        Me.txtLot.Location = New System.Drawing.Point(508, 60)
        Me.txtLot.Name = "txtLot"
        Me.txtLot.Properties.ReadOnly = True
        Me.txtLot.Size = New System.Drawing.Size(111, 20)
        Me.txtLot.StyleController = Me.lcDrugTagEditor
        Me.txtLot.TabIndex = 5
        '
        'txtManufacturer
        '
        Me.txtManufacturer.Location = New System.Drawing.Point(98, 60)
        Me.txtManufacturer.Name = "txtManufacturer"
        Me.txtManufacturer.Properties.ReadOnly = True
        Me.txtManufacturer.Size = New System.Drawing.Size(320, 20)
        Me.txtManufacturer.StyleController = Me.lcDrugTagEditor
        Me.txtManufacturer.TabIndex = 4
        '
        'txtTagNumber
        '
        Me.txtTagNumber.Location = New System.Drawing.Point(98, 12)
        Me.txtTagNumber.Name = "txtTagNumber"
        Me.txtTagNumber.Properties.Mask.EditMask = "\w+-\d+-\d+"
        Me.txtTagNumber.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.txtTagNumber.Properties.ReadOnly = True
        Me.txtTagNumber.Properties.ValidateOnEnterKey = True
        Me.txtTagNumber.Size = New System.Drawing.Size(332, 20)
        Me.txtTagNumber.StyleController = Me.lcDrugTagEditor
        Me.txtTagNumber.TabIndex = 1
        Me.txtTagNumber.TabStop = False
        Me.txtTagNumber.ToolTip = "Type TWO dashes for manual entry of Narc Tag IDs." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Example: Morphine-9-999"
        '
        'btnSaveTag
        '
        Me.btnSaveTag.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSaveTag.Appearance.Options.UseBackColor = True
        Me.btnSaveTag.Location = New System.Drawing.Point(672, 173)
        Me.btnSaveTag.Name = "btnSaveTag"
        Me.btnSaveTag.Size = New System.Drawing.Size(85, 22)
        Me.btnSaveTag.StyleController = Me.lcDrugTagEditor
        Me.btnSaveTag.TabIndex = 7
        Me.btnSaveTag.Text = "Save"
        '
        'btnCancelTag
        '
        Me.btnCancelTag.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnCancelTag.Appearance.Options.UseBackColor = True
        Me.btnCancelTag.CausesValidation = False
        Me.btnCancelTag.Location = New System.Drawing.Point(761, 173)
        Me.btnCancelTag.Name = "btnCancelTag"
        Me.btnCancelTag.Size = New System.Drawing.Size(94, 22)
        Me.btnCancelTag.StyleController = Me.lcDrugTagEditor
        Me.btnCancelTag.TabIndex = 8
        Me.btnCancelTag.Text = "Cancel"
        '
        'luNarcName
        '
        Me.luNarcName.Location = New System.Drawing.Point(98, 36)
        Me.luNarcName.Name = "luNarcName"
        Me.luNarcName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, False, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.luNarcName.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("ID", "ID", 34, DevExpress.Utils.FormatType.Numeric, "", False, DevExpress.Utils.HorzAlignment.Far, DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.[Default]), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("NarcName", "Narc Name", 62, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Near, DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.[Default]), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("NarcName6", "Narc Name6", 68, DevExpress.Utils.FormatType.None, "", False, DevExpress.Utils.HorzAlignment.Near, DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.[Default])})
        Me.luNarcName.Properties.DisplayMember = "NarcName"
        Me.luNarcName.Properties.DropDownRows = 9
        Me.luNarcName.Properties.NullText = ""
        Me.luNarcName.Properties.PopupSizeable = False
        Me.luNarcName.Properties.ReadOnly = True
        Me.luNarcName.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.luNarcName.Properties.ValueMember = "ID"
        Me.luNarcName.Size = New System.Drawing.Size(407, 20)
        Me.luNarcName.StyleController = Me.lcDrugTagEditor
        Me.luNarcName.TabIndex = 14
        Me.luNarcName.TabStop = False
        '
        'luIncidentNumber
        '
        Me.luIncidentNumber.Location = New System.Drawing.Point(520, 12)
        Me.luIncidentNumber.Name = "luIncidentNumber"
        Me.luIncidentNumber.Properties.AcceptEditorTextAsNewValue = DevExpress.Utils.DefaultBoolean.[True]
        Me.luIncidentNumber.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFit
        Me.luIncidentNumber.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.luIncidentNumber.Properties.DataSource = GetType(Global.ZenteBex.lvupdate.Models.ContextSQL.Incident)
        Me.luIncidentNumber.Properties.DisplayMember = "IncidentNumber"
        Me.luIncidentNumber.Properties.NullText = ""
        Me.luIncidentNumber.Properties.PopupSizeable = False
        Me.luIncidentNumber.Properties.PopupView = Me.GridLookUpEdit1View
        Me.luIncidentNumber.Properties.ReadOnly = True
        Me.luIncidentNumber.Properties.ValueMember = "IncidentNumber"
        Me.luIncidentNumber.Size = New System.Drawing.Size(335, 20)
        Me.luIncidentNumber.StyleController = Me.lcDrugTagEditor
        Me.luIncidentNumber.TabIndex = 2
        '
        'GridLookUpEdit1View
        '
        Me.GridLookUpEdit1View.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colIncidentNumber2})
        Me.GridLookUpEdit1View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridLookUpEdit1View.Name = "GridLookUpEdit1View"
        Me.GridLookUpEdit1View.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridLookUpEdit1View.OptionsView.ShowGroupPanel = False
        '
        'colIncidentNumber2
        '
        Me.colIncidentNumber2.FieldName = "IncidentNumber"
        Me.colIncidentNumber2.Name = "colIncidentNumber2"
        Me.colIncidentNumber2.OptionsEditForm.StartNewRow = True
        Me.colIncidentNumber2.Visible = True
        Me.colIncidentNumber2.VisibleIndex = 0
        Me.colIncidentNumber2.Width = 35
        '
        'txtWaste
        '
        Me.txtWaste.Location = New System.Drawing.Point(98, 84)
        Me.txtWaste.Name = "txtWaste"
        Me.txtWaste.Properties.ReadOnly = True
        Me.txtWaste.Size = New System.Drawing.Size(757, 20)
        Me.txtWaste.StyleController = Me.lcDrugTagEditor
        Me.txtWaste.TabIndex = 18
        '
        'btnBatchEdit
        '
        Me.btnBatchEdit.Location = New System.Drawing.Point(92, 173)
        Me.btnBatchEdit.Name = "btnBatchEdit"
        Me.btnBatchEdit.Size = New System.Drawing.Size(77, 22)
        Me.btnBatchEdit.StyleController = Me.lcDrugTagEditor
        Me.btnBatchEdit.TabIndex = 19
        Me.btnBatchEdit.Text = "Batch Edit"
        '
        'luContainer
        '
        Me.luContainer.Location = New System.Drawing.Point(595, 36)
        Me.luContainer.Name = "luContainer"
        Me.luContainer.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.luContainer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.luContainer.Properties.DataSource = GetType(Global.ZenteBex.lvupdate.Models.ContextSQL.Container)
        Me.luContainer.Properties.DisplayMember = "ContainerName"
        Me.luContainer.Properties.KeyMember = "ID"
        Me.luContainer.Properties.NullText = ""
        Me.luContainer.Properties.PopupSizeable = False
        Me.luContainer.Properties.PopupView = Me.GridView1
        Me.luContainer.Properties.ReadOnly = True
        Me.luContainer.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.luContainer.Properties.ValueMember = "ID"
        Me.luContainer.Size = New System.Drawing.Size(260, 20)
        Me.luContainer.StyleController = Me.lcDrugTagEditor
        Me.luContainer.TabIndex = 3
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colContainerName})
        Me.GridView1.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'colContainerName
        '
        Me.colContainerName.FieldName = "ContainerName"
        Me.colContainerName.Name = "colContainerName"
        Me.colContainerName.Visible = True
        Me.colContainerName.VisibleIndex = 0
        '
        'lcgDrugTagEditor
        '
        Me.lcgDrugTagEditor.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.lcgDrugTagEditor.GroupBordersVisible = False
        Me.lcgDrugTagEditor.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem7, Me.LayoutControlItem4, Me.LayoutControlItem3, Me.LayoutControlItem2, Me.LayoutControlItem6, Me.LayoutControlItem8, Me.LayoutControlItem5, Me.LayoutControlItem9, Me.LayoutControlItem10, Me.LayoutControlItem11, Me.LayoutControlItemSave, Me.LayoutControlItemCancel, Me.lciSaveNTE, Me.LayoutControlItem20, Me.LayoutControlItem21, Me.EmptySpaceItem1, Me.lciBatchEdit})
        Me.lcgDrugTagEditor.Name = "Root"
        Me.lcgDrugTagEditor.ShowInCustomizationForm = False
        Me.lcgDrugTagEditor.Size = New System.Drawing.Size(867, 207)
        Me.lcgDrugTagEditor.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.txtTagNumber
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(422, 24)
        Me.LayoutControlItem1.Text = "Tag Number:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.txtManufacturer
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(410, 24)
        Me.LayoutControlItem7.Text = "Manufacturer:"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.txtAddBy
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(410, 24)
        Me.LayoutControlItem4.Text = "Added By:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.txtLot
        Me.LayoutControlItem3.Location = New System.Drawing.Point(410, 48)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(201, 24)
        Me.LayoutControlItem3.Text = "Lot:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.luIncidentNumber
        Me.LayoutControlItem2.Location = New System.Drawing.Point(422, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(425, 24)
        Me.LayoutControlItem2.Text = "Incident Number:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.dteExpirationDate
        Me.LayoutControlItem6.Location = New System.Drawing.Point(611, 48)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(236, 24)
        Me.LayoutControlItem6.Text = "Expiration Date:"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.dteAddDate
        Me.LayoutControlItem8.Location = New System.Drawing.Point(410, 96)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(437, 24)
        Me.LayoutControlItem8.Text = "Date Added:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.txtModifyBy
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(410, 24)
        Me.LayoutControlItem5.Text = "Modified By:"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.dteModifyDate
        Me.LayoutControlItem9.Location = New System.Drawing.Point(410, 120)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(437, 24)
        Me.LayoutControlItem9.Text = "Date Modified:"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.luNarcName
        Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(497, 24)
        Me.LayoutControlItem10.Text = "Narc Name:"
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.luContainer
        Me.LayoutControlItem11.Location = New System.Drawing.Point(497, 24)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(350, 24)
        Me.LayoutControlItem11.Text = "Container:"
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItemSave
        '
        Me.LayoutControlItemSave.Control = Me.btnSaveTag
        Me.LayoutControlItemSave.Location = New System.Drawing.Point(660, 161)
        Me.LayoutControlItemSave.Name = "LayoutControlItemSave"
        Me.LayoutControlItemSave.Size = New System.Drawing.Size(89, 26)
        Me.LayoutControlItemSave.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemSave.TextVisible = False
        Me.LayoutControlItemSave.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItemCancel
        '
        Me.LayoutControlItemCancel.Control = Me.btnCancelTag
        Me.LayoutControlItemCancel.Location = New System.Drawing.Point(749, 161)
        Me.LayoutControlItemCancel.Name = "LayoutControlItemCancel"
        Me.LayoutControlItemCancel.Size = New System.Drawing.Size(98, 26)
        Me.LayoutControlItemCancel.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemCancel.TextVisible = False
        Me.LayoutControlItemCancel.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'lciSaveNTE
        '
        Me.lciSaveNTE.Control = Me.btnSaveNTE
        Me.lciSaveNTE.Location = New System.Drawing.Point(0, 161)
        Me.lciSaveNTE.Name = "lciSaveNTE"
        Me.lciSaveNTE.Size = New System.Drawing.Size(80, 26)
        Me.lciSaveNTE.TextSize = New System.Drawing.Size(0, 0)
        Me.lciSaveNTE.TextVisible = False
        '
        'LayoutControlItem20
        '
        Me.LayoutControlItem20.Control = Me.lnkLastKnownLocation
        Me.LayoutControlItem20.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem20.Name = "LayoutControlItem20"
        Me.LayoutControlItem20.Size = New System.Drawing.Size(847, 17)
        Me.LayoutControlItem20.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem20.TextVisible = False
        '
        'LayoutControlItem21
        '
        Me.LayoutControlItem21.Control = Me.txtWaste
        Me.LayoutControlItem21.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem21.Name = "LayoutControlItem21"
        Me.LayoutControlItem21.Size = New System.Drawing.Size(847, 24)
        Me.LayoutControlItem21.Text = "Waste:"
        Me.LayoutControlItem21.TextSize = New System.Drawing.Size(83, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(161, 161)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.ShowInCustomizationForm = False
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(499, 26)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'lciBatchEdit
        '
        Me.lciBatchEdit.Control = Me.btnBatchEdit
        Me.lciBatchEdit.Location = New System.Drawing.Point(80, 161)
        Me.lciBatchEdit.Name = "lciBatchEdit"
        Me.lciBatchEdit.Size = New System.Drawing.Size(81, 26)
        Me.lciBatchEdit.TextSize = New System.Drawing.Size(0, 0)
        Me.lciBatchEdit.TextVisible = False
        '
        'gcDrugTagEditor
        '
        Me.gcDrugTagEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcDrugTagEditor.DataSource = Me.DrugsBindingSource
        Me.gcDrugTagEditor.Location = New System.Drawing.Point(0, 0)
        Me.gcDrugTagEditor.MainView = Me.gvDrugTagEditor
        Me.gcDrugTagEditor.Name = "gcDrugTagEditor"
        Me.gcDrugTagEditor.Size = New System.Drawing.Size(884, 247)
        Me.gcDrugTagEditor.TabIndex = 4
        Me.gcDrugTagEditor.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvDrugTagEditor})
        '
        'DrugsBindingSource
        '
        Me.DrugsBindingSource.DataMember = "Drugs"
        Me.DrugsBindingSource.DataSource = Me.DsNarcDef
        '
        'DsNarcDef
        '
        Me.DsNarcDef.DataSetName = "dsNarcDef"
        Me.DsNarcDef.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'gvDrugTagEditor
        '
        Me.gvDrugTagEditor.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.gvDrugTagEditor.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colTagNumber, Me.colIncidentNumber, Me.colDrugTypeID, Me.colContainerID, Me.colActive, Me.colManufacturer, Me.colLot, Me.colExpirationDate, Me.colAddBy, Me.colAddDate, Me.colModifyBy, Me.colModifyDate, Me.colEPC, Me.colCurrentState, Me.colReasonInactive, Me.colDeleted})
        Me.gvDrugTagEditor.GridControl = Me.gcDrugTagEditor
        Me.gvDrugTagEditor.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "", Nothing, "(Count = {0})")})
        Me.gvDrugTagEditor.Name = "gvDrugTagEditor"
        Me.gvDrugTagEditor.NewItemRowText = "New Item"
        Me.gvDrugTagEditor.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvDrugTagEditor.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvDrugTagEditor.OptionsBehavior.Editable = False
        Me.gvDrugTagEditor.OptionsBehavior.ReadOnly = True
        Me.gvDrugTagEditor.OptionsFind.AlwaysVisible = True
        Me.gvDrugTagEditor.OptionsFind.FindDelay = 500
        Me.gvDrugTagEditor.OptionsSelection.EnableAppearanceFocusedCell = False
        '
        'colTagNumber
        '
        Me.colTagNumber.FieldName = "TagNumber"
        Me.colTagNumber.Name = "colTagNumber"
        Me.colTagNumber.UnboundType = DevExpress.Data.UnboundColumnType.String
        Me.colTagNumber.Visible = True
        Me.colTagNumber.VisibleIndex = 0
        '
        'colIncidentNumber
        '
        Me.colIncidentNumber.FieldName = "IncidentNumber"
        Me.colIncidentNumber.Name = "colIncidentNumber"
        Me.colIncidentNumber.Visible = True
        Me.colIncidentNumber.VisibleIndex = 1
        '
        'colDrugTypeID
        '
        Me.colDrugTypeID.Caption = "Narc Name"
        Me.colDrugTypeID.FieldName = "DrugTypeID"
        Me.colDrugTypeID.Name = "colDrugTypeID"
        Me.colDrugTypeID.Visible = True
        Me.colDrugTypeID.VisibleIndex = 2
        '
        'colContainerID
        '
        Me.colContainerID.Caption = "Container"
        Me.colContainerID.FieldName = "ContainerID"
        Me.colContainerID.Name = "colContainerID"
        Me.colContainerID.Visible = True
        Me.colContainerID.VisibleIndex = 3
        '
        'colActive
        '
        Me.colActive.FieldName = "Active"
        Me.colActive.Name = "colActive"
        Me.colActive.Visible = True
        Me.colActive.VisibleIndex = 4
        '
        'colManufacturer
        '
        Me.colManufacturer.FieldName = "Manufacturer"
        Me.colManufacturer.Name = "colManufacturer"
        Me.colManufacturer.Visible = True
        Me.colManufacturer.VisibleIndex = 5
        '
        'colLot
        '
        Me.colLot.FieldName = "Lot"
        Me.colLot.Name = "colLot"
        Me.colLot.Visible = True
        Me.colLot.VisibleIndex = 6
        '
        'colExpirationDate
        '
        Me.colExpirationDate.DisplayFormat.FormatString = "d"
        Me.colExpirationDate.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.colExpirationDate.FieldName = "ExpirationDate"
        Me.colExpirationDate.Name = "colExpirationDate"
        Me.colExpirationDate.Visible = True
        Me.colExpirationDate.VisibleIndex = 7
        '
        'colAddBy
        '
        Me.colAddBy.FieldName = "AddBy"
        Me.colAddBy.Name = "colAddBy"
        Me.colAddBy.Visible = True
        Me.colAddBy.VisibleIndex = 8
        '
        'colAddDate
        '
        Me.colAddDate.FieldName = "AddDate"
        Me.colAddDate.Name = "colAddDate"
        Me.colAddDate.Visible = True
        Me.colAddDate.VisibleIndex = 9
        '
        'colModifyBy
        '
        Me.colModifyBy.FieldName = "ModifyBy"
        Me.colModifyBy.Name = "colModifyBy"
        Me.colModifyBy.Visible = True
        Me.colModifyBy.VisibleIndex = 10
        '
        'colModifyDate
        '
        Me.colModifyDate.FieldName = "ModifyDate"
        Me.colModifyDate.Name = "colModifyDate"
        Me.colModifyDate.Visible = True
        Me.colModifyDate.VisibleIndex = 11
        '
        'colEPC
        '
        Me.colEPC.FieldName = "EPC"
        Me.colEPC.Name = "colEPC"
        Me.colEPC.Visible = True
        Me.colEPC.VisibleIndex = 12
        '
        'colCurrentState
        '
        Me.colCurrentState.FieldName = "Status"
        Me.colCurrentState.Name = "colCurrentState"
        Me.colCurrentState.UnboundType = DevExpress.Data.UnboundColumnType.String
        Me.colCurrentState.Visible = True
        Me.colCurrentState.VisibleIndex = 13
        '
        'colDeleted
        '
        Me.colDeleted.FieldName = "Deleted"
        Me.colDeleted.Name = "colDeleted"
        Me.colDeleted.Visible = True
        Me.colDeleted.VisibleIndex = 15
        '
        'pgIncidentEditor
        '
        Me.pgIncidentEditor.Caption = "pgIncidentEditor"
        Me.pgIncidentEditor.Controls.Add(Me.lcIncident)
        Me.pgIncidentEditor.Controls.Add(Me.gcIncident)
        Me.pgIncidentEditor.Name = "pgIncidentEditor"
        Me.pgIncidentEditor.Size = New System.Drawing.Size(884, 454)
        '
        'lcIncident
        '
        Me.lcIncident.Controls.Add(Me.btnCancelInc)
        Me.lcIncident.Controls.Add(Me.btnSaveInc)
        Me.lcIncident.Controls.Add(Me.dteAddDate2)
        Me.lcIncident.Controls.Add(Me.txtDetails)
        Me.lcIncident.Controls.Add(Me.dteIncidentDate)
        Me.lcIncident.Controls.Add(Me.txtIncidentNumber2)
        Me.lcIncident.Controls.Add(Me.dteModifyDate2)
        Me.lcIncident.Controls.Add(Me.txtAddBy2)
        Me.lcIncident.Controls.Add(Me.txtModifyBy2)
        Me.lcIncident.Controls.Add(Me.btnSaveIE)
        Me.lcIncident.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lcIncident.Location = New System.Drawing.Point(0, 284)
        Me.lcIncident.Name = "lcIncident"
        Me.lcIncident.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(987, 125, 650, 400))
        Me.lcIncident.Root = Me.lcgIncident
        Me.lcIncident.Size = New System.Drawing.Size(884, 170)
        Me.lcIncident.TabIndex = 2
        Me.lcIncident.Text = "LayoutControl1"
        '
        'btnCancelInc
        '
        Me.btnCancelInc.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnCancelInc.Appearance.Options.UseBackColor = True
        Me.btnCancelInc.Location = New System.Drawing.Point(705, 136)
        Me.btnCancelInc.Name = "btnCancelInc"
        Me.btnCancelInc.Size = New System.Drawing.Size(167, 22)
        Me.btnCancelInc.StyleController = Me.lcIncident
        Me.btnCancelInc.TabIndex = 12
        Me.btnCancelInc.Text = "Cancel"
        '
        'btnSaveInc
        '
        Me.btnSaveInc.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnSaveInc.Appearance.Options.UseBackColor = True
        Me.btnSaveInc.Location = New System.Drawing.Point(519, 136)
        Me.btnSaveInc.Name = "btnSaveInc"
        Me.btnSaveInc.Size = New System.Drawing.Size(182, 22)
        Me.btnSaveInc.StyleController = Me.lcIncident
        Me.btnSaveInc.TabIndex = 11
        Me.btnSaveInc.Text = "Save"
        '
        'dteAddDate2
        '
        Me.dteAddDate2.EditValue = Nothing
        Me.dteAddDate2.Location = New System.Drawing.Point(532, 60)
        Me.dteAddDate2.Name = "dteAddDate2"
        Me.dteAddDate2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteAddDate2.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteAddDate2.Properties.DisplayFormat.FormatString = "f"
        Me.dteAddDate2.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteAddDate2.Properties.ReadOnly = True
        Me.dteAddDate2.Size = New System.Drawing.Size(340, 20)
        Me.dteAddDate2.StyleController = Me.lcIncident
        Me.dteAddDate2.TabIndex = 7
        '
        'txtDetails
        '
        Me.txtDetails.Location = New System.Drawing.Point(98, 36)
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.Properties.ReadOnly = True
        Me.txtDetails.Size = New System.Drawing.Size(774, 20)
        Me.txtDetails.StyleController = Me.lcIncident
        Me.txtDetails.TabIndex = 6
        '
        'dteIncidentDate
        '
        Me.dteIncidentDate.EditValue = Nothing
        Me.dteIncidentDate.Location = New System.Drawing.Point(532, 12)
        Me.dteIncidentDate.Name = "dteIncidentDate"
        Me.dteIncidentDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteIncidentDate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteIncidentDate.Properties.ReadOnly = True
        Me.dteIncidentDate.Size = New System.Drawing.Size(340, 20)
        Me.dteIncidentDate.StyleController = Me.lcIncident
        Me.dteIncidentDate.TabIndex = 5
        '
        'txtIncidentNumber2
        '
        Me.txtIncidentNumber2.Location = New System.Drawing.Point(98, 12)
        Me.txtIncidentNumber2.Name = "txtIncidentNumber2"
        Me.txtIncidentNumber2.Properties.ReadOnly = True
        Me.txtIncidentNumber2.Size = New System.Drawing.Size(344, 20)
        Me.txtIncidentNumber2.StyleController = Me.lcIncident
        Me.txtIncidentNumber2.TabIndex = 4
        '
        'dteModifyDate2
        '
        Me.dteModifyDate2.EditValue = Nothing
        Me.dteModifyDate2.Location = New System.Drawing.Point(532, 84)
        Me.dteModifyDate2.Name = "dteModifyDate2"
        Me.dteModifyDate2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteModifyDate2.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dteModifyDate2.Properties.DisplayFormat.FormatString = "f"
        Me.dteModifyDate2.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dteModifyDate2.Properties.ReadOnly = True
        Me.dteModifyDate2.Size = New System.Drawing.Size(340, 20)
        Me.dteModifyDate2.StyleController = Me.lcIncident
        Me.dteModifyDate2.TabIndex = 8
        '
        'txtAddBy2
        '
        Me.txtAddBy2.Location = New System.Drawing.Point(98, 60)
        Me.txtAddBy2.Name = "txtAddBy2"
        Me.txtAddBy2.Properties.ReadOnly = True
        Me.txtAddBy2.Size = New System.Drawing.Size(344, 20)
        Me.txtAddBy2.StyleController = Me.lcIncident
        Me.txtAddBy2.TabIndex = 9
        '
        'txtModifyBy2
        '
        Me.txtModifyBy2.Location = New System.Drawing.Point(98, 84)
        Me.txtModifyBy2.Name = "txtModifyBy2"
        Me.txtModifyBy2.Properties.ReadOnly = True
        Me.txtModifyBy2.Size = New System.Drawing.Size(344, 20)
        Me.txtModifyBy2.StyleController = Me.lcIncident
        Me.txtModifyBy2.TabIndex = 10
        '
        'btnSaveIE
        '
        Me.btnSaveIE.Location = New System.Drawing.Point(12, 136)
        Me.btnSaveIE.Name = "btnSaveIE"
        Me.btnSaveIE.Size = New System.Drawing.Size(79, 22)
        Me.btnSaveIE.StyleController = Me.lcIncident
        Me.btnSaveIE.TabIndex = 14
        Me.btnSaveIE.Text = "Print/Export"
        '
        'lcgIncident
        '
        Me.lcgIncident.AllowCustomizeChildren = False
        Me.lcgIncident.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.lcgIncident.GroupBordersVisible = False
        Me.lcgIncident.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem12, Me.LayoutControlItem13, Me.LayoutControlItem14, Me.LayoutControlItem15, Me.LayoutControlItem16, Me.LayoutControlItem17, Me.LayoutControlItem18, Me.LayoutControlItemSaveInc, Me.LayoutControlItemCancelInc, Me.EmptySpaceItem3, Me.lciSaveIE, Me.EmptySpaceItem4})
        Me.lcgIncident.Name = "Root"
        Me.lcgIncident.Size = New System.Drawing.Size(884, 170)
        Me.lcgIncident.TextVisible = False
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.txtIncidentNumber2
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(434, 24)
        Me.LayoutControlItem12.Text = "Incident Number:"
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.Control = Me.dteIncidentDate
        Me.LayoutControlItem13.Location = New System.Drawing.Point(434, 0)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(430, 24)
        Me.LayoutControlItem13.Text = "Incident Date:"
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.Control = Me.txtDetails
        Me.LayoutControlItem14.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(864, 24)
        Me.LayoutControlItem14.Text = "Details:"
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.dteAddDate2
        Me.LayoutControlItem15.Location = New System.Drawing.Point(434, 48)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(430, 24)
        Me.LayoutControlItem15.Text = "Date Added:"
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.dteModifyDate2
        Me.LayoutControlItem16.Location = New System.Drawing.Point(434, 72)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(430, 24)
        Me.LayoutControlItem16.Text = "Date Modified:"
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.Control = Me.txtAddBy2
        Me.LayoutControlItem17.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(434, 24)
        Me.LayoutControlItem17.Text = "Added By:"
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.Control = Me.txtModifyBy2
        Me.LayoutControlItem18.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem18.Name = "LayoutControlItem18"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(434, 24)
        Me.LayoutControlItem18.Text = "Modified By:"
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(83, 13)
        '
        'LayoutControlItemSaveInc
        '
        Me.LayoutControlItemSaveInc.Control = Me.btnSaveInc
        Me.LayoutControlItemSaveInc.Location = New System.Drawing.Point(507, 124)
        Me.LayoutControlItemSaveInc.Name = "LayoutControlItemSaveInc"
        Me.LayoutControlItemSaveInc.Size = New System.Drawing.Size(186, 26)
        Me.LayoutControlItemSaveInc.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemSaveInc.TextVisible = False
        Me.LayoutControlItemSaveInc.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItemCancelInc
        '
        Me.LayoutControlItemCancelInc.Control = Me.btnCancelInc
        Me.LayoutControlItemCancelInc.Location = New System.Drawing.Point(693, 124)
        Me.LayoutControlItemCancelInc.Name = "LayoutControlItemCancelInc"
        Me.LayoutControlItemCancelInc.Size = New System.Drawing.Size(171, 26)
        Me.LayoutControlItemCancelInc.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemCancelInc.TextVisible = False
        Me.LayoutControlItemCancelInc.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 96)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(864, 28)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'lciSaveIE
        '
        Me.lciSaveIE.Control = Me.btnSaveIE
        Me.lciSaveIE.Location = New System.Drawing.Point(0, 124)
        Me.lciSaveIE.Name = "lciSaveIE"
        Me.lciSaveIE.Size = New System.Drawing.Size(83, 26)
        Me.lciSaveIE.TextSize = New System.Drawing.Size(0, 0)
        Me.lciSaveIE.TextVisible = False
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(83, 124)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(424, 26)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'gcIncident
        '
        Me.gcIncident.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcIncident.Location = New System.Drawing.Point(3, 3)
        Me.gcIncident.MainView = Me.gvIncident
        Me.gcIncident.Name = "gcIncident"
        Me.gcIncident.Size = New System.Drawing.Size(878, 275)
        Me.gcIncident.TabIndex = 1
        Me.gcIncident.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvIncident})
        '
        'gvIncident
        '
        Me.gvIncident.GridControl = Me.gcIncident
        Me.gvIncident.Name = "gvIncident"
        Me.gvIncident.OptionsBehavior.Editable = False
        Me.gvIncident.OptionsBehavior.ReadOnly = True
        Me.gvIncident.OptionsSelection.EnableAppearanceFocusedCell = False
        '
        'pgNarcIdSetup
        '
        Me.pgNarcIdSetup.Caption = "pgNarcIdSetup"
        Me.pgNarcIdSetup.Controls.Add(Me.LabelControl8)
        Me.pgNarcIdSetup.Controls.Add(Me.LabelControl7)
        Me.pgNarcIdSetup.Controls.Add(Me.LabelControl4)
        Me.pgNarcIdSetup.Controls.Add(Me.grdContainers)
        Me.pgNarcIdSetup.Controls.Add(Me.LabelControl2)
        Me.pgNarcIdSetup.Controls.Add(Me.LabelControl1)
        Me.pgNarcIdSetup.Controls.Add(Me.chklstAtLockIndicators)
        Me.pgNarcIdSetup.Controls.Add(Me.LabelControl3)
        Me.pgNarcIdSetup.Controls.Add(Me.chklstFates)
        Me.pgNarcIdSetup.Controls.Add(Me.chkIncidentOn)
        Me.pgNarcIdSetup.Name = "pgNarcIdSetup"
        Me.pgNarcIdSetup.Size = New System.Drawing.Size(884, 454)
        '
        'LabelControl8
        '
        Me.LabelControl8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl8.Location = New System.Drawing.Point(652, 360)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(52, 13)
        Me.LabelControl8.TabIndex = 25
        Me.LabelControl8.Text = "Ctrl-Delete"
        '
        'LabelControl7
        '
        Me.LabelControl7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl7.Location = New System.Drawing.Point(652, 341)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(175, 13)
        Me.LabelControl7.TabIndex = 24
        Me.LabelControl7.Text = "Click under * column to select row(s)"
        '
        'LabelControl4
        '
        Me.LabelControl4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl4.Location = New System.Drawing.Point(639, 322)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(104, 13)
        Me.LabelControl4.TabIndex = 23
        Me.LabelControl4.Text = "To delete Containers:"
        '
        'grdContainers
        '
        Me.grdContainers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grdContainers.DataSource = GetType(Global.ZenteBex.lvupdate.Models.ContextSQL.Container)
        Me.grdContainers.Location = New System.Drawing.Point(639, 48)
        Me.grdContainers.MainView = Me.GridViewContainers
        Me.grdContainers.Name = "grdContainers"
        Me.grdContainers.Size = New System.Drawing.Size(175, 258)
        Me.grdContainers.TabIndex = 22
        Me.grdContainers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewContainers})
        '
        'GridViewContainers
        '
        Me.GridViewContainers.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridContainersName})
        Me.GridViewContainers.GridControl = Me.grdContainers
        Me.GridViewContainers.Name = "GridViewContainers"
        Me.GridViewContainers.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridViewContainers.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridViewContainers.OptionsMenu.EnableFooterMenu = False
        Me.GridViewContainers.OptionsSelection.MultiSelect = True
        Me.GridViewContainers.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top
        Me.GridViewContainers.OptionsView.ShowGroupPanel = False
        '
        'GridContainersName
        '
        Me.GridContainersName.FieldName = "ContainerName"
        Me.GridContainersName.Name = "GridContainersName"
        Me.GridContainersName.UnboundType = DevExpress.Data.UnboundColumnType.String
        Me.GridContainersName.Visible = True
        Me.GridContainersName.VisibleIndex = 0
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(410, 29)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(152, 13)
        Me.LabelControl2.TabIndex = 20
        Me.LabelControl2.Text = "Narc Missing - At Lock Reasons:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(181, 29)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(159, 13)
        Me.LabelControl1.TabIndex = 16
        Me.LabelControl1.Text = "Narc Missing - At Lock Indicators:"
        '
        'chklstAtLockIndicators
        '
        Me.chklstAtLockIndicators.Cursor = System.Windows.Forms.Cursors.Default
        Me.chklstAtLockIndicators.Location = New System.Drawing.Point(181, 48)
        Me.chklstAtLockIndicators.Name = "chklstAtLockIndicators"
        Me.chklstAtLockIndicators.Size = New System.Drawing.Size(150, 59)
        Me.chklstAtLockIndicators.TabIndex = 15
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(639, 29)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(56, 13)
        Me.LabelControl3.TabIndex = 14
        Me.LabelControl3.Text = "Containers:"
        '
        'chklstFates
        '
        Me.chklstFates.Cursor = System.Windows.Forms.Cursors.Default
        Me.chklstFates.Location = New System.Drawing.Point(410, 48)
        Me.chklstFates.Name = "chklstFates"
        Me.chklstFates.Size = New System.Drawing.Size(150, 160)
        Me.chklstFates.TabIndex = 13
        '
        'chkIncidentOn
        '
        Me.chkIncidentOn.EditValue = True
        Me.chkIncidentOn.Location = New System.Drawing.Point(6, 30)
        Me.chkIncidentOn.Name = "chkIncidentOn"
        Me.chkIncidentOn.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkIncidentOn.Properties.Appearance.Options.UseFont = True
        Me.chkIncidentOn.Properties.Caption = "Incident System ON?"
        Me.chkIncidentOn.Size = New System.Drawing.Size(158, 19)
        Me.chkIncidentOn.TabIndex = 12
        '
        'DrugTypesBindingSource
        '
        Me.DrugTypesBindingSource.DataMember = "DrugTypes"
        Me.DrugTypesBindingSource.DataSource = Me.DsNarcDef
        '
        'ContainersBindingSource
        '
        Me.ContainersBindingSource.DataMember = "Containers"
        Me.ContainersBindingSource.DataSource = Me.DsNarcDef
        '
        'lcNAT
        '
        Me.lcNAT.Controls.Add(Me.btnPrintNAT)
        Me.lcNAT.Controls.Add(Me.btnSaveNAT)
        Me.lcNAT.Controls.Add(Me.btnToggleNAT)
        Me.lcNAT.Controls.Add(Me.chkLessDetails)
        Me.lcNAT.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lcNAT.Location = New System.Drawing.Point(0, 407)
        Me.lcNAT.Margin = New System.Windows.Forms.Padding(10)
        Me.lcNAT.Name = "lcNAT"
        Me.lcNAT.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(878, 624, 772, 400))
        Me.lcNAT.Padding = New System.Windows.Forms.Padding(10)
        Me.lcNAT.Root = Me.lcgPrintSaveNAT
        Me.lcNAT.Size = New System.Drawing.Size(884, 47)
        Me.lcNAT.TabIndex = 2
        Me.lcNAT.Text = "LayoutControl1"
        '
        'btnPrintNAT
        '
        Me.btnPrintNAT.Location = New System.Drawing.Point(12, 12)
        Me.btnPrintNAT.Name = "btnPrintNAT"
        Me.btnPrintNAT.Size = New System.Drawing.Size(85, 22)
        Me.btnPrintNAT.StyleController = Me.lcNAT
        Me.btnPrintNAT.TabIndex = 4
        Me.btnPrintNAT.Text = "Print"
        Me.btnPrintNAT.Visible = False
        '
        'btnSaveNAT
        '
        Me.btnSaveNAT.Location = New System.Drawing.Point(101, 12)
        Me.btnSaveNAT.Name = "btnSaveNAT"
        Me.btnSaveNAT.Size = New System.Drawing.Size(85, 22)
        Me.btnSaveNAT.StyleController = Me.lcNAT
        Me.btnSaveNAT.TabIndex = 5
        Me.btnSaveNAT.Text = "Save"
        '
        'btnToggleNAT
        '
        Me.btnToggleNAT.Location = New System.Drawing.Point(779, 12)
        Me.btnToggleNAT.Name = "btnToggleNAT"
        Me.btnToggleNAT.Size = New System.Drawing.Size(93, 22)
        Me.btnToggleNAT.StyleController = Me.lcNAT
        Me.btnToggleNAT.TabIndex = 6
        Me.btnToggleNAT.Text = "View Archives"
        '
        'chkLessDetails
        '
        Me.chkLessDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkLessDetails.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLessDetails.EditValue = True
        Me.chkLessDetails.Location = New System.Drawing.Point(190, 12)
        Me.chkLessDetails.Name = "chkLessDetails"
        Me.chkLessDetails.Properties.Caption = "Less Details"
        Me.chkLessDetails.Size = New System.Drawing.Size(96, 19)
        Me.chkLessDetails.StyleController = Me.lcNAT
        Me.chkLessDetails.TabIndex = 7
        '
        'lcgPrintSaveNAT
        '
        Me.lcgPrintSaveNAT.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.lcgPrintSaveNAT.GroupBordersVisible = False
        Me.lcgPrintSaveNAT.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciPrintNAT, Me.lciSaveNAT, Me.lciToggleNAT, Me.LayoutControlItem19, Me.EmptySpaceItem5})
        Me.lcgPrintSaveNAT.Name = "Root"
        Me.lcgPrintSaveNAT.Size = New System.Drawing.Size(884, 47)
        Me.lcgPrintSaveNAT.TextVisible = False
        '
        'lciPrintNAT
        '
        Me.lciPrintNAT.Control = Me.btnPrintNAT
        Me.lciPrintNAT.Location = New System.Drawing.Point(0, 0)
        Me.lciPrintNAT.Name = "lciPrintNAT"
        Me.lciPrintNAT.Size = New System.Drawing.Size(89, 27)
        Me.lciPrintNAT.TextSize = New System.Drawing.Size(0, 0)
        Me.lciPrintNAT.TextVisible = False
        '
        'lciSaveNAT
        '
        Me.lciSaveNAT.Control = Me.btnSaveNAT
        Me.lciSaveNAT.Location = New System.Drawing.Point(89, 0)
        Me.lciSaveNAT.Name = "lciSaveNAT"
        Me.lciSaveNAT.Size = New System.Drawing.Size(89, 27)
        Me.lciSaveNAT.TextSize = New System.Drawing.Size(0, 0)
        Me.lciSaveNAT.TextVisible = False
        '
        'lciToggleNAT
        '
        Me.lciToggleNAT.Control = Me.btnToggleNAT
        Me.lciToggleNAT.Location = New System.Drawing.Point(767, 0)
        Me.lciToggleNAT.Name = "lciToggleNAT"
        Me.lciToggleNAT.Size = New System.Drawing.Size(97, 27)
        Me.lciToggleNAT.TextSize = New System.Drawing.Size(0, 0)
        Me.lciToggleNAT.TextVisible = False
        '
        'LayoutControlItem19
        '
        Me.LayoutControlItem19.Control = Me.chkLessDetails
        Me.LayoutControlItem19.ControlAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.LayoutControlItem19.Location = New System.Drawing.Point(178, 0)
        Me.LayoutControlItem19.Name = "LayoutControlItem19"
        Me.LayoutControlItem19.Size = New System.Drawing.Size(100, 27)
        Me.LayoutControlItem19.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem19.TextVisible = False
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(278, 0)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(489, 27)
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'gcDrugAT
        '
        Me.gcDrugAT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcDrugAT.Location = New System.Drawing.Point(0, 0)
        Me.gcDrugAT.MainView = Me.gvDrugAT
        Me.gcDrugAT.Name = "gcDrugAT"
        Me.gcDrugAT.Size = New System.Drawing.Size(884, 402)
        Me.gcDrugAT.TabIndex = 1
        Me.gcDrugAT.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvDrugAT})
        '
        'gvDrugAT
        '
        Me.gvDrugAT.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colTagNumber1, Me.colIncidentNumber1, Me.colLockSN, Me.colUsername, Me.colTypeOfAccess, Me.colStatus, Me.colEventDate, Me.colInsertDate, Me.colLockName})
        Me.gvDrugAT.GridControl = Me.gcDrugAT
        Me.gvDrugAT.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "", Nothing, "(Count = {0})")})
        Me.gvDrugAT.Name = "gvDrugAT"
        Me.gvDrugAT.OptionsBehavior.Editable = False
        Me.gvDrugAT.OptionsBehavior.ReadOnly = True
        Me.gvDrugAT.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvDrugAT.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colEventDate, DevExpress.Data.ColumnSortOrder.Descending)})
        '
        'colTagNumber1
        '
        Me.colTagNumber1.Caption = "Tag Number"
        Me.colTagNumber1.FieldName = "TagNumber"
        Me.colTagNumber1.Name = "colTagNumber1"
        Me.colTagNumber1.Visible = True
        Me.colTagNumber1.VisibleIndex = 0
        '
        'colIncidentNumber1
        '
        Me.colIncidentNumber1.Caption = "Incident Number"
        Me.colIncidentNumber1.FieldName = "IncidentNumber"
        Me.colIncidentNumber1.Name = "colIncidentNumber1"
        Me.colIncidentNumber1.Visible = True
        Me.colIncidentNumber1.VisibleIndex = 1
        '
        'colLockSN
        '
        Me.colLockSN.Caption = "Lock SN"
        Me.colLockSN.FieldName = "LockSN"
        Me.colLockSN.Name = "colLockSN"
        Me.colLockSN.Visible = True
        Me.colLockSN.VisibleIndex = 2
        '
        'colUsername
        '
        Me.colUsername.Caption = "Username"
        Me.colUsername.FieldName = "Username"
        Me.colUsername.Name = "colUsername"
        Me.colUsername.Visible = True
        Me.colUsername.VisibleIndex = 3
        '
        'colTypeOfAccess
        '
        Me.colTypeOfAccess.Caption = "Type Of Access"
        Me.colTypeOfAccess.FieldName = "TypeOfAccess"
        Me.colTypeOfAccess.Name = "colTypeOfAccess"
        Me.colTypeOfAccess.Visible = True
        Me.colTypeOfAccess.VisibleIndex = 4
        '
        'colStatus
        '
        Me.colStatus.Caption = "Status"
        Me.colStatus.FieldName = "Status"
        Me.colStatus.Name = "colStatus"
        Me.colStatus.Visible = True
        Me.colStatus.VisibleIndex = 5
        '
        'colEventDate
        '
        Me.colEventDate.FieldName = "EventDate"
        Me.colEventDate.Name = "colEventDate"
        Me.colEventDate.Visible = True
        Me.colEventDate.VisibleIndex = 6
        '
        'colInsertDate
        '
        Me.colInsertDate.FieldName = "InsertDate"
        Me.colInsertDate.Name = "colInsertDate"
        Me.colInsertDate.Visible = True
        Me.colInsertDate.VisibleIndex = 7
        '
        'colLockName
        '
        Me.colLockName.Caption = "Lock Name"
        Me.colLockName.FieldName = "Lock.LockName"
        Me.colLockName.Name = "colLockName"
        Me.colLockName.Visible = True
        Me.colLockName.VisibleIndex = 8
        '
        'lcNBI
        '
        Me.lcNBI.Controls.Add(Me.btnPrintNBI)
        Me.lcNBI.Controls.Add(Me.btnSaveNBI)
        Me.lcNBI.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lcNBI.Location = New System.Drawing.Point(0, 407)
        Me.lcNBI.Margin = New System.Windows.Forms.Padding(10)
        Me.lcNBI.Name = "lcNBI"
        Me.lcNBI.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(466, 274, 772, 400))
        Me.lcNBI.Padding = New System.Windows.Forms.Padding(10)
        Me.lcNBI.Root = Me.LayoutControlGroup1
        Me.lcNBI.Size = New System.Drawing.Size(884, 47)
        Me.lcNBI.TabIndex = 3
        Me.lcNBI.Text = "LayoutControl1"
        '
        'btnPrintNBI
        '
        Me.btnPrintNBI.Location = New System.Drawing.Point(12, 12)
        Me.btnPrintNBI.Name = "btnPrintNBI"
        Me.btnPrintNBI.Size = New System.Drawing.Size(85, 22)
        Me.btnPrintNBI.StyleController = Me.lcNBI
        Me.btnPrintNBI.TabIndex = 4
        Me.btnPrintNBI.Text = "Print"
        Me.btnPrintNBI.Visible = False
        '
        'btnSaveNBI
        '
        Me.btnSaveNBI.Location = New System.Drawing.Point(101, 12)
        Me.btnSaveNBI.Name = "btnSaveNBI"
        Me.btnSaveNBI.Size = New System.Drawing.Size(86, 22)
        Me.btnSaveNBI.StyleController = Me.lcNBI
        Me.btnSaveNBI.TabIndex = 5
        Me.btnSaveNBI.Text = "Save"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciPrintNBI, Me.lciSaveNBI, Me.EmptySpaceItem6})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(884, 47)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'lciPrintNBI
        '
        Me.lciPrintNBI.Control = Me.btnPrintNBI
        Me.lciPrintNBI.Location = New System.Drawing.Point(0, 0)
        Me.lciPrintNBI.Name = "lciPrintNBI"
        Me.lciPrintNBI.Size = New System.Drawing.Size(89, 27)
        Me.lciPrintNBI.TextSize = New System.Drawing.Size(0, 0)
        Me.lciPrintNBI.TextVisible = False
        '
        'lciSaveNBI
        '
        Me.lciSaveNBI.Control = Me.btnSaveNBI
        Me.lciSaveNBI.Location = New System.Drawing.Point(89, 0)
        Me.lciSaveNBI.Name = "lciSaveNBI"
        Me.lciSaveNBI.Size = New System.Drawing.Size(90, 27)
        Me.lciSaveNBI.TextSize = New System.Drawing.Size(0, 0)
        Me.lciSaveNBI.TextVisible = False
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(179, 0)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(685, 27)
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'gcNarcBoxInventory
        '
        Me.gcNarcBoxInventory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcNarcBoxInventory.Location = New System.Drawing.Point(0, 34)
        Me.gcNarcBoxInventory.MainView = Me.gvNarcBoxInventory
        Me.gcNarcBoxInventory.Name = "gcNarcBoxInventory"
        Me.gcNarcBoxInventory.Size = New System.Drawing.Size(884, 368)
        Me.gcNarcBoxInventory.TabIndex = 2
        Me.gcNarcBoxInventory.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvNarcBoxInventory})
        '
        'gvNarcBoxInventory
        '
        Me.gvNarcBoxInventory.GridControl = Me.gcNarcBoxInventory
        Me.gvNarcBoxInventory.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "", Nothing, "(Count = {0})")})
        Me.gvNarcBoxInventory.Name = "gvNarcBoxInventory"
        Me.gvNarcBoxInventory.OptionsBehavior.Editable = False
        Me.gvNarcBoxInventory.OptionsBehavior.ReadOnly = True
        Me.gvNarcBoxInventory.OptionsCustomization.AllowQuickHideColumns = False
        Me.gvNarcBoxInventory.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvNarcBoxInventory.OptionsView.ShowGroupPanel = False
        '
        'txtNBIHeader
        '
        Me.txtNBIHeader.CausesValidation = False
        Me.txtNBIHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtNBIHeader.EditValue = "Narc Box Inventory at Last Check-in"
        Me.txtNBIHeader.Location = New System.Drawing.Point(0, 0)
        Me.txtNBIHeader.Name = "txtNBIHeader"
        Me.txtNBIHeader.Properties.Appearance.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.txtNBIHeader.Properties.Appearance.Font = New System.Drawing.Font("Sylfaen", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNBIHeader.Properties.Appearance.Options.UseBackColor = True
        Me.txtNBIHeader.Properties.Appearance.Options.UseFont = True
        Me.txtNBIHeader.Properties.Appearance.Options.UseTextOptions = True
        Me.txtNBIHeader.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtNBIHeader.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.txtNBIHeader.Properties.ReadOnly = True
        Me.txtNBIHeader.Size = New System.Drawing.Size(884, 34)
        Me.txtNBIHeader.TabIndex = 0
        '
        'DsIncidents1BindingSource
        '
        Me.DsIncidents1BindingSource.DataMember = "Incidents"
        Me.DsIncidents1BindingSource.DataSource = Me.DsIncidents1
        '
        'DsIncidents1
        '
        Me.DsIncidents1.DataSetName = "dsIncidents"
        Me.DsIncidents1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'DrugLogsBindingSource
        '
        Me.DrugLogsBindingSource.DataMember = "DrugLogs"
        Me.DrugLogsBindingSource.DataSource = Me.DsDrugAT
        '
        'DsDrugAT
        '
        Me.DsDrugAT.DataSetName = "dsDrugAT"
        Me.DsDrugAT.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'DsNarcDef1
        '
        Me.DsNarcDef1.DataSetName = "dsNarcDef"
        Me.DsNarcDef1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'tbarPanelNav
        '
        Me.tbarPanelNav.AllowDrag = False
        Me.tbarPanelNav.AllowSelectedItem = True
        Me.tbarPanelNav.AllowSelectedItemBorder = False
        Me.tbarPanelNav.AppearanceItem.Hovered.BackColor = System.Drawing.Color.Transparent
        Me.tbarPanelNav.AppearanceItem.Hovered.BorderColor = System.Drawing.Color.Transparent
        Me.tbarPanelNav.AppearanceItem.Hovered.Options.UseBackColor = True
        Me.tbarPanelNav.AppearanceItem.Hovered.Options.UseBorderColor = True
        Me.tbarPanelNav.AppearanceItem.Normal.BackColor = System.Drawing.Color.Transparent
        Me.tbarPanelNav.AppearanceItem.Normal.BorderColor = System.Drawing.Color.Transparent
        Me.tbarPanelNav.AppearanceItem.Normal.Options.UseBackColor = True
        Me.tbarPanelNav.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tbarPanelNav.AppearanceItem.Selected.BackColor = System.Drawing.Color.Transparent
        Me.tbarPanelNav.AppearanceItem.Selected.BorderColor = System.Drawing.Color.Transparent
        Me.tbarPanelNav.AppearanceItem.Selected.Options.UseBackColor = True
        Me.tbarPanelNav.AppearanceItem.Selected.Options.UseBorderColor = True
        Me.tbarPanelNav.BackColor = System.Drawing.Color.Transparent
        Me.tbarPanelNav.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbarPanelNav.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbarPanelNav.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        Me.tbarPanelNav.Groups.Add(Me.tbgPanelNav)
        Me.tbarPanelNav.ItemBorderVisibility = DevExpress.XtraEditors.TileItemBorderVisibility.Always
        Me.tbarPanelNav.ItemImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopLeft
        Me.tbarPanelNav.ItemPadding = New System.Windows.Forms.Padding(0)
        Me.tbarPanelNav.Location = New System.Drawing.Point(122, 0)
        Me.tbarPanelNav.MaxId = 6
        Me.tbarPanelNav.Name = "tbarPanelNav"
        Me.tbarPanelNav.Padding = New System.Windows.Forms.Padding(22, 2, 22, 0)
        Me.tbarPanelNav.ScrollMode = DevExpress.XtraEditors.TileControlScrollMode.ScrollBar
        Me.tbarPanelNav.SelectedItem = Me.tbiDrugTagEditor
        Me.tbarPanelNav.ShowGroupText = False
        Me.tbarPanelNav.Size = New System.Drawing.Size(884, 66)
        Me.tbarPanelNav.TabIndex = 3
        Me.tbarPanelNav.Text = "TileBar1"
        '
        'tbgPanelNav
        '
        Me.tbgPanelNav.Items.Add(Me.tbiDrugTagEditor)
        Me.tbgPanelNav.Items.Add(Me.tbiDrugTagAT)
        Me.tbgPanelNav.Items.Add(Me.tbiIncidentEditor)
        Me.tbgPanelNav.Items.Add(Me.tbiNarcBoxInventory)
        Me.tbgPanelNav.Items.Add(Me.tbiConsumedReport)
        Me.tbgPanelNav.Items.Add(Me.tbiNarcIdSetup)
        Me.tbgPanelNav.Name = "tbgPanelNav"
        Me.tbgPanelNav.Tag = CType(1, Short)
        Me.tbgPanelNav.Text = "Navigators"
        '
        'tbiDrugTagEditor
        '
        Me.tbiDrugTagEditor.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[False]
        Me.tbiDrugTagEditor.AppearanceItem.Hovered.Image = CType(resources.GetObject("tbiDrugTagEditor.AppearanceItem.Hovered.Image"), System.Drawing.Image)
        Me.tbiDrugTagEditor.AppearanceItem.Hovered.Options.UseImage = True
        Me.tbiDrugTagEditor.AppearanceItem.Normal.Image = CType(resources.GetObject("tbiDrugTagEditor.AppearanceItem.Normal.Image"), System.Drawing.Image)
        Me.tbiDrugTagEditor.AppearanceItem.Normal.Options.UseImage = True
        Me.tbiDrugTagEditor.AppearanceItem.Selected.Image = CType(resources.GetObject("tbiDrugTagEditor.AppearanceItem.Selected.Image"), System.Drawing.Image)
        Me.tbiDrugTagEditor.AppearanceItem.Selected.Options.UseImage = True
        Me.tbiDrugTagEditor.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement6.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TileItemElement6.Appearance.Normal.Options.UseFont = True
        TileItemElement6.Text = ""
        Me.tbiDrugTagEditor.Elements.Add(TileItemElement6)
        Me.tbiDrugTagEditor.Id = 0
        Me.tbiDrugTagEditor.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiDrugTagEditor.Name = "tbiDrugTagEditor"
        '
        'tbiDrugTagAT
        '
        Me.tbiDrugTagAT.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[False]
        Me.tbiDrugTagAT.AppearanceItem.Hovered.Image = CType(resources.GetObject("tbiDrugTagAT.AppearanceItem.Hovered.Image"), System.Drawing.Image)
        Me.tbiDrugTagAT.AppearanceItem.Hovered.Options.UseImage = True
        Me.tbiDrugTagAT.AppearanceItem.Normal.Image = CType(resources.GetObject("tbiDrugTagAT.AppearanceItem.Normal.Image"), System.Drawing.Image)
        Me.tbiDrugTagAT.AppearanceItem.Normal.Options.UseImage = True
        Me.tbiDrugTagAT.AppearanceItem.Selected.Image = CType(resources.GetObject("tbiDrugTagAT.AppearanceItem.Selected.Image"), System.Drawing.Image)
        Me.tbiDrugTagAT.AppearanceItem.Selected.Options.UseImage = True
        Me.tbiDrugTagAT.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement7.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TileItemElement7.Appearance.Normal.Options.UseFont = True
        TileItemElement7.Text = ""
        Me.tbiDrugTagAT.Elements.Add(TileItemElement7)
        Me.tbiDrugTagAT.Id = 1
        Me.tbiDrugTagAT.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiDrugTagAT.Name = "tbiDrugTagAT"
        '
        'tbiIncidentEditor
        '
        Me.tbiIncidentEditor.AppearanceItem.Hovered.Image = CType(resources.GetObject("tbiIncidentEditor.AppearanceItem.Hovered.Image"), System.Drawing.Image)
        Me.tbiIncidentEditor.AppearanceItem.Hovered.Options.UseImage = True
        Me.tbiIncidentEditor.AppearanceItem.Normal.Image = CType(resources.GetObject("tbiIncidentEditor.AppearanceItem.Normal.Image"), System.Drawing.Image)
        Me.tbiIncidentEditor.AppearanceItem.Normal.Options.UseImage = True
        Me.tbiIncidentEditor.AppearanceItem.Selected.Image = CType(resources.GetObject("tbiIncidentEditor.AppearanceItem.Selected.Image"), System.Drawing.Image)
        Me.tbiIncidentEditor.AppearanceItem.Selected.Options.UseImage = True
        Me.tbiIncidentEditor.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement8.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        TileItemElement8.Appearance.Normal.Options.UseFont = True
        TileItemElement8.Text = ""
        Me.tbiIncidentEditor.Elements.Add(TileItemElement8)
        Me.tbiIncidentEditor.Id = 2
        Me.tbiIncidentEditor.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiIncidentEditor.Name = "tbiIncidentEditor"
        '
        'tbiNarcBoxInventory
        '
        Me.tbiNarcBoxInventory.AppearanceItem.Hovered.Image = CType(resources.GetObject("tbiNarcBoxInventory.AppearanceItem.Hovered.Image"), System.Drawing.Image)
        Me.tbiNarcBoxInventory.AppearanceItem.Hovered.Options.UseImage = True
        Me.tbiNarcBoxInventory.AppearanceItem.Normal.Image = CType(resources.GetObject("tbiNarcBoxInventory.AppearanceItem.Normal.Image"), System.Drawing.Image)
        Me.tbiNarcBoxInventory.AppearanceItem.Normal.Options.UseImage = True
        Me.tbiNarcBoxInventory.AppearanceItem.Selected.Image = CType(resources.GetObject("tbiNarcBoxInventory.AppearanceItem.Selected.Image"), System.Drawing.Image)
        Me.tbiNarcBoxInventory.AppearanceItem.Selected.Options.UseImage = True
        Me.tbiNarcBoxInventory.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement9.Text = ""
        Me.tbiNarcBoxInventory.Elements.Add(TileItemElement9)
        Me.tbiNarcBoxInventory.Id = 4
        Me.tbiNarcBoxInventory.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiNarcBoxInventory.Name = "tbiNarcBoxInventory"
        '
        'tbiConsumedReport
        '
        Me.tbiConsumedReport.AppearanceItem.Hovered.Image = CType(resources.GetObject("tbiConsumedReport.AppearanceItem.Hovered.Image"), System.Drawing.Image)
        Me.tbiConsumedReport.AppearanceItem.Hovered.Options.UseImage = True
        Me.tbiConsumedReport.AppearanceItem.Normal.Image = CType(resources.GetObject("tbiConsumedReport.AppearanceItem.Normal.Image"), System.Drawing.Image)
        Me.tbiConsumedReport.AppearanceItem.Normal.Options.UseImage = True
        Me.tbiConsumedReport.AppearanceItem.Selected.Image = CType(resources.GetObject("tbiConsumedReport.AppearanceItem.Selected.Image"), System.Drawing.Image)
        Me.tbiConsumedReport.AppearanceItem.Selected.Options.UseImage = True
        Me.tbiConsumedReport.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement10.Text = ""
        Me.tbiConsumedReport.Elements.Add(TileItemElement10)
        Me.tbiConsumedReport.Id = 5
        Me.tbiConsumedReport.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiConsumedReport.Name = "tbiConsumedReport"
        '
        'tbiNarcIdSetup
        '
        Me.tbiNarcIdSetup.AppearanceItem.Hovered.Image = CType(resources.GetObject("tbiNarcIdSetup.AppearanceItem.Hovered.Image"), System.Drawing.Image)
        Me.tbiNarcIdSetup.AppearanceItem.Hovered.Options.UseImage = True
        Me.tbiNarcIdSetup.AppearanceItem.Normal.Image = CType(resources.GetObject("tbiNarcIdSetup.AppearanceItem.Normal.Image"), System.Drawing.Image)
        Me.tbiNarcIdSetup.AppearanceItem.Normal.Options.UseImage = True
        Me.tbiNarcIdSetup.AppearanceItem.Selected.Image = CType(resources.GetObject("tbiNarcIdSetup.AppearanceItem.Selected.Image"), System.Drawing.Image)
        Me.tbiNarcIdSetup.AppearanceItem.Selected.Options.UseImage = True
        Me.tbiNarcIdSetup.DropDownOptions.BeakColor = System.Drawing.Color.Empty
        TileItemElement11.Appearance.Normal.BackColor = System.Drawing.Color.Transparent
        TileItemElement11.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TileItemElement11.Appearance.Normal.ForeColor = System.Drawing.Color.Transparent
        TileItemElement11.Appearance.Normal.Options.UseBackColor = True
        TileItemElement11.Appearance.Normal.Options.UseFont = True
        TileItemElement11.Appearance.Normal.Options.UseForeColor = True
        TileItemElement11.Text = ""
        Me.tbiNarcIdSetup.Elements.Add(TileItemElement11)
        Me.tbiNarcIdSetup.Id = 3
        Me.tbiNarcIdSetup.ItemSize = DevExpress.XtraBars.Navigation.TileBarItemSize.Wide
        Me.tbiNarcIdSetup.Name = "tbiNarcIdSetup"
        '
        'DrugLogsTableAdapter
        '
        Me.DrugLogsTableAdapter.ClearBeforeFill = True
        '
        'DrugsTableAdapter
        '
        Me.DrugsTableAdapter.ClearBeforeFill = True
        '
        'TableAdapterManager
        '
        Me.TableAdapterManager.BackupDataSetBeforeUpdate = False
        Me.TableAdapterManager.Connection = Nothing
        Me.TableAdapterManager.ContainersTableAdapter = Nothing
        Me.TableAdapterManager.DrugsTableAdapter = Me.DrugsTableAdapter
        Me.TableAdapterManager.DrugTypesTableAdapter = Nothing
        Me.TableAdapterManager.IncidentsTableAdapter = Nothing
        Me.TableAdapterManager.UpdateOrder = ZenteBex.LockView.dsNarcDefTableAdapters.TableAdapterManager.UpdateOrderOption.InsertUpdateDelete
        '
        'DrugTypesTableAdapter
        '
        Me.DrugTypesTableAdapter.ClearBeforeFill = True
        '
        'ContainersTableAdapter
        '
        Me.ContainersTableAdapter.ClearBeforeFill = True
        '
        'IncidentsTableAdapter1
        '
        Me.IncidentsTableAdapter1.ClearBeforeFill = True
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 2000
        '
        'ContainersBindingSource1
        '
        Me.ContainersBindingSource1.DataMember = "Containers"
        Me.ContainersBindingSource1.DataSource = Me.DsNarcDef
        '
        'ContainersTableAdapter1
        '
        Me.ContainersTableAdapter1.ClearBeforeFill = True
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(96, 183)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(520, 22)
        Me.SimpleButton1.TabIndex = 19
        Me.SimpleButton1.Text = "SimpleButton1"
        '
        'LayoutControlItem22
        '
        Me.LayoutControlItem22.Control = Me.SimpleButton1
        Me.LayoutControlItem22.Location = New System.Drawing.Point(84, 171)
        Me.LayoutControlItem22.Name = "LayoutControlItem22"
        Me.LayoutControlItem22.Size = New System.Drawing.Size(524, 26)
        Me.LayoutControlItem22.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem22.TextVisible = False
        '
        'SimpleButton2
        '
        Me.SimpleButton2.Location = New System.Drawing.Point(96, 173)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(97, 22)
        Me.SimpleButton2.TabIndex = 19
        Me.SimpleButton2.Text = "SimpleButton2"
        '
        'LayoutControlItem23
        '
        Me.LayoutControlItem23.Control = Me.SimpleButton2
        Me.LayoutControlItem23.Location = New System.Drawing.Point(84, 161)
        Me.LayoutControlItem23.Name = "LayoutControlItem23"
        Me.LayoutControlItem23.Size = New System.Drawing.Size(101, 26)
        Me.LayoutControlItem23.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem23.TextVisible = False
        '
        'ContainerBindingSource
        '
        Me.ContainerBindingSource.DataSource = GetType(Global.ZenteBex.lvupdate.Models.ContextSQL.Container)
        '
        'colReasonInactive
        '
        Me.colReasonInactive.FieldName = "ReasonInactive"
        Me.colReasonInactive.Name = "colReasonInactive"
        Me.colReasonInactive.Visible = True
        Me.colReasonInactive.VisibleIndex = 14
        '
        'frmNarcId
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1006, 522)
        Me.Controls.Add(Me.tbarPanelNav)
        Me.Controls.Add(Me.navFrame)
        Me.Controls.Add(Me.PanelControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1022, 561)
        Me.Name = "frmNarcId"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BrasaLor NARC iD Inventory Control System"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.picBigLogo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.navFrame, System.ComponentModel.ISupportInitialize).EndInit()
        Me.navFrame.ResumeLayout(False)
        Me.pgDrugTagEditor.ResumeLayout(False)
        CType(Me.lcDrugTagEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lcDrugTagEditor.ResumeLayout(False)
        CType(Me.dteModifyDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteModifyDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteAddDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteAddDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteExpirationDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteExpirationDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtModifyBy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAddBy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLot.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtManufacturer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTagNumber.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.luNarcName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.luIncidentNumber.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLookUpEdit1View, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWaste.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.luContainer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgDrugTagEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciSaveNTE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciBatchEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcDrugTagEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrugsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsNarcDef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvDrugTagEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgIncidentEditor.ResumeLayout(False)
        CType(Me.lcIncident, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lcIncident.ResumeLayout(False)
        CType(Me.dteAddDate2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteAddDate2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDetails.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteIncidentDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteIncidentDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIncidentNumber2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteModifyDate2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteModifyDate2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAddBy2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtModifyBy2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgIncident, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemSaveInc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemCancelInc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciSaveIE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcIncident, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvIncident, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgNarcIdSetup.ResumeLayout(False)
        Me.pgNarcIdSetup.PerformLayout()
        CType(Me.grdContainers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewContainers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chklstAtLockIndicators, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chklstFates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkIncidentOn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrugTypesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContainersBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcNAT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lcNAT.ResumeLayout(False)
        CType(Me.chkLessDetails.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgPrintSaveNAT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciPrintNAT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciSaveNAT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciToggleNAT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcDrugAT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvDrugAT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcNBI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lcNBI.ResumeLayout(False)
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciPrintNBI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciSaveNBI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcNarcBoxInventory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvNarcBoxInventory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNBIHeader.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsIncidents1BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsIncidents1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrugLogsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsDrugAT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsNarcDef1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContainersBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContainerBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
