<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNewName
    Inherits DorteTia.VB6Library.VB6Form


    Public txtNewName As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)

    Public txtCurrentName As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)

    Public txtAddedBy As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)

    Public txtCredDescr As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)

    Public txtLast3 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)

    <System.Diagnostics.DebuggerNonUserCode()>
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

    'NOTE: The following procedure is required by the VB6 Form Designer
    'It can be modified using the VB6 Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewName))
        Me.fraHeader = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label0 = New DorteTia.VB6Library.VB6Label()
        Me.lblLeaveNew = New DorteTia.VB6Library.VB6Label()
        Me.lblCredDescr = New DorteTia.VB6Library.VB6Label()
        Me.lblLast3 = New DorteTia.VB6Library.VB6Label()
        Me.fraButtons = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.VScroll = New DorteTia.VB6Library.VB6VScrollBar()
        Me.pic1 = New DorteTia.VB6Library.VB6PictureBox()
        Me.txtNewName_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtCurrentName_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtAddedBy_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtCredDescr_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLast3_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.fraHeader.SuspendLayout()
        Me.fraButtons.SuspendLayout()
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pic1.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraHeader
        '
        Me.fraHeader.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ThreeD
        Me.fraHeader.BackColor = System.Drawing.SystemColors.Control
        Me.fraHeader.Controls.Add(Me.Label1)
        Me.fraHeader.Controls.Add(Me.Label2)
        Me.fraHeader.Controls.Add(Me.Label0)
        Me.fraHeader.Controls.Add(Me.lblLeaveNew)
        Me.fraHeader.Controls.Add(Me.lblCredDescr)
        Me.fraHeader.Controls.Add(Me.lblLast3)
        Me.fraHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraHeader.Location = New System.Drawing.Point(0, 0)
        Me.fraHeader.Name = "fraHeader"
        Me.fraHeader.Size = New System.Drawing.Size(563, 43)
        Me.fraHeader.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(134, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Current User Name"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(426, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Added by Lock"
        '
        'Label0
        '
        Me.Label0.BackColor = System.Drawing.SystemColors.Control
        Me.Label0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label0.Location = New System.Drawing.Point(10, 30)
        Me.Label0.Name = "Label0"
        Me.Label0.Size = New System.Drawing.Size(113, 17)
        Me.Label0.TabIndex = 14
        Me.Label0.Text = "New User Name"
        '
        'lblLeaveNew
        '
        Me.lblLeaveNew.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat
        Me.lblLeaveNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLeaveNew.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.FixedSingle
        Me.lblLeaveNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeaveNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblLeaveNew.Location = New System.Drawing.Point(44, 4)
        Me.lblLeaveNew.Name = "lblLeaveNew"
        Me.lblLeaveNew.Size = New System.Drawing.Size(457, 17)
        Me.lblLeaveNew.TabIndex = 13
        Me.lblLeaveNew.Text = "Leave New User Name field blank if you do not wish to define it at this time"
        Me.lblLeaveNew.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCredDescr
        '
        Me.lblCredDescr.BackColor = System.Drawing.SystemColors.Control
        Me.lblCredDescr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCredDescr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCredDescr.Location = New System.Drawing.Point(258, 30)
        Me.lblCredDescr.Name = "lblCredDescr"
        Me.lblCredDescr.Size = New System.Drawing.Size(71, 17)
        Me.lblCredDescr.TabIndex = 12
        Me.lblCredDescr.Text = "Cred Type"
        '
        'lblLast3
        '
        Me.lblLast3.BackColor = System.Drawing.SystemColors.Control
        Me.lblLast3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLast3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLast3.Location = New System.Drawing.Point(364, 30)
        Me.lblLast3.Name = "lblLast3"
        Me.lblLast3.Size = New System.Drawing.Size(51, 17)
        Me.lblLast3.TabIndex = 11
        Me.lblLast3.Text = "Last 3"
        '
        'fraButtons
        '
        Me.fraButtons.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ThreeD
        Me.fraButtons.BackColor = System.Drawing.SystemColors.Control
        Me.fraButtons.Controls.Add(Me.cmdSave)
        Me.fraButtons.Controls.Add(Me.cmdCancel)
        Me.fraButtons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraButtons.Location = New System.Drawing.Point(0, 100)
        Me.fraButtons.Name = "fraButtons"
        Me.fraButtons.Size = New System.Drawing.Size(557, 39)
        Me.fraButtons.TabIndex = 2
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(130, 6)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(83, 27)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(308, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(83, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'VScroll
        '
        Me.VScroll.CausesValidation = False
        Me.VScroll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VScroll.LargeChange = CType(10, Short)
        Me.VScroll.Location = New System.Drawing.Point(606, 2)
        Me.VScroll.Name = "VScroll"
        Me.VScroll.Size = New System.Drawing.Size(19, 135)
        Me.VScroll.TabIndex = 1
        Me.VScroll.Visible = False
        '
        'pic1
        '
        Me.pic1.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat
        Me.pic1.BackColor = System.Drawing.SystemColors.Control
        Me.pic1.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.None
        Me.pic1.Controls.Add(Me.txtNewName_000)
        Me.pic1.Controls.Add(Me.txtCurrentName_000)
        Me.pic1.Controls.Add(Me.txtAddedBy_000)
        Me.pic1.Controls.Add(Me.txtCredDescr_000)
        Me.pic1.Controls.Add(Me.txtLast3_000)
        Me.pic1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pic1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pic1.Location = New System.Drawing.Point(0, 45)
        Me.pic1.Name = "pic1"
        Me.pic1.Size = New System.Drawing.Size(591, 55)
        Me.pic1.TabIndex = 0
        '
        'txtNewName_000
        '
        Me.txtNewName_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewName_000.Location = New System.Drawing.Point(12, 2)
        Me.txtNewName_000.MaxLength = 14
        Me.txtNewName_000.Name = "txtNewName_000"
        Me.txtNewName_000.Size = New System.Drawing.Size(107, 20)
        Me.txtNewName_000.TabIndex = 9
        '
        'txtCurrentName_000
        '
        Me.txtCurrentName_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCurrentName_000.Location = New System.Drawing.Point(136, 2)
        Me.txtCurrentName_000.Name = "txtCurrentName_000"
        Me.txtCurrentName_000.ReadOnly = True
        Me.txtCurrentName_000.Size = New System.Drawing.Size(107, 20)
        Me.txtCurrentName_000.TabIndex = 8
        Me.txtCurrentName_000.TabStop = False
        '
        'txtAddedBy_000
        '
        Me.txtAddedBy_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddedBy_000.Location = New System.Drawing.Point(428, 2)
        Me.txtAddedBy_000.Name = "txtAddedBy_000"
        Me.txtAddedBy_000.ReadOnly = True
        Me.txtAddedBy_000.Size = New System.Drawing.Size(151, 20)
        Me.txtAddedBy_000.TabIndex = 7
        Me.txtAddedBy_000.TabStop = False
        '
        'txtCredDescr_000
        '
        Me.txtCredDescr_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCredDescr_000.Location = New System.Drawing.Point(260, 2)
        Me.txtCredDescr_000.Name = "txtCredDescr_000"
        Me.txtCredDescr_000.ReadOnly = True
        Me.txtCredDescr_000.Size = New System.Drawing.Size(91, 20)
        Me.txtCredDescr_000.TabIndex = 6
        Me.txtCredDescr_000.TabStop = False
        '
        'txtLast3_000
        '
        Me.txtLast3_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLast3_000.Location = New System.Drawing.Point(366, 2)
        Me.txtLast3_000.Name = "txtLast3_000"
        Me.txtLast3_000.ReadOnly = True
        Me.txtLast3_000.Size = New System.Drawing.Size(47, 20)
        Me.txtLast3_000.TabIndex = 5
        Me.txtLast3_000.TabStop = False
        '
        'frmNewName
        '
        Me.AcceptButton = Me.cmdSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(629, 139)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraHeader)
        Me.Controls.Add(Me.fraButtons)
        Me.Controls.Add(Me.VScroll)
        Me.Controls.Add(Me.pic1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmNewName"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Name Entry"
        Me.fraHeader.ResumeLayout(False)
        Me.fraHeader.PerformLayout()
        Me.fraButtons.ResumeLayout(False)
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pic1.ResumeLayout(False)
        Me.pic1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents fraHeader As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label0 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLeaveNew As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCredDescr As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLast3 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraButtons As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents VScroll As DorteTia.VB6Library.VB6VScrollBar
    Public WithEvents pic1 As DorteTia.VB6Library.VB6PictureBox
    Public WithEvents txtNewName_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtCurrentName_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAddedBy_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtCredDescr_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLast3_000 As DorteTia.VB6Library.VB6TextBox
End Class
