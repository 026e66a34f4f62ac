<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm999Users
#Region "Windows Form Designer generated code "
  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub
  Public Label1 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer
  Public WithEvents chkDualPIN As DorteTia.VB6Library.VB6CheckBox
  Public WithEvents txtQty As DorteTia.VB6Library.VB6TextBox
  Public WithEvents cmdDel As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdAdd As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents txtFirst2 As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtPrefix As DorteTia.VB6Library.VB6TextBox
  Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label1_002 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label5 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label1_001 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label1_000 As DorteTia.VB6Library.VB6Label
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm999Users))
    Me.chkDualPIN = New DorteTia.VB6Library.VB6CheckBox()
    Me.txtQty = New DorteTia.VB6Library.VB6TextBox()
    Me.cmdDel = New DorteTia.VB6Library.VB6CommandButton()
    Me.cmdAdd = New DorteTia.VB6Library.VB6CommandButton()
    Me.txtFirst2 = New DorteTia.VB6Library.VB6TextBox()
    Me.txtPrefix = New DorteTia.VB6Library.VB6TextBox()
    Me.Label6 = New DorteTia.VB6Library.VB6Label()
    Me.Label1_002 = New DorteTia.VB6Library.VB6Label()
    Me.Label5 = New DorteTia.VB6Library.VB6Label()
    Me.Label4 = New DorteTia.VB6Library.VB6Label()
    Me.Label1_001 = New DorteTia.VB6Library.VB6Label()
    Me.Label3 = New DorteTia.VB6Library.VB6Label()
    Me.Label2 = New DorteTia.VB6Library.VB6Label()
    Me.Label1_000 = New DorteTia.VB6Library.VB6Label()
    Me.SuspendLayout()
    '
    'chkDualPIN
    '
    Me.chkDualPIN.BackColor = System.Drawing.SystemColors.Control
    Me.chkDualPIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkDualPIN.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkDualPIN.Location = New System.Drawing.Point(84, 132)
    Me.chkDualPIN.Name = "chkDualPIN"
    Me.chkDualPIN.Size = New System.Drawing.Size(159, 17)
    Me.chkDualPIN.TabIndex = 13
    Me.chkDualPIN.Text = "Dual PIN Users"
    Me.chkDualPIN.UseVisualStyleBackColor = False
    '
    'txtQty
    '
    Me.txtQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtQty.Location = New System.Drawing.Point(230, 96)
    Me.txtQty.MaxLength = 3
    Me.txtQty.Name = "txtQty"
    Me.txtQty.Size = New System.Drawing.Size(25, 20)
    Me.txtQty.TabIndex = 10
    '
    'cmdDel
    '
    Me.cmdDel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdDel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdDel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdDel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdDel.Location = New System.Drawing.Point(172, 316)
    Me.cmdDel.Name = "cmdDel"
    Me.cmdDel.Size = New System.Drawing.Size(93, 34)
    Me.cmdDel.TabIndex = 3
    Me.cmdDel.Text = "DELETE Users"
    Me.cmdDel.UseVisualStyleBackColor = False
    '
    'cmdAdd
    '
    Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
    Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdAdd.Location = New System.Drawing.Point(38, 316)
    Me.cmdAdd.Name = "cmdAdd"
    Me.cmdAdd.Size = New System.Drawing.Size(93, 34)
    Me.cmdAdd.TabIndex = 2
    Me.cmdAdd.Text = "ADD Qty XXX Users"
    Me.cmdAdd.UseVisualStyleBackColor = False
    '
    'txtFirst2
    '
    Me.txtFirst2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFirst2.Location = New System.Drawing.Point(120, 96)
    Me.txtFirst2.MaxLength = 2
    Me.txtFirst2.Name = "txtFirst2"
    Me.txtFirst2.Size = New System.Drawing.Size(25, 20)
    Me.txtFirst2.TabIndex = 1
    '
    'txtPrefix
    '
    Me.txtPrefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPrefix.Location = New System.Drawing.Point(118, 62)
    Me.txtPrefix.MaxLength = 6
    Me.txtPrefix.Name = "txtPrefix"
    Me.txtPrefix.Size = New System.Drawing.Size(53, 20)
    Me.txtPrefix.TabIndex = 0
    '
    'Label6
    '
    Me.Label6.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ccFlat
    Me.Label6.BackColor = System.Drawing.SystemColors.Window
    Me.Label6.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
    Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Label6.Location = New System.Drawing.Point(38, 238)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(237, 41)
    Me.Label6.TabIndex = 12
    Me.Label6.Text = "DELETE will VAPORIZE all users whose names begin with the prefix characters; PIN " &
    "and Qty fields are irrelevent."
    '
    'Label1_002
    '
    Me.Label1_002.BackColor = System.Drawing.SystemColors.Control
    Me.Label1_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1_002.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1_002.Location = New System.Drawing.Point(170, 102)
    Me.Label1_002.Name = "Label1_002"
    Me.Label1_002.Size = New System.Drawing.Size(53, 17)
    Me.Label1_002.TabIndex = 11
    Me.Label1_002.Text = "Qty:"
    Me.Label1_002.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label5
    '
    Me.Label5.BackColor = System.Drawing.SystemColors.Control
    Me.Label5.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
    Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label5.Location = New System.Drawing.Point(14, 284)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(277, 19)
    Me.Label5.TabIndex = 9
    Me.Label5.Text = "CAUTION! No uniqueness checking enabled here! "
    '
    'Label4
    '
    Me.Label4.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ccFlat
    Me.Label4.BackColor = System.Drawing.SystemColors.Window
    Me.Label4.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
    Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Label4.Location = New System.Drawing.Point(26, 158)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(267, 71)
    Me.Label4.TabIndex = 8
    Me.Label4.Text = resources.GetString("Label4.Text")
    '
    'Label1_001
    '
    Me.Label1_001.BackColor = System.Drawing.SystemColors.Control
    Me.Label1_001.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Label1_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1_001.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1_001.Location = New System.Drawing.Point(60, 102)
    Me.Label1_001.Name = "Label1_001"
    Me.Label1_001.Size = New System.Drawing.Size(53, 17)
    Me.Label1_001.TabIndex = 7
    Me.Label1_001.Text = "PIN first 2:"
    Me.Label1_001.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label3
    '
    Me.Label3.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ccFlat
    Me.Label3.BackColor = System.Drawing.SystemColors.Window
    Me.Label3.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
    Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Label3.Location = New System.Drawing.Point(8, 2)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(295, 57)
    Me.Label3.TabIndex = 6
    Me.Label3.Text = "Enter the prefix and first two digits of the PIN for the user names you wish to A" &
    "DD or just the prefix of users you wish to DELETE; enter 'random' in Prefix to o" &
    "btain random 6 character prefixes"
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.SystemColors.Control
    Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label2.Location = New System.Drawing.Point(184, 70)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(75, 19)
    Me.Label2.TabIndex = 5
    Me.Label2.Text = "(1 to 6 chars)"
    '
    'Label1_000
    '
    Me.Label1_000.BackColor = System.Drawing.SystemColors.Control
    Me.Label1_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1_000.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1_000.Location = New System.Drawing.Point(72, 68)
    Me.Label1_000.Name = "Label1_000"
    Me.Label1_000.Size = New System.Drawing.Size(39, 17)
    Me.Label1_000.TabIndex = 4
    Me.Label1_000.Text = "Prefix"
    Me.Label1_000.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'frm999Users
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(311, 353)
    Me.Controls.Add(Me.chkDualPIN)
    Me.Controls.Add(Me.txtQty)
    Me.Controls.Add(Me.cmdDel)
    Me.Controls.Add(Me.cmdAdd)
    Me.Controls.Add(Me.txtFirst2)
    Me.Controls.Add(Me.txtPrefix)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.Label1_002)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label1_001)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1_000)
    Me.Location = New System.Drawing.Point(-4, 0)
    Me.Name = "frm999Users"
    Me.ShowInTaskbar = False
    Me.Text = "Quick Users"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region
End Class
