<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmArchive
#Region "Windows Form Designer generated code "
	Shared Sub New()
		VisualBasic6_Support.EnsureVB6LibraryInitialization()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		Me.ObjectIsInitializing = True
		InitializeComponent()
		Me.ObjectIsInitializing = False
	End Sub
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
	Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdDelete As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdOpen As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lstHistLog As DorteTia.VB6Library.VB6ListBox
    Public WithEvents Label22 As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmArchive))
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDelete = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOpen = New DorteTia.VB6Library.VB6CommandButton()
        Me.lstHistLog = New DorteTia.VB6Library.VB6ListBox()
        Me.Label22 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(97, 25)
        Me.cmdClose.Location = New System.Drawing.Point(302, 286)
        Me.cmdClose.Caption = "Close"
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdDelete
        '
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(97, 25)
        Me.cmdDelete.Location = New System.Drawing.Point(302, 92)
        Me.cmdDelete.Caption = "Delete Log(s)"
        Me.cmdDelete.TabIndex = 2
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOpen
        '
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(97, 25)
        Me.cmdOpen.Location = New System.Drawing.Point(302, 38)
        Me.cmdOpen.Caption = "View Log"
        Me.cmdOpen.TabIndex = 1
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lstHistLog
        '
        Me.lstHistLog.Name = "lstHistLog"
        Me.lstHistLog.Size = New System.Drawing.Size(285, 284)
        Me.lstHistLog.Location = New System.Drawing.Point(8, 26)
        Me.lstHistLog.MultiSelect = DorteTia.VB6Library.VBRUN.MultiSelectConstants.vbMultiSelectExtended
        Me.lstHistLog.TabIndex = 0
        Me.lstHistLog.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label22
        '
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(279, 17)
        Me.Label22.Location = New System.Drawing.Point(20, 8)
        Me.Label22.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label22.Caption = " Lock Name                         Date && Time of Read"
        Me.Label22.TabIndex = 4
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.AutoSize = False
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmArchive
        '
        Me.Name = "frmArchive"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.Caption = "Lock Audit Trail Archive Viewer"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpScreen
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(0, -3)
        Me.ClientSize = New System.Drawing.Size(404, 318)
        Me.Controls.Add(cmdClose)
        Me.Controls.Add(cmdDelete)
        Me.Controls.Add(cmdOpen)
        Me.Controls.Add(lstHistLog)
        Me.Controls.Add(Label22)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
