<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoreWin2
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

    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents txtSN As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmbPrinter As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblSNResult As DorteTia.VB6Library.VB6Label
    Public WithEvents lblScanOr As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents frmMoreWin2_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line2 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line1 As DorteTia.VBPowerPack.VB6LinePP
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMoreWin2))
        Me.txtSN = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbPrinter = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblSNResult = New DorteTia.VB6Library.VB6Label()
        Me.lblScanOr = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label1_003 = New DorteTia.VB6Library.VB6Label()
        Me.Label1_002 = New DorteTia.VB6Library.VB6Label()
        Me.Label1_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label1_000 = New DorteTia.VB6Library.VB6Label()
        Me.frmMoreWin2_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line2 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line1 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.VB6Label1 = New DorteTia.VB6Library.VB6Label()
        Me.VB6Label2 = New DorteTia.VB6Library.VB6Label()
        Me.txtDpiY = New DorteTia.VB6Library.VB6TextBox()
        Me.txtDpiX = New DorteTia.VB6Library.VB6TextBox()
        Me.SuspendLayout()
        '
        'txtSN
        '
        Me.txtSN.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtSN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSN.Location = New System.Drawing.Point(40, 374)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.Size = New System.Drawing.Size(205, 20)
        Me.txtSN.TabIndex = 9
        '
        'cmbPrinter
        '
        Me.cmbPrinter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPrinter.Location = New System.Drawing.Point(120, 196)
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.Size = New System.Drawing.Size(143, 21)
        Me.cmbPrinter.TabIndex = 6
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(106, 454)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(79, 29)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'lblSNResult
        '
        Me.lblSNResult.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblSNResult.BackColor = System.Drawing.SystemColors.Control
        Me.lblSNResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSNResult.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSNResult.Location = New System.Drawing.Point(8, 401)
        Me.lblSNResult.Name = "lblSNResult"
        Me.lblSNResult.Size = New System.Drawing.Size(265, 41)
        Me.lblSNResult.TabIndex = 10
        '
        'lblScanOr
        '
        Me.lblScanOr.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblScanOr.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6Flat
        Me.lblScanOr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblScanOr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScanOr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblScanOr.Location = New System.Drawing.Point(16, 318)
        Me.lblScanOr.Name = "lblScanOr"
        Me.lblScanOr.Size = New System.Drawing.Size(249, 41)
        Me.lblScanOr.TabIndex = 8
        Me.lblScanOr.Text = "Scan or type an 8-digit SN (followed by 'Enter') into the box below to determine " &
    "if the SN exists in the Batchcode Database"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(16, 202)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Select Label Printer:"
        '
        'Label2
        '
        Me.Label2.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6Flat
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vb6FixedSingle
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(56, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(165, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Click to access a feature..."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1_003
        '
        Me.Label1_003.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_003.Location = New System.Drawing.Point(80, 146)
        Me.Label1_003.Name = "Label1_003"
        Me.Label1_003.Size = New System.Drawing.Size(123, 15)
        Me.Label1_003.TabIndex = 3
        Me.Label1_003.Text = "Firmware Manager"
        Me.Label1_003.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1_002
        '
        Me.Label1_002.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_002.Location = New System.Drawing.Point(57, 111)
        Me.Label1_002.Name = "Label1_002"
        Me.Label1_002.Size = New System.Drawing.Size(169, 15)
        Me.Label1_002.TabIndex = 2
        Me.Label1_002.Text = "Set Batch Code Database"
        Me.Label1_002.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1_001
        '
        Me.Label1_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_001.Location = New System.Drawing.Point(87, 75)
        Me.Label1_001.Name = "Label1_001"
        Me.Label1_001.Size = New System.Drawing.Size(109, 15)
        Me.Label1_001.TabIndex = 1
        Me.Label1_001.Text = "Operator Editor"
        Me.Label1_001.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1_000
        '
        Me.Label1_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_000.Location = New System.Drawing.Point(85, 40)
        Me.Label1_000.Name = "Label1_000"
        Me.Label1_000.Size = New System.Drawing.Size(113, 15)
        Me.Label1_000.TabIndex = 0
        Me.Label1_000.Text = "Show LockServ"
        Me.Label1_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmMoreWin2_ShapeContainer
        '
        Me.frmMoreWin2_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmMoreWin2_ShapeContainer.Location = New System.Drawing.Point(0, 0)
        Me.frmMoreWin2_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.frmMoreWin2_ShapeContainer.Name = "frmMoreWin2_ShapeContainer"
        Me.frmMoreWin2_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line2, Me.Line1})
        Me.frmMoreWin2_ShapeContainer.Size = New System.Drawing.Size(292, 494)
        Me.frmMoreWin2_ShapeContainer.TabIndex = 11
        Me.frmMoreWin2_ShapeContainer.TabStop = False
        '
        'Line2
        '
        Me.Line2.Name = "Line2"
        Me.Line2.X1_ = 16
        Me.Line2.X2_ = 264
        Me.Line2.Y1_ = 176
        Me.Line2.Y2_ = 176
        '
        'Line1
        '
        Me.Line1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Line1.Name = "Line1"
        Me.Line1.X1_ = 19
        Me.Line1.X2_ = 267
        Me.Line1.Y1_ = 306
        Me.Line1.Y2_ = 306
        '
        'VB6Label1
        '
        Me.VB6Label1.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VB6Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label1.Location = New System.Drawing.Point(19, 232)
        Me.VB6Label1.Name = "VB6Label1"
        Me.VB6Label1.Size = New System.Drawing.Size(83, 13)
        Me.VB6Label1.TabIndex = 12
        Me.VB6Label1.Text = "Horizontal dpi:"
        Me.VB6Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'VB6Label2
        '
        Me.VB6Label2.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VB6Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label2.Location = New System.Drawing.Point(22, 264)
        Me.VB6Label2.Name = "VB6Label2"
        Me.VB6Label2.Size = New System.Drawing.Size(80, 13)
        Me.VB6Label2.TabIndex = 13
        Me.VB6Label2.Text = "Vertical dpi:"
        Me.VB6Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDpiY
        '
        Me.txtDpiY.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtDpiY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDpiY.Location = New System.Drawing.Point(120, 262)
        Me.txtDpiY.Name = "txtDpiY"
        Me.txtDpiY.Size = New System.Drawing.Size(55, 20)
        Me.txtDpiY.TabIndex = 15
        '
        'txtDpiX
        '
        Me.txtDpiX.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtDpiX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDpiX.Location = New System.Drawing.Point(120, 230)
        Me.txtDpiX.Name = "txtDpiX"
        Me.txtDpiX.Size = New System.Drawing.Size(55, 20)
        Me.txtDpiX.TabIndex = 16
        '
        'frmMoreWin2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(292, 494)
        Me.Controls.Add(Me.txtDpiX)
        Me.Controls.Add(Me.txtDpiY)
        Me.Controls.Add(Me.VB6Label2)
        Me.Controls.Add(Me.VB6Label1)
        Me.Controls.Add(Me.txtSN)
        Me.Controls.Add(Me.cmbPrinter)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblSNResult)
        Me.Controls.Add(Me.lblScanOr)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1_003)
        Me.Controls.Add(Me.Label1_002)
        Me.Controls.Add(Me.Label1_001)
        Me.Controls.Add(Me.Label1_000)
        Me.Controls.Add(Me.frmMoreWin2_ShapeContainer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.Name = "frmMoreWin2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Special Functions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents VB6Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents VB6Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents txtDpiY As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtDpiX As DorteTia.VB6Library.VB6TextBox

End Class
