Imports DorteTia

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class elock3_TGraph
    Inherits DorteTia.VB6Library.VB6Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(elock3_TGraph))
        Me.cmdPrintScreen = New DorteTia.VB6Library.VB6CommandButton()
        Me.tmrHoverDelay = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.tmrDelayUpdate = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.cmdViewExcel = New DorteTia.VB6Library.VB6CommandButton()
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.cmdViewTable = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbVert = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmdNext = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdNextLots = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdPrev = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbHoriz = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmdPrevLots = New DorteTia.VB6Library.VB6CommandButton()
        Me.pGraf = New DorteTia.VB6Library.VB6PictureBox()
        Me.lblSelectMsg = New DorteTia.VB6Library.VB6Label()
        Me.lblNoData = New DorteTia.VB6Library.VB6Label()
        Me.cmbLockName = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblUnitF = New DorteTia.VB6Library.VB6Label()
        Me.lblUnitC = New DorteTia.VB6Library.VB6Label()
        Me.lblBotF = New DorteTia.VB6Library.VB6Label()
        Me.lblGridF_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblTopF = New DorteTia.VB6Library.VB6Label()
        Me.lblGridC_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblBotC = New DorteTia.VB6Library.VB6Label()
        Me.lblTopC = New DorteTia.VB6Library.VB6Label()
        Me.lblDateShown3 = New DorteTia.VB6Library.VB6Label()
        Me.lblDateShown2 = New DorteTia.VB6Library.VB6Label()
        Me.lblDateShown = New DorteTia.VB6Library.VB6Label()
        Me.MenuStrip1 = New DorteTia.VB6Library.VB6MainMenu()
        Me.mnuFile = New DorteTia.VB6Library.VB6Menu()
        Me.mnuExpQuick = New DorteTia.VB6Library.VB6Menu()
        Me.mnuExpFile = New DorteTia.VB6Library.VB6Menu()
        Me.mnuExpPurge = New DorteTia.VB6Library.VB6Menu()
        Me.mnuClose = New DorteTia.VB6Library.VB6Menu()
        Me.mnuScale = New DorteTia.VB6Library.VB6Menu()
        Me.mnuScale2h = New DorteTia.VB6Library.VB6Menu()
        Me.mnuScale6h = New DorteTia.VB6Library.VB6Menu()
        Me.mnuScale1d = New DorteTia.VB6Library.VB6Menu()
        Me.mnuScale7d = New DorteTia.VB6Library.VB6Menu()
        Me.mnuScale30d = New DorteTia.VB6Library.VB6Menu()
        Me.mnuScale60d = New DorteTia.VB6Library.VB6Menu()
        Me.mnuDiv = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTemp0 = New DorteTia.VB6Library.VB6Menu()
        Me.mnuTemp1 = New DorteTia.VB6Library.VB6Menu()
        Me.mnuTemp2 = New DorteTia.VB6Library.VB6Menu()
        CType(Me.pGraf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pGraf.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdPrintScreen
        '
        Me.cmdPrintScreen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrintScreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrintScreen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrintScreen.Image = CType(resources.GetObject("cmdPrintScreen.Image"), System.Drawing.Image)
        Me.cmdPrintScreen.Location = New System.Drawing.Point(186, 312)
        Me.cmdPrintScreen.Name = "cmdPrintScreen"
        Me.cmdPrintScreen.Picture = CType(resources.GetObject("cmdPrintScreen.Picture"), System.Drawing.Image)
        Me.cmdPrintScreen.Size = New System.Drawing.Size(25, 25)
        Me.cmdPrintScreen.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdPrintScreen.TabIndex = 24
        Me.cmdPrintScreen.UseMaskColor = True
        Me.cmdPrintScreen.UseVisualStyleBackColor = False
        '
        'tmrHoverDelay
        '
        Me.tmrHoverDelay.Enabled = False
        Me.tmrHoverDelay.Interval = 750
        Me.tmrHoverDelay.Name6 = "tmrHoverDelay"
        Me.tmrHoverDelay.ParentForm = Me
        '
        'tmrDelayUpdate
        '
        Me.tmrDelayUpdate.Enabled = False
        Me.tmrDelayUpdate.Interval = 500
        Me.tmrDelayUpdate.Name6 = "tmrDelayUpdate"
        Me.tmrDelayUpdate.ParentForm = Me
        '
        'cmdViewExcel
        '
        Me.cmdViewExcel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewExcel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdViewExcel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewExcel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewExcel.Location = New System.Drawing.Point(104, 312)
        Me.cmdViewExcel.Name = "cmdViewExcel"
        Me.cmdViewExcel.Size = New System.Drawing.Size(63, 25)
        Me.cmdViewExcel.TabIndex = 23
        Me.cmdViewExcel.Text = "View Excel"
        Me.cmdViewExcel.UseVisualStyleBackColor = False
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
        'cmdViewTable
        '
        Me.cmdViewTable.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewTable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewTable.Location = New System.Drawing.Point(28, 312)
        Me.cmdViewTable.Name = "cmdViewTable"
        Me.cmdViewTable.Size = New System.Drawing.Size(63, 25)
        Me.cmdViewTable.TabIndex = 15
        Me.cmdViewTable.Text = "View Text"
        Me.cmdViewTable.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(236, 312)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(57, 25)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "Close"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmbVert
        '
        Me.cmbVert.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbVert.ItemDataValues = "Auto\ Zoom\ Limits\r0\rAuto\ Zoom\ Full\r0\rLock\ Vertical\ Scale\r0"
        Me.cmbVert.Location = New System.Drawing.Point(84, 280)
        Me.cmbVert.Name = "cmbVert"
        Me.cmbVert.Size = New System.Drawing.Size(155, 21)
        Me.cmbVert.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbVert.TabIndex = 6
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(242, 256)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(27, 21)
        Me.cmdNext.TabIndex = 5
        Me.cmdNext.Text = ">"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'cmdNextLots
        '
        Me.cmdNextLots.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNextLots.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNextLots.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNextLots.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNextLots.Location = New System.Drawing.Point(270, 256)
        Me.cmdNextLots.Name = "cmdNextLots"
        Me.cmdNextLots.Size = New System.Drawing.Size(27, 21)
        Me.cmdNextLots.TabIndex = 4
        Me.cmdNextLots.Text = ">>"
        Me.cmdNextLots.UseVisualStyleBackColor = False
        '
        'cmdPrev
        '
        Me.cmdPrev.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrev.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrev.Location = New System.Drawing.Point(55, 256)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(27, 21)
        Me.cmdPrev.TabIndex = 3
        Me.cmdPrev.Text = "<"
        Me.cmdPrev.UseVisualStyleBackColor = False
        '
        'cmbHoriz
        '
        Me.cmbHoriz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHoriz.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbHoriz.ItemDataValues = "2\ hours\r0\r6\ hours\r0\r1\ day\r0\r7\ days\r0\r30\ days\r0\r60\ days\r0"
        Me.cmbHoriz.Location = New System.Drawing.Point(84, 256)
        Me.cmbHoriz.Name = "cmbHoriz"
        Me.cmbHoriz.Size = New System.Drawing.Size(155, 21)
        Me.cmbHoriz.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbHoriz.TabIndex = 2
        '
        'cmdPrevLots
        '
        Me.cmdPrevLots.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrevLots.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPrevLots.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrevLots.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrevLots.Location = New System.Drawing.Point(28, 256)
        Me.cmdPrevLots.Name = "cmdPrevLots"
        Me.cmdPrevLots.Size = New System.Drawing.Size(27, 21)
        Me.cmdPrevLots.TabIndex = 1
        Me.cmdPrevLots.Text = "<<"
        Me.cmdPrevLots.UseVisualStyleBackColor = False
        '
        'pGraf
        '
        Me.pGraf.AutoRedraw = True
        Me.pGraf.BackColor = System.Drawing.Color.White
        Me.pGraf.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.pGraf.Controls.Add(Me.lblSelectMsg)
        Me.pGraf.Controls.Add(Me.lblNoData)
        Me.pGraf.Cursor = System.Windows.Forms.Cursors.Cross
        Me.pGraf.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pGraf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pGraf.Location = New System.Drawing.Point(28, 56)
        Me.pGraf.Name = "pGraf"
        Me.pGraf.Size = New System.Drawing.Size(269, 185)
        Me.pGraf.TabIndex = 0
        '
        'lblSelectMsg
        '
        Me.lblSelectMsg.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lblSelectMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectMsg.ForeColor = System.Drawing.Color.Red
        Me.lblSelectMsg.Location = New System.Drawing.Point(8, 8)
        Me.lblSelectMsg.Name = "lblSelectMsg"
        Me.lblSelectMsg.Size = New System.Drawing.Size(249, 17)
        Me.lblSelectMsg.TabIndex = 20
        Me.lblSelectMsg.Text = "Select lock to view using menu above ^"
        Me.lblSelectMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblNoData
        '
        Me.lblNoData.BackColor = System.Drawing.SystemColors.Control
        Me.lblNoData.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblNoData.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoData.ForeColor = System.Drawing.Color.Red
        Me.lblNoData.Location = New System.Drawing.Point(8, 72)
        Me.lblNoData.Name = "lblNoData"
        Me.lblNoData.Size = New System.Drawing.Size(257, 25)
        Me.lblNoData.TabIndex = 16
        Me.lblNoData.Text = "NO DATA"
        Me.lblNoData.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblNoData.Visible = False
        '
        'cmbLockName
        '
        Me.cmbLockName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLockName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLockName.Location = New System.Drawing.Point(44, 32)
        Me.cmbLockName.Name = "cmbLockName"
        Me.cmbLockName.Size = New System.Drawing.Size(237, 21)
        Me.cmbLockName.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbLockName.TabIndex = 14
        '
        'lblUnitF
        '
        Me.lblUnitF.AutoSize = True
        Me.lblUnitF.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnitF.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblUnitF.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnitF.Location = New System.Drawing.Point(300, 36)
        Me.lblUnitF.Name = "lblUnitF"
        Me.lblUnitF.Size = New System.Drawing.Size(13, 14)
        Me.lblUnitF.TabIndex = 22
        Me.lblUnitF.Text = "F"
        Me.lblUnitF.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUnitC
        '
        Me.lblUnitC.AutoSize = True
        Me.lblUnitC.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnitC.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblUnitC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnitC.Location = New System.Drawing.Point(10, 36)
        Me.lblUnitC.Name = "lblUnitC"
        Me.lblUnitC.Size = New System.Drawing.Size(18, 14)
        Me.lblUnitC.TabIndex = 21
        Me.lblUnitC.Text = "C "
        Me.lblUnitC.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBotF
        '
        Me.lblBotF.AutoSize = True
        Me.lblBotF.BackColor = System.Drawing.SystemColors.Control
        Me.lblBotF.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblBotF.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBotF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBotF.Location = New System.Drawing.Point(302, 232)
        Me.lblBotF.Name = "lblBotF"
        Me.lblBotF.Size = New System.Drawing.Size(23, 14)
        Me.lblBotF.TabIndex = 19
        Me.lblBotF.Text = "-58"
        Me.lblBotF.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGridF_000
        '
        Me.lblGridF_000.AutoSize = True
        Me.lblGridF_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblGridF_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblGridF_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGridF_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGridF_000.Location = New System.Drawing.Point(306, 168)
        Me.lblGridF_000.Name = "lblGridF_000"
        Me.lblGridF_000.Size = New System.Drawing.Size(19, 14)
        Me.lblGridF_000.TabIndex = 18
        Me.lblGridF_000.Text = "32"
        Me.lblGridF_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTopF
        '
        Me.lblTopF.AutoSize = True
        Me.lblTopF.BackColor = System.Drawing.SystemColors.Control
        Me.lblTopF.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblTopF.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTopF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTopF.Location = New System.Drawing.Point(300, 52)
        Me.lblTopF.Name = "lblTopF"
        Me.lblTopF.Size = New System.Drawing.Size(25, 14)
        Me.lblTopF.TabIndex = 17
        Me.lblTopF.Text = "212"
        Me.lblTopF.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGridC_000
        '
        Me.lblGridC_000.AutoSize = True
        Me.lblGridC_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblGridC_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblGridC_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGridC_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGridC_000.Location = New System.Drawing.Point(12, 168)
        Me.lblGridC_000.Name = "lblGridC_000"
        Me.lblGridC_000.Size = New System.Drawing.Size(13, 14)
        Me.lblGridC_000.TabIndex = 12
        Me.lblGridC_000.Text = "0"
        Me.lblGridC_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBotC
        '
        Me.lblBotC.AutoSize = True
        Me.lblBotC.BackColor = System.Drawing.SystemColors.Control
        Me.lblBotC.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblBotC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBotC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBotC.Location = New System.Drawing.Point(4, 232)
        Me.lblBotC.Name = "lblBotC"
        Me.lblBotC.Size = New System.Drawing.Size(23, 14)
        Me.lblBotC.TabIndex = 11
        Me.lblBotC.Text = "-50"
        Me.lblBotC.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTopC
        '
        Me.lblTopC.AutoSize = True
        Me.lblTopC.BackColor = System.Drawing.SystemColors.Control
        Me.lblTopC.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblTopC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTopC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTopC.Location = New System.Drawing.Point(0, 52)
        Me.lblTopC.Name = "lblTopC"
        Me.lblTopC.Size = New System.Drawing.Size(28, 14)
        Me.lblTopC.TabIndex = 10
        Me.lblTopC.Text = "100 "
        Me.lblTopC.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDateShown3
        '
        Me.lblDateShown3.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblDateShown3.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblDateShown3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateShown3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateShown3.Location = New System.Drawing.Point(148, 240)
        Me.lblDateShown3.Name = "lblDateShown3"
        Me.lblDateShown3.Size = New System.Drawing.Size(29, 17)
        Me.lblDateShown3.TabIndex = 9
        Me.lblDateShown3.Text = "-----"
        Me.lblDateShown3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDateShown2
        '
        Me.lblDateShown2.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblDateShown2.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblDateShown2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateShown2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateShown2.Location = New System.Drawing.Point(177, 240)
        Me.lblDateShown2.Name = "lblDateShown2"
        Me.lblDateShown2.Size = New System.Drawing.Size(120, 17)
        Me.lblDateShown2.TabIndex = 8
        Me.lblDateShown2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDateShown
        '
        Me.lblDateShown.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblDateShown.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblDateShown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateShown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateShown.Location = New System.Drawing.Point(28, 240)
        Me.lblDateShown.Name = "lblDateShown"
        Me.lblDateShown.Size = New System.Drawing.Size(120, 17)
        Me.lblDateShown.TabIndex = 7
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuScale})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(322, 24)
        Me.MenuStrip1.TabIndex = 25
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExpQuick, Me.mnuExpFile, Me.mnuExpPurge, Me.mnuClose})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuExpQuick
        '
        Me.mnuExpQuick.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuExpQuick.Name = "mnuExpQuick"
        Me.mnuExpQuick.Size = New System.Drawing.Size(164, 22)
        Me.mnuExpQuick.Text = "View file..."
        '
        'mnuExpFile
        '
        Me.mnuExpFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuExpFile.Name = "mnuExpFile"
        Me.mnuExpFile.Size = New System.Drawing.Size(164, 22)
        Me.mnuExpFile.Text = "Export to file..."
        '
        'mnuExpPurge
        '
        Me.mnuExpPurge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuExpPurge.Name = "mnuExpPurge"
        Me.mnuExpPurge.Size = New System.Drawing.Size(164, 22)
        Me.mnuExpPurge.Text = "Export and purge..."
        '
        'mnuClose
        '
        Me.mnuClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(164, 22)
        Me.mnuClose.Text = "Close window"
        '
        'mnuScale
        '
        Me.mnuScale.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuScale2h, Me.mnuScale6h, Me.mnuScale1d, Me.mnuScale7d, Me.mnuScale30d, Me.mnuScale60d, Me.mnuDiv, Me.mnuTemp0, Me.mnuTemp1, Me.mnuTemp2})
        Me.mnuScale.Name = "mnuScale"
        Me.mnuScale.Size = New System.Drawing.Size(46, 20)
        Me.mnuScale.Text = "Scale"
        '
        'mnuScale2h
        '
        Me.mnuScale2h.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuScale2h.Name = "mnuScale2h"
        Me.mnuScale2h.Size = New System.Drawing.Size(166, 22)
        Me.mnuScale2h.Text = "2 hours"
        '
        'mnuScale6h
        '
        Me.mnuScale6h.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuScale6h.Name = "mnuScale6h"
        Me.mnuScale6h.Size = New System.Drawing.Size(166, 22)
        Me.mnuScale6h.Text = "6 hours"
        '
        'mnuScale1d
        '
        Me.mnuScale1d.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuScale1d.Name = "mnuScale1d"
        Me.mnuScale1d.Size = New System.Drawing.Size(166, 22)
        Me.mnuScale1d.Text = "1 day"
        '
        'mnuScale7d
        '
        Me.mnuScale7d.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuScale7d.Name = "mnuScale7d"
        Me.mnuScale7d.Size = New System.Drawing.Size(166, 22)
        Me.mnuScale7d.Text = "7 days"
        '
        'mnuScale30d
        '
        Me.mnuScale30d.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuScale30d.Name = "mnuScale30d"
        Me.mnuScale30d.Size = New System.Drawing.Size(166, 22)
        Me.mnuScale30d.Text = "30 days"
        '
        'mnuScale60d
        '
        Me.mnuScale60d.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuScale60d.Name = "mnuScale60d"
        Me.mnuScale60d.Size = New System.Drawing.Size(166, 22)
        Me.mnuScale60d.Text = "60 days"
        '
        'mnuDiv
        '
        Me.mnuDiv.Name = "mnuDiv"
        Me.mnuDiv.Size = New System.Drawing.Size(163, 6)
        '
        'mnuTemp0
        '
        Me.mnuTemp0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuTemp0.Name = "mnuTemp0"
        Me.mnuTemp0.Size = New System.Drawing.Size(166, 22)
        Me.mnuTemp0.Text = "Auto Zoom Limits"
        '
        'mnuTemp1
        '
        Me.mnuTemp1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuTemp1.Name = "mnuTemp1"
        Me.mnuTemp1.Size = New System.Drawing.Size(166, 22)
        Me.mnuTemp1.Text = "Auto Zoom Full"
        '
        'mnuTemp2
        '
        Me.mnuTemp2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuTemp2.Name = "mnuTemp2"
        Me.mnuTemp2.Size = New System.Drawing.Size(166, 22)
        Me.mnuTemp2.Text = "Lock Vertical Scale"
        '
        'elock3_TGraph
        '
        Me.AutoRedraw = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(322, 345)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.cmdPrintScreen)
        Me.Controls.Add(Me.cmdViewExcel)
        Me.Controls.Add(Me.cmdViewTable)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmbVert)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdNextLots)
        Me.Controls.Add(Me.cmdPrev)
        Me.Controls.Add(Me.cmbHoriz)
        Me.Controls.Add(Me.cmdPrevLots)
        Me.Controls.Add(Me.pGraf)
        Me.Controls.Add(Me.cmbLockName)
        Me.Controls.Add(Me.lblUnitF)
        Me.Controls.Add(Me.lblUnitC)
        Me.Controls.Add(Me.lblBotF)
        Me.Controls.Add(Me.lblGridF_000)
        Me.Controls.Add(Me.lblTopF)
        Me.Controls.Add(Me.lblGridC_000)
        Me.Controls.Add(Me.lblBotC)
        Me.Controls.Add(Me.lblTopC)
        Me.Controls.Add(Me.lblDateShown3)
        Me.Controls.Add(Me.lblDateShown2)
        Me.Controls.Add(Me.lblDateShown)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, 12)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "elock3_TGraph"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Temperature Viewer"
        CType(Me.pGraf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pGraf.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdPrintScreen As VB6Library.VB6CommandButton
    Public WithEvents tmrHoverDelay As VB6Library.VB6Timer
    Public WithEvents tmrDelayUpdate As VB6Library.VB6Timer
    Public WithEvents cmdViewExcel As VB6Library.VB6CommandButton
    Public WithEvents CommonDialog1 As VBPowerPack.VB6CommonDialogPP
    Public WithEvents cmdViewTable As VB6Library.VB6CommandButton
    Public WithEvents cmdOK As VB6Library.VB6CommandButton
    Public WithEvents cmbVert As VB6Library.VB6ComboBox
    Public WithEvents cmdNext As VB6Library.VB6CommandButton
    Public WithEvents cmdNextLots As VB6Library.VB6CommandButton
    Public WithEvents cmdPrev As VB6Library.VB6CommandButton
    Public WithEvents cmbHoriz As VB6Library.VB6ComboBox
    Public WithEvents cmdPrevLots As VB6Library.VB6CommandButton
    Public WithEvents pGraf As VB6Library.VB6PictureBox
    Public WithEvents lblSelectMsg As VB6Library.VB6Label
    Public WithEvents lblNoData As VB6Library.VB6Label
    Public WithEvents cmbLockName As VB6Library.VB6ComboBox
    Public WithEvents lblUnitF As VB6Library.VB6Label
    Public WithEvents lblUnitC As VB6Library.VB6Label
    Public WithEvents lblBotF As VB6Library.VB6Label
    Public WithEvents lblGridF_000 As VB6Library.VB6Label
    Public WithEvents lblTopF As VB6Library.VB6Label
    Public WithEvents lblGridC_000 As VB6Library.VB6Label
    Public WithEvents lblBotC As VB6Library.VB6Label
    Public WithEvents lblTopC As VB6Library.VB6Label
    Public WithEvents lblDateShown3 As VB6Library.VB6Label
    Public WithEvents lblDateShown2 As VB6Library.VB6Label
    Public WithEvents lblDateShown As VB6Library.VB6Label
    Public WithEvents MenuStrip1 As VB6Library.VB6MainMenu
    Public WithEvents mnuFile As VB6Library.VB6Menu
    Public WithEvents mnuExpQuick As VB6Library.VB6Menu
    Public WithEvents mnuExpFile As VB6Library.VB6Menu
    Public WithEvents mnuExpPurge As VB6Library.VB6Menu
    Public WithEvents mnuClose As VB6Library.VB6Menu
    Public WithEvents mnuScale As VB6Library.VB6Menu
    Public WithEvents mnuScale2h As VB6Library.VB6Menu
    Public WithEvents mnuScale6h As VB6Library.VB6Menu
    Public WithEvents mnuScale1d As VB6Library.VB6Menu
    Public WithEvents mnuScale7d As VB6Library.VB6Menu
    Public WithEvents mnuScale30d As VB6Library.VB6Menu
    Public WithEvents mnuScale60d As VB6Library.VB6Menu
    Public WithEvents mnuDiv As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuTemp0 As VB6Library.VB6Menu
    Public WithEvents mnuTemp1 As VB6Library.VB6Menu
    Public WithEvents mnuTemp2 As VB6Library.VB6Menu
End Class
