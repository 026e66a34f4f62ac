<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindSN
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
    Public WithEvents cmdFindNext As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtFind As DorteTia.VB6Library.VB6TextBox
	Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFindSN))
        Me.cmdFindNext = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtFind = New DorteTia.VB6Library.VB6TextBox()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'cmdFindNext
        '
        Me.cmdFindNext.Name = "cmdFindNext"
        Me.cmdFindNext.Size = New System.Drawing.Size(65, 21)
        Me.cmdFindNext.Location = New System.Drawing.Point(192, 48)
        Me.AcceptButton = Me.cmdFindNext
        Me.cmdFindNext.Caption = "Find"
        Me.cmdFindNext.TabIndex = 1
        Me.cmdFindNext.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFindNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFindNext.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtFind
        '
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(177, 21)
        Me.txtFind.Location = New System.Drawing.Point(8, 48)
        Me.txtFind.TabIndex = 0
        Me.txtFind.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(241, 33)
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Caption = "Enter the Serial Number you are looking for.     You may use the percent (%) as a" & _
            " wildcard."
        Me.Label1.TabIndex = 2
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.AutoSize = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmFindSN
        '
        Me.Name = "frmFindSN"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.Caption = "Find Serial Number"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpScreen
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(0, -3)
        Me.ClientSize = New System.Drawing.Size(266, 78)
        Me.Controls.Add(cmdFindNext)
        Me.Controls.Add(txtFind)
        Me.Controls.Add(Label1)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
