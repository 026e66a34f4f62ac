<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddNewDSN
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
#End Region
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
	Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents txtFilename As DorteTia.VB6Library.VB6TextBox
	Public WithEvents cmdBrowse As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents txtDSNName As DorteTia.VB6Library.VB6TextBox
	Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddNewDSN))
		Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP
		Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton
		Me.txtFilename = New DorteTia.VB6Library.VB6TextBox
		Me.cmdBrowse = New DorteTia.VB6Library.VB6CommandButton
		Me.txtDSNName = New DorteTia.VB6Library.VB6TextBox
		Me.Label2 = New DorteTia.VB6Library.VB6Label
		Me.Label1 = New DorteTia.VB6Library.VB6Label
		Me.SuspendLayout()
		Me.CommonDialog1.Name = "CommonDialog1"
		Me.CommonDialog1.ParentForm = CType(Me, DorteTia.VB6Library.IVB6ComponentContainer)
		Me.CommonDialog1.Name6 = "CommonDialog1"
		Me.CommonDialog1.CancelError = True
		Me.CommonDialog1.DialogTitle = "Save New Database File As:"
		Me.CommonDialog1.FileName = "*.mdb"
		Me.CommonDialog1.Filter = "Microsoft Access Database (*.mdb)|*.mdb"
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Size = New System.Drawing.Size(73, 25)
		Me.cmdOK.Location = New System.Drawing.Point(80, 96)
		Me.cmdOK.Caption = "OK"
		Me.cmdOK.TabIndex = 6
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(160, 96)
		Me.cmdCancel.Caption = "Cancel"
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtFilename.Name = "txtFilename"
		Me.txtFilename.Size = New System.Drawing.Size(225, 21)
		Me.txtFilename.Location = New System.Drawing.Point(8, 56)
		Me.txtFilename.TabIndex = 3
		Me.txtFilename.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdBrowse.Size = New System.Drawing.Size(19, 21)
		Me.cmdBrowse.Location = New System.Drawing.Point(240, 56)
		Me.cmdBrowse.Caption = "..."
		Me.cmdBrowse.TabIndex = 1
		Me.cmdBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtDSNName.Name = "txtDSNName"
		Me.txtDSNName.Size = New System.Drawing.Size(225, 21)
		Me.txtDSNName.Location = New System.Drawing.Point(8, 16)
		Me.txtDSNName.TabIndex = 0
		Me.txtDSNName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(225, 17)
		Me.Label2.Location = New System.Drawing.Point(8, 40)
		Me.Label2.Caption = "Existing Database Path:"
		Me.Label2.TabIndex = 4
		Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.AutoSize = False
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(153, 17)
		Me.Label1.Location = New System.Drawing.Point(8, 0)
		Me.Label1.Caption = "New DSN Name:"
		Me.Label1.TabIndex = 2
		Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.AutoSize = False
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Name = "frmAddNewDSN"
		Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
		Me.Caption = "Add New DSN"
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaxButton = False
		Me.MinButton = False
		Me.ShowInTaskbar = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(0, -3)
		Me.ClientSize = New System.Drawing.Size(265, 130)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(txtFilename)
		Me.Controls.Add(cmdBrowse)
		Me.Controls.Add(txtDSNName)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
End Class
