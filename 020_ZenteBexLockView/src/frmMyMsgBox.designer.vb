<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMyMsgBox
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

    Public WithEvents chkNoMore As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents rtbMyMsg As DorteTia.VB6Library.VB6RichTextBox
    Public WithEvents cmd_001 As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmd_000 As DorteTia.VB6Library.VB6CommandButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMyMsgBox))
        Me.chkNoMore = New DorteTia.VB6Library.VB6CheckBox()
        Me.rtbMyMsg = New DorteTia.VB6Library.VB6RichTextBox()
        Me.cmd_001 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmd_000 = New DorteTia.VB6Library.VB6CommandButton()
        CType(Me.rtbMyMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkNoMore
        '
        Me.chkNoMore.BackColor = System.Drawing.SystemColors.Control
        Me.chkNoMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoMore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoMore.Location = New System.Drawing.Point(12, 112)
        Me.chkNoMore.Name = "chkNoMore"
        Me.chkNoMore.Size = New System.Drawing.Size(357, 17)
        Me.chkNoMore.TabIndex = 3
        Me.chkNoMore.UseVisualStyleBackColor = False
        '
        'rtbMyMsg
        '
        Me.rtbMyMsg.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ccFlat
        Me.rtbMyMsg.BackColor = System.Drawing.SystemColors.Control
        Me.rtbMyMsg.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.ccNone
        Me.rtbMyMsg.BulletIndent = 0.0!
        Me.rtbMyMsg.EnableAutoDragDrop = True
        Me.rtbMyMsg.FileName = Nothing
        Me.rtbMyMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbMyMsg.Location = New System.Drawing.Point(24, 20)
        Me.rtbMyMsg.Name = "rtbMyMsg"
        Me.rtbMyMsg.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
        Me.rtbMyMsg.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
        Me.rtbMyMsg.ReadOnly = True
        Me.rtbMyMsg.RightMargin = 0.0!
        Me.rtbMyMsg.Size = New System.Drawing.Size(323, 81)
        Me.rtbMyMsg.TabIndex = 2
        Me.rtbMyMsg.Text = ""
        '
        'cmd_001
        '
        Me.cmd_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_001.Location = New System.Drawing.Point(200, 136)
        Me.cmd_001.Name = "cmd_001"
        Me.cmd_001.Size = New System.Drawing.Size(75, 25)
        Me.cmd_001.TabIndex = 1
        Me.cmd_001.Text = "No"
        Me.cmd_001.UseVisualStyleBackColor = False
        Me.cmd_001.Visible = False
        '
        'cmd_000
        '
        Me.cmd_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_000.Location = New System.Drawing.Point(106, 136)
        Me.cmd_000.Name = "cmd_000"
        Me.cmd_000.Size = New System.Drawing.Size(75, 25)
        Me.cmd_000.TabIndex = 0
        Me.cmd_000.Text = "Yes"
        Me.cmd_000.UseVisualStyleBackColor = False
        Me.cmd_000.Visible = False
        '
        'frmMyMsgBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.ClientSize = New System.Drawing.Size(377, 176)
        Me.Controls.Add(Me.chkNoMore)
        Me.Controls.Add(Me.rtbMyMsg)
        Me.Controls.Add(Me.cmd_001)
        Me.Controls.Add(Me.cmd_000)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 4)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmMyMsgBox"
        Me.ShowInTaskbar = False
        Me.Text = "MyMsgBox"
        CType(Me.rtbMyMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
