<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoreWindows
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
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Public WithEvents lbl1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTemperatureCalibration As DorteTia.VB6Library.VB6Label
    Public WithEvents lblShowLvServ As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl3 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl4 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl2 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl6 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl25 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl20 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl11 As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMoreWindows))
        Me.lbl1 = New DorteTia.VB6Library.VB6Label()
        Me.lblTemperatureCalibration = New DorteTia.VB6Library.VB6Label()
        Me.lblShowLvServ = New DorteTia.VB6Library.VB6Label()
        Me.lbl3 = New DorteTia.VB6Library.VB6Label()
        Me.lbl4 = New DorteTia.VB6Library.VB6Label()
        Me.lbl2 = New DorteTia.VB6Library.VB6Label()
        Me.lbl6 = New DorteTia.VB6Library.VB6Label()
        Me.lbl25 = New DorteTia.VB6Library.VB6Label()
        Me.lbl20 = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.lbl11 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl1.Location = New System.Drawing.Point(16, 258)
        Me.lbl1.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(481, 17)
        Me.lbl1.TabIndex = 10
        Me.lbl1.Text = "End Backup lsLogs............................. SAVELSLOGOFF"
        '
        'lblTemperatureCalibration
        '
        Me.lblTemperatureCalibration.BackColor = System.Drawing.SystemColors.Control
        Me.lblTemperatureCalibration.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblTemperatureCalibration.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTemperatureCalibration.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTemperatureCalibration.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTemperatureCalibration.Location = New System.Drawing.Point(16, 196)
        Me.lblTemperatureCalibration.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lblTemperatureCalibration.Name = "lblTemperatureCalibration"
        Me.lblTemperatureCalibration.Size = New System.Drawing.Size(481, 17)
        Me.lblTemperatureCalibration.TabIndex = 9
        Me.lblTemperatureCalibration.Text = "Temperature calibration......................... TempCal"
        Me.lblTemperatureCalibration.Visible = False
        '
        'lblShowLvServ
        '
        Me.lblShowLvServ.BackColor = System.Drawing.SystemColors.Control
        Me.lblShowLvServ.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblShowLvServ.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblShowLvServ.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShowLvServ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblShowLvServ.Location = New System.Drawing.Point(16, 164)
        Me.lblShowLvServ.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lblShowLvServ.Name = "lblShowLvServ"
        Me.lblShowLvServ.Size = New System.Drawing.Size(481, 17)
        Me.lblShowLvServ.TabIndex = 8
        Me.lblShowLvServ.Text = "Show LockServ interface......................... ShowLvServ"
        '
        'lbl3
        '
        Me.lbl3.BackColor = System.Drawing.SystemColors.Control
        Me.lbl3.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl3.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl3.Location = New System.Drawing.Point(16, 104)
        Me.lbl3.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(481, 17)
        Me.lbl3.TabIndex = 7
        Me.lbl3.Text = "Scan Params .................................... scanparams"
        '
        'lbl4
        '
        Me.lbl4.BackColor = System.Drawing.SystemColors.Control
        Me.lbl4.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl4.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl4.Location = New System.Drawing.Point(16, 228)
        Me.lbl4.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(481, 17)
        Me.lbl4.TabIndex = 6
        Me.lbl4.Text = "Backup lsLogs.................................. SAVELSLOGON"
        '
        'lbl2
        '
        Me.lbl2.BackColor = System.Drawing.SystemColors.Control
        Me.lbl2.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl2.Location = New System.Drawing.Point(16, 75)
        Me.lbl2.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(481, 17)
        Me.lbl2.TabIndex = 5
        Me.lbl2.Text = "Firmware Manager .................................... FWMGR"
        '
        'lbl6
        '
        Me.lbl6.BackColor = System.Drawing.SystemColors.Control
        Me.lbl6.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl6.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl6.Location = New System.Drawing.Point(16, 46)
        Me.lbl6.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(481, 17)
        Me.lbl6.TabIndex = 4
        Me.lbl6.Text = "Batchcode Programmer GEN 3............ JSKERLSMV73HANFV9DFN"
        Me.lbl6.Visible = False
        '
        'lbl25
        '
        Me.lbl25.BackColor = System.Drawing.SystemColors.Control
        Me.lbl25.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl25.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl25.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl25.Location = New System.Drawing.Point(18, 362)
        Me.lbl25.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl25.Name = "lbl25"
        Me.lbl25.Size = New System.Drawing.Size(305, 17)
        Me.lbl25.TabIndex = 3
        Me.lbl25.Text = "Enter a Window Code..."
        '
        'lbl20
        '
        Me.lbl20.BackColor = System.Drawing.SystemColors.Control
        Me.lbl20.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl20.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl20.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl20.Location = New System.Drawing.Point(16, 134)
        Me.lbl20.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl20.Name = "lbl20"
        Me.lbl20.Size = New System.Drawing.Size(481, 17)
        Me.lbl20.TabIndex = 2
        Me.lbl20.Text = "Manufacturer's Screen ................ ZKJHNR83JSALF81LF89M"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(80, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(153, 27)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Lock Stuff"
        '
        'lbl11
        '
        Me.lbl11.BackColor = System.Drawing.SystemColors.Control
        Me.lbl11.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl11.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl11.Location = New System.Drawing.Point(18, 312)
        Me.lbl11.MousePointer = DorteTia.VB6Library.VBRUN.MousePointerConstants.vbCustom
        Me.lbl11.Name = "lbl11"
        Me.lbl11.Size = New System.Drawing.Size(305, 17)
        Me.lbl11.TabIndex = 0
        Me.lbl11.Text = "Change More Windows Password"
        '
        'frmMoreWindows
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.ClientSize = New System.Drawing.Size(515, 390)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.lblTemperatureCalibration)
        Me.Controls.Add(Me.lblShowLvServ)
        Me.Controls.Add(Me.lbl3)
        Me.Controls.Add(Me.lbl4)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lbl6)
        Me.Controls.Add(Me.lbl25)
        Me.Controls.Add(Me.lbl20)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl11)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, -3)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.MouseIcon = CType(resources.GetObject("$this.MouseIcon"), System.Drawing.Icon)
        Me.Name = "frmMoreWindows"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "More Windows..."
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
