<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportFileType
    Inherits DorteTia.VB6Library.VB6Form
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
	Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents OptFileTypeTextExcel_001 As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents OptFileTypeTextExcel_000 As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents lblPleaseChoose As DorteTia.VB6Library.VB6Label
	Public OptFileTypeTextExcel As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.OptFileTypeTextExcel_001 = New DorteTia.VB6Library.VB6OptionButton()
        Me.OptFileTypeTextExcel_000 = New DorteTia.VB6Library.VB6OptionButton()
        Me.lblPleaseChoose = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(63, 29)
        Me.cmdCancel.Location = New System.Drawing.Point(186, 150)
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(63, 29)
        Me.cmdOK.Location = New System.Drawing.Point(90, 150)
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'OptFileTypeTextExcel_001
        '
        Me.OptFileTypeTextExcel_001.Name = "OptFileTypeTextExcel_001"
        Me.OptFileTypeTextExcel_001.Size = New System.Drawing.Size(269, 29)
        Me.OptFileTypeTextExcel_001.Location = New System.Drawing.Point(34, 100)
        Me.OptFileTypeTextExcel_001.Caption = "Comma-Separated-Value (.csv, Excel compatible)"
        Me.OptFileTypeTextExcel_001.TabStop = True
        Me.OptFileTypeTextExcel_001.TabIndex = 2
        Me.OptFileTypeTextExcel_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFileTypeTextExcel_001.BackColor = System.Drawing.SystemColors.Control
        Me.OptFileTypeTextExcel_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'OptFileTypeTextExcel_000
        '
        Me.OptFileTypeTextExcel_000.Name = "OptFileTypeTextExcel_000"
        Me.OptFileTypeTextExcel_000.Size = New System.Drawing.Size(269, 29)
        Me.OptFileTypeTextExcel_000.Location = New System.Drawing.Point(34, 62)
        Me.OptFileTypeTextExcel_000.Caption = "Text File (.txt, Notepad compatible)"
        Me.OptFileTypeTextExcel_000.TabStop = True
        Me.OptFileTypeTextExcel_000.TabIndex = 1
        Me.OptFileTypeTextExcel_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptFileTypeTextExcel_000.BackColor = System.Drawing.SystemColors.Control
        Me.OptFileTypeTextExcel_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblPleaseChoose
        '
        Me.lblPleaseChoose.Name = "lblPleaseChoose"
        Me.lblPleaseChoose.Size = New System.Drawing.Size(303, 41)
        Me.lblPleaseChoose.Location = New System.Drawing.Point(18, 12)
        Me.lblPleaseChoose.Caption = "Please choose the type of file to view/save/export:"
        Me.lblPleaseChoose.TabIndex = 0
        Me.lblPleaseChoose.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPleaseChoose.AutoSize = False
        Me.lblPleaseChoose.BackColor = System.Drawing.SystemColors.Control
        Me.lblPleaseChoose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmExportFileType
        '
        Me.Name = "frmExportFileType"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.Caption = "Select File Type"
        Me.ControlBox = False
        Me.MaxButton = False
        Me.MinButton = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(339, 192)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.OptFileTypeTextExcel_001)
        Me.Controls.Add(Me.OptFileTypeTextExcel_000)
        Me.Controls.Add(Me.lblPleaseChoose)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
