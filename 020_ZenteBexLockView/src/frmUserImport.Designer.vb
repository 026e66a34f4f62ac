<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserImport
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents cdlgFileSelect As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraUserImport As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdBrowse As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtFilePathName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblDSN As DorteTia.VB6Library.VB6Label
    Public WithEvents lblText As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmUserImport))
        Me.cdlgFileSelect = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraUserImport = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdBrowse = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtFilePathName = New DorteTia.VB6Library.VB6TextBox()
        Me.lblDSN = New DorteTia.VB6Library.VB6Label()
        Me.lblText = New DorteTia.VB6Library.VB6Label()
        Me.fraUserImport.SuspendLayout()
        Me.SuspendLayout()
        '
        'cdlgFileSelect
        '
        Me.cdlgFileSelect.Name = "cdlgFileSelect"
        Me.cdlgFileSelect.ParentForm = Me
        Me.cdlgFileSelect.Name6 = "cdlgFileSelect"
        Me.cdlgFileSelect.CancelError = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(71, 25)
        Me.cmdCancel.Location = New System.Drawing.Point(272, 162)
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(71, 25)
        Me.cmdOK.Location = New System.Drawing.Point(140, 162)
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.Enabled = False
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraUserImport
        '
        Me.fraUserImport.Name = "fraUserImport"
        Me.fraUserImport.Size = New System.Drawing.Size(353, 151)
        Me.fraUserImport.Location = New System.Drawing.Point(2, 4)
        Me.fraUserImport.TabIndex = 0
        Me.fraUserImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUserImport.BackColor = System.Drawing.SystemColors.Control
        Me.fraUserImport.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.Size = New System.Drawing.Size(77, 19)
        Me.cmdBrowse.Location = New System.Drawing.Point(248, 68)
        Me.cmdBrowse.Caption = "Browse"
        Me.cmdBrowse.TabIndex = 4
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtFilePathName
        '
        Me.txtFilePathName.Name = "txtFilePathName"
        Me.txtFilePathName.Size = New System.Drawing.Size(303, 19)
        Me.txtFilePathName.Location = New System.Drawing.Point(24, 40)
        Me.txtFilePathName.ReadOnly = True
        Me.txtFilePathName.TabIndex = 3
        Me.txtFilePathName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblDSN
        '
        Me.lblDSN.Name = "lblDSN"
        Me.lblDSN.Size = New System.Drawing.Size(325, 19)
        Me.lblDSN.Location = New System.Drawing.Point(16, 106)
        Me.lblDSN.Caption = "Data will be imported to: "
        Me.lblDSN.TabIndex = 6
        Me.lblDSN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSN.AutoSize = False
        Me.lblDSN.BackColor = System.Drawing.SystemColors.Control
        Me.lblDSN.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblText
        '
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(201, 19)
        Me.lblText.Location = New System.Drawing.Point(30, 22)
        Me.lblText.Caption = " Select Old Access Database to import:"
        Me.lblText.TabIndex = 5
        Me.lblText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblText.AutoSize = False
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmUserImport
        '
        Me.Name = "frmUserImport"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDouble
        Me.Caption = "User Import"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(358, 196)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(fraUserImport)
        Me.fraUserImport.Controls.Add(cmdBrowse)
        Me.fraUserImport.Controls.Add(txtFilePathName)
        Me.fraUserImport.Controls.Add(lblDSN)
        Me.fraUserImport.Controls.Add(lblText)
        Me.fraUserImport.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
