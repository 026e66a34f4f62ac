<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTempCalibrator
  Inherits DorteTia.VB6Library.VB6Form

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

  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTempCalibrator))
    Me.tmrLiveTemp = New DorteTia.VB6Library.VB6Timer(Me.components)
    Me.fraTempUnit = New DorteTia.VB6Library.VB6Frame()
    Me.optTempUnit_001 = New DorteTia.VB6Library.VB6OptionButton()
    Me.optTempUnit_000 = New DorteTia.VB6Library.VB6OptionButton()
    Me.fraProbetype = New DorteTia.VB6Library.VB6Frame()
    Me.optProbeType_001 = New DorteTia.VB6Library.VB6OptionButton()
    Me.optProbeType_000 = New DorteTia.VB6Library.VB6OptionButton()
    Me.cmdExit = New DorteTia.VB6Library.VB6CommandButton()
    Me.rtbInstructions = New DorteTia.VB6Library.VB6RichTextBox()
    Me.fraCalData = New DorteTia.VB6Library.VB6Frame()
    Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
    Me.fraCalControls = New DorteTia.VB6Library.VB6FrameNoBorder()
    Me.cmdTarget_002 = New DorteTia.VB6Library.VB6CommandButton()
    Me.cmdTarget_001 = New DorteTia.VB6Library.VB6CommandButton()
    Me.cmdTarget_000 = New DorteTia.VB6Library.VB6CommandButton()
    Me.rtbCurrTemp = New DorteTia.VB6Library.VB6RichTextBox()
    Me.rtbTempState = New DorteTia.VB6Library.VB6RichTextBox()
    Me.lbl4 = New DorteTia.VB6Library.VB6Label()
    Me.lbl3 = New DorteTia.VB6Library.VB6Label()
    Me.txtTarget_002 = New DorteTia.VB6Library.VB6TextBox()
    Me.txtTarget_001 = New DorteTia.VB6Library.VB6TextBox()
    Me.cmdAccept = New DorteTia.VB6Library.VB6CommandButton()
    Me.txtTarget_000 = New DorteTia.VB6Library.VB6TextBox()
    Me.lblStatus = New DorteTia.VB6Library.VB6Label()
    Me.lblTempUnit = New DorteTia.VB6Library.VB6Label()
    Me.lblTarget_002 = New DorteTia.VB6Library.VB6Label()
    Me.lblTarget_001 = New DorteTia.VB6Library.VB6Label()
    Me.lbl2 = New DorteTia.VB6Library.VB6Label()
    Me.lblTarget_000 = New DorteTia.VB6Library.VB6Label()
    Me.fraCalType = New DorteTia.VB6Library.VB6Frame()
    Me.optCalPoints_002 = New DorteTia.VB6Library.VB6OptionButton()
    Me.optCalPoints_001 = New DorteTia.VB6Library.VB6OptionButton()
    Me.optCalPoints_000 = New DorteTia.VB6Library.VB6OptionButton()
    Me.lbl1 = New DorteTia.VB6Library.VB6Label()
    Me.fraTempUnit.SuspendLayout()
    Me.fraProbetype.SuspendLayout()
    Me.fraCalData.SuspendLayout()
    Me.fraCalControls.SuspendLayout()
    Me.fraCalType.SuspendLayout()
    CType(Me.rtbInstructions, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rtbCurrTemp, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.rtbTempState, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'tmrLiveTemp
    '
    Me.tmrLiveTemp.Name = "tmrLiveTemp"
    Me.tmrLiveTemp.ParentForm = Me
    Me.tmrLiveTemp.Name6 = "tmrLiveTemp"
    Me.tmrLiveTemp.Interval = 0
    '
    'fraTempUnit
    '
    Me.fraTempUnit.Name = "fraTempUnit"
    Me.fraTempUnit.Size = New System.Drawing.Size(165, 61)
    Me.fraTempUnit.Location = New System.Drawing.Point(14, 184)
    Me.fraTempUnit.Caption = "Preferred Temperature Unit"
    Me.fraTempUnit.TabIndex = 19
    Me.fraTempUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraTempUnit.BackColor = System.Drawing.SystemColors.Control
    Me.fraTempUnit.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'optTempUnit_001
    '
    Me.optTempUnit_001.Name = "optTempUnit_001"
    Me.optTempUnit_001.Size = New System.Drawing.Size(101, 17)
    Me.optTempUnit_001.Location = New System.Drawing.Point(20, 36)
    Me.optTempUnit_001.Caption = "Celsius"
    Me.optTempUnit_001.TabIndex = 21
    Me.optTempUnit_001.Value = True
    Me.optTempUnit_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optTempUnit_001.TabStop = True
    Me.optTempUnit_001.BackColor = System.Drawing.SystemColors.Control
    Me.optTempUnit_001.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'optTempUnit_000
    '
    Me.optTempUnit_000.Name = "optTempUnit_000"
    Me.optTempUnit_000.Size = New System.Drawing.Size(101, 17)
    Me.optTempUnit_000.Location = New System.Drawing.Point(20, 16)
    Me.optTempUnit_000.Caption = "Fahrenheit"
    Me.optTempUnit_000.TabIndex = 20
    Me.optTempUnit_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optTempUnit_000.TabStop = True
    Me.optTempUnit_000.BackColor = System.Drawing.SystemColors.Control
    Me.optTempUnit_000.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'fraProbetype
    '
    Me.fraProbetype.Name = "fraProbetype"
    Me.fraProbetype.Size = New System.Drawing.Size(165, 67)
    Me.fraProbetype.Location = New System.Drawing.Point(14, 106)
    Me.fraProbetype.Caption = "Probe Type"
    Me.fraProbetype.TabIndex = 16
    Me.fraProbetype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraProbetype.BackColor = System.Drawing.SystemColors.Control
    Me.fraProbetype.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'optProbeType_001
    '
    Me.optProbeType_001.Name = "optProbeType_001"
    Me.optProbeType_001.Size = New System.Drawing.Size(155, 17)
    Me.optProbeType_001.Location = New System.Drawing.Point(20, 40)
    Me.optProbeType_001.Caption = "Ultra-Low Temp Probe"
    Me.optProbeType_001.TabIndex = 18
    Me.optProbeType_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optProbeType_001.TabStop = True
    Me.optProbeType_001.BackColor = System.Drawing.SystemColors.Control
    Me.optProbeType_001.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'optProbeType_000
    '
    Me.optProbeType_000.Name = "optProbeType_000"
    Me.optProbeType_000.Size = New System.Drawing.Size(111, 17)
    Me.optProbeType_000.Location = New System.Drawing.Point(20, 20)
    Me.optProbeType_000.Caption = "Standard Probe"
    Me.optProbeType_000.TabIndex = 17
    Me.optProbeType_000.Value = True
    Me.optProbeType_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optProbeType_000.TabStop = True
    Me.optProbeType_000.BackColor = System.Drawing.SystemColors.Control
    Me.optProbeType_000.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'cmdExit
    '
    Me.cmdExit.Name = "cmdExit"
    Me.cmdExit.Size = New System.Drawing.Size(69, 19)
    Me.cmdExit.Location = New System.Drawing.Point(384, 568)
    Me.cmdExit.Caption = "Exit"
    Me.cmdExit.TabIndex = 9
    Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
    Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'rtbInstructions
    '
    Me.rtbInstructions.Name = "rtbInstructions"
    Me.rtbInstructions.Size = New System.Drawing.Size(259, 219)
    Me.rtbInstructions.Location = New System.Drawing.Point(196, 28)
    Me.rtbInstructions.TabIndex = 7
    Me.rtbInstructions.ReadOnly = True
    Me.rtbInstructions.TextRTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fcharset0 Arial;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\par }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
    Me.rtbInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rtbInstructions.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfNone
    Me.rtbInstructions.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
    Me.rtbInstructions.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
    '
    'fraCalData
    '
    Me.fraCalData.Name = "fraCalData"
    Me.fraCalData.Size = New System.Drawing.Size(437, 209)
    Me.fraCalData.Location = New System.Drawing.Point(20, 260)
    Me.fraCalData.Caption = "Calibration Data"
    Me.fraCalData.TabIndex = 4
    Me.fraCalData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraCalData.BackColor = System.Drawing.SystemColors.Control
    Me.fraCalData.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'cmdSave
    '
    Me.cmdSave.Name = "cmdSave"
    Me.cmdSave.Size = New System.Drawing.Size(85, 39)
    Me.cmdSave.Location = New System.Drawing.Point(238, 82)
    Me.cmdSave.Caption = "Save Cal Data to Lock"
    Me.cmdSave.TabIndex = 31
    Me.cmdSave.Visible = False
    Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
    Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'fraCalControls
    '
    Me.fraCalControls.Name = "fraCalControls"
    Me.fraCalControls.Size = New System.Drawing.Size(239, 117)
    Me.fraCalControls.Location = New System.Drawing.Point(160, 44)
    Me.fraCalControls.TabIndex = 23
    Me.fraCalControls.Visible = False
    Me.fraCalControls.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraCalControls.BackColor = System.Drawing.SystemColors.Control
    Me.fraCalControls.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'cmdTarget_002
    '
    Me.cmdTarget_002.Name = "cmdTarget_002"
    Me.cmdTarget_002.Size = New System.Drawing.Size(120, 21)
    Me.cmdTarget_002.Location = New System.Drawing.Point(0, 64)
    Me.cmdTarget_002.Caption = "Temperature Stable"
    Me.cmdTarget_002.TabIndex = 26
    Me.cmdTarget_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdTarget_002.BackColor = System.Drawing.SystemColors.Control
    Me.cmdTarget_002.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'cmdTarget_001
    '
    Me.cmdTarget_001.Name = "cmdTarget_001"
    Me.cmdTarget_001.Size = New System.Drawing.Size(120, 21)
    Me.cmdTarget_001.Location = New System.Drawing.Point(0, 32)
    Me.cmdTarget_001.Caption = "Temperature Stable"
    Me.cmdTarget_001.TabIndex = 25
    Me.cmdTarget_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdTarget_001.BackColor = System.Drawing.SystemColors.Control
    Me.cmdTarget_001.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'cmdTarget_000
    '
    Me.cmdTarget_000.Name = "cmdTarget_000"
    Me.cmdTarget_000.Size = New System.Drawing.Size(120, 21)
    Me.cmdTarget_000.Location = New System.Drawing.Point(0, 0)
    Me.cmdTarget_000.Caption = "Temperature Stable"
    Me.cmdTarget_000.TabIndex = 24
    Me.cmdTarget_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdTarget_000.BackColor = System.Drawing.SystemColors.Control
    Me.cmdTarget_000.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'rtbCurrTemp
    '
    Me.rtbCurrTemp.Name = "rtbCurrTemp"
    Me.rtbCurrTemp.Size = New System.Drawing.Size(67, 25)
    Me.rtbCurrTemp.Location = New System.Drawing.Point(154, 28)
    Me.rtbCurrTemp.TabIndex = 28
    Me.rtbCurrTemp.ReadOnly = True
    Me.rtbCurrTemp.TextRTF = "{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 Arial;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\lang1033\b\f0\fs20 -199.99" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\par }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
    Me.rtbCurrTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rtbCurrTemp.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfNone
    Me.rtbCurrTemp.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
    Me.rtbCurrTemp.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
    '
    'rtbTempState
    '
    Me.rtbTempState.Name = "rtbTempState"
    Me.rtbTempState.Size = New System.Drawing.Size(75, 25)
    Me.rtbTempState.Location = New System.Drawing.Point(150, 86)
    Me.rtbTempState.TabIndex = 30
    Me.rtbTempState.ReadOnly = True
    Me.rtbTempState.TextRTF = "{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 Arial;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\lang1033\b\f0\fs20 Unstable" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\par }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
    Me.rtbTempState.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rtbTempState.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfNone
    Me.rtbTempState.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
    Me.rtbTempState.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
    '
    'lbl4
    '
    Me.lbl4.Name = "lbl4"
    Me.lbl4.Size = New System.Drawing.Size(107, 17)
    Me.lbl4.Location = New System.Drawing.Point(134, 64)
    Me.lbl4.Caption = "Temperature State:"
    Me.lbl4.TabIndex = 29
    Me.lbl4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl4.AutoSize = False
    Me.lbl4.BackColor = System.Drawing.SystemColors.Control
    Me.lbl4.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'lbl3
    '
    Me.lbl3.Name = "lbl3"
    Me.lbl3.Size = New System.Drawing.Size(107, 17)
    Me.lbl3.Location = New System.Drawing.Point(138, 6)
    Me.lbl3.Caption = "Uncal'd Temperature:"
    Me.lbl3.TabIndex = 27
    Me.lbl3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl3.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.lbl3.AutoSize = False
    Me.lbl3.BackColor = System.Drawing.SystemColors.Control
    Me.lbl3.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'txtTarget_002
    '
    Me.txtTarget_002.Name = "txtTarget_002"
    Me.txtTarget_002.Size = New System.Drawing.Size(49, 19)
    Me.txtTarget_002.Location = New System.Drawing.Point(86, 108)
    Me.txtTarget_002.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
    Me.txtTarget_002.MaxLength = 7
    Me.txtTarget_002.TabIndex = 14
    Me.txtTarget_002.Text = "20.00"
    Me.txtTarget_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    '
    'txtTarget_001
    '
    Me.txtTarget_001.Name = "txtTarget_001"
    Me.txtTarget_001.Size = New System.Drawing.Size(49, 19)
    Me.txtTarget_001.Location = New System.Drawing.Point(86, 76)
    Me.txtTarget_001.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
    Me.txtTarget_001.MaxLength = 7
    Me.txtTarget_001.TabIndex = 12
    Me.txtTarget_001.Text = "0.00"
    Me.txtTarget_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    '
    'cmdAccept
    '
    Me.cmdAccept.Name = "cmdAccept"
    Me.cmdAccept.Size = New System.Drawing.Size(85, 39)
    Me.cmdAccept.Location = New System.Drawing.Point(44, 148)
    Me.cmdAccept.Caption = "Accept Target Points"
    Me.cmdAccept.TabIndex = 11
    Me.cmdAccept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdAccept.BackColor = System.Drawing.SystemColors.Control
    Me.cmdAccept.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'txtTarget_000
    '
    Me.txtTarget_000.Name = "txtTarget_000"
    Me.txtTarget_000.Size = New System.Drawing.Size(49, 19)
    Me.txtTarget_000.Location = New System.Drawing.Point(86, 44)
    Me.txtTarget_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
    Me.txtTarget_000.MaxLength = 7
    Me.txtTarget_000.TabIndex = 5
    Me.txtTarget_000.Text = "-20.00"
    Me.txtTarget_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    '
    'lblStatus
    '
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(229, 19)
    Me.lblStatus.Location = New System.Drawing.Point(192, 178)
    Me.lblStatus.TabIndex = 32
    Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblStatus.AutoSize = False
    Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
    Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'lblTempUnit
    '
    Me.lblTempUnit.Name = "lblTempUnit"
    Me.lblTempUnit.Size = New System.Drawing.Size(171, 15)
    Me.lblTempUnit.Location = New System.Drawing.Point(218, 16)
    Me.lblTempUnit.Caption = "Temperatures in Celsius"
    Me.lblTempUnit.TabIndex = 22
    Me.lblTempUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTempUnit.AutoSize = False
    Me.lblTempUnit.BackColor = System.Drawing.SystemColors.Control
    Me.lblTempUnit.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'lblTarget_002
    '
    Me.lblTarget_002.Name = "lblTarget_002"
    Me.lblTarget_002.Size = New System.Drawing.Size(53, 15)
    Me.lblTarget_002.Location = New System.Drawing.Point(22, 110)
    Me.lblTarget_002.Caption = "Cal Point 3"
    Me.lblTarget_002.TabIndex = 15
    Me.lblTarget_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTarget_002.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.lblTarget_002.AutoSize = False
    Me.lblTarget_002.BackColor = System.Drawing.SystemColors.Control
    Me.lblTarget_002.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'lblTarget_001
    '
    Me.lblTarget_001.Name = "lblTarget_001"
    Me.lblTarget_001.Size = New System.Drawing.Size(53, 15)
    Me.lblTarget_001.Location = New System.Drawing.Point(22, 78)
    Me.lblTarget_001.Caption = "Cal Point 2"
    Me.lblTarget_001.TabIndex = 13
    Me.lblTarget_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTarget_001.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.lblTarget_001.AutoSize = False
    Me.lblTarget_001.BackColor = System.Drawing.SystemColors.Control
    Me.lblTarget_001.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'lbl2
    '
    Me.lbl2.Name = "lbl2"
    Me.lbl2.Size = New System.Drawing.Size(145, 15)
    Me.lbl2.Location = New System.Drawing.Point(12, 20)
    Me.lbl2.Caption = "Target Temperature Points:"
    Me.lbl2.TabIndex = 10
    Me.lbl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl2.AutoSize = False
    Me.lbl2.BackColor = System.Drawing.SystemColors.Control
    Me.lbl2.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'lblTarget_000
    '
    Me.lblTarget_000.Name = "lblTarget_000"
    Me.lblTarget_000.Size = New System.Drawing.Size(53, 15)
    Me.lblTarget_000.Location = New System.Drawing.Point(22, 46)
    Me.lblTarget_000.Caption = "Cal Point 1"
    Me.lblTarget_000.TabIndex = 6
    Me.lblTarget_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTarget_000.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.lblTarget_000.AutoSize = False
    Me.lblTarget_000.BackColor = System.Drawing.SystemColors.Control
    Me.lblTarget_000.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'fraCalType
    '
    Me.fraCalType.Name = "fraCalType"
    Me.fraCalType.Size = New System.Drawing.Size(165, 83)
    Me.fraCalType.Location = New System.Drawing.Point(14, 14)
    Me.fraCalType.Caption = "Calibration Type"
    Me.fraCalType.TabIndex = 0
    Me.fraCalType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraCalType.BackColor = System.Drawing.SystemColors.Control
    Me.fraCalType.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'optCalPoints_002
    '
    Me.optCalPoints_002.Name = "optCalPoints_002"
    Me.optCalPoints_002.Size = New System.Drawing.Size(129, 17)
    Me.optCalPoints_002.Location = New System.Drawing.Point(20, 58)
    Me.optCalPoints_002.Caption = "3-Point Calibration"
    Me.optCalPoints_002.TabIndex = 3
    Me.optCalPoints_002.Value = True
    Me.optCalPoints_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optCalPoints_002.TabStop = True
    Me.optCalPoints_002.BackColor = System.Drawing.SystemColors.Control
    Me.optCalPoints_002.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'optCalPoints_001
    '
    Me.optCalPoints_001.Name = "optCalPoints_001"
    Me.optCalPoints_001.Size = New System.Drawing.Size(129, 17)
    Me.optCalPoints_001.Location = New System.Drawing.Point(20, 40)
    Me.optCalPoints_001.Caption = "2-Point Calibration"
    Me.optCalPoints_001.TabIndex = 2
    Me.optCalPoints_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optCalPoints_001.TabStop = True
    Me.optCalPoints_001.BackColor = System.Drawing.SystemColors.Control
    Me.optCalPoints_001.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'optCalPoints_000
    '
    Me.optCalPoints_000.Name = "optCalPoints_000"
    Me.optCalPoints_000.Size = New System.Drawing.Size(129, 17)
    Me.optCalPoints_000.Location = New System.Drawing.Point(20, 22)
    Me.optCalPoints_000.Caption = "1-Point Calibration"
    Me.optCalPoints_000.TabIndex = 1
    Me.optCalPoints_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optCalPoints_000.TabStop = True
    Me.optCalPoints_000.BackColor = System.Drawing.SystemColors.Control
    Me.optCalPoints_000.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'lbl1
    '
    Me.lbl1.Name = "lbl1"
    Me.lbl1.Size = New System.Drawing.Size(95, 15)
    Me.lbl1.Location = New System.Drawing.Point(274, 10)
    Me.lbl1.Caption = "Instructions"
    Me.lbl1.TabIndex = 8
    Me.lbl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl1.AutoSize = False
    Me.lbl1.BackColor = System.Drawing.SystemColors.Control
    Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
    '
    'frmTempCalibrator
    '
    Me.Name = "frmTempCalibrator"
    Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
    Me.Caption = "Temperature Calibrator"
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaxButton = False
    Me.MinButton = False
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
    Me.ShowInTaskbar = False
    Me.Location = New System.Drawing.Point(0, 4)
    Me.ClientSize = New System.Drawing.Size(474, 596)
    Me.Controls.Add(Me.fraTempUnit)
    Me.fraTempUnit.Controls.Add(Me.optTempUnit_001)
    Me.fraTempUnit.Controls.Add(Me.optTempUnit_000)
    Me.Controls.Add(Me.fraProbetype)
    Me.fraProbetype.Controls.Add(Me.optProbeType_001)
    Me.fraProbetype.Controls.Add(Me.optProbeType_000)
    Me.Controls.Add(Me.cmdExit)
    Me.Controls.Add(Me.rtbInstructions)
    Me.Controls.Add(Me.fraCalData)
    Me.fraCalData.Controls.Add(Me.cmdSave)
    Me.fraCalData.Controls.Add(Me.fraCalControls)
    Me.fraCalControls.Controls.Add(Me.cmdTarget_002)
    Me.fraCalControls.Controls.Add(Me.cmdTarget_001)
    Me.fraCalControls.Controls.Add(Me.cmdTarget_000)
    Me.fraCalControls.Controls.Add(Me.rtbCurrTemp)
    Me.fraCalControls.Controls.Add(Me.rtbTempState)
    Me.fraCalControls.Controls.Add(Me.lbl4)
    Me.fraCalControls.Controls.Add(Me.lbl3)
    Me.fraCalData.Controls.Add(Me.txtTarget_002)
    Me.fraCalData.Controls.Add(Me.txtTarget_001)
    Me.fraCalData.Controls.Add(Me.cmdAccept)
    Me.fraCalData.Controls.Add(Me.txtTarget_000)
    Me.fraCalData.Controls.Add(Me.lblStatus)
    Me.fraCalData.Controls.Add(Me.lblTempUnit)
    Me.fraCalData.Controls.Add(Me.lblTarget_002)
    Me.fraCalData.Controls.Add(Me.lblTarget_001)
    Me.fraCalData.Controls.Add(Me.lbl2)
    Me.fraCalData.Controls.Add(Me.lblTarget_000)
    Me.Controls.Add(Me.fraCalType)
    Me.fraCalType.Controls.Add(Me.optCalPoints_002)
    Me.fraCalType.Controls.Add(Me.optCalPoints_001)
    Me.fraCalType.Controls.Add(Me.optCalPoints_000)
    Me.Controls.Add(Me.lbl1)
    CType(Me.rtbInstructions, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rtbCurrTemp, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.rtbTempState, System.ComponentModel.ISupportInitialize).EndInit()
    Me.fraTempUnit.ResumeLayout(False)
    Me.fraProbetype.ResumeLayout(False)
    Me.fraCalData.ResumeLayout(False)
    Me.fraCalControls.ResumeLayout(False)
    Me.fraCalType.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Public WithEvents tmrLiveTemp As DorteTia.VB6Library.VB6Timer
  Public WithEvents fraTempUnit As DorteTia.VB6Library.VB6Frame
  Public WithEvents optTempUnit_001 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optTempUnit_000 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents fraProbetype As DorteTia.VB6Library.VB6Frame
  Public WithEvents optProbeType_001 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optProbeType_000 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents cmdExit As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents rtbInstructions As DorteTia.VB6Library.VB6RichTextBox
  Public WithEvents fraCalData As DorteTia.VB6Library.VB6Frame
  Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents fraCalControls As DorteTia.VB6Library.VB6FrameNoBorder
  Public WithEvents cmdTarget_002 As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdTarget_001 As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdTarget_000 As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents rtbCurrTemp As DorteTia.VB6Library.VB6RichTextBox
  Public WithEvents rtbTempState As DorteTia.VB6Library.VB6RichTextBox
  Public WithEvents lbl4 As DorteTia.VB6Library.VB6Label
  Public WithEvents lbl3 As DorteTia.VB6Library.VB6Label
  Public WithEvents txtTarget_002 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtTarget_001 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents cmdAccept As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents txtTarget_000 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents lblStatus As DorteTia.VB6Library.VB6Label
  Public WithEvents lblTempUnit As DorteTia.VB6Library.VB6Label
  Public WithEvents lblTarget_002 As DorteTia.VB6Library.VB6Label
  Public WithEvents lblTarget_001 As DorteTia.VB6Library.VB6Label
  Public WithEvents lbl2 As DorteTia.VB6Library.VB6Label
  Public WithEvents lblTarget_000 As DorteTia.VB6Library.VB6Label
  Public WithEvents fraCalType As DorteTia.VB6Library.VB6Frame
  Public WithEvents optCalPoints_002 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optCalPoints_001 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents optCalPoints_000 As DorteTia.VB6Library.VB6OptionButton
  Public WithEvents lbl1 As DorteTia.VB6Library.VB6Label
End Class
