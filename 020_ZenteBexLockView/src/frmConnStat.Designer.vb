<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnStat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnStat))
        Me.cmdAbort = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraFW = New DorteTia.VB6Library.VB6Frame()
        Me.txtFirmware = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdAnalyze = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtSIP = New DorteTia.VB6Library.VB6TextBox()
        Me.txtPort = New DorteTia.VB6Library.VB6TextBox()
        Me.fraLockIP = New DorteTia.VB6Library.VB6Frame()
        Me.txtLIP = New DorteTia.VB6Library.VB6TextBox()
        Me.lblIPtype = New DorteTia.VB6Library.VB6Label()
        Me.cmdRetest = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.Frame2 = New DorteTia.VB6Library.VB6Frame()
        Me.txtMAC = New DorteTia.VB6Library.VB6TextBox()
        Me.Frame1 = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.lblTest_009 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_008 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_007 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_006 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_005 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_004 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblTest_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label4_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label4_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblStatus = New DorteTia.VB6Library.VB6Label()
        Me.Label1_011 = New DorteTia.VB6Library.VB6Label()
        Me.Label1_010 = New DorteTia.VB6Library.VB6Label()
        Me.frmConnStat_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1_001 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line1_000 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.fraFW.SuspendLayout()
        Me.fraLockIP.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAbort
        '
        Me.cmdAbort.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbort.Location = New System.Drawing.Point(66, 175)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(129, 24)
        Me.cmdAbort.TabIndex = 28
        Me.cmdAbort.Text = "STOP TEST"
        Me.cmdAbort.UseVisualStyleBackColor = False
        Me.cmdAbort.Visible = False
        '
        'fraFW
        '
        Me.fraFW.BackColor = System.Drawing.SystemColors.Control
        Me.fraFW.Controls.Add(Me.txtFirmware)
        Me.fraFW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFW.Location = New System.Drawing.Point(32, 208)
        Me.fraFW.Name = "fraFW"
        Me.fraFW.Size = New System.Drawing.Size(197, 45)
        Me.fraFW.TabIndex = 26
        Me.fraFW.TabStop = False
        Me.fraFW.Text = "Firmware Version"
        '
        'txtFirmware
        '
        Me.txtFirmware.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirmware.Location = New System.Drawing.Point(6, 18)
        Me.txtFirmware.Name = "txtFirmware"
        Me.txtFirmware.ReadOnly = True
        Me.txtFirmware.Size = New System.Drawing.Size(183, 20)
        Me.txtFirmware.TabIndex = 27
        Me.txtFirmware.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdAnalyze
        '
        Me.cmdAnalyze.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnalyze.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnalyze.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnalyze.Location = New System.Drawing.Point(66, 175)
        Me.cmdAnalyze.Name = "cmdAnalyze"
        Me.cmdAnalyze.Size = New System.Drawing.Size(129, 24)
        Me.cmdAnalyze.TabIndex = 25
        Me.cmdAnalyze.Text = "Analyze Failure"
        Me.cmdAnalyze.UseVisualStyleBackColor = False
        Me.cmdAnalyze.Visible = False
        '
        'txtSIP
        '
        Me.txtSIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSIP.Location = New System.Drawing.Point(62, 396)
        Me.txtSIP.Name = "txtSIP"
        Me.txtSIP.ReadOnly = True
        Me.txtSIP.Size = New System.Drawing.Size(93, 20)
        Me.txtSIP.TabIndex = 22
        Me.txtSIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPort
        '
        Me.txtPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPort.Location = New System.Drawing.Point(198, 396)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.ReadOnly = True
        Me.txtPort.Size = New System.Drawing.Size(45, 20)
        Me.txtPort.TabIndex = 21
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'fraLockIP
        '
        Me.fraLockIP.BackColor = System.Drawing.SystemColors.Control
        Me.fraLockIP.Controls.Add(Me.txtLIP)
        Me.fraLockIP.Controls.Add(Me.lblIPtype)
        Me.fraLockIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLockIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLockIP.Location = New System.Drawing.Point(56, 314)
        Me.fraLockIP.Name = "fraLockIP"
        Me.fraLockIP.Size = New System.Drawing.Size(147, 67)
        Me.fraLockIP.TabIndex = 18
        Me.fraLockIP.TabStop = False
        Me.fraLockIP.Text = "Lock IP Address"
        '
        'txtLIP
        '
        Me.txtLIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLIP.Location = New System.Drawing.Point(14, 22)
        Me.txtLIP.Name = "txtLIP"
        Me.txtLIP.ReadOnly = True
        Me.txtLIP.Size = New System.Drawing.Size(117, 20)
        Me.txtLIP.TabIndex = 19
        Me.txtLIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIPtype
        '
        Me.lblIPtype.BackColor = System.Drawing.SystemColors.Control
        Me.lblIPtype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIPtype.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIPtype.Location = New System.Drawing.Point(72, 46)
        Me.lblIPtype.Name = "lblIPtype"
        Me.lblIPtype.Size = New System.Drawing.Size(55, 13)
        Me.lblIPtype.TabIndex = 20
        Me.lblIPtype.Text = "(Dynamic)"
        Me.lblIPtype.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdRetest
        '
        Me.cmdRetest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRetest.Enabled = False
        Me.cmdRetest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRetest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRetest.Location = New System.Drawing.Point(32, 428)
        Me.cmdRetest.Name = "cmdRetest"
        Me.cmdRetest.Size = New System.Drawing.Size(71, 29)
        Me.cmdRetest.TabIndex = 16
        Me.cmdRetest.Text = "Retest"
        Me.cmdRetest.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Enabled = False
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(152, 428)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(71, 29)
        Me.cmdClose.TabIndex = 15
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.txtMAC)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(58, 262)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(145, 45)
        Me.Frame2.TabIndex = 13
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "MAC Address"
        '
        'txtMAC
        '
        Me.txtMAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAC.Location = New System.Drawing.Point(6, 18)
        Me.txtMAC.Name = "txtMAC"
        Me.txtMAC.ReadOnly = True
        Me.txtMAC.Size = New System.Drawing.Size(133, 20)
        Me.txtMAC.TabIndex = 14
        Me.txtMAC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Frame1
        '
        Me.Frame1.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb1ThreeD
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.lblTest_009)
        Me.Frame1.Controls.Add(Me.lblTest_008)
        Me.Frame1.Controls.Add(Me.lblTest_007)
        Me.Frame1.Controls.Add(Me.lblTest_006)
        Me.Frame1.Controls.Add(Me.lblTest_005)
        Me.Frame1.Controls.Add(Me.lblTest_004)
        Me.Frame1.Controls.Add(Me.lblTest_003)
        Me.Frame1.Controls.Add(Me.lblTest_002)
        Me.Frame1.Controls.Add(Me.lblTest_001)
        Me.Frame1.Controls.Add(Me.lblTest_000)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(12, 26)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(243, 143)
        Me.Frame1.TabIndex = 0
        '
        'lblTest_009
        '
        Me.lblTest_009.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_009.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_009.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_009.Location = New System.Drawing.Point(174, 116)
        Me.lblTest_009.Name = "lblTest_009"
        Me.lblTest_009.Size = New System.Drawing.Size(53, 21)
        Me.lblTest_009.TabIndex = 10
        Me.lblTest_009.Text = "Pass"
        '
        'lblTest_008
        '
        Me.lblTest_008.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_008.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_008.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_008.Location = New System.Drawing.Point(8, 116)
        Me.lblTest_008.Name = "lblTest_008"
        Me.lblTest_008.Size = New System.Drawing.Size(147, 21)
        Me.lblTest_008.TabIndex = 9
        Me.lblTest_008.Text = "Database Connection"
        '
        'lblTest_007
        '
        Me.lblTest_007.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_007.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_007.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_007.Location = New System.Drawing.Point(174, 90)
        Me.lblTest_007.Name = "lblTest_007"
        Me.lblTest_007.Size = New System.Drawing.Size(53, 21)
        Me.lblTest_007.TabIndex = 8
        Me.lblTest_007.Text = "Pass"
        '
        'lblTest_006
        '
        Me.lblTest_006.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_006.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_006.Location = New System.Drawing.Point(8, 90)
        Me.lblTest_006.Name = "lblTest_006"
        Me.lblTest_006.Size = New System.Drawing.Size(147, 21)
        Me.lblTest_006.TabIndex = 7
        Me.lblTest_006.Text = "LockServer Communication"
        '
        'lblTest_005
        '
        Me.lblTest_005.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_005.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_005.Location = New System.Drawing.Point(174, 64)
        Me.lblTest_005.Name = "lblTest_005"
        Me.lblTest_005.Size = New System.Drawing.Size(53, 21)
        Me.lblTest_005.TabIndex = 6
        Me.lblTest_005.Text = "Pass"
        '
        'lblTest_004
        '
        Me.lblTest_004.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_004.Location = New System.Drawing.Point(8, 64)
        Me.lblTest_004.Name = "lblTest_004"
        Me.lblTest_004.Size = New System.Drawing.Size(147, 21)
        Me.lblTest_004.TabIndex = 5
        Me.lblTest_004.Text = "LockServer PING"
        '
        'lblTest_003
        '
        Me.lblTest_003.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_003.Location = New System.Drawing.Point(174, 38)
        Me.lblTest_003.Name = "lblTest_003"
        Me.lblTest_003.Size = New System.Drawing.Size(53, 21)
        Me.lblTest_003.TabIndex = 4
        Me.lblTest_003.Text = "Pass"
        '
        'lblTest_002
        '
        Me.lblTest_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_002.Location = New System.Drawing.Point(8, 38)
        Me.lblTest_002.Name = "lblTest_002"
        Me.lblTest_002.Size = New System.Drawing.Size(147, 21)
        Me.lblTest_002.TabIndex = 3
        Me.lblTest_002.Text = "IP Assignment"
        '
        'lblTest_001
        '
        Me.lblTest_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_001.ForeColor = System.Drawing.Color.Black
        Me.lblTest_001.Location = New System.Drawing.Point(174, 12)
        Me.lblTest_001.Name = "lblTest_001"
        Me.lblTest_001.Size = New System.Drawing.Size(53, 21)
        Me.lblTest_001.TabIndex = 2
        Me.lblTest_001.Text = "Pass"
        '
        'lblTest_000
        '
        Me.lblTest_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblTest_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTest_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTest_000.Location = New System.Drawing.Point(8, 12)
        Me.lblTest_000.Name = "lblTest_000"
        Me.lblTest_000.Size = New System.Drawing.Size(147, 21)
        Me.lblTest_000.TabIndex = 1
        Me.lblTest_000.Text = "SSID Validation"
        '
        'Label4_000
        '
        Me.Label4_000.AutoSize = True
        Me.Label4_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label4_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4_000.Location = New System.Drawing.Point(8, 400)
        Me.Label4_000.Name = "Label4_000"
        Me.Label4_000.Size = New System.Drawing.Size(54, 13)
        Me.Label4_000.TabIndex = 24
        Me.Label4_000.Text = "Server IP:"
        Me.Label4_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4_001
        '
        Me.Label4_001.AutoSize = True
        Me.Label4_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label4_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4_001.Location = New System.Drawing.Point(168, 400)
        Me.Label4_001.Name = "Label4_001"
        Me.Label4_001.Size = New System.Drawing.Size(29, 13)
        Me.Label4_001.TabIndex = 23
        Me.Label4_001.Text = "Port:"
        Me.Label4_001.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStatus
        '
        Me.lblStatus.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb0Flat
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Window
        Me.lblStatus.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblStatus.Location = New System.Drawing.Point(20, 468)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(223, 17)
        Me.lblStatus.TabIndex = 17
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1_011
        '
        Me.Label1_011.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_011.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_011.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_011.Location = New System.Drawing.Point(174, 8)
        Me.Label1_011.Name = "Label1_011"
        Me.Label1_011.Size = New System.Drawing.Size(51, 14)
        Me.Label1_011.TabIndex = 12
        Me.Label1_011.Text = "Status"
        Me.Label1_011.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1_010
        '
        Me.Label1_010.BackColor = System.Drawing.SystemColors.Control
        Me.Label1_010.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_010.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_010.Location = New System.Drawing.Point(18, 8)
        Me.Label1_010.Name = "Label1_010"
        Me.Label1_010.Size = New System.Drawing.Size(87, 14)
        Me.Label1_010.TabIndex = 11
        Me.Label1_010.Text = "Parameter"
        Me.Label1_010.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmConnStat_ShapeContainer
        '
        Me.frmConnStat_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmConnStat_ShapeContainer.Location = New System.Drawing.Point(0, 0)
        Me.frmConnStat_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.frmConnStat_ShapeContainer.Name = "frmConnStat_ShapeContainer"
        Me.frmConnStat_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1_001, Me.Line1_000})
        Me.frmConnStat_ShapeContainer.Size = New System.Drawing.Size(261, 491)
        Me.frmConnStat_ShapeContainer.TabIndex = 29
        Me.frmConnStat_ShapeContainer.TabStop = False
        '
        'Line1_001
        '
        Me.Line1_001.Name = "Line1_001"
        Me.Line1_001.X1_ = 170.0!
        Me.Line1_001.X2_ = 244.0!
        Me.Line1_001.Y1_ = 24.0!
        Me.Line1_001.Y2_ = 24.0!
        '
        'Line1_000
        '
        Me.Line1_000.Name = "Line1_000"
        Me.Line1_000.X1_ = 16.0!
        Me.Line1_000.X2_ = 134.0!
        Me.Line1_000.Y1_ = 24.0!
        Me.Line1_000.Y2_ = 24.0!
        '
        'frmConnStat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.ClientSize = New System.Drawing.Size(261, 491)
        Me.Controls.Add(Me.cmdAbort)
        Me.Controls.Add(Me.fraFW)
        Me.Controls.Add(Me.cmdAnalyze)
        Me.Controls.Add(Me.txtSIP)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.fraLockIP)
        Me.Controls.Add(Me.cmdRetest)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label4_000)
        Me.Controls.Add(Me.Label4_001)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Label1_011)
        Me.Controls.Add(Me.Label1_010)
        Me.Controls.Add(Me.frmConnStat_ShapeContainer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 4)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmConnStat"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Connection Status"
        Me.fraFW.ResumeLayout(False)
        Me.fraFW.PerformLayout()
        Me.fraLockIP.ResumeLayout(False)
        Me.fraLockIP.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents cmdAbort As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraFW As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtFirmware As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdAnalyze As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtSIP As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtPort As DorteTia.VB6Library.VB6TextBox
    Public WithEvents fraLockIP As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtLIP As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblIPtype As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdRetest As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Frame2 As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtMAC As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Frame1 As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents lblTest_009 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_008 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_007 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_006 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_005 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTest_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblStatus As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_011 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1_010 As DorteTia.VB6Library.VB6Label
    Public WithEvents frmConnStat_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line1_001 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line1_000 As DorteTia.VBPowerPack.VB6LinePP
End Class
