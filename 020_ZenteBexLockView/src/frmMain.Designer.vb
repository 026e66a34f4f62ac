<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits DorteTia.VB6Library.VB6MdiForm

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponents()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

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

    Public WithEvents imgLstChecks As DorteTia.VB6Library.VB6ImageList
    Public WithEvents ImageList3 As DorteTia.VB6Library.VB6ImageList
    Public WithEvents ProgressBar1 As DorteTia.VB6Library.VB6ProgressBar
    Public WithEvents tmrClearNewRefused As DorteTia.VB6Library.VB6Timer
    Public WithEvents tmrUpdate As DorteTia.VB6Library.VB6Timer
    Public WithEvents tmrPbarRefresh As DorteTia.VB6Library.VB6Timer
    Public WithEvents Picture3 As DorteTia.VB6Library.VB6PictureBox
    Public WithEvents rtbStatus As DorteTia.VB6Library.VB6RichTextBox
    Public WithEvents tmrNewUserAlertDelay As DorteTia.VB6Library.VB6Timer
    Public WithEvents Picture1 As DorteTia.VB6Library.VB6PictureBox
    Public WithEvents ComStat As DorteTia.VB6Library.VB6PictureBox
    Public WithEvents imgDBNG As DorteTia.VB6Library.VB6Image
    Public WithEvents imgDBOK As DorteTia.VB6Library.VB6Image
    Public WithEvents ImgLogTrail As DorteTia.VB6Library.VB6Image
    Public WithEvents ImgAlert As DorteTia.VB6Library.VB6Image
    Public WithEvents lblDbStatus As DorteTia.VB6Library.VB6Label
    Public WithEvents ImgTemp As DorteTia.VB6Library.VB6Image
    Public WithEvents ImgLockUser As DorteTia.VB6Library.VB6Image
    Public WithEvents ImgUserEditor As DorteTia.VB6Library.VB6Image
    Public WithEvents imgUSBok As DorteTia.VB6Library.VB6Image
    Public WithEvents imgUSBng As DorteTia.VB6Library.VB6Image
    Public WithEvents ImgWizard As DorteTia.VB6Library.VB6Image
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents StatusBar As DorteTia.VB6Library.VB6StatusBar
    Public WithEvents Picture2 As DorteTia.VB6Library.VB6PictureBox
    Public WithEvents WinsockSnap As ZenteBex.VB6Winsock.Winsock
    Public WithEvents CommonDialog2 As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents MenuStrip1 As DorteTia.VB6Library.VB6MainMenu
    Public WithEvents mnuFile As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuExit As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuView As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuShowShortcutBar As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuShowStatusBar As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuDash1 As ToolStripSeparator
    Public WithEvents mnuShowBackground As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuSelectFile As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuDefaults As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuWindow As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuInterfaceUserEditor As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuLockUserEditor As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuReadWriteLock As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuAlert As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuTemp As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuLogTrails As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuWizards As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuDash As ToolStripSeparator
    Public WithEvents mnuMore As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuHelp As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuUserManual As DorteTia.VB6Library.VB6Menu
    Public WithEvents mnuDash234234 As ToolStripSeparator
    Public WithEvents mnuAbout As DorteTia.VB6Library.VB6Menu
    Public WithEvents ImageList3_Control As ImageList
    Public WithEvents StatusBar_Control As System.Windows.Forms.StatusStrip
    Public WithEvents StatusBar_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents StatusBar_Panel2 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents StatusBar_Panel3 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents StatusBar_Panel4 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents imgLstChecks_Control As ImageList
    Public WithEvents ImgNarcId As DorteTia.VB6Library.VB6Image
    Friend WithEvents mnuNarcID As DorteTia.VB6Library.VB6Menu
    Friend WithEvents OpenLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.imgLstChecks = New DorteTia.VB6Library.VB6ImageList()
        Me.imgLstChecks_Control = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList3 = New DorteTia.VB6Library.VB6ImageList()
        Me.ImageList3_Control = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgressBar1 = New DorteTia.VB6Library.VB6ProgressBar()
        Me.tmrClearNewRefused = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.tmrUpdate = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.tmrPbarRefresh = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.Picture3 = New DorteTia.VB6Library.VB6PictureBox()
        Me.rtbStatus = New DorteTia.VB6Library.VB6RichTextBox()
        Me.tmrNewUserAlertDelay = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.Picture1 = New DorteTia.VB6Library.VB6PictureBox()
        Me.ImgUserEditor = New DorteTia.VB6Library.VB6Image()
        Me.ImgLockUser = New DorteTia.VB6Library.VB6Image()
        Me.imgUSBok = New DorteTia.VB6Library.VB6Image()
        Me.imgUSBng = New DorteTia.VB6Library.VB6Image()
        Me.ImgTemp = New DorteTia.VB6Library.VB6Image()
        Me.ImgLogTrail = New DorteTia.VB6Library.VB6Image()
        Me.ImgWizard = New DorteTia.VB6Library.VB6Image()
        Me.ImgAlert = New DorteTia.VB6Library.VB6Image()
        Me.ImgNarcId = New DorteTia.VB6Library.VB6Image()
        Me.ComStat = New DorteTia.VB6Library.VB6PictureBox()
        Me.imgDBNG = New DorteTia.VB6Library.VB6Image()
        Me.imgDBOK = New DorteTia.VB6Library.VB6Image()
        Me.lblDbStatus = New DorteTia.VB6Library.VB6Label()
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.StatusBar = New DorteTia.VB6Library.VB6StatusBar()
        Me.StatusBar_Control = New System.Windows.Forms.StatusStrip()
        Me.StatusBar_Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusBar_Panel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusBar_Panel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusBar_Panel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Picture2 = New DorteTia.VB6Library.VB6PictureBox()
        Me.WinsockSnap = New ZenteBex.VB6Winsock.Winsock()
        Me.CommonDialog2 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.MenuStrip1 = New DorteTia.VB6Library.VB6MainMenu()
        Me.mnuFile = New DorteTia.VB6Library.VB6Menu()
        Me.mnuExit = New DorteTia.VB6Library.VB6Menu()
        Me.mnuView = New DorteTia.VB6Library.VB6Menu()
        Me.mnuShowShortcutBar = New DorteTia.VB6Library.VB6Menu()
        Me.mnuShowStatusBar = New DorteTia.VB6Library.VB6Menu()
        Me.mnuDash1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuShowBackground = New DorteTia.VB6Library.VB6Menu()
        Me.mnuSelectFile = New DorteTia.VB6Library.VB6Menu()
        Me.mnuDefaults = New DorteTia.VB6Library.VB6Menu()
        Me.mnuWindow = New DorteTia.VB6Library.VB6Menu()
        Me.mnuInterfaceUserEditor = New DorteTia.VB6Library.VB6Menu()
        Me.mnuLockUserEditor = New DorteTia.VB6Library.VB6Menu()
        Me.mnuReadWriteLock = New DorteTia.VB6Library.VB6Menu()
        Me.mnuAlert = New DorteTia.VB6Library.VB6Menu()
        Me.mnuTemp = New DorteTia.VB6Library.VB6Menu()
        Me.mnuNarcID = New DorteTia.VB6Library.VB6Menu()
        Me.mnuLogTrails = New DorteTia.VB6Library.VB6Menu()
        Me.mnuWizards = New DorteTia.VB6Library.VB6Menu()
        Me.mnuDash = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMore = New DorteTia.VB6Library.VB6Menu()
        Me.mnuHelp = New DorteTia.VB6Library.VB6Menu()
        Me.mnuUserManual = New DorteTia.VB6Library.VB6Menu()
        Me.mnuDash234234 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New DorteTia.VB6Library.VB6Menu()
        CType(Me.imgLstChecks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageList3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture3.SuspendLayout()
        CType(Me.rtbStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        CType(Me.ImgUserEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgLockUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgUSBok, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgUSBng, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgLogTrail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgWizard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgNarcId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComStat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ComStat.SuspendLayout()
        CType(Me.imgDBNG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgDBOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusBar_Control.SuspendLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgLstChecks
        '
        Me.imgLstChecks.ImageList = Me.imgLstChecks_Control
        Me.imgLstChecks.MaskColor = System.Drawing.Color.Silver
        Me.imgLstChecks.Name = "imgLstChecks"
        Me.imgLstChecks.Name6 = "imgLstChecks"
        Me.imgLstChecks.ParentForm = Me
        '
        'imgLstChecks_Control
        '
        Me.imgLstChecks_Control.ImageStream = CType(resources.GetObject("imgLstChecks_Control.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLstChecks_Control.Tag = "Key1" & Global.Microsoft.VisualBasic.ChrW(13) & "redcheck" & Global.Microsoft.VisualBasic.ChrW(10) & "Key2" & Global.Microsoft.VisualBasic.ChrW(13) & "redxbox" & Global.Microsoft.VisualBasic.ChrW(10) & "Key3" & Global.Microsoft.VisualBasic.ChrW(13) & "redx" & Global.Microsoft.VisualBasic.ChrW(10) & "Key4" & Global.Microsoft.VisualBasic.ChrW(13) & "orangecheck" & Global.Microsoft.VisualBasic.ChrW(10) & "Key5" & Global.Microsoft.VisualBasic.ChrW(13) & "greencheck" & Global.Microsoft.VisualBasic.ChrW(10) & "Key6" & Global.Microsoft.VisualBasic.ChrW(13) & "nocheck" & Global.Microsoft.VisualBasic.ChrW(10) & ""
        Me.imgLstChecks_Control.TransparentColor = System.Drawing.Color.Transparent
        Me.imgLstChecks_Control.Images.SetKeyName(0, "redcheck")
        Me.imgLstChecks_Control.Images.SetKeyName(1, "redxbox")
        Me.imgLstChecks_Control.Images.SetKeyName(2, "redx")
        Me.imgLstChecks_Control.Images.SetKeyName(3, "orangecheck")
        Me.imgLstChecks_Control.Images.SetKeyName(4, "greencheck")
        Me.imgLstChecks_Control.Images.SetKeyName(5, "nocheck")
        '
        'ImageList3
        '
        Me.ImageList3.ImageList = Me.ImageList3_Control
        Me.ImageList3.MaskColor = System.Drawing.Color.Silver
        Me.ImageList3.Name = "ImageList3"
        Me.ImageList3.Name6 = "ImageList3"
        Me.ImageList3.ParentForm = Me
        '
        'ImageList3_Control
        '
        Me.ImageList3_Control.ImageStream = CType(resources.GetObject("ImageList3_Control.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3_Control.Tag = resources.GetString("ImageList3_Control.Tag")
        Me.ImageList3_Control.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3_Control.Images.SetKeyName(0, "OPERATOR EDITOR")
        Me.ImageList3_Control.Images.SetKeyName(1, "SETTINGS")
        Me.ImageList3_Control.Images.SetKeyName(2, "MANUALS")
        Me.ImageList3_Control.Images.SetKeyName(3, "SETUP ALERT MESSAGING")
        Me.ImageList3_Control.Images.SetKeyName(4, "TEMPERATURE OPTIONS")
        Me.ImageList3_Control.Images.SetKeyName(5, "SELECT BACKGROUND FILE")
        Me.ImageList3_Control.Images.SetKeyName(6, "WIZARDS")
        Me.ImageList3_Control.Images.SetKeyName(7, "EXIT")
        Me.ImageList3_Control.Images.SetKeyName(8, "ABOUT")
        Me.ImageList3_Control.Images.SetKeyName(9, "RETURN TO DEFAULTS")
        Me.ImageList3_Control.Images.SetKeyName(10, "READ / WRITE LOCK")
        Me.ImageList3_Control.Images.SetKeyName(11, "LOCK / USER EDITOR")
        Me.ImageList3_Control.Images.SetKeyName(12, "MORE WINDOWS")
        Me.ImageList3_Control.Images.SetKeyName(13, "")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Align = DorteTia.VB6Library.VBRUN.AlignConstants.vbAlignBottom
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressBar1.Location = New System.Drawing.Point(85, 717)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(599, 19)
        Me.ProgressBar1.TabIndex = 5
        Me.ProgressBar1.Visible = False
        '
        'tmrClearNewRefused
        '
        Me.tmrClearNewRefused.Name6 = "tmrClearNewRefused"
        Me.tmrClearNewRefused.ParentForm = Me
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Enabled = False
        Me.tmrUpdate.Interval = 500
        Me.tmrUpdate.Name6 = "tmrUpdate"
        Me.tmrUpdate.ParentForm = Me
        '
        'tmrPbarRefresh
        '
        Me.tmrPbarRefresh.Name6 = "tmrPbarRefresh"
        Me.tmrPbarRefresh.ParentForm = Me
        '
        'Picture3
        '
        Me.Picture3.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.Picture3.BackColor = System.Drawing.SystemColors.Control
        Me.Picture3.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
        Me.Picture3.Controls.Add(Me.rtbStatus)
        Me.Picture3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Picture3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture3.Location = New System.Drawing.Point(85, 736)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.Size = New System.Drawing.Size(599, 21)
        Me.Picture3.TabIndex = 14
        '
        'rtbStatus
        '
        Me.rtbStatus.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.rtbStatus.BackColor = System.Drawing.SystemColors.Control
        Me.rtbStatus.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
        Me.rtbStatus.BulletIndent = 0!
        Me.rtbStatus.EnableAutoDragDrop = True
        Me.rtbStatus.Enabled = False
        Me.rtbStatus.FileName = Nothing
        Me.rtbStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbStatus.Location = New System.Drawing.Point(41, 4)
        Me.rtbStatus.Name = "rtbStatus"
        Me.rtbStatus.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
        Me.rtbStatus.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
        Me.rtbStatus.ReadOnly = True
        Me.rtbStatus.RightMargin = 0!
        Me.rtbStatus.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfBoth
        Me.rtbStatus.Size = New System.Drawing.Size(489, 17)
        Me.rtbStatus.TabIndex = 15
        Me.rtbStatus.Text = ""
        '
        'tmrNewUserAlertDelay
        '
        Me.tmrNewUserAlertDelay.Enabled = False
        Me.tmrNewUserAlertDelay.Interval = 60000
        Me.tmrNewUserAlertDelay.Name6 = "tmrNewUserAlertDelay"
        Me.tmrNewUserAlertDelay.ParentForm = Me
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
        Me.Picture1.Controls.Add(Me.ImgUserEditor)
        Me.Picture1.Controls.Add(Me.ImgLockUser)
        Me.Picture1.Controls.Add(Me.imgUSBok)
        Me.Picture1.Controls.Add(Me.imgUSBng)
        Me.Picture1.Controls.Add(Me.ImgTemp)
        Me.Picture1.Controls.Add(Me.ImgLogTrail)
        Me.Picture1.Controls.Add(Me.ImgWizard)
        Me.Picture1.Controls.Add(Me.ImgAlert)
        Me.Picture1.Controls.Add(Me.ImgNarcId)
        Me.Picture1.Controls.Add(Me.ComStat)
        Me.Picture1.Controls.Add(Me.lblDbStatus)
        Me.Picture1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(0, 24)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(85, 733)
        Me.Picture1.TabIndex = 0
        '
        'ImgUserEditor
        '
        Me.ImgUserEditor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImgUserEditor.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.ImgUserEditor.Location = New System.Drawing.Point(2, 2)
        Me.ImgUserEditor.Name = "Image1"
        Me.ImgUserEditor.Size = New System.Drawing.Size(80, 80)
        Me.ImgUserEditor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgUserEditor.TabIndex = 1
        Me.ImgUserEditor.TabStop = False
        '
        'ImgLockUser
        '
        Me.ImgLockUser.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImgLockUser.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.ImgLockUser.Location = New System.Drawing.Point(2, 47)
        Me.ImgLockUser.Name = "Image2"
        Me.ImgLockUser.Size = New System.Drawing.Size(80, 80)
        Me.ImgLockUser.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgLockUser.TabIndex = 2
        Me.ImgLockUser.TabStop = False
        '
        'imgUSBok
        '
        Me.imgUSBok.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgUSBok.Enabled = False
        Me.imgUSBok.Image = CType(resources.GetObject("imgUSBok.Image"), System.Drawing.Image)
        Me.imgUSBok.Location = New System.Drawing.Point(2, 93)
        Me.imgUSBok.Name = "imgUSBok"
        Me.imgUSBok.Size = New System.Drawing.Size(80, 80)
        Me.imgUSBok.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgUSBok.TabIndex = 3
        Me.imgUSBok.TabStop = False
        Me.imgUSBok.Visible = False
        '
        'imgUSBng
        '
        Me.imgUSBng.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgUSBng.Enabled = False
        Me.imgUSBng.Image = CType(resources.GetObject("imgUSBng.Image"), System.Drawing.Image)
        Me.imgUSBng.Location = New System.Drawing.Point(2, 135)
        Me.imgUSBng.Name = "imgUSBng"
        Me.imgUSBng.Size = New System.Drawing.Size(80, 80)
        Me.imgUSBng.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgUSBng.TabIndex = 4
        Me.imgUSBng.TabStop = False
        '
        'ImgTemp
        '
        Me.ImgTemp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImgTemp.Image = CType(resources.GetObject("Image4.Image"), System.Drawing.Image)
        Me.ImgTemp.Location = New System.Drawing.Point(2, 174)
        Me.ImgTemp.Name = "Image4"
        Me.ImgTemp.Size = New System.Drawing.Size(80, 80)
        Me.ImgTemp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgTemp.TabIndex = 5
        Me.ImgTemp.TabStop = False
        '
        'ImgLogTrail
        '
        Me.ImgLogTrail.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.ImgLogTrail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImgLogTrail.Image = CType(resources.GetObject("Image5.Image"), System.Drawing.Image)
        Me.ImgLogTrail.Location = New System.Drawing.Point(2, 209)
        Me.ImgLogTrail.Name = "Image5"
        Me.ImgLogTrail.Size = New System.Drawing.Size(80, 80)
        Me.ImgLogTrail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgLogTrail.TabIndex = 6
        Me.ImgLogTrail.TabStop = False
        '
        'ImgWizard
        '
        Me.ImgWizard.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.ImgWizard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImgWizard.Image = CType(resources.GetObject("Image6.Image"), System.Drawing.Image)
        Me.ImgWizard.Location = New System.Drawing.Point(2, 246)
        Me.ImgWizard.Name = "Image6"
        Me.ImgWizard.Size = New System.Drawing.Size(80, 80)
        Me.ImgWizard.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgWizard.TabIndex = 7
        Me.ImgWizard.TabStop = False
        '
        'ImgAlert
        '
        Me.ImgAlert.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImgAlert.Image = CType(resources.GetObject("Image7.Image"), System.Drawing.Image)
        Me.ImgAlert.Location = New System.Drawing.Point(2, 281)
        Me.ImgAlert.Name = "Image7"
        Me.ImgAlert.Size = New System.Drawing.Size(80, 80)
        Me.ImgAlert.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgAlert.TabIndex = 8
        Me.ImgAlert.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ImgAlert, "Configure/View Notification System Settings")
        '
        'ImgNarcId
        '
        Me.ImgNarcId.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImgNarcId.Image = My.Resources.Resources.NARC_iD_80x80
        Me.ImgNarcId.Location = New System.Drawing.Point(2, 316)
        Me.ImgNarcId.Name = "Image8"
        Me.ImgNarcId.Size = New System.Drawing.Size(80, 80)
        Me.ImgNarcId.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgNarcId.TabIndex = 13
        Me.ImgNarcId.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ImgNarcId, "Configure/View Narc iD System Settings")
        '
        'ComStat
        '
        Me.ComStat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComStat.BackColor = System.Drawing.SystemColors.Control
        Me.ComStat.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
        Me.ComStat.Controls.Add(Me.imgDBNG)
        Me.ComStat.Controls.Add(Me.imgDBOK)
        Me.ComStat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComStat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComStat.Location = New System.Drawing.Point(3, 671)
        Me.ComStat.Name = "ComStat"
        Me.ComStat.ScaleMode = DorteTia.VB6Library.VBRUN.ScaleModeConstants.vbPixels
        Me.ComStat.Size = New System.Drawing.Size(77, 33)
        Me.ComStat.TabIndex = 11
        '
        'imgDBNG
        '
        Me.imgDBNG.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.imgDBNG.Enabled = False
        Me.imgDBNG.Image = CType(resources.GetObject("imgDBNG.Image"), System.Drawing.Image)
        Me.imgDBNG.Location = New System.Drawing.Point(8, 0)
        Me.imgDBNG.Name = "imgDBNG"
        Me.imgDBNG.Size = New System.Drawing.Size(61, 30)
        Me.imgDBNG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgDBNG.TabIndex = 0
        Me.imgDBNG.TabStop = False
        Me.imgDBNG.Visible = False
        '
        'imgDBOK
        '
        Me.imgDBOK.Image = CType(resources.GetObject("imgDBOK.Image"), System.Drawing.Image)
        Me.imgDBOK.Location = New System.Drawing.Point(8, 0)
        Me.imgDBOK.Name = "imgDBOK"
        Me.imgDBOK.Size = New System.Drawing.Size(61, 30)
        Me.imgDBOK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgDBOK.TabIndex = 1
        Me.imgDBOK.TabStop = False
        Me.imgDBOK.Visible = False
        '
        'lblDbStatus
        '
        Me.lblDbStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDbStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblDbStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDbStatus.Location = New System.Drawing.Point(2, 704)
        Me.lblDbStatus.Name = "lblDbStatus"
        Me.lblDbStatus.Size = New System.Drawing.Size(83, 16)
        Me.lblDbStatus.TabIndex = 12
        Me.lblDbStatus.Text = "Seek Database"
        Me.lblDbStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CommonDialog1
        '
        Me.CommonDialog1.CancelError = True
        Me.CommonDialog1.ColorDialog = Nothing
        Me.CommonDialog1.DialogTitle = "Select Background File..."
        Me.CommonDialog1.Filter = "Image Files (*.bmp;*.jpg;*.gif)|*.bmp;*.jpg;*.gif"
        Me.CommonDialog1.FontDialog = Nothing
        Me.CommonDialog1.FontSize = 8.0!
        Me.CommonDialog1.Min = CType(0, Short)
        Me.CommonDialog1.Name = "CommonDialog1"
        Me.CommonDialog1.Name6 = "CommonDialog1"
        Me.CommonDialog1.OpenFileDialog = Nothing
        Me.CommonDialog1.ParentForm = Me
        Me.CommonDialog1.PrintDialog = Nothing
        Me.CommonDialog1.SaveFileDialog = Nothing
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 757)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(2, 2)
        Me.StatusBar.StatusStrip = Me.StatusBar_Control
        '
        'StatusBar_Control
        '
        Me.StatusBar_Control.BackColor = System.Drawing.SystemColors.Control
        Me.StatusBar_Control.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar_Control.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBar_Panel1, Me.StatusBar_Panel2, Me.StatusBar_Panel3, Me.StatusBar_Panel4})
        Me.StatusBar_Control.Location = New System.Drawing.Point(0, 757)
        Me.StatusBar_Control.Name = "StatusBar_Control"
        Me.StatusBar_Control.Size = New System.Drawing.Size(684, 25)
        Me.StatusBar_Control.TabIndex = 4
        '
        'StatusBar_Panel1
        '
        Me.StatusBar_Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusBar_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusBar_Panel1.DoubleClickEnabled = True
        Me.StatusBar_Panel1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar_Panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusBar_Panel1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusBar_Panel1.Name = "StatusBar_Panel1"
        Me.StatusBar_Panel1.Size = New System.Drawing.Size(50, 20)
        Me.StatusBar_Panel1.Tag = "AutoSize" & Global.Microsoft.VisualBasic.ChrW(13) & "2" & Global.Microsoft.VisualBasic.ChrW(10) & "Text" & Global.Microsoft.VisualBasic.ChrW(13) & "Admin" & Global.Microsoft.VisualBasic.ChrW(10) & "MinWidth" & Global.Microsoft.VisualBasic.ChrW(13) & "1600" & Global.Microsoft.VisualBasic.ChrW(10) & ""
        Me.StatusBar_Panel1.Text = "Admin"
        Me.StatusBar_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusBar_Panel2
        '
        Me.StatusBar_Panel2.AutoSize = False
        Me.StatusBar_Panel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusBar_Panel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusBar_Panel2.DoubleClickEnabled = True
        Me.StatusBar_Panel2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar_Panel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusBar_Panel2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusBar_Panel2.Name = "StatusBar_Panel2"
        Me.StatusBar_Panel2.Size = New System.Drawing.Size(98, 20)
        Me.StatusBar_Panel2.Tag = "AutoSize" & Global.Microsoft.VisualBasic.ChrW(13) & "1" & Global.Microsoft.VisualBasic.ChrW(10) & ""
        Me.StatusBar_Panel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusBar_Panel3
        '
        Me.StatusBar_Panel3.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusBar_Panel3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusBar_Panel3.DoubleClickEnabled = True
        Me.StatusBar_Panel3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar_Panel3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusBar_Panel3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.StatusBar_Panel3.Name = "StatusBar_Panel3"
        Me.StatusBar_Panel3.Size = New System.Drawing.Size(4, 20)
        Me.StatusBar_Panel3.Tag = "Style" & Global.Microsoft.VisualBasic.ChrW(13) & "6" & Global.Microsoft.VisualBasic.ChrW(10) & "AutoSize" & Global.Microsoft.VisualBasic.ChrW(13) & "2" & Global.Microsoft.VisualBasic.ChrW(10) & "MinWidth" & Global.Microsoft.VisualBasic.ChrW(13) & "1260" & Global.Microsoft.VisualBasic.ChrW(10) & ""
        Me.StatusBar_Panel3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.StatusBar_Panel3.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'StatusBar_Panel4
        '
        Me.StatusBar_Panel4.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusBar_Panel4.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusBar_Panel4.DoubleClickEnabled = True
        Me.StatusBar_Panel4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar_Panel4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusBar_Panel4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.StatusBar_Panel4.Name = "StatusBar_Panel4"
        Me.StatusBar_Panel4.Size = New System.Drawing.Size(4, 20)
        Me.StatusBar_Panel4.Tag = "Style" & Global.Microsoft.VisualBasic.ChrW(13) & "5" & Global.Microsoft.VisualBasic.ChrW(10) & "AutoSize" & Global.Microsoft.VisualBasic.ChrW(13) & "2" & Global.Microsoft.VisualBasic.ChrW(10) & "MinWidth" & Global.Microsoft.VisualBasic.ChrW(13) & "1000" & Global.Microsoft.VisualBasic.ChrW(10) & ""
        Me.StatusBar_Panel4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.StatusBar_Panel4.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.Picture2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Picture2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture2.Location = New System.Drawing.Point(85, 24)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.Size = New System.Drawing.Size(599, 0)
        Me.Picture2.TabIndex = 8
        '
        'WinsockSnap
        '
        Me.WinsockSnap.BufferSize = 8192
        Me.WinsockSnap.LegacySupport = True
        Me.WinsockSnap.LocalPort = 8080
        Me.WinsockSnap.MaxPendingConnections = 1
        Me.WinsockSnap.Name = "WinsockSnap"
        Me.WinsockSnap.Name6 = "WinsockSnap"
        Me.WinsockSnap.ParentForm = Me
        Me.WinsockSnap.Protocol = ZenteBex.VB6Winsock.WinsockProtocol.sckTCPProtocol
        Me.WinsockSnap.RemoteHost = "127.0.0.1"
        Me.WinsockSnap.RemotePort = 4308
        '
        'CommonDialog2
        '
        Me.CommonDialog2.CancelError = True
        Me.CommonDialog2.ColorDialog = Nothing
        Me.CommonDialog2.DialogTitle = "Select Manual..."
        Me.CommonDialog2.Filter = "Manuals (*.pdf;*.txt)|*.pdf;*.txt"
        Me.CommonDialog2.FontDialog = Nothing
        Me.CommonDialog2.FontSize = 8.0!
        Me.CommonDialog2.Min = CType(0, Short)
        Me.CommonDialog2.Name = "CommonDialog2"
        Me.CommonDialog2.Name6 = "CommonDialog2"
        Me.CommonDialog2.OpenFileDialog = Nothing
        Me.CommonDialog2.ParentForm = Me
        Me.CommonDialog2.PrintDialog = Nothing
        Me.CommonDialog2.SaveFileDialog = Nothing
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.mnuWindow, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(684, 24)
        Me.MenuStrip1.TabIndex = 16
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuExit
        '
        Me.mnuExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(91, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowShortcutBar, Me.mnuShowStatusBar, Me.mnuDash1, Me.mnuShowBackground, Me.mnuSelectFile, Me.mnuDefaults})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(42, 20)
        Me.mnuView.Text = "&View"
        '
        'mnuShowShortcutBar
        '
        Me.mnuShowShortcutBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuShowShortcutBar.Name = "mnuShowShortcutBar"
        Me.mnuShowShortcutBar.Size = New System.Drawing.Size(194, 22)
        Me.mnuShowShortcutBar.Text = "&Show Shortcut Bar"
        '
        'mnuShowStatusBar
        '
        Me.mnuShowStatusBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuShowStatusBar.Name = "mnuShowStatusBar"
        Me.mnuShowStatusBar.Size = New System.Drawing.Size(194, 22)
        Me.mnuShowStatusBar.Text = "Show Status &Bar"
        '
        'mnuDash1
        '
        Me.mnuDash1.Name = "mnuDash1"
        Me.mnuDash1.Size = New System.Drawing.Size(191, 6)
        '
        'mnuShowBackground
        '
        Me.mnuShowBackground.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuShowBackground.Name = "mnuShowBackground"
        Me.mnuShowBackground.Size = New System.Drawing.Size(194, 22)
        Me.mnuShowBackground.Text = "Show Background &Image"
        '
        'mnuSelectFile
        '
        Me.mnuSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuSelectFile.Name = "mnuSelectFile"
        Me.mnuSelectFile.Size = New System.Drawing.Size(194, 22)
        Me.mnuSelectFile.Text = "Select Background &File..."
        '
        'mnuDefaults
        '
        Me.mnuDefaults.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuDefaults.Name = "mnuDefaults"
        Me.mnuDefaults.Size = New System.Drawing.Size(194, 22)
        Me.mnuDefaults.Text = "Return to &Defaults"
        '
        'mnuWindow
        '
        Me.mnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInterfaceUserEditor, Me.mnuLockUserEditor, Me.mnuReadWriteLock, Me.mnuAlert, Me.mnuTemp, Me.mnuNarcID, Me.mnuLogTrails, Me.mnuWizards, Me.mnuDash, Me.mnuMore})
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Size = New System.Drawing.Size(58, 20)
        Me.mnuWindow.Text = "&Window"
        '
        'mnuInterfaceUserEditor
        '
        Me.mnuInterfaceUserEditor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuInterfaceUserEditor.Name = "mnuInterfaceUserEditor"
        Me.mnuInterfaceUserEditor.Size = New System.Drawing.Size(173, 22)
        Me.mnuInterfaceUserEditor.Text = "&Operator Editor"
        '
        'mnuLockUserEditor
        '
        Me.mnuLockUserEditor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuLockUserEditor.Name = "mnuLockUserEditor"
        Me.mnuLockUserEditor.Size = New System.Drawing.Size(173, 22)
        Me.mnuLockUserEditor.Text = "&Lock / User Editor"
        '
        'mnuReadWriteLock
        '
        Me.mnuReadWriteLock.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuReadWriteLock.Name = "mnuReadWriteLock"
        Me.mnuReadWriteLock.Size = New System.Drawing.Size(173, 22)
        Me.mnuReadWriteLock.Text = "&Read / Write Lock"
        '
        'mnuAlert
        '
        Me.mnuAlert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuAlert.Name = "mnuAlert"
        Me.mnuAlert.Size = New System.Drawing.Size(173, 22)
        Me.mnuAlert.Text = "&Notifier"
        '
        'mnuTemp
        '
        Me.mnuTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuTemp.Name = "mnuTemp"
        Me.mnuTemp.Size = New System.Drawing.Size(173, 22)
        Me.mnuTemp.Text = "&Temperature Options"
        '
        'mnuNarcID
        '
        Me.mnuNarcID.Name = "mnuNarcID"
        Me.mnuNarcID.Size = New System.Drawing.Size(173, 22)
        Me.mnuNarcID.Text = "Nar&c iD"
        '
        'mnuLogTrails
        '
        Me.mnuLogTrails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuLogTrails.Name = "mnuInterfaceOptions"
        Me.mnuLogTrails.Size = New System.Drawing.Size(173, 22)
        Me.mnuLogTrails.Text = "&Settings"
        '
        'mnuWizards
        '
        Me.mnuWizards.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuWizards.Name = "mnuWizards"
        Me.mnuWizards.Size = New System.Drawing.Size(173, 22)
        Me.mnuWizards.Text = "&Wizards"
        '
        'mnuDash
        '
        Me.mnuDash.Name = "mnuDash"
        Me.mnuDash.Size = New System.Drawing.Size(170, 6)
        '
        'mnuMore
        '
        Me.mnuMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuMore.Name = "mnuMore"
        Me.mnuMore.Size = New System.Drawing.Size(173, 22)
        Me.mnuMore.Text = "&More Windows..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUserManual, Me.mnuDash234234, Me.OpenLogsToolStripMenuItem, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(41, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuUserManual
        '
        Me.mnuUserManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuUserManual.Name = "mnuUserManual"
        Me.mnuUserManual.Size = New System.Drawing.Size(180, 22)
        Me.mnuUserManual.Text = "&Manuals..."
        '
        'mnuDash234234
        '
        Me.mnuDash234234.Name = "mnuDash234234"
        Me.mnuDash234234.Size = New System.Drawing.Size(177, 6)
        '
        'OpenLogsToolStripMenuItem
        '
        Me.OpenLogsToolStripMenuItem.Name = "OpenLogsToolStripMenuItem"
        Me.OpenLogsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.OpenLogsToolStripMenuItem.Text = "Logs..."
        '
        'mnuAbout
        '
        Me.mnuAbout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(180, 22)
        Me.mnuAbout.Text = "&About..."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Tile
        Me.ClientSize = New System.Drawing.Size(684, 782)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Picture3)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.Picture2)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.StatusBar_Control)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(11, 42)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(700, 820)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "LockView"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Controls.SetChildIndex(Me.MenuStrip1, 0)
        Me.Controls.SetChildIndex(Me.StatusBar_Control, 0)
        Me.Controls.SetChildIndex(Me.Picture1, 0)
        Me.Controls.SetChildIndex(Me.Picture2, 0)
        Me.Controls.SetChildIndex(Me.StatusBar, 0)
        Me.Controls.SetChildIndex(Me.Picture3, 0)
        Me.Controls.SetChildIndex(Me.ProgressBar1, 0)
        CType(Me.imgLstChecks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageList3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture3.ResumeLayout(False)
        CType(Me.rtbStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        CType(Me.ImgUserEditor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgLockUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgUSBok, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgUSBng, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgTemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgLogTrail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgWizard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgAlert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgNarcId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComStat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ComStat.ResumeLayout(False)
        CType(Me.imgDBNG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgDBOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusBar_Control.ResumeLayout(False)
        Me.StatusBar_Control.PerformLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
