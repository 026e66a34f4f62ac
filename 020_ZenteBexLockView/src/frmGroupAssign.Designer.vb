<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGroupAssign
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

    Public WithEvents fraForm As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdRemove As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAdd As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lstGroups As DorteTia.VB6Library.VB6ListBox
    Public WithEvents lvAccess As DorteTia.VB6Library.VB6ListView
    Public WithEvents lvNoAccess As DorteTia.VB6Library.VB6ListView
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLstAccessusers As DorteTia.VB6Library.VB6Label
    Public WithEvents lvAccess_Control As System.Windows.Forms.ListView
    Public WithEvents lvNoAccess_Control As System.Windows.Forms.ListView
    Public WithEvents fraForm_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Shape1 As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents Shape2 As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents lvAccess_Column1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lvAccess_Column2 As System.Windows.Forms.ColumnHeader
    Public WithEvents lvNoAccess_Column1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lvNoAccess_Column2 As System.Windows.Forms.ColumnHeader
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGroupAssign))
        Me.fraForm = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdRemove = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAdd = New DorteTia.VB6Library.VB6CommandButton()
        Me.lstGroups = New DorteTia.VB6Library.VB6ListBox()
        Me.lvAccess = New DorteTia.VB6Library.VB6ListView()
        Me.lvNoAccess = New DorteTia.VB6Library.VB6ListView()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.lblLstAccessusers = New DorteTia.VB6Library.VB6Label()
        Me.lvAccess_Control = New System.Windows.Forms.ListView()
        Me.lvNoAccess_Control = New System.Windows.Forms.ListView()
        Me.fraForm_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Shape1 = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.Shape2 = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.lvAccess_Column1 = New System.Windows.Forms.ColumnHeader()
        Me.lvAccess_Column2 = New System.Windows.Forms.ColumnHeader()
        Me.lvNoAccess_Column1 = New System.Windows.Forms.ColumnHeader()
        Me.lvNoAccess_Column2 = New System.Windows.Forms.ColumnHeader()
        Me.fraForm.SuspendLayout()
        Me.fraForm_ShapeContainer.SuspendLayout()
        CType(Me.lvAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lvNoAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraForm
        '
        Me.fraForm.Name = "fraForm"
        Me.fraForm.Size = New System.Drawing.Size(664, 505)
        Me.fraForm.Location = New System.Drawing.Point(0, -22)
        Me.fraForm.TabIndex = 0
        Me.fraForm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraForm.BackColor = System.Drawing.SystemColors.Control
        Me.fraForm.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(85, 25)
        Me.cmdClose.Location = New System.Drawing.Point(514, 448)
        Me.cmdClose.Caption = "Close"
        Me.cmdClose.TabIndex = 9
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdRemove
        '
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(41, 25)
        Me.cmdRemove.Location = New System.Drawing.Point(408, 166)
        Me.cmdRemove.Caption = "<"
        Me.cmdRemove.CausesValidation = False
        Me.cmdRemove.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.cmdRemove, "Remove Selected")
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdAdd
        '
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(41, 25)
        Me.cmdAdd.Location = New System.Drawing.Point(408, 86)
        Me.cmdAdd.Caption = ">"
        Me.cmdAdd.CausesValidation = False
        Me.cmdAdd.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cmdAdd, "Add Selected")
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lstGroups
        '
        Me.lstGroups.Name = "lstGroups"
        Me.lstGroups.Size = New System.Drawing.Size(182, 334)
        Me.lstGroups.Location = New System.Drawing.Point(18, 60)
        Me.lstGroups.TabIndex = 3
        Me.lstGroups.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstGroups.ItemDataValues = "lstGroups\r0"
        '
        'lvAccess
        '
        Me.lvAccess.Name = "lvAccess"
        Me.lvAccess.Location = New System.Drawing.Point(456, 60)
        Me.lvAccess.Size = New System.Drawing.Size(2, 2)
        Me.lvAccess.ListView = Me.lvAccess_Control
        Me.lvAccess_Control.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvAccess_Column1, Me.lvAccess_Column2})
        '
        'lvNoAccess
        '
        Me.lvNoAccess.Name = "lvNoAccess"
        Me.lvNoAccess.Location = New System.Drawing.Point(218, 60)
        Me.lvNoAccess.Size = New System.Drawing.Size(2, 2)
        Me.lvNoAccess.ListView = Me.lvNoAccess_Control
        Me.lvNoAccess_Control.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvNoAccess_Column1, Me.lvNoAccess_Column2})
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(169, 13)
        Me.Label2.Location = New System.Drawing.Point(460, 38)
        Me.Label2.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.Label2.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label2.Caption = "Users in selected group:"
        Me.Label2.TabIndex = 6
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.AutoSize = False
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(189, 15)
        Me.Label3.Location = New System.Drawing.Point(216, 38)
        Me.Label3.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.Label3.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label3.Caption = "Users without a group affiliation:"
        Me.Label3.TabIndex = 5
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.AutoSize = False
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLstAccessusers
        '
        Me.lblLstAccessusers.Name = "lblLstAccessusers"
        Me.lblLstAccessusers.Size = New System.Drawing.Size(145, 17)
        Me.lblLstAccessusers.Location = New System.Drawing.Point(18, 38)
        Me.lblLstAccessusers.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.lblLstAccessusers.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLstAccessusers.Caption = "Group Name:"
        Me.lblLstAccessusers.TabIndex = 4
        Me.lblLstAccessusers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLstAccessusers.AutoSize = False
        Me.lblLstAccessusers.BackColor = System.Drawing.SystemColors.Control
        Me.lblLstAccessusers.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lvAccess_Control
        '
        Me.lvAccess_Control.Name = "lvAccess_Control"
        Me.lvAccess_Control.Size = New System.Drawing.Size(182, 352)
        Me.lvAccess_Control.Location = New System.Drawing.Point(456, 60)
        Me.lvAccess_Control.ShowItemToolTips = True
        Me.lvAccess_Control.BackColor = System.Drawing.SystemColors.Window
        Me.lvAccess_Control.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvAccess_Control.TabIndex = 1
        Me.lvAccess_Control.FullRowSelect = True
        Me.lvAccess_Control.HideSelection = False
        Me.lvAccess_Control.LabelWrap = False
        Me.lvAccess_Control.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.lvAccess_Control.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lvAccess_Control.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvAccess_Control.LabelEdit = False
        Me.lvAccess_Control.MultiSelect = True
        Me.lvAccess_Control.View = System.Windows.Forms.View.Details
        Me.lvAccess_Control.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.lvAccess_Control.BackgroundImageTiled = False
        Me.lvAccess_Control.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lvNoAccess_Control
        '
        Me.lvNoAccess_Control.Name = "lvNoAccess_Control"
        Me.lvNoAccess_Control.Size = New System.Drawing.Size(182, 352)
        Me.lvNoAccess_Control.Location = New System.Drawing.Point(218, 60)
        Me.lvNoAccess_Control.ShowItemToolTips = True
        Me.lvNoAccess_Control.BackColor = System.Drawing.SystemColors.Window
        Me.lvNoAccess_Control.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvNoAccess_Control.TabIndex = 2
        Me.lvNoAccess_Control.FullRowSelect = True
        Me.lvNoAccess_Control.HideSelection = False
        Me.lvNoAccess_Control.LabelWrap = False
        Me.lvNoAccess_Control.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.lvNoAccess_Control.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lvNoAccess_Control.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvNoAccess_Control.LabelEdit = False
        Me.lvNoAccess_Control.MultiSelect = True
        Me.lvNoAccess_Control.View = System.Windows.Forms.View.Details
        Me.lvNoAccess_Control.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.lvNoAccess_Control.BackgroundImageTiled = False
        Me.lvNoAccess_Control.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'fraForm_ShapeContainer
        '
        Me.fraForm_ShapeContainer.Name = "fraForm_ShapeContainer"
        Me.fraForm_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(184, 353)
        Me.Shape1.Location = New System.Drawing.Point(218, 60)
        Me.Shape1.BorderColor = System.Drawing.Color.FromArgb(192)
        Me.Shape1.BorderWidth = 4
        Me.Shape1.BackColor = System.Drawing.SystemColors.Window
        Me.fraForm_ShapeContainer.Location = New System.Drawing.Point(3, 3)
        Me.fraForm_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.fraForm_ShapeContainer.Size = New System.Drawing.Size(2048, 2048)
        Me.fraForm_ShapeContainer.TabStop = False
        Me.fraForm_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape1, Me.Shape2})
        Me.Shape2.Name = "Shape2"
        Me.Shape2.Size = New System.Drawing.Size(184, 353)
        Me.Shape2.Location = New System.Drawing.Point(456, 60)
        Me.Shape2.BorderColor = System.Drawing.Color.FromArgb(49152)
        Me.Shape2.BorderWidth = 4
        Me.Shape2.BackColor = System.Drawing.SystemColors.Window
        '
        'lvAccess_Column1
        '
        Me.lvAccess_Column1.Name = "lvAccess_Column1"
        Me.lvAccess_Column1.Width = 147
        '
        'lvAccess_Column2
        '
        Me.lvAccess_Column2.Name = "lvAccess_Column2"
        Me.lvAccess_Column2.Width = 0
        '
        'lvNoAccess_Column1
        '
        Me.lvNoAccess_Column1.Name = "lvNoAccess_Column1"
        Me.lvNoAccess_Column1.Width = 147
        '
        'lvNoAccess_Column2
        '
        Me.lvNoAccess_Column2.Name = "lvNoAccess_Column2"
        Me.lvNoAccess_Column2.Width = 0
        '
        'frmGroupAssign
        '
        Me.Name = "frmGroupAssign"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.Caption = "Group Assignments"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpScreen
        Me.ShowInTaskbar = False
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(664, 505)
        Me.Controls.Add(Me.fraForm)
        Me.fraForm.Controls.Add(Me.cmdClose)
        Me.fraForm.Controls.Add(Me.cmdRemove)
        Me.fraForm.Controls.Add(Me.cmdAdd)
        Me.fraForm.Controls.Add(Me.lstGroups)
        Me.fraForm.Controls.Add(Me.lvAccess)
        Me.fraForm.Controls.Add(Me.lvNoAccess)
        Me.fraForm.Controls.Add(Me.Label2)
        Me.fraForm.Controls.Add(Me.Label3)
        Me.fraForm.Controls.Add(Me.lblLstAccessusers)
        Me.fraForm.Controls.Add(Me.lvAccess_Control)
        Me.fraForm.Controls.Add(Me.lvNoAccess_Control)
        Me.fraForm.Controls.Add(Me.fraForm_ShapeContainer)
        CType(Me.lvAccess, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lvNoAccess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraForm.ResumeLayout(False)
        Me.fraForm_ShapeContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
