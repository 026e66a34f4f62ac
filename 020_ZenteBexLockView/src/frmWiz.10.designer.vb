Partial Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

#Region "Windows Form Designer generated code"
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        '
        'cmd_003
        '
        Me.cmd_003.Name = "cmd_003"
        Me.cmd_003.Size = New System.Drawing.Size(85, 37)
        Me.cmd_003.TabIndex = 53
        Me.cmd_003.UseVisualStyleBackColor = False
        '
        'cmd_000
        '
        Me.cmd_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_000.Location = New System.Drawing.Point(32, 18)
        Me.cmd_000.Name = "cmd_000"
        Me.cmd_000.Size = New System.Drawing.Size(85, 37)
        Me.cmd_000.TabIndex = 51
        Me.cmd_000.UseVisualStyleBackColor = False
        '
        'cmd_001
        '
        Me.cmd_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_001.Location = New System.Drawing.Point(32, 79)
        Me.cmd_001.Name = "cmd_001"
        Me.cmd_001.Size = New System.Drawing.Size(85, 37)
        Me.cmd_001.TabIndex = 50
        Me.cmd_001.UseVisualStyleBackColor = False
        '
        'cmd_002
        '
        Me.cmd_002.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_002.Location = New System.Drawing.Point(32, 140)
        Me.cmd_002.Name = "cmd_002"
        Me.cmd_002.Size = New System.Drawing.Size(85, 37)
        Me.cmd_002.TabIndex = 49
        Me.cmd_002.UseVisualStyleBackColor = False
        '
        'lblCmd_003
        '
        Me.lblCmd_003.BackColor = System.Drawing.SystemColors.Control
        Me.lblCmd_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCmd_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmd_003.Location = New System.Drawing.Point(146, 204)
        Me.lblCmd_003.Name = "lblCmd_003"
        Me.lblCmd_003.Size = New System.Drawing.Size(405, 35)
        Me.lblCmd_003.TabIndex = 56
        '
        'lblCmd_002
        '
        Me.lblCmd_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblCmd_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCmd_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmd_002.Location = New System.Drawing.Point(146, 143)
        Me.lblCmd_002.Name = "lblCmd_002"
        Me.lblCmd_002.Size = New System.Drawing.Size(405, 35)
        Me.lblCmd_002.TabIndex = 55
        '
        'lblCmd_001
        '
        Me.lblCmd_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblCmd_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCmd_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmd_001.Location = New System.Drawing.Point(146, 83)
        Me.lblCmd_001.Name = "lblCmd_001"
        Me.lblCmd_001.Size = New System.Drawing.Size(405, 35)
        Me.lblCmd_001.TabIndex = 54
        '
        'lblCmd_000
        '
        Me.lblCmd_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblCmd_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCmd_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmd_000.Location = New System.Drawing.Point(146, 22)
        Me.lblCmd_000.Name = "lblCmd_000"
        Me.lblCmd_000.Size = New System.Drawing.Size(405, 35)
        Me.lblCmd_000.TabIndex = 52
        '
        'cmdEvent_003
        '
        Me.cmdEvent_003.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEvent_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEvent_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEvent_003.Location = New System.Drawing.Point(514, 404)
        Me.cmdEvent_003.Name = "cmdEvent_003"
        Me.cmdEvent_003.Size = New System.Drawing.Size(79, 29)
        Me.cmdEvent_003.TabIndex = 2
        Me.cmdEvent_003.Text = "Save"
        Me.cmdEvent_003.UseVisualStyleBackColor = False
        '
        'cmdEvent_002
        '
        Me.cmdEvent_002.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEvent_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEvent_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEvent_002.Location = New System.Drawing.Point(330, 404)
        Me.cmdEvent_002.Name = "cmdEvent_002"
        Me.cmdEvent_002.Size = New System.Drawing.Size(79, 29)
        Me.cmdEvent_002.TabIndex = 0
        Me.cmdEvent_002.Text = "Next >>"
        Me.cmdEvent_002.UseVisualStyleBackColor = False
        '
        'cmdEvent_001
        '
        Me.cmdEvent_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEvent_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEvent_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEvent_001.Location = New System.Drawing.Point(212, 404)
        Me.cmdEvent_001.Name = "cmdEvent_001"
        Me.cmdEvent_001.Size = New System.Drawing.Size(79, 29)
        Me.cmdEvent_001.TabIndex = 4
        Me.cmdEvent_001.Text = "<< Back"
        Me.cmdEvent_001.UseVisualStyleBackColor = False
        '
        'cmdEvent_000
        '
        Me.cmdEvent_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEvent_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEvent_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEvent_000.Location = New System.Drawing.Point(28, 404)
        Me.cmdEvent_000.Name = "cmdEvent_000"
        Me.cmdEvent_000.Size = New System.Drawing.Size(79, 29)
        Me.cmdEvent_000.TabIndex = 166
        Me.cmdEvent_000.Text = "Exit"
        Me.cmdEvent_000.UseVisualStyleBackColor = False
        '
        'fraYN
        '
        Me.fraYN.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb3D
        Me.fraYN.BackColor = System.Drawing.SystemColors.Control
        Me.fraYN.Controls.Add(Me.cmdYN_001)
        Me.fraYN.Controls.Add(Me.cmdYN_000)
        Me.fraYN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraYN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraYN.Location = New System.Drawing.Point(4, 108)
        Me.fraYN.Name = "fraYN"
        Me.fraYN.Size = New System.Drawing.Size(613, 143)
        Me.fraYN.TabIndex = 27
        '
        'cmdYN_001
        '
        Me.cmdYN_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdYN_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdYN_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdYN_001.Location = New System.Drawing.Point(318, 62)
        Me.cmdYN_001.Name = "cmdYN_001"
        Me.cmdYN_001.Size = New System.Drawing.Size(75, 29)
        Me.cmdYN_001.TabIndex = 1
        Me.cmdYN_001.Text = "No"
        Me.cmdYN_001.UseVisualStyleBackColor = False
        '
        'cmdYN_000
        '
        Me.cmdYN_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdYN_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdYN_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdYN_000.Location = New System.Drawing.Point(216, 62)
        Me.cmdYN_000.Name = "cmdYN_000"
        Me.cmdYN_000.Size = New System.Drawing.Size(75, 29)
        Me.cmdYN_000.TabIndex = 28
        Me.cmdYN_000.Text = "Yes"
        Me.cmdYN_000.UseVisualStyleBackColor = False
        '
        'lblFrmCaption
        '
        Me.lblFrmCaption.BackColor = System.Drawing.Color.Blue
        Me.lblFrmCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFrmCaption.ForeColor = System.Drawing.Color.White
        Me.lblFrmCaption.Location = New System.Drawing.Point(22, 0)
        Me.lblFrmCaption.Name = "lblFrmCaption"
        Me.lblFrmCaption.Size = New System.Drawing.Size(267, 27)
        Me.lblFrmCaption.TabIndex = 5
        Me.lblFrmCaption.Text = "Wizard"
        '
        'frmWiz
        '
        Me.AcceptButton = Me.cmdEvent_002
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Blue
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbBSNone
        Me.ClientSize = New System.Drawing.Size(622, 443)
        Me.Controls.Add(Me.fraLst)
        Me.Controls.Add(Me.fraPRIRALIX)
        Me.Controls.Add(Me.fraOpt)
        Me.Controls.Add(Me.fraCmb)
        Me.Controls.Add(Me.fraFoot)
        Me.Controls.Add(Me.fraHead)
        Me.Controls.Add(Me.fraGalletecTimes)
        Me.Controls.Add(Me.fraDoorAlarm)
        Me.Controls.Add(Me.fraLanTimes)
        Me.Controls.Add(Me.fraTxt)
        Me.Controls.Add(Me.fraRB)
        Me.Controls.Add(Me.fraCmd)
        Me.Controls.Add(Me.cmdEvent_003)
        Me.Controls.Add(Me.cmdEvent_002)
        Me.Controls.Add(Me.cmdEvent_001)
        Me.Controls.Add(Me.cmdEvent_000)
        Me.Controls.Add(Me.fraYN)
        Me.Controls.Add(Me.lblFrmCaption)
        Me.Controls.Add(Me.fraAccess)
        Me.Controls.Add(Me.fraTempConfig)
        Me.Controls.Add(Me.fraSummary)
        Me.Name = "frmWiz"
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        CType(Me.jpImgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraAccess.ResumeLayout(False)
        Me.fraTempConfig.ResumeLayout(False)
        Me.FraLoggingFrequency.ResumeLayout(False)
        Me.FraLoggingFrequency.PerformLayout()
        Me.fraPermission.ResumeLayout(False)
        Me.fraPermission.PerformLayout()
        Me.fraUnits.ResumeLayout(False)
        Me.fraMinMax.ResumeLayout(False)
        Me.fraMinMax.PerformLayout()
        Me.fraFoot.ResumeLayout(False)
        CType(Me.rtbFoot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraHead.ResumeLayout(False)
        CType(Me.rtbHead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraOpt.ResumeLayout(False)
        Me.fraSummary.ResumeLayout(False)
        CType(Me.rtbSumHead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraGalletecTimes.ResumeLayout(False)
        Me.fraTimeSpecific.ResumeLayout(False)
        Me.fraTimeSpecific.PerformLayout()
        Me.fraLst.ResumeLayout(False)
        Me.fraDoorAlarm.ResumeLayout(False)
        Me.fraAlarm.ResumeLayout(False)
        Me.fraAlarm.PerformLayout()
        Me.fraLanTimes.ResumeLayout(False)
        Me.fraLAN.ResumeLayout(False)
        Me.fraLAN.PerformLayout()
        Me.fraPRIRALIX.ResumeLayout(False)
        CType(Me.rtbTBRhead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraAvail.ResumeLayout(False)
        Me.fraAvail.PerformLayout()
        Me.fraGroup.ResumeLayout(False)
        Me.fraTxt.ResumeLayout(False)
        Me.fraTxt.PerformLayout()
        Me.fraRB.ResumeLayout(False)
        Me.fraRB.PerformLayout()
        Me.fraCmb.ResumeLayout(False)
        Me.fraCmd.ResumeLayout(False)
        CType(Me.rtbCmdFoot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraYN.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
