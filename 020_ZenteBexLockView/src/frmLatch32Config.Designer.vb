Imports DorteTia.VB6Library
Imports Microsoft.VisualBasic.PowerPacks
Imports DorteTia.VBPowerPack


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLatch32Config
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer
    Public Label1 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public optLatchHW As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)
    Public WithEvents txtLname As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public chkActive As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)
    Public labelHID As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public hiddenLx As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public labelInstalled As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public labelLID As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public WithEvents fraMain As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents fraIndi As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtL2name As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtL1name As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label1_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraCombos As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmbLatch2Mode As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbLatch2type As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents lblWhyNo1plus1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLatch2Mode As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLatch2Type As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraNum As DorteTia.VB6Library.VB6Frame
    Public WithEvents optLatchHW_002 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optLatchHW_001 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optLatchHW_000 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraAB As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtOpenTime As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkLockPassage As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkNoPIN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents lblOpenTimeDetail As DorteTia.VB6Library.VB6Label
    Public WithEvents lblOpenTime As DorteTia.VB6Library.VB6Label
    Public WithEvents fraML32 As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtLname_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents scrollBar As DorteTia.VB6Library.VB6VScrollBar
    Public WithEvents chkActive_000 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkShowInstalledOnly As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkShowActiveOnly As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents labelHID_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents labelHubHdr As DorteTia.VB6Library.VB6Label
    Public WithEvents hiddenLx_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents labelInstalled_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLnameHdr As DorteTia.VB6Library.VB6Label
    Public WithEvents labelInstalledhdr As DorteTia.VB6Library.VB6Label
    Public WithEvents labelActiveHdr As DorteTia.VB6Library.VB6Label
    Public WithEvents labelLIDhdr As DorteTia.VB6Library.VB6Label
    Public WithEvents labelLID_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraML32_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line1 As DorteTia.VBPowerPack.VB6LinePP

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.   
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLatch32Config))
        Me.fraMain = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.fraIndi = New DorteTia.VB6Library.VB6Frame()
        Me.txtL2name = New DorteTia.VB6Library.VB6TextBox()
        Me.txtL1name = New DorteTia.VB6Library.VB6TextBox()
        Me.Label1_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label1_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraCombos = New DorteTia.VB6Library.VB6Frame()
        Me.cmbLatch1Type = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblLatch1Type = New DorteTia.VB6Library.VB6Label()
        Me.cmbOpenMode = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblOpenMode = New DorteTia.VB6Library.VB6Label()
        Me.cmbLatch2Mode = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbLatch2type = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblWhyNo1plus1 = New DorteTia.VB6Library.VB6Label()
        Me.lblLatch2Mode = New DorteTia.VB6Library.VB6Label()
        Me.lblLatch2Type = New DorteTia.VB6Library.VB6Label()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraNum = New DorteTia.VB6Library.VB6Frame()
        Me.optLatchHW_002 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optLatchHW_001 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optLatchHW_000 = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraAB = New DorteTia.VB6Library.VB6Frame()
        Me.txtOpenTime = New DorteTia.VB6Library.VB6TextBox()
        Me.chkLockPassage = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkNoPIN = New DorteTia.VB6Library.VB6CheckBox()
        Me.lblOpenTimeDetail = New DorteTia.VB6Library.VB6Label()
        Me.lblOpenTime = New DorteTia.VB6Library.VB6Label()
        Me.fraML32 = New DorteTia.VB6Library.VB6Frame()
        Me.txtLname_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.scrollBar = New DorteTia.VB6Library.VB6VScrollBar()
        Me.chkActive_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkShowInstalledOnly = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkShowActiveOnly = New DorteTia.VB6Library.VB6CheckBox()
        Me.labelHID_000 = New DorteTia.VB6Library.VB6Label()
        Me.labelHubHdr = New DorteTia.VB6Library.VB6Label()
        Me.hiddenLx_000 = New DorteTia.VB6Library.VB6Label()
        Me.labelInstalled_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblLnameHdr = New DorteTia.VB6Library.VB6Label()
        Me.labelInstalledhdr = New DorteTia.VB6Library.VB6Label()
        Me.labelActiveHdr = New DorteTia.VB6Library.VB6Label()
        Me.labelLIDhdr = New DorteTia.VB6Library.VB6Label()
        Me.labelLID_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraML32_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.fraMain.SuspendLayout()
        Me.fraIndi.SuspendLayout()
        Me.fraCombos.SuspendLayout()
        Me.fraNum.SuspendLayout()
        Me.fraAB.SuspendLayout()
        Me.fraML32.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraMain
        '
        Me.fraMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fraMain.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ThreeD
        Me.fraMain.BackColor = System.Drawing.SystemColors.Control
        Me.fraMain.CausesValidation = False
        Me.fraMain.Controls.Add(Me.fraIndi)
        Me.fraMain.Controls.Add(Me.fraCombos)
        Me.fraMain.Controls.Add(Me.cmdCancel)
        Me.fraMain.Controls.Add(Me.cmdSave)
        Me.fraMain.Controls.Add(Me.fraNum)
        Me.fraMain.Controls.Add(Me.fraAB)
        Me.fraMain.Controls.Add(Me.fraML32)
        Me.fraMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMain.Location = New System.Drawing.Point(0, 0)
        Me.fraMain.Name = "fraMain"
        Me.fraMain.Size = New System.Drawing.Size(515, 535)
        Me.fraMain.TabIndex = 14
        Me.fraMain.Text = "Latch Configuration"
        '
        'fraIndi
        '
        Me.fraIndi.BackColor = System.Drawing.SystemColors.Control
        Me.fraIndi.Controls.Add(Me.txtL2name)
        Me.fraIndi.Controls.Add(Me.txtL1name)
        Me.fraIndi.Controls.Add(Me.Label1_001)
        Me.fraIndi.Controls.Add(Me.Label1_000)
        Me.fraIndi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraIndi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraIndi.Location = New System.Drawing.Point(380, 130)
        Me.fraIndi.Name = "fraIndi"
        Me.fraIndi.Size = New System.Drawing.Size(271, 79)
        Me.fraIndi.TabIndex = 34
        Me.fraIndi.TabStop = False
        Me.fraIndi.Text = "Latch Names"
        Me.fraIndi.Visible = False
        '
        'txtL2name
        '
        Me.txtL2name.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL2name.Location = New System.Drawing.Point(110, 46)
        Me.txtL2name.MaxLength = 30
        Me.txtL2name.Name = "txtL2name"
        Me.txtL2name.Size = New System.Drawing.Size(145, 20)
        Me.txtL2name.TabIndex = 10
        Me.txtL2name.Text = "Latch2"
        '
        'txtL1name
        '
        Me.txtL1name.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL1name.Location = New System.Drawing.Point(110, 22)
        Me.txtL1name.MaxLength = 30
        Me.txtL1name.Name = "txtL1name"
        Me.txtL1name.Size = New System.Drawing.Size(145, 20)
        Me.txtL1name.TabIndex = 9
        Me.txtL1name.Text = "Latch1"
        '
        'Label1_001
        '
        Me.Label1_001.AutoSize = True
        Me.Label1_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_001.Location = New System.Drawing.Point(28, 48)
        Me.Label1_001.Name = "Label1_001"
        Me.Label1_001.Size = New System.Drawing.Size(77, 13)
        Me.Label1_001.TabIndex = 36
        Me.Label1_001.Text = "Latch 2 Name:"
        '
        'Label1_000
        '
        Me.Label1_000.AutoSize = True
        Me.Label1_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_000.Location = New System.Drawing.Point(28, 24)
        Me.Label1_000.Name = "Label1_000"
        Me.Label1_000.Size = New System.Drawing.Size(77, 13)
        Me.Label1_000.TabIndex = 35
        Me.Label1_000.Text = "Latch 1 Name:"
        '
        'fraCombos
        '
        Me.fraCombos.BackColor = System.Drawing.SystemColors.Control
        Me.fraCombos.Controls.Add(Me.cmbLatch1Type)
        Me.fraCombos.Controls.Add(Me.lblLatch1Type)
        Me.fraCombos.Controls.Add(Me.cmbOpenMode)
        Me.fraCombos.Controls.Add(Me.lblOpenMode)
        Me.fraCombos.Controls.Add(Me.cmbLatch2Mode)
        Me.fraCombos.Controls.Add(Me.cmbLatch2type)
        Me.fraCombos.Controls.Add(Me.lblWhyNo1plus1)
        Me.fraCombos.Controls.Add(Me.lblLatch2Mode)
        Me.fraCombos.Controls.Add(Me.lblLatch2Type)
        Me.fraCombos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCombos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCombos.Location = New System.Drawing.Point(14, 122)
        Me.fraCombos.Name = "fraCombos"
        Me.fraCombos.Size = New System.Drawing.Size(489, 81)
        Me.fraCombos.TabIndex = 22
        Me.fraCombos.TabStop = False
        Me.fraCombos.Text = "Latch Mode"
        '
        'cmbLatch1Type
        '
        Me.cmbLatch1Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLatch1Type.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLatch1Type.ItemDataValues = "Standard\ Latch\r0\rDeadbolt\ Latch\r0\rHeavy\ Duty\ Strike\r0\rMedium\ Duty\ Strike" & _
    "\r0\rLight\ Duty\ Strike\r0"
        Me.cmbLatch1Type.Location = New System.Drawing.Point(84, 18)
        Me.cmbLatch1Type.Name = "cmbLatch1Type"
        Me.cmbLatch1Type.Size = New System.Drawing.Size(153, 21)
        Me.cmbLatch1Type.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbLatch1Type.TabIndex = 43
        '
        'lblLatch1Type
        '
        Me.lblLatch1Type.BackColor = System.Drawing.SystemColors.Control
        Me.lblLatch1Type.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblLatch1Type.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatch1Type.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLatch1Type.Location = New System.Drawing.Point(0, 23)
        Me.lblLatch1Type.Name = "lblLatch1Type"
        Me.lblLatch1Type.Size = New System.Drawing.Size(80, 13)
        Me.lblLatch1Type.TabIndex = 44
        Me.lblLatch1Type.Text = "Latch 1 Type:"
        Me.lblLatch1Type.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbOpenMode
        '
        Me.cmbOpenMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOpenMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOpenMode.ItemDataValues = "Standard\ Latch\r0\rDeadbolt\ Latch\r0\rHeavy\ Duty\ Strike\r0\rMedium\ Duty\ Strike" & _
    "\r0\rLight\ Duty\ Strike\r0"
        Me.cmbOpenMode.Location = New System.Drawing.Point(84, 18)
        Me.cmbOpenMode.Name = "cmbOpenMode"
        Me.cmbOpenMode.Size = New System.Drawing.Size(153, 21)
        Me.cmbOpenMode.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbOpenMode.TabIndex = 41
        '
        'lblOpenMode
        '
        Me.lblOpenMode.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpenMode.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblOpenMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpenMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOpenMode.Location = New System.Drawing.Point(0, 23)
        Me.lblOpenMode.Name = "lblOpenMode"
        Me.lblOpenMode.Size = New System.Drawing.Size(80, 13)
        Me.lblOpenMode.TabIndex = 42
        Me.lblOpenMode.Text = "Open Mode:"
        Me.lblOpenMode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbLatch2Mode
        '
        Me.cmbLatch2Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLatch2Mode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLatch2Mode.Location = New System.Drawing.Point(324, 50)
        Me.cmbLatch2Mode.Name = "cmbLatch2Mode"
        Me.cmbLatch2Mode.Size = New System.Drawing.Size(153, 21)
        Me.cmbLatch2Mode.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbLatch2Mode.TabIndex = 8
        '
        'cmbLatch2type
        '
        Me.cmbLatch2type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLatch2type.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLatch2type.ItemDataValues = "Standard\ Latch\r0\rDeadbolt\ Latch\r0\rHeavy\ Duty\ Strike\r0\rMedium\ Duty\ Strike" & _
    "\r0\rLight\ Duty\ Strike\r0"
        Me.cmbLatch2type.Location = New System.Drawing.Point(324, 18)
        Me.cmbLatch2type.Name = "cmbLatch2type"
        Me.cmbLatch2type.Size = New System.Drawing.Size(153, 21)
        Me.cmbLatch2type.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbLatch2type.TabIndex = 7
        '
        'lblWhyNo1plus1
        '
        Me.lblWhyNo1plus1.BackColor = System.Drawing.SystemColors.Control
        Me.lblWhyNo1plus1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhyNo1plus1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWhyNo1plus1.Location = New System.Drawing.Point(10, 50)
        Me.lblWhyNo1plus1.Name = "lblWhyNo1plus1"
        Me.lblWhyNo1plus1.Size = New System.Drawing.Size(457, 19)
        Me.lblWhyNo1plus1.TabIndex = 40
        Me.lblWhyNo1plus1.Text = "Main Cart +1 is not available: Some users do not have access to lock's Main Cart"
        Me.lblWhyNo1plus1.Visible = False
        '
        'lblLatch2Mode
        '
        Me.lblLatch2Mode.BackColor = System.Drawing.SystemColors.Control
        Me.lblLatch2Mode.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblLatch2Mode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatch2Mode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLatch2Mode.Location = New System.Drawing.Point(240, 54)
        Me.lblLatch2Mode.Name = "lblLatch2Mode"
        Me.lblLatch2Mode.Size = New System.Drawing.Size(80, 13)
        Me.lblLatch2Mode.TabIndex = 24
        Me.lblLatch2Mode.Text = "Latch 2 Mode:"
        Me.lblLatch2Mode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLatch2Type
        '
        Me.lblLatch2Type.BackColor = System.Drawing.SystemColors.Control
        Me.lblLatch2Type.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblLatch2Type.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatch2Type.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLatch2Type.Location = New System.Drawing.Point(240, 23)
        Me.lblLatch2Type.Name = "lblLatch2Type"
        Me.lblLatch2Type.Size = New System.Drawing.Size(80, 13)
        Me.lblLatch2Type.TabIndex = 23
        Me.lblLatch2Type.Text = "Latch 2 Type:"
        Me.lblLatch2Type.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(416, 503)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(87, 25)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(214, 505)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(87, 25)
        Me.cmdSave.TabIndex = 20
        Me.cmdSave.Text = "OK"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'fraNum
        '
        Me.fraNum.BackColor = System.Drawing.SystemColors.Control
        Me.fraNum.Controls.Add(Me.optLatchHW_002)
        Me.fraNum.Controls.Add(Me.optLatchHW_001)
        Me.fraNum.Controls.Add(Me.optLatchHW_000)
        Me.fraNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraNum.Location = New System.Drawing.Point(14, 12)
        Me.fraNum.Name = "fraNum"
        Me.fraNum.Size = New System.Drawing.Size(179, 105)
        Me.fraNum.TabIndex = 19
        Me.fraNum.TabStop = False
        Me.fraNum.Text = "Latch Hardware"
        '
        'optLatchHW_002
        '
        Me.optLatchHW_002.BackColor = System.Drawing.SystemColors.Control
        Me.optLatchHW_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLatchHW_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLatchHW_002.Location = New System.Drawing.Point(16, 78)
        Me.optLatchHW_002.Name = "optLatchHW_002"
        Me.optLatchHW_002.Size = New System.Drawing.Size(100, 17)
        Me.optLatchHW_002.TabIndex = 2
        Me.optLatchHW_002.Text = "Multiple Latch"
        Me.optLatchHW_002.UseVisualStyleBackColor = False
        '
        'optLatchHW_001
        '
        Me.optLatchHW_001.BackColor = System.Drawing.SystemColors.Control
        Me.optLatchHW_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLatchHW_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLatchHW_001.Location = New System.Drawing.Point(16, 50)
        Me.optLatchHW_001.Name = "optLatchHW_001"
        Me.optLatchHW_001.Size = New System.Drawing.Size(100, 17)
        Me.optLatchHW_001.TabIndex = 1
        Me.optLatchHW_001.Text = "Dual Latch"
        Me.optLatchHW_001.UseVisualStyleBackColor = False
        '
        'optLatchHW_000
        '
        Me.optLatchHW_000.BackColor = System.Drawing.SystemColors.Control
        Me.optLatchHW_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLatchHW_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLatchHW_000.Location = New System.Drawing.Point(16, 22)
        Me.optLatchHW_000.Name = "optLatchHW_000"
        Me.optLatchHW_000.Size = New System.Drawing.Size(100, 17)
        Me.optLatchHW_000.TabIndex = 0
        Me.optLatchHW_000.Text = "Single Latch"
        Me.optLatchHW_000.UseVisualStyleBackColor = False
        '
        'fraAB
        '
        Me.fraAB.BackColor = System.Drawing.SystemColors.Control
        Me.fraAB.Controls.Add(Me.txtOpenTime)
        Me.fraAB.Controls.Add(Me.chkLockPassage)
        Me.fraAB.Controls.Add(Me.chkNoPIN)
        Me.fraAB.Controls.Add(Me.lblOpenTimeDetail)
        Me.fraAB.Controls.Add(Me.lblOpenTime)
        Me.fraAB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAB.Location = New System.Drawing.Point(202, 12)
        Me.fraAB.Name = "fraAB"
        Me.fraAB.Size = New System.Drawing.Size(301, 105)
        Me.fraAB.TabIndex = 16
        Me.fraAB.TabStop = False
        Me.fraAB.Text = "Access Behavior"
        '
        'txtOpenTime
        '
        Me.txtOpenTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOpenTime.Location = New System.Drawing.Point(80, 22)
        Me.txtOpenTime.MaxLength = 5
        Me.txtOpenTime.Name = "txtOpenTime"
        Me.txtOpenTime.Size = New System.Drawing.Size(43, 20)
        Me.txtOpenTime.TabIndex = 3
        Me.txtOpenTime.Text = "5"
        Me.txtOpenTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkLockPassage
        '
        Me.chkLockPassage.BackColor = System.Drawing.SystemColors.Control
        Me.chkLockPassage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLockPassage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLockPassage.Location = New System.Drawing.Point(18, 78)
        Me.chkLockPassage.Name = "chkLockPassage"
        Me.chkLockPassage.Size = New System.Drawing.Size(113, 17)
        Me.chkLockPassage.TabIndex = 5
        Me.chkLockPassage.Text = "Passage Mode"
        Me.chkLockPassage.UseVisualStyleBackColor = False
        '
        'chkNoPIN
        '
        Me.chkNoPIN.BackColor = System.Drawing.SystemColors.Control
        Me.chkNoPIN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNoPIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoPIN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoPIN.Location = New System.Drawing.Point(18, 50)
        Me.chkNoPIN.Name = "chkNoPIN"
        Me.chkNoPIN.Size = New System.Drawing.Size(221, 17)
        Me.chkNoPIN.TabIndex = 4
        Me.chkNoPIN.Text = "Dual Credential Users do not require PIN"
        Me.chkNoPIN.UseVisualStyleBackColor = False
        '
        'lblOpenTimeDetail
        '
        Me.lblOpenTimeDetail.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpenTimeDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpenTimeDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOpenTimeDetail.Location = New System.Drawing.Point(126, 24)
        Me.lblOpenTimeDetail.Name = "lblOpenTimeDetail"
        Me.lblOpenTimeDetail.Size = New System.Drawing.Size(139, 13)
        Me.lblOpenTimeDetail.TabIndex = 18
        Me.lblOpenTimeDetail.Text = "seconds (enter 0 for infinite)"
        '
        'lblOpenTime
        '
        Me.lblOpenTime.AutoSize = True
        Me.lblOpenTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpenTime.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblOpenTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpenTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOpenTime.Location = New System.Drawing.Point(18, 24)
        Me.lblOpenTime.Name = "lblOpenTime"
        Me.lblOpenTime.Size = New System.Drawing.Size(62, 13)
        Me.lblOpenTime.TabIndex = 17
        Me.lblOpenTime.Text = "Open Time:"
        Me.ToolTip1.SetToolTip(Me.lblOpenTime, "Time in seconds that the lock should remain open after a valid credential has bee" & _
        "n shown.")
        '
        'fraML32
        '
        Me.fraML32.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fraML32.BackColor = System.Drawing.SystemColors.Control
        Me.fraML32.Controls.Add(Me.txtLname_000)
        Me.fraML32.Controls.Add(Me.scrollBar)
        Me.fraML32.Controls.Add(Me.chkActive_000)
        Me.fraML32.Controls.Add(Me.chkShowInstalledOnly)
        Me.fraML32.Controls.Add(Me.chkShowActiveOnly)
        Me.fraML32.Controls.Add(Me.labelHID_000)
        Me.fraML32.Controls.Add(Me.labelHubHdr)
        Me.fraML32.Controls.Add(Me.hiddenLx_000)
        Me.fraML32.Controls.Add(Me.labelInstalled_000)
        Me.fraML32.Controls.Add(Me.lblLnameHdr)
        Me.fraML32.Controls.Add(Me.labelInstalledhdr)
        Me.fraML32.Controls.Add(Me.labelActiveHdr)
        Me.fraML32.Controls.Add(Me.labelLIDhdr)
        Me.fraML32.Controls.Add(Me.labelLID_000)
        Me.fraML32.Controls.Add(Me.fraML32_ShapeContainer)
        Me.fraML32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraML32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraML32.Location = New System.Drawing.Point(14, 211)
        Me.fraML32.Name = "fraML32"
        Me.fraML32.Size = New System.Drawing.Size(489, 285)
        Me.fraML32.TabIndex = 15
        Me.fraML32.TabStop = False
        Me.fraML32.Text = "Multiple Latch Detail"
        '
        'txtLname_000
        '
        Me.txtLname_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLname_000.Location = New System.Drawing.Point(150, 40)
        Me.txtLname_000.MaxLength = 30
        Me.txtLname_000.Name = "txtLname_000"
        Me.txtLname_000.Size = New System.Drawing.Size(143, 20)
        Me.txtLname_000.TabIndex = 12
        Me.txtLname_000.Text = "Latch1"
        '
        'scrollBar
        '
        Me.scrollBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.scrollBar.LargeChange = CType(8, Short)
        Me.scrollBar.Location = New System.Drawing.Point(438, 42)
        Me.scrollBar.Maximum = 25
        Me.scrollBar.Minimum = 1
        Me.scrollBar.Name = "scrollBar"
        Me.scrollBar.Size = New System.Drawing.Size(17, 193)
        Me.scrollBar.TabIndex = 31
        Me.scrollBar.Value = CType(1, Short)
        '
        'chkActive_000
        '
        Me.chkActive_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkActive_000.Checked = True
        Me.chkActive_000.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActive_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActive_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkActive_000.Location = New System.Drawing.Point(110, 42)
        Me.chkActive_000.Name = "chkActive_000"
        Me.chkActive_000.Size = New System.Drawing.Size(13, 17)
        Me.chkActive_000.TabIndex = 11
        Me.chkActive_000.Text = " "
        Me.chkActive_000.UseVisualStyleBackColor = False
        '
        'chkShowInstalledOnly
        '
        Me.chkShowInstalledOnly.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowInstalledOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowInstalledOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowInstalledOnly.Location = New System.Drawing.Point(268, 258)
        Me.chkShowInstalledOnly.Name = "chkShowInstalledOnly"
        Me.chkShowInstalledOnly.Size = New System.Drawing.Size(121, 17)
        Me.chkShowInstalledOnly.TabIndex = 27
        Me.chkShowInstalledOnly.Text = "Show Installed Only"
        Me.chkShowInstalledOnly.UseVisualStyleBackColor = False
        '
        'chkShowActiveOnly
        '
        Me.chkShowActiveOnly.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowActiveOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowActiveOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowActiveOnly.Location = New System.Drawing.Point(82, 258)
        Me.chkShowActiveOnly.Name = "chkShowActiveOnly"
        Me.chkShowActiveOnly.Size = New System.Drawing.Size(115, 17)
        Me.chkShowActiveOnly.TabIndex = 26
        Me.chkShowActiveOnly.Text = "Show Active Only"
        Me.chkShowActiveOnly.UseVisualStyleBackColor = False
        '
        'labelHID_000
        '
        Me.labelHID_000.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.labelHID_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelHID_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHID_000.Location = New System.Drawing.Point(10, 42)
        Me.labelHID_000.Name = "labelHID_000"
        Me.labelHID_000.Size = New System.Drawing.Size(31, 15)
        Me.labelHID_000.TabIndex = 39
        Me.labelHID_000.Text = "1"
        Me.labelHID_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labelHubHdr
        '
        Me.labelHubHdr.BackColor = System.Drawing.SystemColors.Control
        Me.labelHubHdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelHubHdr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelHubHdr.Location = New System.Drawing.Point(10, 22)
        Me.labelHubHdr.Name = "labelHubHdr"
        Me.labelHubHdr.Size = New System.Drawing.Size(41, 15)
        Me.labelHubHdr.TabIndex = 38
        Me.labelHubHdr.Text = "HUB ID"
        '
        'hiddenLx_000
        '
        Me.hiddenLx_000.BackColor = System.Drawing.SystemColors.Control
        Me.hiddenLx_000.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.FixedSingle
        Me.hiddenLx_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hiddenLx_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.hiddenLx_000.Location = New System.Drawing.Point(404, 44)
        Me.hiddenLx_000.Name = "hiddenLx_000"
        Me.hiddenLx_000.Size = New System.Drawing.Size(24, 16)
        Me.hiddenLx_000.TabIndex = 37
        Me.hiddenLx_000.Visible = False
        '
        'labelInstalled_000
        '
        Me.labelInstalled_000.BackColor = System.Drawing.SystemColors.Control
        Me.labelInstalled_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelInstalled_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelInstalled_000.Location = New System.Drawing.Point(298, 42)
        Me.labelInstalled_000.Name = "labelInstalled_000"
        Me.labelInstalled_000.Size = New System.Drawing.Size(97, 13)
        Me.labelInstalled_000.TabIndex = 13
        Me.labelInstalled_000.Text = "labelInstalled"
        '
        'lblLnameHdr
        '
        Me.lblLnameHdr.BackColor = System.Drawing.SystemColors.Control
        Me.lblLnameHdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLnameHdr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLnameHdr.Location = New System.Drawing.Point(150, 22)
        Me.lblLnameHdr.Name = "lblLnameHdr"
        Me.lblLnameHdr.Size = New System.Drawing.Size(98, 15)
        Me.lblLnameHdr.TabIndex = 33
        Me.lblLnameHdr.Text = "Latch Name"
        '
        'labelInstalledhdr
        '
        Me.labelInstalledhdr.BackColor = System.Drawing.SystemColors.Control
        Me.labelInstalledhdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelInstalledhdr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelInstalledhdr.Location = New System.Drawing.Point(298, 22)
        Me.labelInstalledhdr.Name = "labelInstalledhdr"
        Me.labelInstalledhdr.Size = New System.Drawing.Size(77, 15)
        Me.labelInstalledhdr.TabIndex = 32
        Me.labelInstalledhdr.Text = "Installed Type"
        '
        'labelActiveHdr
        '
        Me.labelActiveHdr.BackColor = System.Drawing.SystemColors.Control
        Me.labelActiveHdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelActiveHdr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelActiveHdr.Location = New System.Drawing.Point(110, 22)
        Me.labelActiveHdr.Name = "labelActiveHdr"
        Me.labelActiveHdr.Size = New System.Drawing.Size(41, 15)
        Me.labelActiveHdr.TabIndex = 30
        Me.labelActiveHdr.Text = "Active"
        '
        'labelLIDhdr
        '
        Me.labelLIDhdr.BackColor = System.Drawing.SystemColors.Control
        Me.labelLIDhdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelLIDhdr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLIDhdr.Location = New System.Drawing.Point(52, 22)
        Me.labelLIDhdr.Name = "labelLIDhdr"
        Me.labelLIDhdr.Size = New System.Drawing.Size(47, 15)
        Me.labelLIDhdr.TabIndex = 29
        Me.labelLIDhdr.Text = "Latch NO"
        '
        'labelLID_000
        '
        Me.labelLID_000.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.labelLID_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelLID_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelLID_000.Location = New System.Drawing.Point(52, 42)
        Me.labelLID_000.Name = "labelLID_000"
        Me.labelLID_000.Size = New System.Drawing.Size(31, 15)
        Me.labelLID_000.TabIndex = 28
        Me.labelLID_000.Text = "1"
        Me.labelLID_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraML32_ShapeContainer
        '
        Me.fraML32_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraML32_ShapeContainer.Location = New System.Drawing.Point(3, 16)
        Me.fraML32_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.fraML32_ShapeContainer.Name = "fraML32_ShapeContainer"
        Me.fraML32_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
        Me.fraML32_ShapeContainer.Size = New System.Drawing.Size(483, 266)
        Me.fraML32_ShapeContainer.TabIndex = 40
        Me.fraML32_ShapeContainer.TabStop = False
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.SystemColors.GrayText
        Me.Line1.Name = "Line1"
        Me.Line1.X1_ = 14
        Me.Line1.X2_ = 464
        Me.Line1.Y1_ = 227
        Me.Line1.Y2_ = 227
        '
        'frmLatch32Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(517, 535)
        Me.Controls.Add(Me.fraMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 4)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmLatch32Config"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Latch Configuration"
        Me.fraMain.ResumeLayout(False)
        Me.fraIndi.ResumeLayout(False)
        Me.fraIndi.PerformLayout()
        Me.fraCombos.ResumeLayout(False)
        Me.fraNum.ResumeLayout(False)
        Me.fraAB.ResumeLayout(False)
        Me.fraAB.PerformLayout()
        Me.fraML32.ResumeLayout(False)
        Me.fraML32.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmbLatch1Type As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents lblLatch1Type As DorteTia.VB6Library.VB6Label
    Public WithEvents cmbOpenMode As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents lblOpenMode As DorteTia.VB6Library.VB6Label
#End Region
End Class
