<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmDashboard
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
	Shared Sub New()
		VisualBasic6_Support.EnsureVB6LibraryInitialization()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		Me.ObjectIsInitializing = True
		InitializeComponent()
		lstEx = New DorteTia.VB6Library.VB6ControlArray(Of ExList.VB6ExList)(New ExList.VB6ExList() {lstEx_000, lstEx_001, lstEx_002, lstEx_003, lstEx_004})
		txtNotes = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtNotes_002, txtNotes_001, txtNotes_000})
		lblColHeaderR = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblColHeaderR_001, lblColHeaderR_002, lblColHeaderR_003, lblColHeaderR_004, lblColHeaderR_000})
		lblColHeaderL = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblColHeaderL_004, lblColHeaderL_003, lblColHeaderL_002, lblColHeaderL_001, lblColHeaderL_000})
		lblNotes = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblNotes_002, lblNotes_001, lblNotes_000})
		Me.ObjectIsInitializing = False
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    Public WithEvents fraAutoRefresh As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdApply As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtSecs As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkARON As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents lblSecs As DorteTia.VB6Library.VB6Label
    Public WithEvents tmrDashboardRefresh As DorteTia.VB6Library.VB6Timer
    Public WithEvents cmdRefresh As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCSV As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdTxt As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lstEx_000 As ExList.VB6ExList
    Public WithEvents txtNotes_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdGraph As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblColHeaderR_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblColHeaderL_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblNotes_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents txtNotes_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lstEx_001 As ExList.VB6ExList
    Public WithEvents lblColHeaderR_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblColHeaderL_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblNotes_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents txtNotes_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lstEx_002 As ExList.VB6ExList
    Public WithEvents lblColHeaderR_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblColHeaderL_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblNotes_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents lstEx_003 As ExList.VB6ExList
    Public WithEvents lblColHeaderR_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblColHeaderL_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
    Public WithEvents lblColHeaderL_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblColHeaderR_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents lstEx_004 As ExList.VB6ExList
    Public WithEvents lblDtFormat As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCallInDue As DorteTia.VB6Library.VB6Label
    Public WithEvents lblAlnenix As DorteTia.VB6Library.VB6Label

    Public lstEx As DorteTia.VB6Library.VB6ControlArray(Of ExList.VB6ExList)
#End Region 
    Public txtNotes As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public lblColHeaderR As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public lblColHeaderL As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public lblNotes As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDashboard))
        Me.fraAutoRefresh = New DorteTia.VB6Library.VB6Frame()
        Me.cmdApply = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtSecs = New DorteTia.VB6Library.VB6TextBox()
        Me.chkARON = New DorteTia.VB6Library.VB6CheckBox()
        Me.lblSecs = New DorteTia.VB6Library.VB6Label()
        Me.tmrDashboardRefresh = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.cmdRefresh = New DorteTia.VB6Library.VB6CommandButton()
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCSV = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdTxt = New DorteTia.VB6Library.VB6CommandButton()
        Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.lstEx_000 = New ExList.VB6ExList()
        Me.txtNotes_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdGraph = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblColHeaderR_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblColHeaderL_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotes_000 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtNotes_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.lstEx_001 = New ExList.VB6ExList()
        Me.lblColHeaderR_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblColHeaderL_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotes_001 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtNotes_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.lstEx_002 = New ExList.VB6ExList()
        Me.lblColHeaderR_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblColHeaderL_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotes_002 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.lstEx_003 = New ExList.VB6ExList()
        Me.lblColHeaderR_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblColHeaderL_003 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me.lblColHeaderL_004 = New DorteTia.VB6Library.VB6Label()
        Me.lblColHeaderR_004 = New DorteTia.VB6Library.VB6Label()
        Me.lstEx_004 = New ExList.VB6ExList()
        Me.lblDtFormat = New DorteTia.VB6Library.VB6Label()
        Me.lblCallInDue = New DorteTia.VB6Library.VB6Label()
        Me.lblAlnenix = New DorteTia.VB6Library.VB6Label()
        Me.fraAutoRefresh.SuspendLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        CType(Me.lstEx_000, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1_TabPage1.SuspendLayout()
        CType(Me.lstEx_001, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1_TabPage2.SuspendLayout()
        CType(Me.lstEx_002, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1_TabPage3.SuspendLayout()
        CType(Me.lstEx_003, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1_TabPage4.SuspendLayout()
        CType(Me.lstEx_004, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraAutoRefresh
        '
        Me.fraAutoRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.fraAutoRefresh.Controls.Add(Me.cmdApply)
        Me.fraAutoRefresh.Controls.Add(Me.txtSecs)
        Me.fraAutoRefresh.Controls.Add(Me.chkARON)
        Me.fraAutoRefresh.Controls.Add(Me.lblSecs)
        Me.fraAutoRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAutoRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAutoRefresh.Location = New System.Drawing.Point(6, 420)
        Me.fraAutoRefresh.Name = "fraAutoRefresh"
        Me.fraAutoRefresh.Size = New System.Drawing.Size(279, 44)
        Me.fraAutoRefresh.TabIndex = 28
        Me.fraAutoRefresh.TabStop = False
        Me.fraAutoRefresh.Text = "Auto-Refresh"
        '
        'cmdApply
        '
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(208, 14)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(55, 23)
        Me.cmdApply.TabIndex = 32
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'txtSecs
        '
        Me.txtSecs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSecs.Location = New System.Drawing.Point(148, 22)
        Me.txtSecs.MaxLength = 2
        Me.txtSecs.Name = "txtSecs"
        Me.txtSecs.Size = New System.Drawing.Size(21, 20)
        Me.txtSecs.TabIndex = 30
        Me.txtSecs.Text = "60"
        Me.txtSecs.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkARON
        '
        Me.chkARON.BackColor = System.Drawing.SystemColors.Control
        Me.chkARON.Checked = True
        Me.chkARON.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkARON.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkARON.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkARON.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkARON.Location = New System.Drawing.Point(10, 18)
        Me.chkARON.Name = "chkARON"
        Me.chkARON.Size = New System.Drawing.Size(101, 15)
        Me.chkARON.TabIndex = 29
        Me.chkARON.Text = "Auto-Refresh ON"
        Me.chkARON.UseVisualStyleBackColor = False
        '
        'lblSecs
        '
        Me.lblSecs.BackColor = System.Drawing.SystemColors.Control
        Me.lblSecs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSecs.Location = New System.Drawing.Point(130, 8)
        Me.lblSecs.Name = "lblSecs"
        Me.lblSecs.Size = New System.Drawing.Size(57, 11)
        Me.lblSecs.TabIndex = 31
        Me.lblSecs.Text = "Seconds"
        '
        'tmrDashboardRefresh
        '
        Me.tmrDashboardRefresh.Enabled = False
        Me.tmrDashboardRefresh.Interval = 1000
        Me.tmrDashboardRefresh.Name6 = "tmrDashboardRefresh"
        Me.tmrDashboardRefresh.ParentForm = Me
        '
        'cmdRefresh
        '
        Me.cmdRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefresh.Location = New System.Drawing.Point(652, 474)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(89, 35)
        Me.cmdRefresh.TabIndex = 27
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = False
        '
        'CommonDialog1
        '
        Me.CommonDialog1.CancelError = True
        Me.CommonDialog1.ColorDialog = Nothing
        Me.CommonDialog1.FontDialog = Nothing
        Me.CommonDialog1.FontSize = 8.0!
        Me.CommonDialog1.Min = CType(0, Short)
        Me.CommonDialog1.Name = "CommonDialog1"
        Me.CommonDialog1.Name6 = "CommonDialog1"
        Me.CommonDialog1.OpenFileDialog = Nothing
        Me.CommonDialog1.ParentForm = Me
        Me.CommonDialog1.PrintDialog = Nothing
        Me.CommonDialog1.SaveFileDialog = Nothing
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(768, 474)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(81, 27)
        Me.cmdClose.TabIndex = 9
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdCSV
        '
        Me.cmdCSV.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCSV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCSV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCSV.Location = New System.Drawing.Point(336, 474)
        Me.cmdCSV.Name = "cmdCSV"
        Me.cmdCSV.Size = New System.Drawing.Size(89, 35)
        Me.cmdCSV.TabIndex = 1
        Me.cmdCSV.Text = "Save Report to CSV"
        Me.cmdCSV.UseVisualStyleBackColor = False
        '
        'cmdTxt
        '
        Me.cmdTxt.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTxt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTxt.Location = New System.Drawing.Point(448, 474)
        Me.cmdTxt.Name = "cmdTxt"
        Me.cmdTxt.Size = New System.Drawing.Size(89, 35)
        Me.cmdTxt.TabIndex = 0
        Me.cmdTxt.Text = "Save Report to TXT"
        Me.cmdTxt.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage3)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage4)
        Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(3528, 22)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(862, 415)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = CType(0, Short)
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 2
        Me.SSTab1.TabMaxWidth = 3528.0!
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.lstEx_000)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtNotes_000)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdGraph)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblColHeaderR_000)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblColHeaderL_000)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblNotes_000)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(854, 385)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "Temperature"
        '
        'lstEx_000
        '
        Me.lstEx_000.Appearance.HeaderPanel.BackColor = System.Drawing.SystemColors.Control
        Me.lstEx_000.Appearance.HeaderPanel.BackColor2 = System.Drawing.SystemColors.Control
        Me.lstEx_000.Appearance.HeaderPanel.Options.UseBackColor = True
        Me.lstEx_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEx_000.Location = New System.Drawing.Point(2, 28)
        Me.lstEx_000.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.lstEx_000.LookAndFeel.UseDefaultLookAndFeel = False
        Me.lstEx_000.Name = "lstEx_000"
        Me.lstEx_000.OptionsBehavior.Editable = False
        Me.lstEx_000.OptionsFilter.AllowFilterEditor = False
        Me.lstEx_000.OptionsFilter.AllowMRUFilterList = False
        Me.lstEx_000.OptionsFilter.FilterMode = DevExpress.XtraTreeList.FilterMode.Extended
        Me.lstEx_000.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.lstEx_000.OptionsView.AutoWidth = False
        Me.lstEx_000.OptionsView.ShowHorzLines = False
        Me.lstEx_000.OptionsView.ShowIndicator = False
        Me.lstEx_000.OptionsView.ShowRoot = False
        Me.lstEx_000.OptionsView.ShowVertLines = False
        Me.lstEx_000.Size = New System.Drawing.Size(849, 313)
        Me.lstEx_000.TabIndex = 22
        '
        'txtNotes_000
        '
        Me.txtNotes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNotes_000.Location = New System.Drawing.Point(106, 348)
        Me.txtNotes_000.Name = "txtNotes_000"
        Me.txtNotes_000.ReadOnly = True
        Me.txtNotes_000.Size = New System.Drawing.Size(588, 20)
        Me.txtNotes_000.TabIndex = 5
        '
        'cmdGraph
        '
        Me.cmdGraph.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGraph.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGraph.Location = New System.Drawing.Point(722, 350)
        Me.cmdGraph.Name = "cmdGraph"
        Me.cmdGraph.Size = New System.Drawing.Size(105, 35)
        Me.cmdGraph.TabIndex = 4
        Me.cmdGraph.Text = "Graph Last Non-compliance"
        Me.cmdGraph.UseVisualStyleBackColor = False
        Me.cmdGraph.Visible = False
        '
        'lblColHeaderR_000
        '
        Me.lblColHeaderR_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderR_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderR_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderR_000.Location = New System.Drawing.Point(736, 8)
        Me.lblColHeaderR_000.Name = "lblColHeaderR_000"
        Me.lblColHeaderR_000.Size = New System.Drawing.Size(69, 17)
        Me.lblColHeaderR_000.TabIndex = 8
        Me.lblColHeaderR_000.Text = "Historical"
        '
        'lblColHeaderL_000
        '
        Me.lblColHeaderL_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderL_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderL_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderL_000.Location = New System.Drawing.Point(184, 8)
        Me.lblColHeaderL_000.Name = "lblColHeaderL_000"
        Me.lblColHeaderL_000.Size = New System.Drawing.Size(169, 17)
        Me.lblColHeaderL_000.TabIndex = 7
        Me.lblColHeaderL_000.Text = "Current Info"
        '
        'lblNotes_000
        '
        Me.lblNotes_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblNotes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotes_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNotes_000.Location = New System.Drawing.Point(6, 352)
        Me.lblNotes_000.Name = "lblNotes_000"
        Me.lblNotes_000.Size = New System.Drawing.Size(95, 35)
        Me.lblNotes_000.TabIndex = 6
        Me.lblNotes_000.Text = "Notes from Last Non-Compliance:"
        Me.lblNotes_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.txtNotes_001)
        Me.SSTab1_TabPage1.Controls.Add(Me.lstEx_001)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblColHeaderR_001)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblColHeaderL_001)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblNotes_001)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(854, 385)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Door Ajar"
        '
        'txtNotes_001
        '
        Me.txtNotes_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNotes_001.Location = New System.Drawing.Point(108, 394)
        Me.txtNotes_001.Name = "txtNotes_001"
        Me.txtNotes_001.ReadOnly = True
        Me.txtNotes_001.Size = New System.Drawing.Size(588, 20)
        Me.txtNotes_001.TabIndex = 10
        '
        'lstEx_001
        '
        Me.lstEx_001.Appearance.HeaderPanel.BackColor = System.Drawing.SystemColors.Control
        Me.lstEx_001.Appearance.HeaderPanel.BackColor2 = System.Drawing.SystemColors.Control
        Me.lstEx_001.Appearance.HeaderPanel.Options.UseBackColor = True
        Me.lstEx_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEx_001.Location = New System.Drawing.Point(2, 28)
        Me.lstEx_001.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.lstEx_001.LookAndFeel.UseDefaultLookAndFeel = False
        Me.lstEx_001.Name = "lstEx_001"
        Me.lstEx_001.OptionsBehavior.Editable = False
        Me.lstEx_001.OptionsFilter.AllowFilterEditor = False
        Me.lstEx_001.OptionsFilter.AllowMRUFilterList = False
        Me.lstEx_001.OptionsFilter.FilterMode = DevExpress.XtraTreeList.FilterMode.Extended
        Me.lstEx_001.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.lstEx_001.OptionsView.AutoWidth = False
        Me.lstEx_001.OptionsView.ShowHorzLines = False
        Me.lstEx_001.OptionsView.ShowIndicator = False
        Me.lstEx_001.OptionsView.ShowRoot = False
        Me.lstEx_001.OptionsView.ShowVertLines = False
        Me.lstEx_001.Size = New System.Drawing.Size(167, 117)
        Me.lstEx_001.TabIndex = 23
        '
        'lblColHeaderR_001
        '
        Me.lblColHeaderR_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderR_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderR_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderR_001.Location = New System.Drawing.Point(736, 8)
        Me.lblColHeaderR_001.Name = "lblColHeaderR_001"
        Me.lblColHeaderR_001.Size = New System.Drawing.Size(69, 17)
        Me.lblColHeaderR_001.TabIndex = 3
        Me.lblColHeaderR_001.Text = "Historical"
        '
        'lblColHeaderL_001
        '
        Me.lblColHeaderL_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderL_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderL_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderL_001.Location = New System.Drawing.Point(184, 8)
        Me.lblColHeaderL_001.Name = "lblColHeaderL_001"
        Me.lblColHeaderL_001.Size = New System.Drawing.Size(169, 17)
        Me.lblColHeaderL_001.TabIndex = 13
        Me.lblColHeaderL_001.Text = "Current Info"
        '
        'lblNotes_001
        '
        Me.lblNotes_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblNotes_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotes_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNotes_001.Location = New System.Drawing.Point(8, 398)
        Me.lblNotes_001.Name = "lblNotes_001"
        Me.lblNotes_001.Size = New System.Drawing.Size(95, 35)
        Me.lblNotes_001.TabIndex = 12
        Me.lblNotes_001.Text = "Notes from Last Non-Compliance:"
        Me.lblNotes_001.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SSTab1_TabPage2
        '
        Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage2.Controls.Add(Me.txtNotes_002)
        Me.SSTab1_TabPage2.Controls.Add(Me.lstEx_002)
        Me.SSTab1_TabPage2.Controls.Add(Me.lblColHeaderR_002)
        Me.SSTab1_TabPage2.Controls.Add(Me.lblColHeaderL_002)
        Me.SSTab1_TabPage2.Controls.Add(Me.lblNotes_002)
        Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
        Me.SSTab1_TabPage2.Size = New System.Drawing.Size(854, 385)
        Me.SSTab1_TabPage2.TabIndex = 2
        Me.SSTab1_TabPage2.Text = "Unauthorized Entry"
        '
        'txtNotes_002
        '
        Me.txtNotes_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNotes_002.Location = New System.Drawing.Point(110, 396)
        Me.txtNotes_002.Name = "txtNotes_002"
        Me.txtNotes_002.ReadOnly = True
        Me.txtNotes_002.Size = New System.Drawing.Size(588, 20)
        Me.txtNotes_002.TabIndex = 14
        '
        'lstEx_002
        '
        Me.lstEx_002.Appearance.HeaderPanel.BackColor = System.Drawing.SystemColors.Control
        Me.lstEx_002.Appearance.HeaderPanel.BackColor2 = System.Drawing.SystemColors.Control
        Me.lstEx_002.Appearance.HeaderPanel.Options.UseBackColor = True
        Me.lstEx_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEx_002.Location = New System.Drawing.Point(2, 28)
        Me.lstEx_002.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.lstEx_002.LookAndFeel.UseDefaultLookAndFeel = False
        Me.lstEx_002.Name = "lstEx_002"
        Me.lstEx_002.OptionsBehavior.Editable = False
        Me.lstEx_002.OptionsFilter.AllowFilterEditor = False
        Me.lstEx_002.OptionsFilter.AllowMRUFilterList = False
        Me.lstEx_002.OptionsFilter.FilterMode = DevExpress.XtraTreeList.FilterMode.Extended
        Me.lstEx_002.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.lstEx_002.OptionsView.AutoWidth = False
        Me.lstEx_002.OptionsView.ShowHorzLines = False
        Me.lstEx_002.OptionsView.ShowIndicator = False
        Me.lstEx_002.OptionsView.ShowRoot = False
        Me.lstEx_002.OptionsView.ShowVertLines = False
        Me.lstEx_002.Size = New System.Drawing.Size(167, 117)
        Me.lstEx_002.TabIndex = 24
        '
        'lblColHeaderR_002
        '
        Me.lblColHeaderR_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderR_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderR_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderR_002.Location = New System.Drawing.Point(736, 8)
        Me.lblColHeaderR_002.Name = "lblColHeaderR_002"
        Me.lblColHeaderR_002.Size = New System.Drawing.Size(69, 17)
        Me.lblColHeaderR_002.TabIndex = 11
        Me.lblColHeaderR_002.Text = "Historical"
        '
        'lblColHeaderL_002
        '
        Me.lblColHeaderL_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderL_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderL_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderL_002.Location = New System.Drawing.Point(184, 8)
        Me.lblColHeaderL_002.Name = "lblColHeaderL_002"
        Me.lblColHeaderL_002.Size = New System.Drawing.Size(169, 17)
        Me.lblColHeaderL_002.TabIndex = 17
        Me.lblColHeaderL_002.Text = "Current Info"
        '
        'lblNotes_002
        '
        Me.lblNotes_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblNotes_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotes_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNotes_002.Location = New System.Drawing.Point(10, 400)
        Me.lblNotes_002.Name = "lblNotes_002"
        Me.lblNotes_002.Size = New System.Drawing.Size(95, 35)
        Me.lblNotes_002.TabIndex = 16
        Me.lblNotes_002.Text = "Notes from Last Non-Compliance:"
        Me.lblNotes_002.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SSTab1_TabPage3
        '
        Me.SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage3.Controls.Add(Me.lstEx_003)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblColHeaderR_003)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblColHeaderL_003)
        Me.SSTab1_TabPage3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage3.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage3.Name = "SSTab1_TabPage3"
        Me.SSTab1_TabPage3.Size = New System.Drawing.Size(854, 385)
        Me.SSTab1_TabPage3.TabIndex = 3
        Me.SSTab1_TabPage3.Text = "Network Status"
        '
        'lstEx_003
        '
        Me.lstEx_003.Appearance.HeaderPanel.BackColor = System.Drawing.SystemColors.Control
        Me.lstEx_003.Appearance.HeaderPanel.BackColor2 = System.Drawing.SystemColors.Control
        Me.lstEx_003.Appearance.HeaderPanel.Options.UseBackColor = True
        Me.lstEx_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEx_003.Location = New System.Drawing.Point(2, 28)
        Me.lstEx_003.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.lstEx_003.LookAndFeel.UseDefaultLookAndFeel = False
        Me.lstEx_003.Name = "lstEx_003"
        Me.lstEx_003.OptionsBehavior.Editable = False
        Me.lstEx_003.OptionsFilter.AllowFilterEditor = False
        Me.lstEx_003.OptionsFilter.AllowMRUFilterList = False
        Me.lstEx_003.OptionsFilter.FilterMode = DevExpress.XtraTreeList.FilterMode.Extended
        Me.lstEx_003.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.lstEx_003.OptionsView.AutoWidth = False
        Me.lstEx_003.OptionsView.ShowHorzLines = False
        Me.lstEx_003.OptionsView.ShowIndicator = False
        Me.lstEx_003.OptionsView.ShowRoot = False
        Me.lstEx_003.OptionsView.ShowVertLines = False
        Me.lstEx_003.Size = New System.Drawing.Size(167, 117)
        Me.lstEx_003.TabIndex = 25
        '
        'lblColHeaderR_003
        '
        Me.lblColHeaderR_003.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderR_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderR_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderR_003.Location = New System.Drawing.Point(736, 8)
        Me.lblColHeaderR_003.Name = "lblColHeaderR_003"
        Me.lblColHeaderR_003.Size = New System.Drawing.Size(69, 17)
        Me.lblColHeaderR_003.TabIndex = 15
        Me.lblColHeaderR_003.Text = "Historical"
        '
        'lblColHeaderL_003
        '
        Me.lblColHeaderL_003.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderL_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderL_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderL_003.Location = New System.Drawing.Point(184, 8)
        Me.lblColHeaderL_003.Name = "lblColHeaderL_003"
        Me.lblColHeaderL_003.Size = New System.Drawing.Size(169, 17)
        Me.lblColHeaderL_003.TabIndex = 19
        Me.lblColHeaderL_003.Text = "Current Info"
        '
        'SSTab1_TabPage4
        '
        Me.SSTab1_TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage4.Controls.Add(Me.lblColHeaderL_004)
        Me.SSTab1_TabPage4.Controls.Add(Me.lblColHeaderR_004)
        Me.SSTab1_TabPage4.Controls.Add(Me.lstEx_004)
        Me.SSTab1_TabPage4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage4.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage4.Name = "SSTab1_TabPage4"
        Me.SSTab1_TabPage4.Size = New System.Drawing.Size(854, 385)
        Me.SSTab1_TabPage4.TabIndex = 4
        Me.SSTab1_TabPage4.Text = "Battery"
        '
        'lblColHeaderL_004
        '
        Me.lblColHeaderL_004.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderL_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderL_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderL_004.Location = New System.Drawing.Point(184, 8)
        Me.lblColHeaderL_004.Name = "lblColHeaderL_004"
        Me.lblColHeaderL_004.Size = New System.Drawing.Size(169, 17)
        Me.lblColHeaderL_004.TabIndex = 21
        Me.lblColHeaderL_004.Text = "Current Info"
        '
        'lblColHeaderR_004
        '
        Me.lblColHeaderR_004.BackColor = System.Drawing.SystemColors.Control
        Me.lblColHeaderR_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColHeaderR_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblColHeaderR_004.Location = New System.Drawing.Point(736, 8)
        Me.lblColHeaderR_004.Name = "lblColHeaderR_004"
        Me.lblColHeaderR_004.Size = New System.Drawing.Size(69, 17)
        Me.lblColHeaderR_004.TabIndex = 20
        Me.lblColHeaderR_004.Text = "Historical"
        '
        'lstEx_004
        '
        Me.lstEx_004.Appearance.HeaderPanel.BackColor = System.Drawing.SystemColors.Control
        Me.lstEx_004.Appearance.HeaderPanel.BackColor2 = System.Drawing.SystemColors.Control
        Me.lstEx_004.Appearance.HeaderPanel.Options.UseBackColor = True
        Me.lstEx_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEx_004.Location = New System.Drawing.Point(2, 28)
        Me.lstEx_004.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.lstEx_004.LookAndFeel.UseDefaultLookAndFeel = False
        Me.lstEx_004.Name = "lstEx_004"
        Me.lstEx_004.OptionsBehavior.Editable = False
        Me.lstEx_004.OptionsFilter.AllowFilterEditor = False
        Me.lstEx_004.OptionsFilter.AllowMRUFilterList = False
        Me.lstEx_004.OptionsFilter.FilterMode = DevExpress.XtraTreeList.FilterMode.Extended
        Me.lstEx_004.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.lstEx_004.OptionsView.AutoWidth = False
        Me.lstEx_004.OptionsView.ShowHorzLines = False
        Me.lstEx_004.OptionsView.ShowIndicator = False
        Me.lstEx_004.OptionsView.ShowRoot = False
        Me.lstEx_004.OptionsView.ShowVertLines = False
        Me.lstEx_004.Size = New System.Drawing.Size(167, 117)
        Me.lstEx_004.TabIndex = 26
        '
        'lblDtFormat
        '
        Me.lblDtFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblDtFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDtFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDtFormat.Location = New System.Drawing.Point(500, 450)
        Me.lblDtFormat.Name = "lblDtFormat"
        Me.lblDtFormat.Size = New System.Drawing.Size(241, 13)
        Me.lblDtFormat.TabIndex = 34
        Me.lblDtFormat.Text = "Date Format: yy/mm/dd hh:mm:ss (24 hours)"
        '
        'lblCallInDue
        '
        Me.lblCallInDue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCallInDue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCallInDue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCallInDue.Location = New System.Drawing.Point(332, 428)
        Me.lblCallInDue.Name = "lblCallInDue"
        Me.lblCallInDue.Size = New System.Drawing.Size(469, 13)
        Me.lblCallInDue.TabIndex = 33
        Me.lblCallInDue.Visible = False
        '
        'lblAlnenix
        '
        Me.lblAlnenix.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.lblAlnenix.BackColor = System.Drawing.SystemColors.Window
        Me.lblAlnenix.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.lblAlnenix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAlnenix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlnenix.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblAlnenix.Location = New System.Drawing.Point(4, 468)
        Me.lblAlnenix.Name = "lblAlnenix"
        Me.lblAlnenix.Size = New System.Drawing.Size(281, 41)
        Me.lblAlnenix.TabIndex = 18
        Me.lblAlnenix.Text = "PLEASE NOTE: Notifier must be running with the alert(s)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of interest active for the i" & _
            "nformation on the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Compliance Dashboard to remain current."
        '
        'frmDashboard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(862, 513)
        Me.Controls.Add(Me.fraAutoRefresh)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdCSV)
        Me.Controls.Add(Me.cmdTxt)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.lblDtFormat)
        Me.Controls.Add(Me.lblCallInDue)
        Me.Controls.Add(Me.lblAlnenix)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.Name = "frmDashboard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Compliance Dashboard"
        Me.fraAutoRefresh.ResumeLayout(False)
        Me.fraAutoRefresh.PerformLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.SSTab1_TabPage0.PerformLayout()
        CType(Me.lstEx_000, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1_TabPage1.ResumeLayout(False)
        Me.SSTab1_TabPage1.PerformLayout()
        CType(Me.lstEx_001, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1_TabPage2.ResumeLayout(False)
        Me.SSTab1_TabPage2.PerformLayout()
        CType(Me.lstEx_002, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1_TabPage3.ResumeLayout(False)
        CType(Me.lstEx_003, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1_TabPage4.ResumeLayout(False)
        CType(Me.lstEx_004, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
