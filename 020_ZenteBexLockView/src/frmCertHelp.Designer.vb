<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCertHelp
	Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer
	Public WithEvents rtbHelp As DorteTia.VB6Library.VB6RichTextBox
	Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton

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

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCertHelp))
		Me.rtbHelp = New DorteTia.VB6Library.VB6RichTextBox
		Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton
		CType(Me.rtbHelp, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'rtbHelp
		'
		Me.rtbHelp.Appearance = CType(0, DorteTia.VB6Library.VB6AppearanceConstants)
		Me.rtbHelp.BackColor = System.Drawing.SystemColors.Control
		Me.rtbHelp.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vb6None
		Me.rtbHelp.BulletIndent = 0.0!
		Me.rtbHelp.EnableAutoDragDrop = True
		Me.rtbHelp.FileName = Nothing
		Me.rtbHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.rtbHelp.Location = New System.Drawing.Point(4, 4)
		Me.rtbHelp.Name = "rtbHelp"
		Me.rtbHelp.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
		Me.rtbHelp.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
		Me.rtbHelp.RightMargin = 0.0!
		Me.rtbHelp.Size = New System.Drawing.Size(465, 363)
		Me.rtbHelp.TabIndex = 1
		Me.rtbHelp.Text = ""
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(218, 374)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(41, 23)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'frmCertHelp
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(475, 406)
		Me.Controls.Add(Me.rtbHelp)
		Me.Controls.Add(Me.cmdOK)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(-4, 0)
		Me.MaxButton = False
		Me.MinButton = False
		Me.MinimizeBox = False
		Me.Name = "frmCertHelp"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "LockView Network Config Help"
		CType(Me.rtbHelp, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
