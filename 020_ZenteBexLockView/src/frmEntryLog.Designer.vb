<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEntryLog
    Inherits DorteTia.VB6Library.VB6Form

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

    Public WithEvents chkInclArchivedUser As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdPrint As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents grdEntryLog As ZenteBex.MSHFlexGrid.VB6MSHFlexGrid
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEntryLog))
        Me.chkInclArchivedUser = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdPrint = New DorteTia.VB6Library.VB6CommandButton()
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.grdEntryLog = New ZenteBex.MSHFlexGrid.VB6MSHFlexGrid()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        CType(Me.grdEntryLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkInclArchivedUser
        '
        Me.chkInclArchivedUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkInclArchivedUser.BackColor = System.Drawing.SystemColors.Control
        Me.chkInclArchivedUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInclArchivedUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInclArchivedUser.Location = New System.Drawing.Point(716, 513)
        Me.chkInclArchivedUser.Name = "chkInclArchivedUser"
        Me.chkInclArchivedUser.Size = New System.Drawing.Size(111, 17)
        Me.chkInclArchivedUser.TabIndex = 10
        Me.chkInclArchivedUser.Text = "View Archived"
        Me.chkInclArchivedUser.UseVisualStyleBackColor = False
        Me.chkInclArchivedUser.Visible = False
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.Location = New System.Drawing.Point(130, 510)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Picture = CType(resources.GetObject("cmdSave.Picture"), System.Drawing.Image)
        Me.cmdSave.Size = New System.Drawing.Size(25, 22)
        Me.cmdSave.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdSave.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.cmdSave, "Save to File")
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(168, 510)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Picture = CType(resources.GetObject("cmdPrint.Picture"), System.Drawing.Image)
        Me.cmdPrint.Size = New System.Drawing.Size(25, 22)
        Me.cmdPrint.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdPrint.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.cmdPrint, "Print Current Screen")
        Me.cmdPrint.UseVisualStyleBackColor = False
        '
        'CommonDialog1
        '
        Me.CommonDialog1.CancelError = True
        Me.CommonDialog1.ColorDialog = Nothing
        Me.CommonDialog1.DefaultExt = "*.txt"
        Me.CommonDialog1.DialogTitle = "Save File As"
        Me.CommonDialog1.Filter = "Text (*.txt)|*.txt"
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
        'grdEntryLog
        '
        Me.grdEntryLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdEntryLog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdEntryLog.Location = New System.Drawing.Point(0, 0)
        Me.grdEntryLog.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.grdEntryLog.LookAndFeel.UseDefaultLookAndFeel = False
        Me.grdEntryLog.MainView = Me.GridView1
        Me.grdEntryLog.Name = "grdEntryLog"
        Me.grdEntryLog.Size = New System.Drawing.Size(832, 503)
        Me.grdEntryLog.TabIndex = 6
        Me.grdEntryLog.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.GridView1.GridControl = Me.grdEntryLog
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(8, 510)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(81, 22)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'frmEntryLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(833, 539)
        Me.Controls.Add(Me.chkInclArchivedUser)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.grdEntryLog)
        Me.Controls.Add(Me.cmdClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, -7)
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmEntryLog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lock Audit Trail"
        CType(Me.grdEntryLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
