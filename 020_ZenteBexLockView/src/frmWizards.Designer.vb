<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmWizards
#Region "Windows Form Designer generated code "
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponents()

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents cmdExpert As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdNext As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblLockClick As DorteTia.VB6Library.VB6Label
    Public WithEvents lblUserClick As DorteTia.VB6Library.VB6Label
    Public WithEvents lblConnectClick As DorteTia.VB6Library.VB6Label
    Public WithEvents MainImage As DorteTia.VB6Library.VB6Image
    Public WithEvents imgConnect As DorteTia.VB6Library.VB6Image
    Public WithEvents imgLock As DorteTia.VB6Library.VB6Image
    Public WithEvents imgUser As DorteTia.VB6Library.VB6Image
    Public WithEvents frmWizards_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents shpUsers As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents shpConnect As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents shpLocks As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents Line2 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line1 As DorteTia.VBPowerPack.VB6LinePP
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWizards))
        Me.cmdExpert = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdNext = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblLockClick = New DorteTia.VB6Library.VB6Label()
        Me.lblUserClick = New DorteTia.VB6Library.VB6Label()
        Me.lblConnectClick = New DorteTia.VB6Library.VB6Label()
        Me.MainImage = New DorteTia.VB6Library.VB6Image()
        Me.imgConnect = New DorteTia.VB6Library.VB6Image()
        Me.imgLock = New DorteTia.VB6Library.VB6Image()
        Me.imgUser = New DorteTia.VB6Library.VB6Image()
        Me.frmWizards_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.shpUsers = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.shpConnect = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.shpLocks = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.Line2 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line1 = New DorteTia.VBPowerPack.VB6LinePP()
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgConnect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgLock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdExpert
        '
        Me.cmdExpert.BackColor = System.Drawing.Color.Silver
        Me.cmdExpert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExpert.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpert.Location = New System.Drawing.Point(173, 284)
        Me.cmdExpert.Name = "cmdExpert"
        Me.cmdExpert.Size = New System.Drawing.Size(89, 39)
        Me.cmdExpert.TabIndex = 2
        Me.cmdExpert.Text = "&Manual Mode"
        Me.cmdExpert.UseVisualStyleBackColor = False
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.Color.Silver
        Me.cmdNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(312, 284)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(89, 39)
        Me.cmdNext.TabIndex = 0
        Me.cmdNext.Text = "&Next >>"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.Silver
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(34, 284)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(89, 39)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "E&xit Wizard / Close LockView"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lblLockClick
        '
        Me.lblLockClick.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockClick.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLockClick.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockClick.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockClick.Location = New System.Drawing.Point(170, 108)
        Me.lblLockClick.Name = "lblLockClick"
        Me.lblLockClick.Size = New System.Drawing.Size(97, 141)
        Me.lblLockClick.TabIndex = 5
        '
        'lblUserClick
        '
        Me.lblUserClick.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserClick.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblUserClick.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserClick.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserClick.Location = New System.Drawing.Point(52, 108)
        Me.lblUserClick.Name = "lblUserClick"
        Me.lblUserClick.Size = New System.Drawing.Size(101, 141)
        Me.lblUserClick.TabIndex = 4
        '
        'lblConnectClick
        '
        Me.lblConnectClick.BackColor = System.Drawing.SystemColors.Control
        Me.lblConnectClick.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblConnectClick.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnectClick.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConnectClick.Location = New System.Drawing.Point(282, 110)
        Me.lblConnectClick.Name = "lblConnectClick"
        Me.lblConnectClick.Size = New System.Drawing.Size(101, 139)
        Me.lblConnectClick.TabIndex = 3
        '
        'MainImage
        '
        Me.MainImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainImage.Image = My.Resources.Resources.Wizards
        Me.MainImage.Location = New System.Drawing.Point(-2, 0)
        Me.MainImage.Name = "MainImage"
        Me.MainImage.Size = New System.Drawing.Size(439, 273)
        Me.MainImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.MainImage.TabIndex = 6
        Me.MainImage.TabStop = False
        '
        'imgConnect
        '
        Me.imgConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.imgConnect.Image = CType(resources.GetObject("imgConnect.Image"), System.Drawing.Image)
        Me.imgConnect.Location = New System.Drawing.Point(2, 144)
        Me.imgConnect.Name = "imgConnect"
        Me.imgConnect.Size = New System.Drawing.Size(30, 35)
        Me.imgConnect.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgConnect.TabIndex = 7
        Me.imgConnect.TabStop = False
        Me.imgConnect.Visible = False
        '
        'imgLock
        '
        Me.imgLock.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.imgLock.Image = CType(resources.GetObject("imgLock.Image"), System.Drawing.Image)
        Me.imgLock.Location = New System.Drawing.Point(2, 104)
        Me.imgLock.Name = "imgLock"
        Me.imgLock.Size = New System.Drawing.Size(30, 35)
        Me.imgLock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgLock.TabIndex = 8
        Me.imgLock.TabStop = False
        Me.imgLock.Visible = False
        '
        'imgUser
        '
        Me.imgUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.imgUser.Image = CType(resources.GetObject("imgUser.Image"), System.Drawing.Image)
        Me.imgUser.Location = New System.Drawing.Point(2, 60)
        Me.imgUser.Name = "imgUser"
        Me.imgUser.Size = New System.Drawing.Size(30, 35)
        Me.imgUser.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgUser.TabIndex = 9
        Me.imgUser.TabStop = False
        Me.imgUser.Visible = False
        '
        'frmWizards_ShapeContainer
        '
        Me.frmWizards_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmWizards_ShapeContainer.Location = New System.Drawing.Point(0, 0)
        Me.frmWizards_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.frmWizards_ShapeContainer.Name = "frmWizards_ShapeContainer"
        Me.frmWizards_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.shpUsers, Me.shpConnect, Me.shpLocks, Me.Line2, Me.Line1})
        Me.frmWizards_ShapeContainer.Size = New System.Drawing.Size(436, 333)
        Me.frmWizards_ShapeContainer.TabIndex = 10
        Me.frmWizards_ShapeContainer.TabStop = False
        '
        'shpUsers
        '
        Me.shpUsers.BackColor = System.Drawing.SystemColors.Window
        Me.shpUsers.BorderColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.shpUsers.BorderWidth = 4
        Me.shpUsers.CornerRadius = 10
        Me.shpUsers.Location = New System.Drawing.Point(52, 106)
        Me.shpUsers.Name = "shpUsers"
        Me.shpUsers.Shape = DorteTia.VB6Library.VBRUN.ShapeConstants.vbShapeRoundedRectangle
        Me.shpUsers.Size = New System.Drawing.Size(105, 145)
        '
        'shpConnect
        '
        Me.shpConnect.BackColor = System.Drawing.SystemColors.Window
        Me.shpConnect.BorderColor = System.Drawing.Color.Gray
        Me.shpConnect.BorderWidth = 4
        Me.shpConnect.CornerRadius = 10
        Me.shpConnect.Location = New System.Drawing.Point(282, 108)
        Me.shpConnect.Name = "shpConnect"
        Me.shpConnect.Shape = DorteTia.VB6Library.VBRUN.ShapeConstants.vbShapeRoundedRectangle
        Me.shpConnect.Size = New System.Drawing.Size(105, 143)
        '
        'shpLocks
        '
        Me.shpLocks.BackColor = System.Drawing.SystemColors.Window
        Me.shpLocks.BorderColor = System.Drawing.Color.Gray
        Me.shpLocks.BorderWidth = 4
        Me.shpLocks.CornerRadius = 10
        Me.shpLocks.Location = New System.Drawing.Point(166, 106)
        Me.shpLocks.Name = "shpLocks"
        Me.shpLocks.Shape = DorteTia.VB6Library.VBRUN.ShapeConstants.vbShapeRoundedRectangle
        Me.shpLocks.Size = New System.Drawing.Size(105, 145)
        '
        'Line2
        '
        Me.Line2.BorderColor = System.Drawing.Color.Gray
        Me.Line2.Name = "Line2"
        Me.Line2.X1_ = 2
        Me.Line2.X2_ = 438
        Me.Line2.Y1_ = 272
        Me.Line2.Y2_ = 272
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.Color.Gray
        Me.Line1.Name = "Line1"
        Me.Line1.X1_ = 56
        Me.Line1.X2_ = 440
        Me.Line1.Y1_ = 272
        Me.Line1.Y2_ = 272
        '
        'frmWizards
        '
        Me.AcceptButton = Me.cmdNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.ClientSize = New System.Drawing.Size(436, 333)
        Me.Controls.Add(Me.cmdExpert)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblLockClick)
        Me.Controls.Add(Me.lblUserClick)
        Me.Controls.Add(Me.lblConnectClick)
        Me.Controls.Add(Me.MainImage)
        Me.Controls.Add(Me.imgConnect)
        Me.Controls.Add(Me.imgLock)
        Me.Controls.Add(Me.imgUser)
        Me.Controls.Add(Me.frmWizards_ShapeContainer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(99, 64)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Moveable = False
        Me.Name = "frmWizards"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Wizards"
        CType(Me.MainImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgConnect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgLock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
