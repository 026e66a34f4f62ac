<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmARReport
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
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents cmdCSVReport As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraARR As DorteTia.VB6Library.VB6Frame
    Public WithEvents optU As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optLL As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents cmdClearAll As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSelectAll As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents tvARReport As DorteTia.VB6Library.VB6TreeView
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdTextReport As DorteTia.VB6Library.VB6CommandButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmARReport))
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.cmdCSVReport = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraARR = New DorteTia.VB6Library.VB6Frame()
        Me.optU = New DorteTia.VB6Library.VB6OptionButton()
        Me.optLL = New DorteTia.VB6Library.VB6OptionButton()
        Me.cmdClearAll = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSelectAll = New DorteTia.VB6Library.VB6CommandButton()
        Me.tvARReport = New DorteTia.VB6Library.VB6TreeView()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdTextReport = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraARR.SuspendLayout()
        Me.SuspendLayout()
        '
        'CommonDialog1
        '
        Me.CommonDialog1.ColorDialog = CType(Nothing, System.Windows.Forms.ColorDialog)
        Me.CommonDialog1.FontDialog = CType(Nothing, System.Windows.Forms.FontDialog)
        Me.CommonDialog1.FontSize = 8.0!
        Me.CommonDialog1.Min = CType(0, Short)
        Me.CommonDialog1.Name = "CommonDialog1"
        Me.CommonDialog1.Name6 = "CommonDialog1"
        Me.CommonDialog1.OpenFileDialog = CType(Nothing, System.Windows.Forms.OpenFileDialog)
        Me.CommonDialog1.ParentForm = Me
        Me.CommonDialog1.PrintDialog = CType(Nothing, System.Windows.Forms.PrintDialog)
        Me.CommonDialog1.SaveFileDialog = CType(Nothing, System.Windows.Forms.SaveFileDialog)
        '
        'cmdCSVReport
        '
        Me.cmdCSVReport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCSVReport.Enabled = False
        Me.cmdCSVReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCSVReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCSVReport.Location = New System.Drawing.Point(78, 370)
        Me.cmdCSVReport.Name = "cmdCSVReport"
        Me.cmdCSVReport.Size = New System.Drawing.Size(81, 25)
        Me.cmdCSVReport.TabIndex = 8
        Me.cmdCSVReport.Text = "CSV Report"
        Me.cmdCSVReport.UseVisualStyleBackColor = False
        '
        'fraARR
        '
        Me.fraARR.BackColor = System.Drawing.SystemColors.Control
        Me.fraARR.Controls.Add(Me.optU)
        Me.fraARR.Controls.Add(Me.optLL)
        Me.fraARR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraARR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraARR.Location = New System.Drawing.Point(12, 18)
        Me.fraARR.Name = "fraARR"
        Me.fraARR.Size = New System.Drawing.Size(141, 79)
        Me.fraARR.TabIndex = 5
        Me.fraARR.TabStop = False
        Me.fraARR.Text = "Report Subject:"
        '
        'optU
        '
        Me.optU.BackColor = System.Drawing.SystemColors.Control
        Me.optU.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optU.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optU.Location = New System.Drawing.Point(16, 50)
        Me.optU.Name = "optU"
        Me.optU.Size = New System.Drawing.Size(105, 19)
        Me.optU.TabIndex = 7
        Me.optU.TabStop = True
        Me.optU.Text = "Users"
        Me.optU.UseVisualStyleBackColor = False
        '
        'optLL
        '
        Me.optLL.BackColor = System.Drawing.SystemColors.Control
        Me.optLL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLL.Location = New System.Drawing.Point(16, 22)
        Me.optLL.Name = "optLL"
        Me.optLL.Size = New System.Drawing.Size(105, 19)
        Me.optLL.TabIndex = 6
        Me.optLL.TabStop = True
        Me.optLL.Text = "Locks/Latches"
        Me.optLL.UseVisualStyleBackColor = False
        '
        'cmdClearAll
        '
        Me.cmdClearAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearAll.Enabled = False
        Me.cmdClearAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearAll.Location = New System.Drawing.Point(54, 220)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.Size = New System.Drawing.Size(69, 33)
        Me.cmdClearAll.TabIndex = 4
        Me.cmdClearAll.Text = "Clear All"
        Me.cmdClearAll.UseVisualStyleBackColor = False
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectAll.Enabled = False
        Me.cmdSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectAll.Location = New System.Drawing.Point(54, 160)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(69, 33)
        Me.cmdSelectAll.TabIndex = 3
        Me.cmdSelectAll.Text = "Select All"
        Me.cmdSelectAll.UseVisualStyleBackColor = False
        '
        'tvARReport
        '
        Me.tvARReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvARReport.Indent = 38
        Me.tvARReport.LabelEdit = DorteTia.VB6Library.MSComctlLib.LabelEditConstants.tvwAutomatic
        Me.tvARReport.Location = New System.Drawing.Point(170, 16)
        Me.tvARReport.Name = "tvARReport"
        Me.tvARReport.ShowRootLines = False
        Me.tvARReport.Size = New System.Drawing.Size(237, 337)
        Me.tvARReport.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(334, 370)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdTextReport
        '
        Me.cmdTextReport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTextReport.Enabled = False
        Me.cmdTextReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTextReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTextReport.Location = New System.Drawing.Point(174, 370)
        Me.cmdTextReport.Name = "cmdTextReport"
        Me.cmdTextReport.Size = New System.Drawing.Size(81, 25)
        Me.cmdTextReport.TabIndex = 0
        Me.cmdTextReport.Text = "Text Report"
        Me.cmdTextReport.UseVisualStyleBackColor = False
        '
        'frmARReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(424, 405)
        Me.Controls.Add(Me.cmdCSVReport)
        Me.Controls.Add(Me.fraARR)
        Me.Controls.Add(Me.cmdClearAll)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.tvARReport)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdTextReport)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.Name = "frmARReport"
        Me.ShowInTaskbar = False
        Me.Text = "Access Rights Report"
        Me.fraARR.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
