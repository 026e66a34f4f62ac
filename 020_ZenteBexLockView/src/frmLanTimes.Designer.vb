<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLanTimes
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

    Public WithEvents cmdExit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraLANTimes As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtLanTimeMM_000 As DorteTia.VB6Library.VB6TextBox
    Public txtLanTimeMM As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public WithEvents txtLanTimeHH_000 As DorteTia.VB6Library.VB6TextBox
    Public txtLanTimeHH As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public WithEvents lblLanTimes_000 As DorteTia.VB6Library.VB6Label
    Public lblLanTimes As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public WithEvents lblLanMins_000 As DorteTia.VB6Library.VB6Label
    Public lblLanMins As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public WithEvents lblC_000 As DorteTia.VB6Library.VB6Label
    Public lblC As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLanTimes))
        Me.cmdExit = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraLANTimes = New DorteTia.VB6Library.VB6Frame()
        Me.txtLanTimeMM_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLanTimeHH_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblLanTimes_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblLanMins_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblC_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblRadType = New System.Windows.Forms.Label()
        Me.checkBox = New System.Windows.Forms.CheckBox()
        Me.fraLANTimes.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(170, 176)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(83, 29)
        Me.cmdExit.TabIndex = 5
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(62, 176)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(83, 29)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fraLANTimes
        '
        Me.fraLANTimes.BackColor = System.Drawing.SystemColors.Control
        Me.fraLANTimes.Controls.Add(Me.txtLanTimeMM_000)
        Me.fraLANTimes.Controls.Add(Me.txtLanTimeHH_000)
        Me.fraLANTimes.Controls.Add(Me.lblLanTimes_000)
        Me.fraLANTimes.Controls.Add(Me.lblLanMins_000)
        Me.fraLANTimes.Controls.Add(Me.lblC_000)
        Me.fraLANTimes.Enabled = False
        Me.fraLANTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLANTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLANTimes.Location = New System.Drawing.Point(34, 36)
        Me.fraLANTimes.Name = "fraLANTimes"
        Me.fraLANTimes.Size = New System.Drawing.Size(239, 119)
        Me.fraLANTimes.TabIndex = 3
        Me.fraLANTimes.TabStop = False
        '
        'txtLanTimeMM_000
        '
        Me.txtLanTimeMM_000.Enabled = False
        Me.txtLanTimeMM_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLanTimeMM_000.Location = New System.Drawing.Point(142, 14)
        Me.txtLanTimeMM_000.MaxLength = 2
        Me.txtLanTimeMM_000.Name = "txtLanTimeMM_000"
        Me.txtLanTimeMM_000.Size = New System.Drawing.Size(21, 20)
        Me.txtLanTimeMM_000.TabIndex = 2
        Me.txtLanTimeMM_000.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLanTimeHH_000
        '
        Me.txtLanTimeHH_000.Enabled = False
        Me.txtLanTimeHH_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLanTimeHH_000.Location = New System.Drawing.Point(112, 14)
        Me.txtLanTimeHH_000.MaxLength = 2
        Me.txtLanTimeHH_000.Name = "txtLanTimeHH_000"
        Me.txtLanTimeHH_000.Size = New System.Drawing.Size(21, 20)
        Me.txtLanTimeHH_000.TabIndex = 1
        Me.txtLanTimeHH_000.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLanTimes_000
        '
        Me.lblLanTimes_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanTimes_000.Enabled = False
        Me.lblLanTimes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanTimes_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanTimes_000.Location = New System.Drawing.Point(11, 18)
        Me.lblLanTimes_000.Name = "lblLanTimes_000"
        Me.lblLanTimes_000.Size = New System.Drawing.Size(100, 13)
        Me.lblLanTimes_000.TabIndex = 8
        Me.lblLanTimes_000.Text = "Update Interval:"
        '
        'lblLanMins_000
        '
        Me.lblLanMins_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanMins_000.Enabled = False
        Me.lblLanMins_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanMins_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanMins_000.Location = New System.Drawing.Point(172, 18)
        Me.lblLanMins_000.Name = "lblLanMins_000"
        Me.lblLanMins_000.Size = New System.Drawing.Size(59, 13)
        Me.lblLanMins_000.TabIndex = 7
        Me.lblLanMins_000.Text = "hh:mm"
        '
        'lblC_000
        '
        Me.lblC_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblC_000.Enabled = False
        Me.lblC_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblC_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblC_000.Location = New System.Drawing.Point(136, 16)
        Me.lblC_000.Name = "lblC_000"
        Me.lblC_000.Size = New System.Drawing.Size(2, 17)
        Me.lblC_000.TabIndex = 6
        Me.lblC_000.Text = ":"
        '
        'lblRadType
        '
        Me.lblRadType.AutoSize = True
        Me.lblRadType.Location = New System.Drawing.Point(290, 4)
        Me.lblRadType.Name = "lblRadType"
        Me.lblRadType.Size = New System.Drawing.Size(19, 13)
        Me.lblRadType.TabIndex = 6
        Me.lblRadType.Text = "    "
        '
        'checkBox
        '
        Me.checkBox.AutoSize = True
        Me.checkBox.Location = New System.Drawing.Point(34, 12)
        Me.checkBox.Name = "checkBox"
        Me.checkBox.Size = New System.Drawing.Size(149, 17)
        Me.checkBox.TabIndex = 7
        Me.checkBox.Text = "Disable Lock LAN module"
        Me.checkBox.UseVisualStyleBackColor = True
        '
        'frmLanTimes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDouble
        Me.ClientSize = New System.Drawing.Size(313, 223)
        Me.Controls.Add(Me.checkBox)
        Me.Controls.Add(Me.lblRadType)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraLANTimes)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 4)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmLanTimes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Network eLock Scheduler"
        Me.fraLANTimes.ResumeLayout(False)
        Me.fraLANTimes.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRadType As Label
    Friend WithEvents checkBox As CheckBox
End Class
