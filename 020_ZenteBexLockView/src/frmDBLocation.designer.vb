<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBLocation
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

    Public WithEvents cmdBrowse As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdRefresh As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmbDSNs As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBLocation))
        Me.cmdBrowse = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdRefresh = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbDSNs = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(380, 8)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(79, 31)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "Create/Edit DSN"
        Me.ToolTip1.SetToolTip(Me.cmdBrowse, "Open the ODBC Data Source Administrator...")
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'cmdRefresh
        '
        Me.cmdRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefresh.Location = New System.Drawing.Point(8, 48)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(138, 19)
        Me.cmdRefresh.TabIndex = 4
        Me.cmdRefresh.Text = "Refresh DSN List"
        Me.cmdRefresh.UseVisualStyleBackColor = False
        '
        'cmbDSNs
        '
        Me.cmbDSNs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDSNs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDSNs.Location = New System.Drawing.Point(8, 16)
        Me.cmbDSNs.Name = "cmbDSNs"
        Me.cmbDSNs.Size = New System.Drawing.Size(365, 21)
        Me.cmbDSNs.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbDSNs.TabIndex = 3
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(194, 48)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(300, 48)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'CommonDialog1
        '
        Me.CommonDialog1.CancelError = True
        Me.CommonDialog1.ColorDialog = Nothing
        Me.CommonDialog1.DialogTitle = "Database File Location"
        Me.CommonDialog1.FileName = "lockview.mdb"
        Me.CommonDialog1.Filter = "Microsoft Access Database (*.mdb)|*.mdb"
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
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(237, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Existing ODBC Data Source Names (DSN)"
        '
        'frmDBLocation
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(466, 79)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.cmbDSNs)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, -3)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmDBLocation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select or Create a new LockView ODBC Entry"
        Me.ResumeLayout(False)

    End Sub

End Class
