Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScanParams
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScanParams))
        Me.txtAntPwr = New DevExpress.XtraEditors.TextEdit()
        Me.lblAntPwr = New DevExpress.XtraEditors.LabelControl()
        Me.btnRead = New DevExpress.XtraEditors.SimpleButton()
        Me.btnWriteScan = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnWrite = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlButtonsMoreWin = New System.Windows.Forms.Panel()
        Me.btnScanOnly = New DevExpress.XtraEditors.SimpleButton()
        Me.btnScanReport = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlButtonsManuf = New System.Windows.Forms.Panel()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.lblTagPop = New DevExpress.XtraEditors.LabelControl()
        Me.txtTagPop = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblRfMode = New DevExpress.XtraEditors.LabelControl()
        Me.cmbRfMode = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.txtScanAfterTag = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.txtScanMax = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.txtScanMin = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.txtTagReads = New DevExpress.XtraEditors.TextEdit()
        Me.lblExtras = New DevExpress.XtraEditors.LabelControl()
        Me.txtIpjKvpExtras = New DevExpress.XtraEditors.TextEdit()
        Me.cmbSession = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.cmbSearchMode = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.memoReport = New DevExpress.XtraEditors.MemoEdit()
        Me.cmbAntennas = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.tmrGetExclusiveMode = New System.Windows.Forms.Timer(Me.components)
        CType(Me.txtAntPwr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtonsMoreWin.SuspendLayout()
        Me.pnlButtonsManuf.SuspendLayout()
        CType(Me.txtTagPop.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbRfMode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScanAfterTag.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScanMax.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtScanMin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTagReads.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIpjKvpExtras.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSession.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSearchMode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.memoReport.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbAntennas.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtAntPwr
        '
        Me.txtAntPwr.EditValue = "31"
        Me.txtAntPwr.Location = New System.Drawing.Point(184, 38)
        Me.txtAntPwr.Name = "txtAntPwr"
        Me.txtAntPwr.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.txtAntPwr.Properties.Appearance.Options.UseTextOptions = True
        Me.txtAntPwr.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.txtAntPwr.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.txtAntPwr.Properties.Mask.EditMask = "f2"
        Me.txtAntPwr.Properties.Mask.IgnoreMaskBlank = False
        Me.txtAntPwr.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtAntPwr.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtAntPwr.Properties.MaxLength = 5
        Me.txtAntPwr.Properties.NullText = "0"
        Me.txtAntPwr.Size = New System.Drawing.Size(49, 20)
        Me.txtAntPwr.TabIndex = 0
        '
        'lblAntPwr
        '
        Me.lblAntPwr.Location = New System.Drawing.Point(22, 41)
        Me.lblAntPwr.Name = "lblAntPwr"
        Me.lblAntPwr.Size = New System.Drawing.Size(74, 13)
        Me.lblAntPwr.TabIndex = 99
        Me.lblAntPwr.Text = "Antenna Power"
        Me.lblAntPwr.ToolTip = "Transmit Power"
        '
        'btnRead
        '
        Me.btnRead.CausesValidation = False
        Me.btnRead.Location = New System.Drawing.Point(31, 22)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(87, 23)
        Me.btnRead.TabIndex = 3
        Me.btnRead.Text = "Read Params"
        Me.btnRead.ToolTip = "Download and display Lock's current settings"
        '
        'btnWriteScan
        '
        Me.btnWriteScan.Location = New System.Drawing.Point(158, 22)
        Me.btnWriteScan.Name = "btnWriteScan"
        Me.btnWriteScan.Size = New System.Drawing.Size(87, 23)
        Me.btnWriteScan.TabIndex = 2
        Me.btnWriteScan.Text = "Write and Scan"
        Me.btnWriteScan.ToolTip = "Upload displayed values, then Scan"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.CausesValidation = False
        Me.btnExit.Location = New System.Drawing.Point(419, 630)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 99
        Me.btnExit.Text = "Exit"
        '
        'btnWrite
        '
        Me.btnWrite.Location = New System.Drawing.Point(31, 62)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(87, 23)
        Me.btnWrite.TabIndex = 1
        Me.btnWrite.Text = "Write Params"
        Me.btnWrite.ToolTip = "Upload displayed settings to Lock"
        '
        'pnlButtonsMoreWin
        '
        Me.pnlButtonsMoreWin.Controls.Add(Me.btnScanOnly)
        Me.pnlButtonsMoreWin.Controls.Add(Me.btnScanReport)
        Me.pnlButtonsMoreWin.Controls.Add(Me.btnWriteScan)
        Me.pnlButtonsMoreWin.Controls.Add(Me.btnRead)
        Me.pnlButtonsMoreWin.Controls.Add(Me.btnWrite)
        Me.pnlButtonsMoreWin.Location = New System.Drawing.Point(54, 368)
        Me.pnlButtonsMoreWin.Name = "pnlButtonsMoreWin"
        Me.pnlButtonsMoreWin.Size = New System.Drawing.Size(399, 110)
        Me.pnlButtonsMoreWin.TabIndex = 99
        Me.pnlButtonsMoreWin.Visible = False
        '
        'btnScanOnly
        '
        Me.btnScanOnly.Location = New System.Drawing.Point(158, 62)
        Me.btnScanOnly.Name = "btnScanOnly"
        Me.btnScanOnly.Size = New System.Drawing.Size(87, 23)
        Me.btnScanOnly.TabIndex = 5
        Me.btnScanOnly.Text = "Scan"
        Me.btnScanOnly.ToolTip = "Scan using values stored in Lock"
        '
        'btnScanReport
        '
        Me.btnScanReport.Location = New System.Drawing.Point(282, 41)
        Me.btnScanReport.Name = "btnScanReport"
        Me.btnScanReport.Size = New System.Drawing.Size(114, 23)
        Me.btnScanReport.TabIndex = 4
        Me.btnScanReport.Text = "Show Scan Results"
        Me.btnScanReport.ToolTip = "Show Results of most recent Scan"
        '
        'pnlButtonsManuf
        '
        Me.pnlButtonsManuf.Controls.Add(Me.btnSave)
        Me.pnlButtonsManuf.Location = New System.Drawing.Point(131, 478)
        Me.pnlButtonsManuf.Name = "pnlButtonsManuf"
        Me.pnlButtonsManuf.Size = New System.Drawing.Size(175, 33)
        Me.pnlButtonsManuf.TabIndex = 99
        Me.pnlButtonsManuf.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(95, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        '
        'lblTagPop
        '
        Me.lblTagPop.Location = New System.Drawing.Point(22, 101)
        Me.lblTagPop.Name = "lblTagPop"
        Me.lblTagPop.Size = New System.Drawing.Size(71, 13)
        Me.lblTagPop.TabIndex = 99
        Me.lblTagPop.Text = "Tag Population"
        Me.lblTagPop.ToolTip = "Starting point for scan optimization"
        '
        'txtTagPop
        '
        Me.txtTagPop.EditValue = "300"
        Me.txtTagPop.Location = New System.Drawing.Point(184, 98)
        Me.txtTagPop.Name = "txtTagPop"
        Me.txtTagPop.Properties.Appearance.Options.UseTextOptions = True
        Me.txtTagPop.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.txtTagPop.Properties.Mask.EditMask = "n0"
        Me.txtTagPop.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtTagPop.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtTagPop.Properties.MaxLength = 3
        Me.txtTagPop.Size = New System.Drawing.Size(49, 20)
        Me.txtTagPop.TabIndex = 1
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(240, 101)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(74, 13)
        Me.LabelControl1.TabIndex = 99
        Me.LabelControl1.Text = "Tags (10 - 999)"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(240, 41)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(69, 13)
        Me.LabelControl2.TabIndex = 99
        Me.LabelControl2.Text = "dBm (0 - 31.5)"
        '
        'lblRfMode
        '
        Me.lblRfMode.Location = New System.Drawing.Point(22, 252)
        Me.lblRfMode.Name = "lblRfMode"
        Me.lblRfMode.Size = New System.Drawing.Size(42, 13)
        Me.lblRfMode.TabIndex = 99
        Me.lblRfMode.Text = "RF Mode"
        Me.lblRfMode.ToolTip = "A<->B Target Settings"
        '
        'cmbRfMode
        '
        Me.cmbRfMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRfMode.Location = New System.Drawing.Point(92, 249)
        Me.cmbRfMode.Name = "cmbRfMode"
        Me.cmbRfMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbRfMode.Size = New System.Drawing.Size(390, 20)
        Me.cmbRfMode.TabIndex = 6
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(240, 221)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(182, 13)
        Me.LabelControl3.TabIndex = 99
        Me.LabelControl3.Text = "seconds (1 - 255, not to exceed MAX)"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(22, 221)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(153, 13)
        Me.LabelControl4.TabIndex = 99
        Me.LabelControl4.Text = "Scan Time Added after new Tag"
        Me.LabelControl4.ToolTip = "Scanning will continue for at least this long after a new Tag is discovered"
        '
        'txtScanAfterTag
        '
        Me.txtScanAfterTag.EditValue = "3"
        Me.txtScanAfterTag.Location = New System.Drawing.Point(184, 218)
        Me.txtScanAfterTag.Name = "txtScanAfterTag"
        Me.txtScanAfterTag.Properties.Appearance.Options.UseTextOptions = True
        Me.txtScanAfterTag.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.txtScanAfterTag.Properties.Mask.EditMask = "n0"
        Me.txtScanAfterTag.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtScanAfterTag.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtScanAfterTag.Properties.MaxLength = 3
        Me.txtScanAfterTag.Size = New System.Drawing.Size(49, 20)
        Me.txtScanAfterTag.TabIndex = 5
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(240, 161)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(84, 13)
        Me.LabelControl5.TabIndex = 99
        Me.LabelControl5.Text = "seconds (5 - 255)"
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(22, 161)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(72, 13)
        Me.LabelControl6.TabIndex = 99
        Me.LabelControl6.Text = "Scan Time MAX"
        Me.LabelControl6.ToolTip = "Time for Scan will not exceed this value"
        '
        'txtScanMax
        '
        Me.txtScanMax.EditValue = "60"
        Me.txtScanMax.Location = New System.Drawing.Point(184, 158)
        Me.txtScanMax.Name = "txtScanMax"
        Me.txtScanMax.Properties.Appearance.Options.UseTextOptions = True
        Me.txtScanMax.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.txtScanMax.Properties.Mask.EditMask = "n0"
        Me.txtScanMax.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtScanMax.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtScanMax.Properties.MaxLength = 3
        Me.txtScanMax.Size = New System.Drawing.Size(49, 20)
        Me.txtScanMax.TabIndex = 3
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(240, 191)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(182, 13)
        Me.LabelControl7.TabIndex = 25
        Me.LabelControl7.Text = "seconds (5 - 255, not to exceed MAX)"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(22, 191)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(70, 13)
        Me.LabelControl8.TabIndex = 24
        Me.LabelControl8.Text = "Scan Time MIN"
        Me.LabelControl8.ToolTip = "Time for Scan will never be less than this value"
        '
        'txtScanMin
        '
        Me.txtScanMin.EditValue = "5"
        Me.txtScanMin.Location = New System.Drawing.Point(184, 188)
        Me.txtScanMin.Name = "txtScanMin"
        Me.txtScanMin.Properties.Appearance.Options.UseTextOptions = True
        Me.txtScanMin.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.txtScanMin.Properties.Mask.EditMask = "n0"
        Me.txtScanMin.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtScanMin.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtScanMin.Properties.MaxLength = 3
        Me.txtScanMin.Size = New System.Drawing.Size(49, 20)
        Me.txtScanMin.TabIndex = 4
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(240, 131)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(101, 13)
        Me.LabelControl9.TabIndex = 28
        Me.LabelControl9.Text = "Repeat Reads (0 - 9)"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(22, 131)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(108, 13)
        Me.LabelControl10.TabIndex = 27
        Me.LabelControl10.Text = "Tag Data Confirmation"
        Me.LabelControl10.ToolTip = "Number of duplicate data reads before a Tag is considered Confirmed"
        '
        'txtTagReads
        '
        Me.txtTagReads.EditValue = "3"
        Me.txtTagReads.Location = New System.Drawing.Point(184, 128)
        Me.txtTagReads.Name = "txtTagReads"
        Me.txtTagReads.Properties.Appearance.Options.UseTextOptions = True
        Me.txtTagReads.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.txtTagReads.Properties.Mask.EditMask = "n0"
        Me.txtTagReads.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtTagReads.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.txtTagReads.Properties.MaxLength = 1
        Me.txtTagReads.Size = New System.Drawing.Size(49, 20)
        Me.txtTagReads.TabIndex = 2
        '
        'lblExtras
        '
        Me.lblExtras.Location = New System.Drawing.Point(22, 344)
        Me.lblExtras.Name = "lblExtras"
        Me.lblExtras.Size = New System.Drawing.Size(31, 13)
        Me.lblExtras.TabIndex = 30
        Me.lblExtras.Text = "Extras"
        '
        'txtIpjKvpExtras
        '
        Me.txtIpjKvpExtras.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIpjKvpExtras.EditValue = ""
        Me.txtIpjKvpExtras.Location = New System.Drawing.Point(92, 341)
        Me.txtIpjKvpExtras.Name = "txtIpjKvpExtras"
        Me.txtIpjKvpExtras.Size = New System.Drawing.Size(390, 20)
        Me.txtIpjKvpExtras.TabIndex = 9
        Me.txtIpjKvpExtras.ToolTip = "These are params sent to Impinj, but not currently adjustable"
        Me.txtIpjKvpExtras.ToolTipAnchor = DevExpress.Utils.ToolTipAnchor.[Object]
        '
        'cmbSession
        '
        Me.cmbSession.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSession.Location = New System.Drawing.Point(92, 280)
        Me.cmbSession.Name = "cmbSession"
        Me.cmbSession.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSession.Size = New System.Drawing.Size(390, 20)
        Me.cmbSession.TabIndex = 7
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(22, 283)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(36, 13)
        Me.LabelControl12.TabIndex = 31
        Me.LabelControl12.Text = "Session"
        Me.LabelControl12.ToolTip = "State Persistance; "
        '
        'cmbSearchMode
        '
        Me.cmbSearchMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSearchMode.Location = New System.Drawing.Point(92, 311)
        Me.cmbSearchMode.Name = "cmbSearchMode"
        Me.cmbSearchMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSearchMode.Size = New System.Drawing.Size(390, 20)
        Me.cmbSearchMode.TabIndex = 8
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(22, 314)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl13.TabIndex = 33
        Me.LabelControl13.Text = "Search Mode"
        Me.LabelControl13.ToolTip = "Sensitivity, Noise Immunity and Frequency Handling"
        '
        'memoReport
        '
        Me.memoReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.memoReport.Location = New System.Drawing.Point(54, 486)
        Me.memoReport.Name = "memoReport"
        Me.memoReport.Properties.ReadOnly = True
        Me.memoReport.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.memoReport.Size = New System.Drawing.Size(396, 136)
        Me.memoReport.TabIndex = 100
        Me.memoReport.Visible = False
        '
        'cmbAntennas
        '
        Me.cmbAntennas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAntennas.Location = New System.Drawing.Point(184, 68)
        Me.cmbAntennas.Name = "cmbAntennas"
        Me.cmbAntennas.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbAntennas.Size = New System.Drawing.Size(131, 20)
        Me.cmbAntennas.TabIndex = 101
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(22, 71)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(46, 13)
        Me.LabelControl14.TabIndex = 102
        Me.LabelControl14.Text = "Antennas"
        Me.LabelControl14.ToolTip = "A<->B Target Settings"
        '
        'tmrGetExclusiveMode
        '
        Me.tmrGetExclusiveMode.Interval = 1
        '
        'frmScanParams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 665)
        Me.Controls.Add(Me.cmbAntennas)
        Me.Controls.Add(Me.LabelControl14)
        Me.Controls.Add(Me.memoReport)
        Me.Controls.Add(Me.cmbSearchMode)
        Me.Controls.Add(Me.LabelControl13)
        Me.Controls.Add(Me.cmbSession)
        Me.Controls.Add(Me.LabelControl12)
        Me.Controls.Add(Me.lblExtras)
        Me.Controls.Add(Me.txtIpjKvpExtras)
        Me.Controls.Add(Me.LabelControl9)
        Me.Controls.Add(Me.LabelControl10)
        Me.Controls.Add(Me.txtTagReads)
        Me.Controls.Add(Me.LabelControl7)
        Me.Controls.Add(Me.LabelControl8)
        Me.Controls.Add(Me.txtScanMin)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.txtScanMax)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.txtScanAfterTag)
        Me.Controls.Add(Me.cmbRfMode)
        Me.Controls.Add(Me.lblRfMode)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.lblTagPop)
        Me.Controls.Add(Me.txtTagPop)
        Me.Controls.Add(Me.pnlButtonsManuf)
        Me.Controls.Add(Me.pnlButtonsMoreWin)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lblAntPwr)
        Me.Controls.Add(Me.txtAntPwr)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(522, 515)
        Me.Name = "frmScanParams"
        Me.Text = "Impinj Scan Params"
        CType(Me.txtAntPwr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtonsMoreWin.ResumeLayout(False)
        Me.pnlButtonsManuf.ResumeLayout(False)
        CType(Me.txtTagPop.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbRfMode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScanAfterTag.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScanMax.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtScanMin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTagReads.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIpjKvpExtras.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSession.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSearchMode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.memoReport.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbAntennas.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtAntPwr As TextEdit
    Friend WithEvents lblAntPwr As LabelControl
    Friend WithEvents btnRead As SimpleButton
    Friend WithEvents btnWriteScan As SimpleButton
    Friend WithEvents btnExit As SimpleButton
    Friend WithEvents btnWrite As SimpleButton
    Friend WithEvents pnlButtonsMoreWin As System.Windows.Forms.Panel
    Friend WithEvents pnlButtonsManuf As System.Windows.Forms.Panel
    Friend WithEvents btnSave As SimpleButton
    Friend WithEvents lblTagPop As LabelControl
    Friend WithEvents txtTagPop As TextEdit
    Friend WithEvents LabelControl1 As LabelControl
    Friend WithEvents LabelControl2 As LabelControl
    Friend WithEvents lblRfMode As LabelControl
    Friend WithEvents cmbRfMode As ComboBoxEdit
    Friend WithEvents LabelControl3 As LabelControl
    Friend WithEvents LabelControl4 As LabelControl
    Friend WithEvents txtScanAfterTag As TextEdit
    Friend WithEvents LabelControl5 As LabelControl
    Friend WithEvents LabelControl6 As LabelControl
    Friend WithEvents txtScanMax As TextEdit
    Friend WithEvents LabelControl7 As LabelControl
    Friend WithEvents LabelControl8 As LabelControl
    Friend WithEvents txtScanMin As TextEdit
    Friend WithEvents LabelControl9 As LabelControl
    Friend WithEvents LabelControl10 As LabelControl
    Friend WithEvents txtTagReads As TextEdit
    Friend WithEvents lblExtras As LabelControl
    Friend WithEvents txtIpjKvpExtras As TextEdit
    Friend WithEvents cmbSession As ComboBoxEdit
    Friend WithEvents LabelControl12 As LabelControl
    Friend WithEvents cmbSearchMode As ComboBoxEdit
    Friend WithEvents LabelControl13 As LabelControl
    Friend WithEvents btnScanReport As SimpleButton
    Friend WithEvents memoReport As MemoEdit
    Friend WithEvents cmbAntennas As ComboBoxEdit
    Friend WithEvents LabelControl14 As LabelControl
    Friend WithEvents btnScanOnly As SimpleButton
    Friend WithEvents tmrGetExclusiveMode As System.Windows.Forms.Timer
End Class
