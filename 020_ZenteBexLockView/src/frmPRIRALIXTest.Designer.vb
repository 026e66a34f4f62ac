<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPRIRALIXTest
    Inherits System.Windows.Forms.Form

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
        Me.btn1 = New DevExpress.XtraEditors.SimpleButton()
        Me.btn2 = New DevExpress.XtraEditors.SimpleButton()
        Me.btn4 = New DevExpress.XtraEditors.SimpleButton()
        Me.btn3 = New DevExpress.XtraEditors.SimpleButton()
        Me.btn6 = New DevExpress.XtraEditors.SimpleButton()
        Me.btn5 = New DevExpress.XtraEditors.SimpleButton()
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        Me.lbl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lbl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lbl3 = New DevExpress.XtraEditors.LabelControl()
        Me.lbl4 = New DevExpress.XtraEditors.LabelControl()
        Me.lbl5 = New DevExpress.XtraEditors.LabelControl()
        Me.lbl6 = New DevExpress.XtraEditors.LabelControl()
        Me.lbl1b = New DevExpress.XtraEditors.LabelControl()
        Me.lbl2b = New DevExpress.XtraEditors.LabelControl()
        Me.lbl3b = New DevExpress.XtraEditors.LabelControl()
        Me.lbl4b = New DevExpress.XtraEditors.LabelControl()
        Me.lbl5b = New DevExpress.XtraEditors.LabelControl()
        Me.lbl6b = New DevExpress.XtraEditors.LabelControl()
        Me.lblStatus = New DevExpress.XtraEditors.LabelControl()
        Me.btnAbort = New DevExpress.XtraEditors.SimpleButton()
        Me.tmrProcessLog = New System.Windows.Forms.Timer(Me.components)
        Me.lblLSN = New DevExpress.XtraEditors.LabelControl()
        Me.txtLSN = New DevExpress.XtraEditors.TextEdit()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLSN.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn1
        '
        Me.btn1.Location = New System.Drawing.Point(12, 147)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(190, 22)
        Me.btn1.TabIndex = 0
        Me.btn1.Text = "btn1"
        Me.btn1.Visible = False
        '
        'btn2
        '
        Me.btn2.Location = New System.Drawing.Point(12, 202)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(190, 22)
        Me.btn2.TabIndex = 1
        Me.btn2.Text = "btn2"
        Me.btn2.Visible = False
        '
        'btn4
        '
        Me.btn4.Location = New System.Drawing.Point(12, 312)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(190, 22)
        Me.btn4.TabIndex = 3
        Me.btn4.Text = "btn4"
        Me.btn4.Visible = False
        '
        'btn3
        '
        Me.btn3.Location = New System.Drawing.Point(12, 257)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(190, 22)
        Me.btn3.TabIndex = 2
        Me.btn3.Text = "btn3"
        Me.btn3.Visible = False
        '
        'btn6
        '
        Me.btn6.Location = New System.Drawing.Point(12, 422)
        Me.btn6.Name = "btn6"
        Me.btn6.Size = New System.Drawing.Size(190, 22)
        Me.btn6.TabIndex = 5
        Me.btn6.Text = "btn6"
        Me.btn6.Visible = False
        '
        'btn5
        '
        Me.btn5.Location = New System.Drawing.Point(12, 367)
        Me.btn5.Name = "btn5"
        Me.btn5.Size = New System.Drawing.Size(190, 22)
        Me.btn5.TabIndex = 4
        Me.btn5.Text = "btn5"
        Me.btn5.Visible = False
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Location = New System.Drawing.Point(22, 19)
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.AllowMouseWheel = False
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(0,Short), "OEM"), New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(1,Short), "Elock4 (Fridge)"), New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(2,Short), "Other")})
        Me.RadioGroup1.Size = New System.Drawing.Size(427, 50)
        Me.RadioGroup1.TabIndex = 6
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(12, 128)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(16, 13)
        Me.lbl1.TabIndex = 7
        Me.lbl1.Text = "lbl1"
        Me.lbl1.Visible = False
        '
        'lbl2
        '
        Me.lbl2.Location = New System.Drawing.Point(12, 183)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(16, 13)
        Me.lbl2.TabIndex = 8
        Me.lbl2.Text = "lbl2"
        Me.lbl2.Visible = False
        '
        'lbl3
        '
        Me.lbl3.Location = New System.Drawing.Point(12, 238)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(16, 13)
        Me.lbl3.TabIndex = 9
        Me.lbl3.Text = "lbl3"
        Me.lbl3.Visible = False
        '
        'lbl4
        '
        Me.lbl4.Location = New System.Drawing.Point(12, 293)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(16, 13)
        Me.lbl4.TabIndex = 10
        Me.lbl4.Text = "lbl4"
        Me.lbl4.Visible = False
        '
        'lbl5
        '
        Me.lbl5.Location = New System.Drawing.Point(12, 348)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(16, 13)
        Me.lbl5.TabIndex = 11
        Me.lbl5.Text = "lbl5"
        Me.lbl5.Visible = False
        '
        'lbl6
        '
        Me.lbl6.Location = New System.Drawing.Point(12, 403)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(16, 13)
        Me.lbl6.TabIndex = 12
        Me.lbl6.Text = "lbl6"
        Me.lbl6.Visible = False
        '
        'lbl1b
        '
        Me.lbl1b.Location = New System.Drawing.Point(208, 156)
        Me.lbl1b.Name = "lbl1b"
        Me.lbl1b.Size = New System.Drawing.Size(22, 13)
        Me.lbl1b.TabIndex = 13
        Me.lbl1b.Text = "lbl1b"
        Me.lbl1b.Visible = False
        '
        'lbl2b
        '
        Me.lbl2b.Location = New System.Drawing.Point(208, 211)
        Me.lbl2b.Name = "lbl2b"
        Me.lbl2b.Size = New System.Drawing.Size(22, 13)
        Me.lbl2b.TabIndex = 14
        Me.lbl2b.Text = "lbl2b"
        Me.lbl2b.Visible = False
        '
        'lbl3b
        '
        Me.lbl3b.Location = New System.Drawing.Point(208, 266)
        Me.lbl3b.Name = "lbl3b"
        Me.lbl3b.Size = New System.Drawing.Size(22, 13)
        Me.lbl3b.TabIndex = 15
        Me.lbl3b.Text = "lbl3b"
        Me.lbl3b.Visible = False
        '
        'lbl4b
        '
        Me.lbl4b.Location = New System.Drawing.Point(208, 321)
        Me.lbl4b.Name = "lbl4b"
        Me.lbl4b.Size = New System.Drawing.Size(22, 13)
        Me.lbl4b.TabIndex = 16
        Me.lbl4b.Text = "lbl4b"
        Me.lbl4b.Visible = False
        '
        'lbl5b
        '
        Me.lbl5b.Location = New System.Drawing.Point(208, 376)
        Me.lbl5b.Name = "lbl5b"
        Me.lbl5b.Size = New System.Drawing.Size(22, 13)
        Me.lbl5b.TabIndex = 17
        Me.lbl5b.Text = "lbl5b"
        Me.lbl5b.Visible = False
        '
        'lbl6b
        '
        Me.lbl6b.Location = New System.Drawing.Point(208, 431)
        Me.lbl6b.Name = "lbl6b"
        Me.lbl6b.Size = New System.Drawing.Size(22, 13)
        Me.lbl6b.TabIndex = 18
        Me.lbl6b.Text = "lbl6b"
        Me.lbl6b.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Appearance.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblStatus.Location = New System.Drawing.Point(22, 484)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(85, 23)
        Me.lblStatus.TabIndex = 19
        Me.lblStatus.Text = "lblStatus"
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(481, 28)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(77, 27)
        Me.btnAbort.TabIndex = 20
        Me.btnAbort.Text = "Abort 'Wait'"
        Me.btnAbort.Visible = False
        '
        'tmrProcessLog
        '
        Me.tmrProcessLog.Interval = 1500
        '
        'lblLSN
        '
        Me.lblLSN.Location = New System.Drawing.Point(32, 88)
        Me.lblLSN.Name = "lblLSN"
        Me.lblLSN.Size = New System.Drawing.Size(78, 13)
        Me.lblLSN.TabIndex = 21
        Me.lblLSN.Text = "Lock SN to Test:"
        Me.lblLSN.Visible = False
        '
        'txtLSN
        '
        Me.txtLSN.EditValue = ""
        Me.txtLSN.Location = New System.Drawing.Point(116, 85)
        Me.txtLSN.Name = "txtLSN"
        Me.txtLSN.Size = New System.Drawing.Size(124, 20)
        Me.txtLSN.TabIndex = 22
        '
        'frmPRIRALIXTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(788, 532)
        Me.Controls.Add(Me.txtLSN)
        Me.Controls.Add(Me.lblLSN)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lbl6b)
        Me.Controls.Add(Me.lbl5b)
        Me.Controls.Add(Me.lbl4b)
        Me.Controls.Add(Me.lbl3b)
        Me.Controls.Add(Me.lbl2b)
        Me.Controls.Add(Me.lbl1b)
        Me.Controls.Add(Me.lbl6)
        Me.Controls.Add(Me.lbl5)
        Me.Controls.Add(Me.lbl4)
        Me.Controls.Add(Me.lbl3)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.RadioGroup1)
        Me.Controls.Add(Me.btn6)
        Me.Controls.Add(Me.btn5)
        Me.Controls.Add(Me.btn4)
        Me.Controls.Add(Me.btn3)
        Me.Controls.Add(Me.btn2)
        Me.Controls.Add(Me.btn1)
        Me.Name = "frmPRIRALIXTest"
        Me.Text = "PRIRALIX Lock Test Assistant"
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLSN.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn6 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn5 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents lbl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl1b As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl2b As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl3b As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl4b As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl5b As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbl6b As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnAbort As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tmrProcessLog As System.Windows.Forms.Timer
    Friend WithEvents lblLSN As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtLSN As DevExpress.XtraEditors.TextEdit
End Class
