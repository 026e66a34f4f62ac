<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpgradeWiz
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
                If db4 IsNot Nothing Then db4.Dispose()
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
        Me.fraDBs = New System.Windows.Forms.GroupBox()
        Me.btnDbNext = New DevExpress.XtraEditors.SimpleButton()
        Me.cmbLV4DSNs = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblLV5DSN = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.lblDbMsg = New DevExpress.XtraEditors.LabelControl()
        Me.fraImportLocks = New System.Windows.Forms.GroupBox()
        Me.btnDbRollback = New DevExpress.XtraEditors.SimpleButton()
        Me.btnLockImportNext = New DevExpress.XtraEditors.SimpleButton()
        Me.chkNoLogs = New DevExpress.XtraEditors.CheckEdit()
        Me.lblLockImport = New DevExpress.XtraEditors.LabelControl()
        Me.progBar = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblProgBar = New DevExpress.XtraEditors.LabelControl()
        Me.fraImportGroup = New System.Windows.Forms.GroupBox()
        Me.btnImportGroup = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAuditRollback = New DevExpress.XtraEditors.SimpleButton()
        Me.btnLockRollback = New DevExpress.XtraEditors.SimpleButton()
        Me.fraImportRemaining = New System.Windows.Forms.GroupBox()
        Me.btnGroupRollback = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemaining = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemainingRollback = New DevExpress.XtraEditors.SimpleButton()
        Me.lblNoLogs = New DevExpress.XtraEditors.LabelControl()
        Me.fraAuditImport = New System.Windows.Forms.GroupBox()
        Me.btnImportAudit = New DevExpress.XtraEditors.SimpleButton()
        Me.fraAdvanced = New System.Windows.Forms.GroupBox()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.txtBulkTimeout = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.txtBatchSize = New DevExpress.XtraEditors.TextEdit()
        Me.fraDBs.SuspendLayout()
        CType(Me.cmbLV4DSNs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraImportLocks.SuspendLayout()
        CType(Me.chkNoLogs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.progBar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraImportGroup.SuspendLayout()
        Me.fraImportRemaining.SuspendLayout()
        Me.fraAuditImport.SuspendLayout()
        Me.fraAdvanced.SuspendLayout()
        CType(Me.txtBulkTimeout.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBatchSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraDBs
        '
        Me.fraDBs.Controls.Add(Me.btnDbNext)
        Me.fraDBs.Controls.Add(Me.cmbLV4DSNs)
        Me.fraDBs.Controls.Add(Me.LabelControl2)
        Me.fraDBs.Controls.Add(Me.lblLV5DSN)
        Me.fraDBs.Controls.Add(Me.LabelControl1)
        Me.fraDBs.Location = New System.Drawing.Point(28, 23)
        Me.fraDBs.Name = "fraDBs"
        Me.fraDBs.Size = New System.Drawing.Size(400, 104)
        Me.fraDBs.TabIndex = 0
        Me.fraDBs.TabStop = False
        Me.fraDBs.Text = "Database Selections"
        '
        'btnDbNext
        '
        Me.btnDbNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDbNext.Location = New System.Drawing.Point(44, 69)
        Me.btnDbNext.Name = "btnDbNext"
        Me.btnDbNext.Size = New System.Drawing.Size(60, 25)
        Me.btnDbNext.TabIndex = 5
        Me.btnDbNext.Text = "Continue"
        '
        'cmbLV4DSNs
        '
        Me.cmbLV4DSNs.Location = New System.Drawing.Point(162, 16)
        Me.cmbLV4DSNs.Name = "cmbLV4DSNs"
        Me.cmbLV4DSNs.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbLV4DSNs.Size = New System.Drawing.Size(211, 20)
        Me.cmbLV4DSNs.TabIndex = 3
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(25, 19)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(127, 13)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "SOURCE: Lockview 4 DSN:"
        '
        'lblLV5DSN
        '
        Me.lblLV5DSN.Location = New System.Drawing.Point(162, 44)
        Me.lblLV5DSN.Name = "lblLV5DSN"
        Me.lblLV5DSN.Size = New System.Drawing.Size(37, 13)
        Me.lblLV5DSN.TabIndex = 1
        Me.lblLV5DSN.Text = "LV5DSN"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(25, 44)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(125, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "TARGET: Lockview 5 DSN:"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(513, 540)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(63, 18)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'lblDbMsg
        '
        Me.lblDbMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDbMsg.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblDbMsg.Location = New System.Drawing.Point(104, 508)
        Me.lblDbMsg.Name = "lblDbMsg"
        Me.lblDbMsg.Size = New System.Drawing.Size(38, 13)
        Me.lblDbMsg.TabIndex = 4
        Me.lblDbMsg.Text = "DbMsg"
        '
        'fraImportLocks
        '
        Me.fraImportLocks.Controls.Add(Me.btnDbRollback)
        Me.fraImportLocks.Controls.Add(Me.btnLockImportNext)
        Me.fraImportLocks.Enabled = False
        Me.fraImportLocks.Location = New System.Drawing.Point(26, 138)
        Me.fraImportLocks.Name = "fraImportLocks"
        Me.fraImportLocks.Size = New System.Drawing.Size(401, 65)
        Me.fraImportLocks.TabIndex = 2
        Me.fraImportLocks.TabStop = False
        Me.fraImportLocks.Text = "Import Locks, Users, AccessRights"
        '
        'btnDbRollback
        '
        Me.btnDbRollback.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDbRollback.Location = New System.Drawing.Point(335, 33)
        Me.btnDbRollback.Name = "btnDbRollback"
        Me.btnDbRollback.Size = New System.Drawing.Size(60, 25)
        Me.btnDbRollback.TabIndex = 10
        Me.btnDbRollback.Text = "Return"
        '
        'btnLockImportNext
        '
        Me.btnLockImportNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLockImportNext.Location = New System.Drawing.Point(46, 33)
        Me.btnLockImportNext.Name = "btnLockImportNext"
        Me.btnLockImportNext.Size = New System.Drawing.Size(60, 25)
        Me.btnLockImportNext.TabIndex = 6
        Me.btnLockImportNext.Text = "Go"
        '
        'chkNoLogs
        '
        Me.chkNoLogs.EditValue = True
        Me.chkNoLogs.Location = New System.Drawing.Point(46, 26)
        Me.chkNoLogs.Name = "chkNoLogs"
        Me.chkNoLogs.Properties.Caption = "Do not transfer Audit Trails into new system (recommended)"
        Me.chkNoLogs.Size = New System.Drawing.Size(324, 19)
        Me.chkNoLogs.TabIndex = 7
        '
        'lblLockImport
        '
        Me.lblLockImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLockImport.Location = New System.Drawing.Point(134, 97)
        Me.lblLockImport.Name = "lblLockImport"
        Me.lblLockImport.Size = New System.Drawing.Size(146, 13)
        Me.lblLockImport.TabIndex = 7
        Me.lblLockImport.Text = "(This could take a long time...)"
        Me.lblLockImport.Visible = False
        '
        'progBar
        '
        Me.progBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progBar.Location = New System.Drawing.Point(84, 538)
        Me.progBar.Name = "progBar"
        Me.progBar.Size = New System.Drawing.Size(389, 20)
        Me.progBar.TabIndex = 5
        Me.progBar.Visible = False
        '
        'lblProgBar
        '
        Me.lblProgBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgBar.Location = New System.Drawing.Point(28, 542)
        Me.lblProgBar.Name = "lblProgBar"
        Me.lblProgBar.Size = New System.Drawing.Size(46, 13)
        Me.lblProgBar.TabIndex = 6
        Me.lblProgBar.Text = "Progress:"
        Me.lblProgBar.Visible = False
        '
        'fraImportGroup
        '
        Me.fraImportGroup.Controls.Add(Me.btnImportGroup)
        Me.fraImportGroup.Controls.Add(Me.btnAuditRollback)
        Me.fraImportGroup.Location = New System.Drawing.Point(26, 349)
        Me.fraImportGroup.Name = "fraImportGroup"
        Me.fraImportGroup.Size = New System.Drawing.Size(401, 66)
        Me.fraImportGroup.TabIndex = 7
        Me.fraImportGroup.TabStop = False
        Me.fraImportGroup.Text = "Import Groups, Day-Time Restrictions"
        '
        'btnImportGroup
        '
        Me.btnImportGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportGroup.Location = New System.Drawing.Point(46, 33)
        Me.btnImportGroup.Name = "btnImportGroup"
        Me.btnImportGroup.Size = New System.Drawing.Size(60, 25)
        Me.btnImportGroup.TabIndex = 7
        Me.btnImportGroup.Text = "Go"
        '
        'btnAuditRollback
        '
        Me.btnAuditRollback.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAuditRollback.Location = New System.Drawing.Point(335, 33)
        Me.btnAuditRollback.Name = "btnAuditRollback"
        Me.btnAuditRollback.Size = New System.Drawing.Size(60, 25)
        Me.btnAuditRollback.TabIndex = 9
        Me.btnAuditRollback.Text = "Rollback"
        '
        'btnLockRollback
        '
        Me.btnLockRollback.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLockRollback.Location = New System.Drawing.Point(335, 91)
        Me.btnLockRollback.Name = "btnLockRollback"
        Me.btnLockRollback.Size = New System.Drawing.Size(60, 25)
        Me.btnLockRollback.TabIndex = 9
        Me.btnLockRollback.Text = "Rollback"
        '
        'fraImportRemaining
        '
        Me.fraImportRemaining.Controls.Add(Me.btnGroupRollback)
        Me.fraImportRemaining.Controls.Add(Me.btnRemaining)
        Me.fraImportRemaining.Location = New System.Drawing.Point(27, 426)
        Me.fraImportRemaining.Name = "fraImportRemaining"
        Me.fraImportRemaining.Size = New System.Drawing.Size(401, 66)
        Me.fraImportRemaining.TabIndex = 8
        Me.fraImportRemaining.TabStop = False
        Me.fraImportRemaining.Text = "Import Remaining"
        '
        'btnGroupRollback
        '
        Me.btnGroupRollback.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGroupRollback.Location = New System.Drawing.Point(335, 33)
        Me.btnGroupRollback.Name = "btnGroupRollback"
        Me.btnGroupRollback.Size = New System.Drawing.Size(60, 25)
        Me.btnGroupRollback.TabIndex = 10
        Me.btnGroupRollback.Text = "Rollback"
        '
        'btnRemaining
        '
        Me.btnRemaining.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemaining.Location = New System.Drawing.Point(46, 33)
        Me.btnRemaining.Name = "btnRemaining"
        Me.btnRemaining.Size = New System.Drawing.Size(60, 25)
        Me.btnRemaining.TabIndex = 7
        Me.btnRemaining.Text = "Go"
        '
        'btnRemainingRollback
        '
        Me.btnRemainingRollback.Enabled = False
        Me.btnRemainingRollback.Location = New System.Drawing.Point(446, 459)
        Me.btnRemainingRollback.Name = "btnRemainingRollback"
        Me.btnRemainingRollback.Size = New System.Drawing.Size(60, 25)
        Me.btnRemainingRollback.TabIndex = 11
        Me.btnRemainingRollback.Text = "Rollback"
        '
        'lblNoLogs
        '
        Me.lblNoLogs.Location = New System.Drawing.Point(26, 54)
        Me.lblNoLogs.Name = "lblNoLogs"
        Me.lblNoLogs.Size = New System.Drawing.Size(291, 13)
        Me.lblNoLogs.TabIndex = 8
        Me.lblNoLogs.Text = "FYI: Old Audit Trail logs remain accessible through Lockview4"
        '
        'fraAuditImport
        '
        Me.fraAuditImport.Controls.Add(Me.btnLockRollback)
        Me.fraAuditImport.Controls.Add(Me.lblLockImport)
        Me.fraAuditImport.Controls.Add(Me.lblNoLogs)
        Me.fraAuditImport.Controls.Add(Me.chkNoLogs)
        Me.fraAuditImport.Controls.Add(Me.btnImportAudit)
        Me.fraAuditImport.Location = New System.Drawing.Point(26, 214)
        Me.fraAuditImport.Name = "fraAuditImport"
        Me.fraAuditImport.Size = New System.Drawing.Size(401, 124)
        Me.fraAuditImport.TabIndex = 12
        Me.fraAuditImport.TabStop = False
        Me.fraAuditImport.Text = "Import Audit Trails"
        '
        'btnImportAudit
        '
        Me.btnImportAudit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportAudit.Location = New System.Drawing.Point(46, 91)
        Me.btnImportAudit.Name = "btnImportAudit"
        Me.btnImportAudit.Size = New System.Drawing.Size(60, 25)
        Me.btnImportAudit.TabIndex = 7
        Me.btnImportAudit.Text = "Go"
        '
        'fraAdvanced
        '
        Me.fraAdvanced.Controls.Add(Me.LabelControl4)
        Me.fraAdvanced.Controls.Add(Me.txtBulkTimeout)
        Me.fraAdvanced.Controls.Add(Me.LabelControl3)
        Me.fraAdvanced.Controls.Add(Me.txtBatchSize)
        Me.fraAdvanced.Location = New System.Drawing.Point(434, 23)
        Me.fraAdvanced.Name = "fraAdvanced"
        Me.fraAdvanced.Size = New System.Drawing.Size(160, 103)
        Me.fraAdvanced.TabIndex = 13
        Me.fraAdvanced.TabStop = False
        Me.fraAdvanced.Text = "Advanced"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(7, 49)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl4.TabIndex = 3
        Me.LabelControl4.Text = "Cmd Timeout"
        '
        'txtBulkTimeout
        '
        Me.txtBulkTimeout.Location = New System.Drawing.Point(84, 46)
        Me.txtBulkTimeout.Name = "txtBulkTimeout"
        Me.txtBulkTimeout.Size = New System.Drawing.Size(62, 20)
        Me.txtBulkTimeout.TabIndex = 2
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(6, 23)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(49, 13)
        Me.LabelControl3.TabIndex = 1
        Me.LabelControl3.Text = "Batch Size"
        '
        'txtBatchSize
        '
        Me.txtBatchSize.Location = New System.Drawing.Point(83, 20)
        Me.txtBatchSize.Name = "txtBatchSize"
        Me.txtBatchSize.Size = New System.Drawing.Size(62, 20)
        Me.txtBatchSize.TabIndex = 0
        '
        'frmUpgradeWiz
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(602, 573)
        Me.Controls.Add(Me.fraAdvanced)
        Me.Controls.Add(Me.fraAuditImport)
        Me.Controls.Add(Me.btnRemainingRollback)
        Me.Controls.Add(Me.fraImportRemaining)
        Me.Controls.Add(Me.fraImportGroup)
        Me.Controls.Add(Me.lblProgBar)
        Me.Controls.Add(Me.progBar)
        Me.Controls.Add(Me.fraImportLocks)
        Me.Controls.Add(Me.lblDbMsg)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.fraDBs)
        Me.Name = "frmUpgradeWiz"
        Me.Text = "Upgrade Wizard"
        Me.fraDBs.ResumeLayout(False)
        Me.fraDBs.PerformLayout()
        CType(Me.cmbLV4DSNs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraImportLocks.ResumeLayout(False)
        CType(Me.chkNoLogs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.progBar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraImportGroup.ResumeLayout(False)
        Me.fraImportRemaining.ResumeLayout(False)
        Me.fraAuditImport.ResumeLayout(False)
        Me.fraAuditImport.PerformLayout()
        Me.fraAdvanced.ResumeLayout(False)
        Me.fraAdvanced.PerformLayout()
        CType(Me.txtBulkTimeout.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBatchSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fraDBs As System.Windows.Forms.GroupBox
    Friend WithEvents cmbLV4DSNs As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblLV5DSN As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblDbMsg As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnDbNext As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents fraImportLocks As System.Windows.Forms.GroupBox
    Friend WithEvents lblLockImport As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnLockImportNext As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents progBar As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblProgBar As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkNoLogs As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents fraImportGroup As System.Windows.Forms.GroupBox
    Friend WithEvents btnImportGroup As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents fraImportRemaining As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemaining As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnLockRollback As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnGroupRollback As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemainingRollback As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblNoLogs As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnDbRollback As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents fraAuditImport As System.Windows.Forms.GroupBox
    Friend WithEvents btnAuditRollback As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnImportAudit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents fraAdvanced As System.Windows.Forms.GroupBox
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtBatchSize As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtBulkTimeout As DevExpress.XtraEditors.TextEdit
End Class
