Partial Friend Class frmDayTime
    Inherits DorteTia.VB6Library.VB6Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDayTime))
        Me.optGroup = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraGroups = New DorteTia.VB6Library.VB6Frame()
        Me.lstGroups = New DorteTia.VB6Library.VB6TreeView()
        Me.lbl1 = New DorteTia.VB6Library.VB6Label()
        Me.optRes = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraIndRest = New DorteTia.VB6Library.VB6Frame()
        Me.txtThuT = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.cmbThuT = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkFriN = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSatN = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkMonN = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkTueN = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkWedN = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkThuN = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSunN = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtSatT = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtSatF = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFriT = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFriF = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtThuF = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtWedT = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtWedF = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtTueT = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtTueF = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtMonT = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtMonF = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtSunT = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtSunF = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.chkSun = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbSunF = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbSunT = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkMon = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbMonF = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbMonT = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkTue = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbTueF = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbTueT = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkWed = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbWedF = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbWedT = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkThu = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbThuF = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkFri = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbFriF = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbFriT = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkSat = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbSatF = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbSatT = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblSUN = New DorteTia.VB6Library.VB6Label()
        Me.lblSAT = New DorteTia.VB6Library.VB6Label()
        Me.lblFRI = New DorteTia.VB6Library.VB6Label()
        Me.lblTHU = New DorteTia.VB6Library.VB6Label()
        Me.lblWED = New DorteTia.VB6Library.VB6Label()
        Me.lblTUE = New DorteTia.VB6Library.VB6Label()
        Me.lblMON = New DorteTia.VB6Library.VB6Label()
        Me.lblSunNo = New DorteTia.VB6Library.VB6Label()
        Me.lblFriNo = New DorteTia.VB6Library.VB6Label()
        Me.lblThuNo = New DorteTia.VB6Library.VB6Label()
        Me.lblWedNo = New DorteTia.VB6Library.VB6Label()
        Me.lblTueNo = New DorteTia.VB6Library.VB6Label()
        Me.lblMonNo = New DorteTia.VB6Library.VB6Label()
        Me.lblSatNo = New DorteTia.VB6Library.VB6Label()
        Me.lblAllDay = New DorteTia.VB6Library.VB6Label()
        Me.lbl17 = New DorteTia.VB6Library.VB6Label()
        Me.lbl16 = New DorteTia.VB6Library.VB6Label()
        Me.lbl15 = New DorteTia.VB6Library.VB6Label()
        Me.fraIndRest_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line12 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line11 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line10 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line9 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line8 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line5 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.optNoRes = New DorteTia.VB6Library.VB6OptionButton()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraGroups.SuspendLayout()
        Me.fraIndRest.SuspendLayout()
        Me.SuspendLayout()
        '
        'optGroup
        '
        Me.optGroup.BackColor = System.Drawing.SystemColors.Control
        Me.optGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optGroup.Location = New System.Drawing.Point(16, 24)
        Me.optGroup.Name = "optGroup"
        Me.optGroup.Size = New System.Drawing.Size(134, 17)
        Me.optGroup.TabIndex = 1
        Me.optGroup.TabStop = True
        Me.optGroup.Text = "Member of a Group"
        Me.optGroup.UseVisualStyleBackColor = False
        '
        'fraGroups
        '
        Me.fraGroups.BackColor = System.Drawing.SystemColors.Control
        Me.fraGroups.Controls.Add(Me.lstGroups)
        Me.fraGroups.Controls.Add(Me.lbl1)
        Me.fraGroups.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraGroups.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraGroups.Location = New System.Drawing.Point(8, 24)
        Me.fraGroups.Name = "fraGroups"
        Me.fraGroups.Size = New System.Drawing.Size(217, 113)
        Me.fraGroups.TabIndex = 52
        Me.fraGroups.TabStop = False
        '
        'lstGroups
        '
        Me.lstGroups.CheckBoxes = True
        Me.lstGroups.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstGroups.Indent = 38
        Me.lstGroups.LabelEdit = DorteTia.VB6Library.MSComctlLib.LabelEditConstants.tvwManual
        Me.lstGroups.Location = New System.Drawing.Point(8, 32)
        Me.lstGroups.Name = "lstGroups"
        Me.lstGroups.ShowLines = False
        Me.lstGroups.ShowPlusMinus = False
        Me.lstGroups.ShowRootLines = False
        Me.lstGroups.Size = New System.Drawing.Size(201, 73)
        Me.lstGroups.Sorted = True
        Me.lstGroups.TabIndex = 3
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.Enabled = False
        Me.lbl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl1.Location = New System.Drawing.Point(8, 16)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(197, 13)
        Me.lbl1.TabIndex = 53
        Me.lbl1.Text = "You may select only one group per user"
        '
        'optRes
        '
        Me.optRes.BackColor = System.Drawing.SystemColors.Control
        Me.optRes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRes.Location = New System.Drawing.Point(16, 144)
        Me.optRes.Name = "optRes"
        Me.optRes.Size = New System.Drawing.Size(153, 17)
        Me.optRes.TabIndex = 2
        Me.optRes.TabStop = True
        Me.optRes.Text = "Individual Restrictions"
        Me.optRes.UseVisualStyleBackColor = False
        '
        'fraIndRest
        '
        Me.fraIndRest.BackColor = System.Drawing.SystemColors.Control
        Me.fraIndRest.Controls.Add(Me.txtThuT)
        Me.fraIndRest.Controls.Add(Me.cmbThuT)
        Me.fraIndRest.Controls.Add(Me.chkFriN)
        Me.fraIndRest.Controls.Add(Me.chkSatN)
        Me.fraIndRest.Controls.Add(Me.chkMonN)
        Me.fraIndRest.Controls.Add(Me.chkTueN)
        Me.fraIndRest.Controls.Add(Me.chkWedN)
        Me.fraIndRest.Controls.Add(Me.chkThuN)
        Me.fraIndRest.Controls.Add(Me.chkSunN)
        Me.fraIndRest.Controls.Add(Me.txtSatT)
        Me.fraIndRest.Controls.Add(Me.txtSatF)
        Me.fraIndRest.Controls.Add(Me.txtFriT)
        Me.fraIndRest.Controls.Add(Me.txtFriF)
        Me.fraIndRest.Controls.Add(Me.txtThuF)
        Me.fraIndRest.Controls.Add(Me.txtWedT)
        Me.fraIndRest.Controls.Add(Me.txtWedF)
        Me.fraIndRest.Controls.Add(Me.txtTueT)
        Me.fraIndRest.Controls.Add(Me.txtTueF)
        Me.fraIndRest.Controls.Add(Me.txtMonT)
        Me.fraIndRest.Controls.Add(Me.txtMonF)
        Me.fraIndRest.Controls.Add(Me.txtSunT)
        Me.fraIndRest.Controls.Add(Me.txtSunF)
        Me.fraIndRest.Controls.Add(Me.chkSun)
        Me.fraIndRest.Controls.Add(Me.cmbSunF)
        Me.fraIndRest.Controls.Add(Me.cmbSunT)
        Me.fraIndRest.Controls.Add(Me.chkMon)
        Me.fraIndRest.Controls.Add(Me.cmbMonF)
        Me.fraIndRest.Controls.Add(Me.cmbMonT)
        Me.fraIndRest.Controls.Add(Me.chkTue)
        Me.fraIndRest.Controls.Add(Me.cmbTueF)
        Me.fraIndRest.Controls.Add(Me.cmbTueT)
        Me.fraIndRest.Controls.Add(Me.chkWed)
        Me.fraIndRest.Controls.Add(Me.cmbWedF)
        Me.fraIndRest.Controls.Add(Me.cmbWedT)
        Me.fraIndRest.Controls.Add(Me.chkThu)
        Me.fraIndRest.Controls.Add(Me.cmbThuF)
        Me.fraIndRest.Controls.Add(Me.chkFri)
        Me.fraIndRest.Controls.Add(Me.cmbFriF)
        Me.fraIndRest.Controls.Add(Me.cmbFriT)
        Me.fraIndRest.Controls.Add(Me.chkSat)
        Me.fraIndRest.Controls.Add(Me.cmbSatF)
        Me.fraIndRest.Controls.Add(Me.cmbSatT)
        Me.fraIndRest.Controls.Add(Me.lblSUN)
        Me.fraIndRest.Controls.Add(Me.lblSAT)
        Me.fraIndRest.Controls.Add(Me.lblFRI)
        Me.fraIndRest.Controls.Add(Me.lblTHU)
        Me.fraIndRest.Controls.Add(Me.lblWED)
        Me.fraIndRest.Controls.Add(Me.lblTUE)
        Me.fraIndRest.Controls.Add(Me.lblMON)
        Me.fraIndRest.Controls.Add(Me.lblSunNo)
        Me.fraIndRest.Controls.Add(Me.lblFriNo)
        Me.fraIndRest.Controls.Add(Me.lblThuNo)
        Me.fraIndRest.Controls.Add(Me.lblWedNo)
        Me.fraIndRest.Controls.Add(Me.lblTueNo)
        Me.fraIndRest.Controls.Add(Me.lblMonNo)
        Me.fraIndRest.Controls.Add(Me.lblSatNo)
        Me.fraIndRest.Controls.Add(Me.lblAllDay)
        Me.fraIndRest.Controls.Add(Me.lbl17)
        Me.fraIndRest.Controls.Add(Me.lbl16)
        Me.fraIndRest.Controls.Add(Me.lbl15)
        Me.fraIndRest.Controls.Add(Me.fraIndRest_ShapeContainer)
        Me.fraIndRest.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraIndRest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraIndRest.Location = New System.Drawing.Point(8, 144)
        Me.fraIndRest.Name = "fraIndRest"
        Me.fraIndRest.Size = New System.Drawing.Size(417, 273)
        Me.fraIndRest.TabIndex = 48
        Me.fraIndRest.TabStop = False
        '
        'txtThuT
        '
        Me.txtThuT.AllowPromptAsInput = False
        Me.txtThuT.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtThuT.Enabled = False
        Me.txtThuT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThuT.Format = "hh:mm AM/PM"
        Me.txtThuT.HideSelection = False
        Me.txtThuT.Location = New System.Drawing.Point(227, 179)
        Me.txtThuT.Mask = "##:## ??"
        Me.txtThuT.Name = "txtThuT"
        Me.txtThuT.ResetOnPrompt = False
        Me.txtThuT.ResetOnSpace = False
        Me.txtThuT.Size = New System.Drawing.Size(59, 14)
        Me.txtThuT.TabIndex = 31
        Me.txtThuT.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtThuT.Visible = False
        '
        'cmbThuT
        '
        Me.cmbThuT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbThuT.Enabled = False
        Me.cmbThuT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbThuT.ItemDataValues = resources.GetString("cmbThuT.ItemDataValues")
        Me.cmbThuT.Location = New System.Drawing.Point(224, 176)
        Me.cmbThuT.Name = "cmbThuT"
        Me.cmbThuT.Size = New System.Drawing.Size(81, 21)
        Me.cmbThuT.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbThuT.TabIndex = 32
        Me.cmbThuT.TabStop = False
        Me.cmbThuT.Visible = False
        '
        'chkFriN
        '
        Me.chkFriN.BackColor = System.Drawing.SystemColors.Control
        Me.chkFriN.Enabled = False
        Me.chkFriN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFriN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFriN.Location = New System.Drawing.Point(360, 208)
        Me.chkFriN.Name = "chkFriN"
        Me.chkFriN.Size = New System.Drawing.Size(17, 25)
        Me.chkFriN.TabIndex = 39
        Me.chkFriN.UseVisualStyleBackColor = False
        '
        'chkSatN
        '
        Me.chkSatN.BackColor = System.Drawing.SystemColors.Control
        Me.chkSatN.Enabled = False
        Me.chkSatN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSatN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSatN.Location = New System.Drawing.Point(360, 240)
        Me.chkSatN.Name = "chkSatN"
        Me.chkSatN.Size = New System.Drawing.Size(17, 25)
        Me.chkSatN.TabIndex = 45
        Me.chkSatN.UseVisualStyleBackColor = False
        '
        'chkMonN
        '
        Me.chkMonN.BackColor = System.Drawing.SystemColors.Control
        Me.chkMonN.Enabled = False
        Me.chkMonN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonN.Location = New System.Drawing.Point(360, 80)
        Me.chkMonN.Name = "chkMonN"
        Me.chkMonN.Size = New System.Drawing.Size(17, 25)
        Me.chkMonN.TabIndex = 15
        Me.chkMonN.UseVisualStyleBackColor = False
        '
        'chkTueN
        '
        Me.chkTueN.BackColor = System.Drawing.SystemColors.Control
        Me.chkTueN.Enabled = False
        Me.chkTueN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTueN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTueN.Location = New System.Drawing.Point(360, 112)
        Me.chkTueN.Name = "chkTueN"
        Me.chkTueN.Size = New System.Drawing.Size(17, 25)
        Me.chkTueN.TabIndex = 21
        Me.chkTueN.UseVisualStyleBackColor = False
        '
        'chkWedN
        '
        Me.chkWedN.BackColor = System.Drawing.SystemColors.Control
        Me.chkWedN.Enabled = False
        Me.chkWedN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWedN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkWedN.Location = New System.Drawing.Point(360, 144)
        Me.chkWedN.Name = "chkWedN"
        Me.chkWedN.Size = New System.Drawing.Size(17, 25)
        Me.chkWedN.TabIndex = 27
        Me.chkWedN.UseVisualStyleBackColor = False
        '
        'chkThuN
        '
        Me.chkThuN.BackColor = System.Drawing.SystemColors.Control
        Me.chkThuN.Enabled = False
        Me.chkThuN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThuN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkThuN.Location = New System.Drawing.Point(360, 176)
        Me.chkThuN.Name = "chkThuN"
        Me.chkThuN.Size = New System.Drawing.Size(17, 25)
        Me.chkThuN.TabIndex = 33
        Me.chkThuN.UseVisualStyleBackColor = False
        '
        'chkSunN
        '
        Me.chkSunN.BackColor = System.Drawing.SystemColors.Control
        Me.chkSunN.Enabled = False
        Me.chkSunN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSunN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSunN.Location = New System.Drawing.Point(360, 48)
        Me.chkSunN.Name = "chkSunN"
        Me.chkSunN.Size = New System.Drawing.Size(17, 25)
        Me.chkSunN.TabIndex = 9
        Me.chkSunN.UseVisualStyleBackColor = False
        '
        'txtSatT
        '
        Me.txtSatT.AllowPromptAsInput = False
        Me.txtSatT.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtSatT.Enabled = False
        Me.txtSatT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSatT.Format = "hh:mm AM/PM"
        Me.txtSatT.HideSelection = False
        Me.txtSatT.Location = New System.Drawing.Point(227, 243)
        Me.txtSatT.Mask = "##:## ??"
        Me.txtSatT.Name = "txtSatT"
        Me.txtSatT.ResetOnPrompt = False
        Me.txtSatT.ResetOnSpace = False
        Me.txtSatT.Size = New System.Drawing.Size(59, 14)
        Me.txtSatT.TabIndex = 43
        Me.txtSatT.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtSatT.Visible = False
        '
        'txtSatF
        '
        Me.txtSatF.AllowPromptAsInput = False
        Me.txtSatF.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtSatF.Enabled = False
        Me.txtSatF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSatF.Format = "hh:mm AM/PM"
        Me.txtSatF.HideSelection = False
        Me.txtSatF.Location = New System.Drawing.Point(139, 243)
        Me.txtSatF.Mask = "##:## ??"
        Me.txtSatF.Name = "txtSatF"
        Me.txtSatF.ResetOnPrompt = False
        Me.txtSatF.ResetOnSpace = False
        Me.txtSatF.Size = New System.Drawing.Size(59, 14)
        Me.txtSatF.TabIndex = 41
        Me.txtSatF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtSatF.Visible = False
        '
        'txtFriT
        '
        Me.txtFriT.AllowPromptAsInput = False
        Me.txtFriT.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtFriT.Enabled = False
        Me.txtFriT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFriT.Format = "hh:mm AM/PM"
        Me.txtFriT.HideSelection = False
        Me.txtFriT.Location = New System.Drawing.Point(227, 211)
        Me.txtFriT.Mask = "##:## ??"
        Me.txtFriT.Name = "txtFriT"
        Me.txtFriT.ResetOnPrompt = False
        Me.txtFriT.ResetOnSpace = False
        Me.txtFriT.Size = New System.Drawing.Size(59, 14)
        Me.txtFriT.TabIndex = 37
        Me.txtFriT.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFriT.Visible = False
        '
        'txtFriF
        '
        Me.txtFriF.AllowPromptAsInput = False
        Me.txtFriF.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtFriF.Enabled = False
        Me.txtFriF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFriF.Format = "hh:mm AM/PM"
        Me.txtFriF.HideSelection = False
        Me.txtFriF.Location = New System.Drawing.Point(139, 211)
        Me.txtFriF.Mask = "##:## ??"
        Me.txtFriF.Name = "txtFriF"
        Me.txtFriF.ResetOnPrompt = False
        Me.txtFriF.ResetOnSpace = False
        Me.txtFriF.Size = New System.Drawing.Size(59, 14)
        Me.txtFriF.TabIndex = 35
        Me.txtFriF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFriF.Visible = False
        '
        'txtThuF
        '
        Me.txtThuF.AllowPromptAsInput = False
        Me.txtThuF.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtThuF.Enabled = False
        Me.txtThuF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThuF.Format = "hh:mm AM/PM"
        Me.txtThuF.HideSelection = False
        Me.txtThuF.Location = New System.Drawing.Point(139, 179)
        Me.txtThuF.Mask = "##:## ??"
        Me.txtThuF.Name = "txtThuF"
        Me.txtThuF.ResetOnPrompt = False
        Me.txtThuF.ResetOnSpace = False
        Me.txtThuF.Size = New System.Drawing.Size(59, 14)
        Me.txtThuF.TabIndex = 29
        Me.txtThuF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtThuF.Visible = False
        '
        'txtWedT
        '
        Me.txtWedT.AllowPromptAsInput = False
        Me.txtWedT.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtWedT.Enabled = False
        Me.txtWedT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWedT.Format = "hh:mm AM/PM"
        Me.txtWedT.HideSelection = False
        Me.txtWedT.Location = New System.Drawing.Point(227, 147)
        Me.txtWedT.Mask = "##:## ??"
        Me.txtWedT.Name = "txtWedT"
        Me.txtWedT.ResetOnPrompt = False
        Me.txtWedT.ResetOnSpace = False
        Me.txtWedT.Size = New System.Drawing.Size(59, 14)
        Me.txtWedT.TabIndex = 25
        Me.txtWedT.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtWedT.Visible = False
        '
        'txtWedF
        '
        Me.txtWedF.AllowPromptAsInput = False
        Me.txtWedF.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtWedF.Enabled = False
        Me.txtWedF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWedF.Format = "hh:mm AM/PM"
        Me.txtWedF.HideSelection = False
        Me.txtWedF.Location = New System.Drawing.Point(139, 147)
        Me.txtWedF.Mask = "##:## ??"
        Me.txtWedF.Name = "txtWedF"
        Me.txtWedF.ResetOnPrompt = False
        Me.txtWedF.ResetOnSpace = False
        Me.txtWedF.Size = New System.Drawing.Size(59, 14)
        Me.txtWedF.TabIndex = 23
        Me.txtWedF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtWedF.Visible = False
        '
        'txtTueT
        '
        Me.txtTueT.AllowPromptAsInput = False
        Me.txtTueT.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtTueT.Enabled = False
        Me.txtTueT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTueT.Format = "hh:mm AM/PM"
        Me.txtTueT.HideSelection = False
        Me.txtTueT.Location = New System.Drawing.Point(227, 115)
        Me.txtTueT.Mask = "##:## ??"
        Me.txtTueT.Name = "txtTueT"
        Me.txtTueT.ResetOnPrompt = False
        Me.txtTueT.ResetOnSpace = False
        Me.txtTueT.Size = New System.Drawing.Size(59, 14)
        Me.txtTueT.TabIndex = 19
        Me.txtTueT.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtTueT.Visible = False
        '
        'txtTueF
        '
        Me.txtTueF.AllowPromptAsInput = False
        Me.txtTueF.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtTueF.Enabled = False
        Me.txtTueF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTueF.Format = "hh:mm AM/PM"
        Me.txtTueF.HideSelection = False
        Me.txtTueF.Location = New System.Drawing.Point(139, 115)
        Me.txtTueF.Mask = "##:## ??"
        Me.txtTueF.Name = "txtTueF"
        Me.txtTueF.ResetOnPrompt = False
        Me.txtTueF.ResetOnSpace = False
        Me.txtTueF.Size = New System.Drawing.Size(59, 14)
        Me.txtTueF.TabIndex = 17
        Me.txtTueF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtTueF.Visible = False
        '
        'txtMonT
        '
        Me.txtMonT.AllowPromptAsInput = False
        Me.txtMonT.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtMonT.Enabled = False
        Me.txtMonT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMonT.Format = "hh:mm AM/PM"
        Me.txtMonT.HideSelection = False
        Me.txtMonT.Location = New System.Drawing.Point(227, 83)
        Me.txtMonT.Mask = "##:## ??"
        Me.txtMonT.Name = "txtMonT"
        Me.txtMonT.ResetOnPrompt = False
        Me.txtMonT.ResetOnSpace = False
        Me.txtMonT.Size = New System.Drawing.Size(59, 14)
        Me.txtMonT.TabIndex = 13
        Me.txtMonT.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtMonT.Visible = False
        '
        'txtMonF
        '
        Me.txtMonF.AllowPromptAsInput = False
        Me.txtMonF.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtMonF.Enabled = False
        Me.txtMonF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMonF.Format = "hh:mm AM/PM"
        Me.txtMonF.HideSelection = False
        Me.txtMonF.Location = New System.Drawing.Point(139, 83)
        Me.txtMonF.Mask = "##:## ??"
        Me.txtMonF.Name = "txtMonF"
        Me.txtMonF.ResetOnPrompt = False
        Me.txtMonF.ResetOnSpace = False
        Me.txtMonF.Size = New System.Drawing.Size(59, 14)
        Me.txtMonF.TabIndex = 11
        Me.txtMonF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtMonF.Visible = False
        '
        'txtSunT
        '
        Me.txtSunT.AllowPromptAsInput = False
        Me.txtSunT.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtSunT.Enabled = False
        Me.txtSunT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSunT.Format = "hh:mm AM/PM"
        Me.txtSunT.HideSelection = False
        Me.txtSunT.Location = New System.Drawing.Point(227, 51)
        Me.txtSunT.Mask = "##:## ??"
        Me.txtSunT.Name = "txtSunT"
        Me.txtSunT.ResetOnPrompt = False
        Me.txtSunT.ResetOnSpace = False
        Me.txtSunT.Size = New System.Drawing.Size(59, 14)
        Me.txtSunT.TabIndex = 7
        Me.txtSunT.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtSunT.Visible = False
        '
        'txtSunF
        '
        Me.txtSunF.AllowPromptAsInput = False
        Me.txtSunF.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.txtSunF.Enabled = False
        Me.txtSunF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSunF.Format = "hh:mm AM/PM"
        Me.txtSunF.HideSelection = False
        Me.txtSunF.Location = New System.Drawing.Point(139, 51)
        Me.txtSunF.Mask = "##:## ??"
        Me.txtSunF.Name = "txtSunF"
        Me.txtSunF.ResetOnPrompt = False
        Me.txtSunF.ResetOnSpace = False
        Me.txtSunF.Size = New System.Drawing.Size(59, 14)
        Me.txtSunF.TabIndex = 5
        Me.txtSunF.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtSunF.Visible = False
        '
        'chkSun
        '
        Me.chkSun.BackColor = System.Drawing.SystemColors.Control
        Me.chkSun.Enabled = False
        Me.chkSun.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSun.Location = New System.Drawing.Point(16, 48)
        Me.chkSun.Name = "chkSun"
        Me.chkSun.Size = New System.Drawing.Size(121, 23)
        Me.chkSun.TabIndex = 4
        Me.chkSun.Text = "Sunday"
        Me.chkSun.UseVisualStyleBackColor = False
        '
        'cmbSunF
        '
        Me.cmbSunF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSunF.Enabled = False
        Me.cmbSunF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSunF.ItemDataValues = resources.GetString("cmbSunF.ItemDataValues")
        Me.cmbSunF.Location = New System.Drawing.Point(136, 48)
        Me.cmbSunF.Name = "cmbSunF"
        Me.cmbSunF.Size = New System.Drawing.Size(81, 21)
        Me.cmbSunF.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbSunF.TabIndex = 6
        Me.cmbSunF.TabStop = False
        Me.cmbSunF.Visible = False
        '
        'cmbSunT
        '
        Me.cmbSunT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSunT.Enabled = False
        Me.cmbSunT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSunT.ItemDataValues = resources.GetString("cmbSunT.ItemDataValues")
        Me.cmbSunT.Location = New System.Drawing.Point(224, 48)
        Me.cmbSunT.Name = "cmbSunT"
        Me.cmbSunT.Size = New System.Drawing.Size(81, 21)
        Me.cmbSunT.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbSunT.TabIndex = 8
        Me.cmbSunT.TabStop = False
        Me.cmbSunT.Visible = False
        '
        'chkMon
        '
        Me.chkMon.BackColor = System.Drawing.SystemColors.Control
        Me.chkMon.Enabled = False
        Me.chkMon.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMon.Location = New System.Drawing.Point(16, 80)
        Me.chkMon.Name = "chkMon"
        Me.chkMon.Size = New System.Drawing.Size(121, 23)
        Me.chkMon.TabIndex = 10
        Me.chkMon.Text = "Monday"
        Me.chkMon.UseVisualStyleBackColor = False
        '
        'cmbMonF
        '
        Me.cmbMonF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMonF.Enabled = False
        Me.cmbMonF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMonF.ItemDataValues = resources.GetString("cmbMonF.ItemDataValues")
        Me.cmbMonF.Location = New System.Drawing.Point(136, 80)
        Me.cmbMonF.Name = "cmbMonF"
        Me.cmbMonF.Size = New System.Drawing.Size(81, 21)
        Me.cmbMonF.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbMonF.TabIndex = 12
        Me.cmbMonF.TabStop = False
        Me.cmbMonF.Visible = False
        '
        'cmbMonT
        '
        Me.cmbMonT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMonT.Enabled = False
        Me.cmbMonT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMonT.ItemDataValues = resources.GetString("cmbMonT.ItemDataValues")
        Me.cmbMonT.Location = New System.Drawing.Point(224, 80)
        Me.cmbMonT.Name = "cmbMonT"
        Me.cmbMonT.Size = New System.Drawing.Size(81, 21)
        Me.cmbMonT.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbMonT.TabIndex = 14
        Me.cmbMonT.TabStop = False
        Me.cmbMonT.Visible = False
        '
        'chkTue
        '
        Me.chkTue.BackColor = System.Drawing.SystemColors.Control
        Me.chkTue.Enabled = False
        Me.chkTue.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTue.Location = New System.Drawing.Point(16, 112)
        Me.chkTue.Name = "chkTue"
        Me.chkTue.Size = New System.Drawing.Size(121, 23)
        Me.chkTue.TabIndex = 16
        Me.chkTue.Text = "Tuesday"
        Me.chkTue.UseVisualStyleBackColor = False
        '
        'cmbTueF
        '
        Me.cmbTueF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTueF.Enabled = False
        Me.cmbTueF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTueF.ItemDataValues = resources.GetString("cmbTueF.ItemDataValues")
        Me.cmbTueF.Location = New System.Drawing.Point(136, 112)
        Me.cmbTueF.Name = "cmbTueF"
        Me.cmbTueF.Size = New System.Drawing.Size(81, 21)
        Me.cmbTueF.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbTueF.TabIndex = 18
        Me.cmbTueF.TabStop = False
        Me.cmbTueF.Visible = False
        '
        'cmbTueT
        '
        Me.cmbTueT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTueT.Enabled = False
        Me.cmbTueT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTueT.ItemDataValues = resources.GetString("cmbTueT.ItemDataValues")
        Me.cmbTueT.Location = New System.Drawing.Point(224, 112)
        Me.cmbTueT.Name = "cmbTueT"
        Me.cmbTueT.Size = New System.Drawing.Size(81, 21)
        Me.cmbTueT.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbTueT.TabIndex = 20
        Me.cmbTueT.TabStop = False
        Me.cmbTueT.Visible = False
        '
        'chkWed
        '
        Me.chkWed.BackColor = System.Drawing.SystemColors.Control
        Me.chkWed.Enabled = False
        Me.chkWed.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkWed.Location = New System.Drawing.Point(16, 144)
        Me.chkWed.Name = "chkWed"
        Me.chkWed.Size = New System.Drawing.Size(121, 23)
        Me.chkWed.TabIndex = 22
        Me.chkWed.Text = "Wednesday"
        Me.chkWed.UseVisualStyleBackColor = False
        '
        'cmbWedF
        '
        Me.cmbWedF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWedF.Enabled = False
        Me.cmbWedF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbWedF.ItemDataValues = resources.GetString("cmbWedF.ItemDataValues")
        Me.cmbWedF.Location = New System.Drawing.Point(136, 144)
        Me.cmbWedF.Name = "cmbWedF"
        Me.cmbWedF.Size = New System.Drawing.Size(81, 21)
        Me.cmbWedF.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbWedF.TabIndex = 24
        Me.cmbWedF.TabStop = False
        Me.cmbWedF.Visible = False
        '
        'cmbWedT
        '
        Me.cmbWedT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWedT.Enabled = False
        Me.cmbWedT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbWedT.ItemDataValues = resources.GetString("cmbWedT.ItemDataValues")
        Me.cmbWedT.Location = New System.Drawing.Point(224, 144)
        Me.cmbWedT.Name = "cmbWedT"
        Me.cmbWedT.Size = New System.Drawing.Size(81, 21)
        Me.cmbWedT.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbWedT.TabIndex = 26
        Me.cmbWedT.TabStop = False
        Me.cmbWedT.Visible = False
        '
        'chkThu
        '
        Me.chkThu.BackColor = System.Drawing.SystemColors.Control
        Me.chkThu.Enabled = False
        Me.chkThu.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThu.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkThu.Location = New System.Drawing.Point(16, 176)
        Me.chkThu.Name = "chkThu"
        Me.chkThu.Size = New System.Drawing.Size(121, 23)
        Me.chkThu.TabIndex = 28
        Me.chkThu.Text = "Thursday"
        Me.chkThu.UseVisualStyleBackColor = False
        '
        'cmbThuF
        '
        Me.cmbThuF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbThuF.Enabled = False
        Me.cmbThuF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbThuF.ItemDataValues = resources.GetString("cmbThuF.ItemDataValues")
        Me.cmbThuF.Location = New System.Drawing.Point(136, 176)
        Me.cmbThuF.Name = "cmbThuF"
        Me.cmbThuF.Size = New System.Drawing.Size(81, 21)
        Me.cmbThuF.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbThuF.TabIndex = 30
        Me.cmbThuF.TabStop = False
        Me.cmbThuF.Visible = False
        '
        'chkFri
        '
        Me.chkFri.BackColor = System.Drawing.SystemColors.Control
        Me.chkFri.Enabled = False
        Me.chkFri.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFri.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFri.Location = New System.Drawing.Point(16, 208)
        Me.chkFri.Name = "chkFri"
        Me.chkFri.Size = New System.Drawing.Size(121, 23)
        Me.chkFri.TabIndex = 34
        Me.chkFri.Text = "Friday"
        Me.chkFri.UseVisualStyleBackColor = False
        '
        'cmbFriF
        '
        Me.cmbFriF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFriF.Enabled = False
        Me.cmbFriF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFriF.ItemDataValues = resources.GetString("cmbFriF.ItemDataValues")
        Me.cmbFriF.Location = New System.Drawing.Point(136, 208)
        Me.cmbFriF.Name = "cmbFriF"
        Me.cmbFriF.Size = New System.Drawing.Size(81, 21)
        Me.cmbFriF.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbFriF.TabIndex = 36
        Me.cmbFriF.TabStop = False
        Me.cmbFriF.Visible = False
        '
        'cmbFriT
        '
        Me.cmbFriT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFriT.Enabled = False
        Me.cmbFriT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFriT.ItemDataValues = resources.GetString("cmbFriT.ItemDataValues")
        Me.cmbFriT.Location = New System.Drawing.Point(224, 208)
        Me.cmbFriT.Name = "cmbFriT"
        Me.cmbFriT.Size = New System.Drawing.Size(81, 21)
        Me.cmbFriT.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbFriT.TabIndex = 38
        Me.cmbFriT.TabStop = False
        Me.cmbFriT.Visible = False
        '
        'chkSat
        '
        Me.chkSat.BackColor = System.Drawing.SystemColors.Control
        Me.chkSat.Enabled = False
        Me.chkSat.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSat.Location = New System.Drawing.Point(16, 240)
        Me.chkSat.Name = "chkSat"
        Me.chkSat.Size = New System.Drawing.Size(121, 23)
        Me.chkSat.TabIndex = 40
        Me.chkSat.Text = "Saturday"
        Me.chkSat.UseVisualStyleBackColor = False
        '
        'cmbSatF
        '
        Me.cmbSatF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSatF.Enabled = False
        Me.cmbSatF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSatF.ItemDataValues = resources.GetString("cmbSatF.ItemDataValues")
        Me.cmbSatF.Location = New System.Drawing.Point(136, 240)
        Me.cmbSatF.Name = "cmbSatF"
        Me.cmbSatF.Size = New System.Drawing.Size(81, 21)
        Me.cmbSatF.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbSatF.TabIndex = 42
        Me.cmbSatF.TabStop = False
        Me.cmbSatF.Visible = False
        '
        'cmbSatT
        '
        Me.cmbSatT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSatT.Enabled = False
        Me.cmbSatT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSatT.ItemDataValues = resources.GetString("cmbSatT.ItemDataValues")
        Me.cmbSatT.Location = New System.Drawing.Point(224, 240)
        Me.cmbSatT.Name = "cmbSatT"
        Me.cmbSatT.Size = New System.Drawing.Size(81, 21)
        Me.cmbSatT.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbSatT.TabIndex = 44
        Me.cmbSatT.TabStop = False
        Me.cmbSatT.Visible = False
        '
        'lblSUN
        '
        Me.lblSUN.BackColor = System.Drawing.SystemColors.Control
        Me.lblSUN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSUN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSUN.Location = New System.Drawing.Point(304, 243)
        Me.lblSUN.Name = "lblSUN"
        Me.lblSUN.Size = New System.Drawing.Size(41, 17)
        Me.lblSUN.TabIndex = 68
        Me.lblSUN.Text = "(SUN)"
        Me.lblSUN.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSUN.Visible = False
        '
        'lblSAT
        '
        Me.lblSAT.BackColor = System.Drawing.SystemColors.Control
        Me.lblSAT.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSAT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSAT.Location = New System.Drawing.Point(304, 211)
        Me.lblSAT.Name = "lblSAT"
        Me.lblSAT.Size = New System.Drawing.Size(41, 17)
        Me.lblSAT.TabIndex = 67
        Me.lblSAT.Text = "(SAT)"
        Me.lblSAT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSAT.Visible = False
        '
        'lblFRI
        '
        Me.lblFRI.BackColor = System.Drawing.SystemColors.Control
        Me.lblFRI.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFRI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFRI.Location = New System.Drawing.Point(304, 180)
        Me.lblFRI.Name = "lblFRI"
        Me.lblFRI.Size = New System.Drawing.Size(41, 17)
        Me.lblFRI.TabIndex = 66
        Me.lblFRI.Text = "(FRI)"
        Me.lblFRI.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFRI.Visible = False
        '
        'lblTHU
        '
        Me.lblTHU.BackColor = System.Drawing.SystemColors.Control
        Me.lblTHU.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTHU.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTHU.Location = New System.Drawing.Point(304, 147)
        Me.lblTHU.Name = "lblTHU"
        Me.lblTHU.Size = New System.Drawing.Size(41, 17)
        Me.lblTHU.TabIndex = 65
        Me.lblTHU.Text = "(THU)"
        Me.lblTHU.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblTHU.Visible = False
        '
        'lblWED
        '
        Me.lblWED.BackColor = System.Drawing.SystemColors.Control
        Me.lblWED.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWED.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWED.Location = New System.Drawing.Point(304, 115)
        Me.lblWED.Name = "lblWED"
        Me.lblWED.Size = New System.Drawing.Size(41, 17)
        Me.lblWED.TabIndex = 64
        Me.lblWED.Text = "(WED)"
        Me.lblWED.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblWED.Visible = False
        '
        'lblTUE
        '
        Me.lblTUE.BackColor = System.Drawing.SystemColors.Control
        Me.lblTUE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTUE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTUE.Location = New System.Drawing.Point(304, 83)
        Me.lblTUE.Name = "lblTUE"
        Me.lblTUE.Size = New System.Drawing.Size(41, 17)
        Me.lblTUE.TabIndex = 63
        Me.lblTUE.Text = "(TUE)"
        Me.lblTUE.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblTUE.Visible = False
        '
        'lblMON
        '
        Me.lblMON.BackColor = System.Drawing.SystemColors.Control
        Me.lblMON.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMON.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMON.Location = New System.Drawing.Point(304, 51)
        Me.lblMON.Name = "lblMON"
        Me.lblMON.Size = New System.Drawing.Size(41, 17)
        Me.lblMON.TabIndex = 62
        Me.lblMON.Text = "(MON)"
        Me.lblMON.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMON.Visible = False
        '
        'lblSunNo
        '
        Me.lblSunNo.BackColor = System.Drawing.SystemColors.Control
        Me.lblSunNo.Enabled = False
        Me.lblSunNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSunNo.Location = New System.Drawing.Point(136, 48)
        Me.lblSunNo.Name = "lblSunNo"
        Me.lblSunNo.Size = New System.Drawing.Size(169, 25)
        Me.lblSunNo.TabIndex = 61
        Me.lblSunNo.Text = "No Access"
        Me.lblSunNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblFriNo
        '
        Me.lblFriNo.BackColor = System.Drawing.SystemColors.Control
        Me.lblFriNo.Enabled = False
        Me.lblFriNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFriNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFriNo.Location = New System.Drawing.Point(136, 208)
        Me.lblFriNo.Name = "lblFriNo"
        Me.lblFriNo.Size = New System.Drawing.Size(169, 25)
        Me.lblFriNo.TabIndex = 60
        Me.lblFriNo.Text = "No Access"
        Me.lblFriNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblThuNo
        '
        Me.lblThuNo.BackColor = System.Drawing.SystemColors.Control
        Me.lblThuNo.Enabled = False
        Me.lblThuNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThuNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblThuNo.Location = New System.Drawing.Point(136, 176)
        Me.lblThuNo.Name = "lblThuNo"
        Me.lblThuNo.Size = New System.Drawing.Size(169, 25)
        Me.lblThuNo.TabIndex = 59
        Me.lblThuNo.Text = "No Access"
        Me.lblThuNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblWedNo
        '
        Me.lblWedNo.BackColor = System.Drawing.SystemColors.Control
        Me.lblWedNo.Enabled = False
        Me.lblWedNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWedNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWedNo.Location = New System.Drawing.Point(136, 144)
        Me.lblWedNo.Name = "lblWedNo"
        Me.lblWedNo.Size = New System.Drawing.Size(169, 25)
        Me.lblWedNo.TabIndex = 58
        Me.lblWedNo.Text = "No Access"
        Me.lblWedNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTueNo
        '
        Me.lblTueNo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTueNo.Enabled = False
        Me.lblTueNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTueNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTueNo.Location = New System.Drawing.Point(136, 112)
        Me.lblTueNo.Name = "lblTueNo"
        Me.lblTueNo.Size = New System.Drawing.Size(169, 25)
        Me.lblTueNo.TabIndex = 57
        Me.lblTueNo.Text = "No Access"
        Me.lblTueNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMonNo
        '
        Me.lblMonNo.BackColor = System.Drawing.SystemColors.Control
        Me.lblMonNo.Enabled = False
        Me.lblMonNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMonNo.Location = New System.Drawing.Point(136, 80)
        Me.lblMonNo.Name = "lblMonNo"
        Me.lblMonNo.Size = New System.Drawing.Size(169, 25)
        Me.lblMonNo.TabIndex = 56
        Me.lblMonNo.Text = "No Access"
        Me.lblMonNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSatNo
        '
        Me.lblSatNo.BackColor = System.Drawing.SystemColors.Control
        Me.lblSatNo.Enabled = False
        Me.lblSatNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSatNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSatNo.Location = New System.Drawing.Point(136, 240)
        Me.lblSatNo.Name = "lblSatNo"
        Me.lblSatNo.Size = New System.Drawing.Size(169, 25)
        Me.lblSatNo.TabIndex = 55
        Me.lblSatNo.Text = "No Access"
        Me.lblSatNo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAllDay
        '
        Me.lblAllDay.BackColor = System.Drawing.SystemColors.Control
        Me.lblAllDay.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lblAllDay.Enabled = False
        Me.lblAllDay.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAllDay.Location = New System.Drawing.Point(330, 24)
        Me.lblAllDay.Name = "lblAllDay"
        Me.lblAllDay.Size = New System.Drawing.Size(79, 17)
        Me.lblAllDay.TabIndex = 54
        Me.lblAllDay.Text = "Allow All Day"
        Me.lblAllDay.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl17
        '
        Me.lbl17.BackColor = System.Drawing.SystemColors.Control
        Me.lbl17.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lbl17.Enabled = False
        Me.lbl17.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl17.Location = New System.Drawing.Point(224, 24)
        Me.lbl17.Name = "lbl17"
        Me.lbl17.Size = New System.Drawing.Size(81, 17)
        Me.lbl17.TabIndex = 51
        Me.lbl17.Text = "To"
        Me.lbl17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl16
        '
        Me.lbl16.BackColor = System.Drawing.SystemColors.Control
        Me.lbl16.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lbl16.Enabled = False
        Me.lbl16.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl16.Location = New System.Drawing.Point(136, 24)
        Me.lbl16.Name = "lbl16"
        Me.lbl16.Size = New System.Drawing.Size(81, 17)
        Me.lbl16.TabIndex = 50
        Me.lbl16.Text = "From"
        Me.lbl16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl15
        '
        Me.lbl15.BackColor = System.Drawing.SystemColors.Control
        Me.lbl15.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
        Me.lbl15.Enabled = False
        Me.lbl15.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl15.Location = New System.Drawing.Point(16, 24)
        Me.lbl15.Name = "lbl15"
        Me.lbl15.Size = New System.Drawing.Size(121, 17)
        Me.lbl15.TabIndex = 49
        Me.lbl15.Text = "Allow These Days"
        Me.lbl15.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraIndRest_ShapeContainer
        '
        Me.fraIndRest_ShapeContainer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraIndRest_ShapeContainer.Location = New System.Drawing.Point(3, 16)
        Me.fraIndRest_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.fraIndRest_ShapeContainer.Name = "fraIndRest_ShapeContainer"
        Me.fraIndRest_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line12, Me.Line11, Me.Line10, Me.Line9, Me.Line8, Me.Line5})
        Me.fraIndRest_ShapeContainer.Size = New System.Drawing.Size(411, 254)
        Me.fraIndRest_ShapeContainer.TabIndex = 69
        Me.fraIndRest_ShapeContainer.TabStop = False
        '
        'Line12
        '
        Me.Line12.BorderColor = System.Drawing.Color.Gray
        Me.Line12.Name = "Line12"
        Me.Line12.X1_ = 16
        Me.Line12.X2_ = 376
        Me.Line12.Y1_ = 58
        Me.Line12.Y2_ = 58
        '
        'Line11
        '
        Me.Line11.BorderColor = System.Drawing.Color.Gray
        Me.Line11.Name = "Line11"
        Me.Line11.X1_ = 16
        Me.Line11.X2_ = 376
        Me.Line11.Y1_ = 90
        Me.Line11.Y2_ = 90
        '
        'Line10
        '
        Me.Line10.BorderColor = System.Drawing.Color.Gray
        Me.Line10.Name = "Line10"
        Me.Line10.X1_ = 16
        Me.Line10.X2_ = 376
        Me.Line10.Y1_ = 122
        Me.Line10.Y2_ = 122
        '
        'Line9
        '
        Me.Line9.BorderColor = System.Drawing.Color.Gray
        Me.Line9.Name = "Line9"
        Me.Line9.X1_ = 16
        Me.Line9.X2_ = 376
        Me.Line9.Y1_ = 154
        Me.Line9.Y2_ = 154
        '
        'Line8
        '
        Me.Line8.BorderColor = System.Drawing.Color.Gray
        Me.Line8.Name = "Line8"
        Me.Line8.X1_ = 16
        Me.Line8.X2_ = 376
        Me.Line8.Y1_ = 218
        Me.Line8.Y2_ = 218
        '
        'Line5
        '
        Me.Line5.BorderColor = System.Drawing.Color.Gray
        Me.Line5.Name = "Line5"
        Me.Line5.X1_ = 16
        Me.Line5.X2_ = 376
        Me.Line5.Y1_ = 186
        Me.Line5.Y2_ = 186
        '
        'optNoRes
        '
        Me.optNoRes.BackColor = System.Drawing.SystemColors.Control
        Me.optNoRes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNoRes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNoRes.Location = New System.Drawing.Point(16, 0)
        Me.optNoRes.Name = "optNoRes"
        Me.optNoRes.Size = New System.Drawing.Size(113, 25)
        Me.optNoRes.TabIndex = 0
        Me.optNoRes.TabStop = True
        Me.optNoRes.Text = "No Restrictions"
        Me.optNoRes.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(352, 424)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(73, 25)
        Me.cmdClose.TabIndex = 47
        Me.cmdClose.Text = "Cancel"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(264, 424)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 46
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmDayTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDouble
        Me.ClientSize = New System.Drawing.Size(433, 452)
        Me.Controls.Add(Me.optGroup)
        Me.Controls.Add(Me.fraGroups)
        Me.Controls.Add(Me.optRes)
        Me.Controls.Add(Me.fraIndRest)
        Me.Controls.Add(Me.optNoRes)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, -3)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmDayTime"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Group / Day Time Restrictions for User"
        Me.fraGroups.ResumeLayout(False)
        Me.fraGroups.PerformLayout()
        Me.fraIndRest.ResumeLayout(False)
        Me.fraIndRest.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
