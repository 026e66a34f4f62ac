<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenerate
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.UpDown1 = New DorteTia.VB6Library.VB6UpDown()
        Me.txtLength = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblDesc = New DorteTia.VB6Library.VB6Label()
        CType(Me.UpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UpDown1
        '
        Me.UpDown1.Name = "UpDown1"
        Me.UpDown1.Size = New System.Drawing.Size(16, 33)
        Me.UpDown1.Location = New System.Drawing.Point(168, 8)
        Me.UpDown1.TabIndex = 4
        Me.UpDown1.Value = 4
        Me.UpDown1.Max = 14
        Me.UpDown1.Min = 4
        Me.UpDown1.Enabled = True
        Me.UpDown1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtLength
        '
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(41, 33)
        Me.txtLength.Location = New System.Drawing.Point(128, 8)
        Me.txtLength.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.VbRightJustify
        Me.txtLength.ReadOnly = True
        Me.txtLength.TabIndex = 3
        Me.txtLength.TabStop = False
        Me.txtLength.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(65, 25)
        Me.cmdCancel.Location = New System.Drawing.Point(112, 56)
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(65, 25)
        Me.cmdOK.Location = New System.Drawing.Point(16, 56)
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblDesc
        '
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(113, 49)
        Me.lblDesc.Location = New System.Drawing.Point(8, 0)
        Me.lblDesc.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.VbCenter
        Me.lblDesc.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.VB6TransparentConst
        Me.lblDesc.Caption = "Select the number of characters long the PIN should be:"
        Me.lblDesc.TabIndex = 0
        Me.lblDesc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.AutoSize = False
        Me.lblDesc.BackColor = System.Drawing.SystemColors.Control
        Me.lblDesc.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmGenerate
        '
        Me.Name = "frmGenerate"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.VbFixedToolWindow
        Me.Caption = "Generate PIN"
        Me.ControlBox = False
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96, 96)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.VbStartUpOwner
        Me.Location = New System.Drawing.Point(0, -2)
        Me.ClientSize = New System.Drawing.Size(194, 89)
        Me.Controls.Add(Me.UpDown1)
        Me.Controls.Add(Me.txtLength)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblDesc)
        CType(Me.UpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents UpDown1 As DorteTia.VB6Library.VB6UpDown
    Public WithEvents txtLength As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblDesc As DorteTia.VB6Library.VB6Label
End Class
