<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegister
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponents()
	End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Label1 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label1_001, Label1_000})
        Me.ObjectIsInitializing = False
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
	Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdTrial As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents rtbInstruct As DorteTia.VB6Library.VB6RichTextBox
	Public WithEvents fraSite As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtSiteCode As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdValidateKey As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtSiteKey As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label1_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraTop As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdCasper As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdReturn As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblRegStatLabel As DorteTia.VB6Library.VB6Label
    Public WithEvents lblRegStatus As DorteTia.VB6Library.VB6Label
    Public WithEvents imgLVicon As DorteTia.VB6Library.VB6Image
	Public Label1 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegister))
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdTrial = New DorteTia.VB6Library.VB6CommandButton()
        Me.rtbInstruct = New DorteTia.VB6Library.VB6RichTextBox()
        Me.fraSite = New DorteTia.VB6Library.VB6Frame()
        Me.txtSiteCode = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdValidateKey = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtSiteKey = New DorteTia.VB6Library.VB6TextBox()
        Me.Label1_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label1_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraTop = New DorteTia.VB6Library.VB6Frame()
        Me.cmdCasper = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdReturn = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblRegStatLabel = New DorteTia.VB6Library.VB6Label()
        Me.lblRegStatus = New DorteTia.VB6Library.VB6Label()
        Me.imgLVicon = New DorteTia.VB6Library.VB6Image()
        CType(Me.rtbInstruct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSite.SuspendLayout()
        Me.fraTop.SuspendLayout()
        CType(Me.imgLVicon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(412, 338)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(99, 31)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdTrial
        '
        Me.cmdTrial.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTrial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTrial.Location = New System.Drawing.Point(198, 338)
        Me.cmdTrial.Name = "cmdTrial"
        Me.cmdTrial.Size = New System.Drawing.Size(121, 31)
        Me.cmdTrial.TabIndex = 9
        Me.cmdTrial.Text = "Activate 30-day Trial"
        Me.cmdTrial.UseVisualStyleBackColor = False
        '
        'rtbInstruct
        '
        Me.rtbInstruct.BulletIndent = 0!
        Me.rtbInstruct.EnableAutoDragDrop = True
        Me.rtbInstruct.FileName = Nothing
        Me.rtbInstruct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInstruct.Location = New System.Drawing.Point(10, 172)
        Me.rtbInstruct.Name = "rtbInstruct"
        Me.rtbInstruct.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
        Me.rtbInstruct.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
        Me.rtbInstruct.ReadOnly = True
        Me.rtbInstruct.RightMargin = 0!
        Me.rtbInstruct.Size = New System.Drawing.Size(501, 155)
        Me.rtbInstruct.TabIndex = 8
        Me.rtbInstruct.Text = ""
        '
        'fraSite
        '
        Me.fraSite.BackColor = System.Drawing.SystemColors.Control
        Me.fraSite.Controls.Add(Me.txtSiteCode)
        Me.fraSite.Controls.Add(Me.cmdValidateKey)
        Me.fraSite.Controls.Add(Me.txtSiteKey)
        Me.fraSite.Controls.Add(Me.Label1_001)
        Me.fraSite.Controls.Add(Me.Label1_000)
        Me.fraSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSite.Location = New System.Drawing.Point(8, 88)
        Me.fraSite.Name = "fraSite"
        Me.fraSite.Size = New System.Drawing.Size(505, 75)
        Me.fraSite.TabIndex = 3
        Me.fraSite.TabStop = False
        '
        'txtSiteCode
        '
        Me.txtSiteCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtSiteCode.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.VB6None
        Me.txtSiteCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSiteCode.Location = New System.Drawing.Point(136, 14)
        Me.txtSiteCode.Name = "txtSiteCode"
        Me.txtSiteCode.ReadOnly = True
        Me.txtSiteCode.Size = New System.Drawing.Size(220, 13)
        Me.txtSiteCode.TabIndex = 13
        '
        'cmdValidateKey
        '
        Me.cmdValidateKey.BackColor = System.Drawing.SystemColors.Control
        Me.cmdValidateKey.Enabled = False
        Me.cmdValidateKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdValidateKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdValidateKey.Location = New System.Drawing.Point(378, 30)
        Me.cmdValidateKey.Name = "cmdValidateKey"
        Me.cmdValidateKey.Size = New System.Drawing.Size(99, 21)
        Me.cmdValidateKey.TabIndex = 7
        Me.cmdValidateKey.Text = "Validate"
        Me.cmdValidateKey.UseVisualStyleBackColor = False
        '
        'txtSiteKey
        '
        Me.txtSiteKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSiteKey.Location = New System.Drawing.Point(136, 44)
        Me.txtSiteKey.Name = "txtSiteKey"
        Me.txtSiteKey.Size = New System.Drawing.Size(220, 20)
        Me.txtSiteKey.TabIndex = 6
        '
        'Label1_001
        '
        Me.Label1_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_001.Location = New System.Drawing.Point(24, 46)
        Me.Label1_001.Name = "Label1_001"
        Me.Label1_001.Size = New System.Drawing.Size(101, 15)
        Me.Label1_001.TabIndex = 5
        Me.Label1_001.Text = "Site Key:"
        Me.Label1_001.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_000
        '
        Me.Label1_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_000.Location = New System.Drawing.Point(52, 18)
        Me.Label1_000.Name = "Label1_000"
        Me.Label1_000.Size = New System.Drawing.Size(73, 15)
        Me.Label1_000.TabIndex = 4
        Me.Label1_000.Text = "Site Code:"
        Me.Label1_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraTop
        '
        Me.fraTop.BackColor = System.Drawing.SystemColors.Control
        Me.fraTop.Controls.Add(Me.cmdCasper)
        Me.fraTop.Controls.Add(Me.cmdReturn)
        Me.fraTop.Controls.Add(Me.lblRegStatLabel)
        Me.fraTop.Controls.Add(Me.lblRegStatus)
        Me.fraTop.Controls.Add(Me.imgLVicon)
        Me.fraTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTop.Location = New System.Drawing.Point(8, 8)
        Me.fraTop.Name = "fraTop"
        Me.fraTop.Size = New System.Drawing.Size(505, 75)
        Me.fraTop.TabIndex = 0
        Me.fraTop.TabStop = False
        '
        'cmdCasper
        '
        Me.cmdCasper.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCasper.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCasper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCasper.Location = New System.Drawing.Point(382, 22)
        Me.cmdCasper.Name = "cmdCasper"
        Me.cmdCasper.Size = New System.Drawing.Size(95, 33)
        Me.cmdCasper.TabIndex = 2
        Me.cmdCasper.Text = "Online Activation"
        Me.cmdCasper.UseVisualStyleBackColor = False
        '
        'cmdReturn
        '
        Me.cmdReturn.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReturn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReturn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReturn.Location = New System.Drawing.Point(382, 22)
        Me.cmdReturn.Name = "cmdReturn"
        Me.cmdReturn.Size = New System.Drawing.Size(95, 33)
        Me.cmdReturn.TabIndex = 11
        Me.cmdReturn.Text = "Return License"
        Me.cmdReturn.UseVisualStyleBackColor = False
        '
        'lblRegStatLabel
        '
        Me.lblRegStatLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblRegStatLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegStatLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRegStatLabel.Location = New System.Drawing.Point(102, 20)
        Me.lblRegStatLabel.Name = "lblRegStatLabel"
        Me.lblRegStatLabel.Size = New System.Drawing.Size(109, 15)
        Me.lblRegStatLabel.TabIndex = 12
        Me.lblRegStatLabel.Text = "Status:"
        '
        'lblRegStatus
        '
        Me.lblRegStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblRegStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRegStatus.Location = New System.Drawing.Point(82, 42)
        Me.lblRegStatus.Name = "lblRegStatus"
        Me.lblRegStatus.Size = New System.Drawing.Size(263, 15)
        Me.lblRegStatus.TabIndex = 1
        '
        'imgLVicon
        '
        Me.imgLVicon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.imgLVicon.Image = CType(resources.GetObject("imgLVicon.Image"), System.Drawing.Image)
        Me.imgLVicon.Location = New System.Drawing.Point(18, 24)
        Me.imgLVicon.Name = "imgLVicon"
        Me.imgLVicon.Size = New System.Drawing.Size(32, 32)
        Me.imgLVicon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgLVicon.TabIndex = 13
        Me.imgLVicon.TabStop = False
        '
        'frmRegister
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.ClientSize = New System.Drawing.Size(522, 377)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdTrial)
        Me.Controls.Add(Me.rtbInstruct)
        Me.Controls.Add(Me.fraSite)
        Me.Controls.Add(Me.fraTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 4)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmRegister"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LockView Software Licensing"
        CType(Me.rtbInstruct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSite.ResumeLayout(False)
        Me.fraSite.PerformLayout()
        Me.fraTop.ResumeLayout(False)
        Me.fraTop.PerformLayout()
        CType(Me.imgLVicon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
