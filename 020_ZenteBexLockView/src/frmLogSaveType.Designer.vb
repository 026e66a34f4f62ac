<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogSaveType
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

    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents optText As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optExcel As DorteTia.VB6Library.VB6OptionButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogSaveType))
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.optText = New DorteTia.VB6Library.VB6OptionButton()
        Me.optExcel = New DorteTia.VB6Library.VB6OptionButton()
        Me.optCSV = New DorteTia.VB6Library.VB6OptionButton()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(137, 138)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(31, 138)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(79, 27)
        Me.cmdSave.TabIndex = 3
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'optText
        '
        Me.optText.BackColor = System.Drawing.SystemColors.Control
        Me.optText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optText.Location = New System.Drawing.Point(54, 56)
        Me.optText.Name = "optText"
        Me.optText.Size = New System.Drawing.Size(137, 17)
        Me.optText.TabIndex = 1
        Me.optText.TabStop = True
        Me.optText.Text = "Text File (.txt)"
        Me.optText.UseVisualStyleBackColor = False
        '
        'optExcel
        '
        Me.optExcel.BackColor = System.Drawing.SystemColors.Control
        Me.optExcel.Checked = True
        Me.optExcel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExcel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExcel.Location = New System.Drawing.Point(54, 22)
        Me.optExcel.Name = "optExcel"
        Me.optExcel.Size = New System.Drawing.Size(137, 17)
        Me.optExcel.TabIndex = 0
        Me.optExcel.TabStop = True
        Me.optExcel.Text = "Excel (.xls)"
        Me.optExcel.UseVisualStyleBackColor = False
        '
        'optCSV
        '
        Me.optCSV.BackColor = System.Drawing.SystemColors.Control
        Me.optCSV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCSV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCSV.Location = New System.Drawing.Point(54, 90)
        Me.optCSV.Name = "optCSV"
        Me.optCSV.Size = New System.Drawing.Size(149, 17)
        Me.optCSV.TabIndex = 2
        Me.optCSV.TabStop = True
        Me.optCSV.Text = "Comma-separated (.csv)"
        Me.optCSV.UseVisualStyleBackColor = False
        '
        'frmLogSaveType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(245, 182)
        Me.Controls.Add(Me.optCSV)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.optText)
        Me.Controls.Add(Me.optExcel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.Name = "frmLogSaveType"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save File As..."
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents optCSV As DorteTia.VB6Library.VB6OptionButton
End Class
