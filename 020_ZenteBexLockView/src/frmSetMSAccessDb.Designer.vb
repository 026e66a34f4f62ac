<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetMSAccessDb
	Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer
	Public WithEvents cmdCreateNew As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdBrowse1 As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents txtDatabase As DorteTia.VB6Library.VB6TextBox
	Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
	Public WithEvents lblDBType As DorteTia.VB6Library.VB6Label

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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetMSAccessDb))
		Me.cmdCreateNew = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdBrowse1 = New DorteTia.VB6Library.VB6CommandButton
		Me.txtDatabase = New DorteTia.VB6Library.VB6TextBox
		Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP
		Me.lblDBType = New DorteTia.VB6Library.VB6Label
		Me.SuspendLayout()
		'
		'cmdCreateNew
		'
		Me.cmdCreateNew.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCreateNew.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCreateNew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCreateNew.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCreateNew.Location = New System.Drawing.Point(280, 11)
		Me.cmdCreateNew.Name = "cmdCreateNew"
		Me.cmdCreateNew.Size = New System.Drawing.Size(89, 17)
		Me.cmdCreateNew.TabIndex = 5
		Me.cmdCreateNew.Text = "Create New"
		Me.cmdCreateNew.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(312, 77)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.TabIndex = 4
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(240, 77)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(57, 25)
		Me.cmdOK.TabIndex = 3
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdBrowse1
		'
		Me.cmdBrowse1.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowse1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse1.Image = CType(resources.GetObject("cmdBrowse1.Image"), System.Drawing.Image)
		Me.cmdBrowse1.Location = New System.Drawing.Point(344, 34)
		Me.cmdBrowse1.Name = "cmdBrowse1"
		Me.cmdBrowse1.Picture = CType(resources.GetObject("cmdBrowse1.Picture"), System.Drawing.Image)
		Me.cmdBrowse1.Size = New System.Drawing.Size(25, 19)
		Me.cmdBrowse1.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
		Me.cmdBrowse1.TabIndex = 1
		Me.cmdBrowse1.UseVisualStyleBackColor = False
		'
		'txtDatabase
		'
		Me.txtDatabase.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDatabase.Location = New System.Drawing.Point(24, 34)
		Me.txtDatabase.Name = "txtDatabase"
		Me.txtDatabase.Size = New System.Drawing.Size(313, 21)
		Me.txtDatabase.TabIndex = 0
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
		'lblDBType
		'
		Me.lblDBType.BackColor = System.Drawing.SystemColors.Control
		Me.lblDBType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDBType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDBType.Location = New System.Drawing.Point(8, 14)
		Me.lblDBType.Name = "lblDBType"
		Me.lblDBType.Size = New System.Drawing.Size(209, 17)
		Me.lblDBType.TabIndex = 2
		Me.lblDBType.Text = "Batch Code Programmer Database:"
		'
		'frmSetMSAccessDb
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
		Me.ClientSize = New System.Drawing.Size(382, 114)
		Me.Controls.Add(Me.cmdCreateNew)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdBrowse1)
		Me.Controls.Add(Me.txtDatabase)
		Me.Controls.Add(Me.lblDBType)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(0, -3)
		Me.MaxButton = False
		Me.MinButton = False
		Me.MinimizeBox = False
		Me.Name = "frmSetMSAccessDb"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "MS Access Database Select/Create"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
