<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportDestinations
    Inherits DorteTia.VB6Library.VB6Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents fraDest As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdHelp As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdExit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdTest As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdBrowse As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtDest As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdDeleteDest As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEditDest As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAddDest As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmbDestName As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtDestName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents fraOpt As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents optEmail As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optFolder As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraType As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents lblType As DorteTia.VB6Library.VB6Label
    Public WithEvents lblDest As DorteTia.VB6Library.VB6Label
    Public WithEvents Label16 As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReportDestinations))
        Me.fraDest = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdHelp = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdExit = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdTest = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdBrowse = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtDest = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdDeleteDest = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEditDest = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAddDest = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbDestName = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtDestName = New DorteTia.VB6Library.VB6TextBox()
        Me.fraOpt = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.optEmail = New DorteTia.VB6Library.VB6OptionButton()
        Me.optFolder = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraType = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.lblType = New DorteTia.VB6Library.VB6Label()
        Me.lblDest = New DorteTia.VB6Library.VB6Label()
        Me.Label16 = New DorteTia.VB6Library.VB6Label()
        Me.fraDest.SuspendLayout()
        Me.fraOpt.SuspendLayout()
        Me.fraType.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraDest
        '
        Me.fraDest.Name = "fraDest"
        Me.fraDest.Size = New System.Drawing.Size(369, 283)
        Me.fraDest.Location = New System.Drawing.Point(2, -2)
        Me.fraDest.TabIndex = 0
        Me.fraDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDest.BackColor = System.Drawing.SystemColors.Control
        Me.fraDest.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdHelp
        '
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(59, 27)
        Me.cmdHelp.Location = New System.Drawing.Point(156, 240)
        Me.cmdHelp.Caption = "Help"
        Me.cmdHelp.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.cmdHelp, "Send a text file to destination")
        Me.cmdHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdExit
        '
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(105, 27)
        Me.cmdExit.Location = New System.Drawing.Point(226, 240)
        Me.cmdExit.Caption = "Exit"
        Me.cmdExit.TabIndex = 13
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdTest
        '
        Me.cmdTest.Name = "cmdTest"
        Me.cmdTest.Size = New System.Drawing.Size(105, 27)
        Me.cmdTest.Location = New System.Drawing.Point(42, 240)
        Me.cmdTest.Caption = "Test Destination"
        Me.cmdTest.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.cmdTest, "Send a text file to destination")
        Me.cmdTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTest.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(29, 23)
        Me.cmdBrowse.Location = New System.Drawing.Point(322, 150)
        Me.cmdBrowse.Caption = "..."
        Me.cmdBrowse.TabIndex = 11
        Me.cmdBrowse.Visible = False
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(105, 27)
        Me.cmdCancel.Location = New System.Drawing.Point(192, 194)
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Visible = False
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdSave
        '
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(105, 27)
        Me.cmdSave.Location = New System.Drawing.Point(70, 194)
        Me.cmdSave.Caption = "Save"
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Visible = False
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtDest
        '
        Me.txtDest.Name = "txtDest"
        Me.txtDest.Size = New System.Drawing.Size(285, 23)
        Me.txtDest.Location = New System.Drawing.Point(30, 150)
        Me.txtDest.MaxLength = 200
        Me.txtDest.TabIndex = 6
        Me.txtDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdDeleteDest
        '
        Me.cmdDeleteDest.Name = "cmdDeleteDest"
        Me.cmdDeleteDest.Size = New System.Drawing.Size(105, 27)
        Me.cmdDeleteDest.Location = New System.Drawing.Point(254, 194)
        Me.cmdDeleteDest.Caption = "Delete Destination"
        Me.cmdDeleteDest.TabIndex = 5
        Me.cmdDeleteDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteDest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteDest.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdEditDest
        '
        Me.cmdEditDest.Name = "cmdEditDest"
        Me.cmdEditDest.Size = New System.Drawing.Size(105, 27)
        Me.cmdEditDest.Location = New System.Drawing.Point(132, 194)
        Me.cmdEditDest.Caption = "Edit Destination"
        Me.cmdEditDest.TabIndex = 4
        Me.cmdEditDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditDest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditDest.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdAddDest
        '
        Me.cmdAddDest.Name = "cmdAddDest"
        Me.cmdAddDest.Size = New System.Drawing.Size(105, 27)
        Me.cmdAddDest.Location = New System.Drawing.Point(10, 194)
        Me.cmdAddDest.Caption = "Add Destination"
        Me.cmdAddDest.TabIndex = 3
        Me.cmdAddDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddDest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddDest.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmbDestName
        '
        Me.cmbDestName.Name = "cmbDestName"
        Me.cmbDestName.Size = New System.Drawing.Size(217, 21)
        Me.cmbDestName.Location = New System.Drawing.Point(68, 40)
        Me.cmbDestName.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbDestName.TabIndex = 2
        Me.cmbDestName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtDestName
        '
        Me.txtDestName.Name = "txtDestName"
        Me.txtDestName.Size = New System.Drawing.Size(195, 21)
        Me.txtDestName.Location = New System.Drawing.Point(66, 40)
        Me.txtDestName.MaxLength = 30
        Me.txtDestName.TabIndex = 7
        Me.txtDestName.Visible = False
        Me.txtDestName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'fraOpt
        '
        Me.fraOpt.Name = "fraOpt"
        Me.fraOpt.Size = New System.Drawing.Size(237, 51)
        Me.fraOpt.Location = New System.Drawing.Point(46, 72)
        Me.fraOpt.TabIndex = 14
        Me.fraOpt.Visible = False
        Me.fraOpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOpt.BackColor = System.Drawing.SystemColors.Control
        Me.fraOpt.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'optEmail
        '
        Me.optEmail.Name = "optEmail"
        Me.optEmail.Size = New System.Drawing.Size(159, 19)
        Me.optEmail.Location = New System.Drawing.Point(24, 8)
        Me.optEmail.Caption = "Email Address"
        Me.optEmail.TabIndex = 16
        Me.optEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEmail.TabStop = True
        Me.optEmail.BackColor = System.Drawing.SystemColors.Control
        Me.optEmail.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'optFolder
        '
        Me.optFolder.Name = "optFolder"
        Me.optFolder.Size = New System.Drawing.Size(159, 19)
        Me.optFolder.Location = New System.Drawing.Point(24, 30)
        Me.optFolder.Caption = "Network Folder"
        Me.optFolder.TabIndex = 15
        Me.optFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optFolder.TabStop = True
        Me.optFolder.BackColor = System.Drawing.SystemColors.Control
        Me.optFolder.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraType
        '
        Me.fraType.Name = "fraType"
        Me.fraType.Size = New System.Drawing.Size(259, 53)
        Me.fraType.Location = New System.Drawing.Point(52, 70)
        Me.fraType.TabIndex = 17
        Me.fraType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraType.BackColor = System.Drawing.SystemColors.Control
        Me.fraType.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblType
        '
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(131, 15)
        Me.lblType.Location = New System.Drawing.Point(18, 26)
        Me.lblType.TabIndex = 18
        Me.lblType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.AutoSize = False
        Me.lblType.BackColor = System.Drawing.SystemColors.Control
        Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblDest
        '
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Size = New System.Drawing.Size(127, 15)
        Me.lblDest.Location = New System.Drawing.Point(32, 132)
        Me.lblDest.Caption = "Destination:"
        Me.lblDest.TabIndex = 10
        Me.lblDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDest.AutoSize = False
        Me.lblDest.BackColor = System.Drawing.SystemColors.Control
        Me.lblDest.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label16
        '
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(135, 19)
        Me.Label16.Location = New System.Drawing.Point(90, 20)
        Me.Label16.Caption = "Destination Name"
        Me.Label16.TabIndex = 1
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.AutoSize = False
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmReportDestinations
        '
        Me.Name = "frmReportDestinations"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.Caption = "eReport Destinations"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(372, 282)
        Me.Controls.Add(Me.fraDest)
        Me.fraDest.Controls.Add(Me.cmdHelp)
        Me.fraDest.Controls.Add(Me.cmdExit)
        Me.fraDest.Controls.Add(Me.cmdTest)
        Me.fraDest.Controls.Add(Me.cmdBrowse)
        Me.fraDest.Controls.Add(Me.cmdCancel)
        Me.fraDest.Controls.Add(Me.cmdSave)
        Me.fraDest.Controls.Add(Me.txtDest)
        Me.fraDest.Controls.Add(Me.cmdDeleteDest)
        Me.fraDest.Controls.Add(Me.cmdEditDest)
        Me.fraDest.Controls.Add(Me.cmdAddDest)
        Me.fraDest.Controls.Add(Me.cmbDestName)
        Me.fraDest.Controls.Add(Me.txtDestName)
        Me.fraDest.Controls.Add(Me.fraOpt)
        Me.fraOpt.Controls.Add(Me.optEmail)
        Me.fraOpt.Controls.Add(Me.optFolder)
        Me.fraDest.Controls.Add(Me.fraType)
        Me.fraType.Controls.Add(Me.lblType)
        Me.fraDest.Controls.Add(Me.lblDest)
        Me.fraDest.Controls.Add(Me.Label16)
        Me.fraDest.ResumeLayout(False)
        Me.fraOpt.ResumeLayout(False)
        Me.fraType.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
