<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNotesReqd
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        chkNoNotes = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {chkNoNotes_000})
        txtDate = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtDate_000})
        txtRecID = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtRecID_000})
        txtLockName = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtLockName_000})
        txtNotes = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtNotes_000})
        txtStatus = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtStatus_000})
        Line1 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VBPowerPack.VB6LinePP)(New DorteTia.VBPowerPack.VB6LinePP() {Line1_000})
        lblDate = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblDate_000})
        lblLockName = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblLockName_000})
        lblNotes = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblNotes_000})
        lblStatus = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblStatus_000})
        Me.ObjectIsInitializing = False
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public chkNoNotes As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)
    Public txtDate As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public txtRecID As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public txtLockName As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public txtNotes As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public txtStatus As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public Line1 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VBPowerPack.VB6LinePP)
    Public lblDate As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public lblLockName As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public lblNotes As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public lblStatus As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents fraHeader As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents chkSelectAll As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents lblLeaveNew As DorteTia.VB6Library.VB6Label
    Public WithEvents fraButtons As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents VScroll As DorteTia.VB6Library.VB6VScrollBar
    Public WithEvents pic1 As DorteTia.VB6Library.VB6PictureBox
    Public WithEvents chkNoNotes_000 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtDate_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtRecID_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLockName_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtNotes_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtStatus_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblDate_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLockName_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblNotes_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblStatus_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents pic1_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line1_000 As DorteTia.VBPowerPack.VB6LinePP
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNotesReqd))
        Me.fraHeader = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chkSelectAll = New DorteTia.VB6Library.VB6CheckBox()
        Me.lblLeaveNew = New DorteTia.VB6Library.VB6Label()
        Me.fraButtons = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.VScroll = New DorteTia.VB6Library.VB6VScrollBar()
        Me.pic1 = New DorteTia.VB6Library.VB6PictureBox()
        Me.chkNoNotes_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtDate_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtRecID_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLockName_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtNotes_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtStatus_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblDate_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockName_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotes_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblStatus_000 = New DorteTia.VB6Library.VB6Label()
        Me.pic1_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1_000 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.fraHeader.SuspendLayout()
        Me.fraButtons.SuspendLayout()
        Me.pic1.SuspendLayout()
        Me.pic1_ShapeContainer.SuspendLayout()
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraHeader
        '
        Me.fraHeader.Name = "fraHeader"
        Me.fraHeader.Size = New System.Drawing.Size(563, 61)
        Me.fraHeader.Location = New System.Drawing.Point(0, 0)
        Me.fraHeader.TabIndex = 10
        Me.fraHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraHeader.BackColor = System.Drawing.SystemColors.Control
        Me.fraHeader.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(187, 17)
        Me.chkSelectAll.Location = New System.Drawing.Point(376, 36)
        Me.chkSelectAll.Caption = "SELECT ALL 'No Note Required'"
        Me.chkSelectAll.TabIndex = 17
        Me.chkSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.chkSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLeaveNew
        '
        Me.lblLeaveNew.Name = "lblLeaveNew"
        Me.lblLeaveNew.Size = New System.Drawing.Size(457, 17)
        Me.lblLeaveNew.Location = New System.Drawing.Point(44, 12)
        Me.lblLeaveNew.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.lblLeaveNew.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ccFlat
        Me.lblLeaveNew.BackColor = System.Drawing.Color.FromArgb(12640511)
        Me.lblLeaveNew.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.lblLeaveNew.Caption = "Leave Notes field blank if you do not wish to define it at this time"
        Me.lblLeaveNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblLeaveNew.TabIndex = 11
        Me.lblLeaveNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeaveNew.AutoSize = False
        '
        'fraButtons
        '
        Me.fraButtons.Name = "fraButtons"
        Me.fraButtons.Size = New System.Drawing.Size(557, 39)
        Me.fraButtons.Location = New System.Drawing.Point(0, 192)
        Me.fraButtons.TabIndex = 2
        Me.fraButtons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraButtons.BackColor = System.Drawing.SystemColors.Control
        Me.fraButtons.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdSave
        '
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(83, 27)
        Me.cmdSave.Location = New System.Drawing.Point(130, 6)
        Me.AcceptButton = Me.cmdSave
        Me.cmdSave.Caption = "Save"
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(83, 27)
        Me.cmdCancel.Location = New System.Drawing.Point(310, 6)
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'VScroll
        '
        Me.VScroll.Name = "VScroll"
        Me.VScroll.Size = New System.Drawing.Size(19, 135)
        Me.VScroll.Location = New System.Drawing.Point(606, 2)
        Me.VScroll.CausesValidation = False
        Me.VScroll.LargeChange = CType(25, Short)
        Me.VScroll.Max = CType(150, Short)
        Me.VScroll.SmallChange = CType(2, Short)
        Me.VScroll.TabIndex = 1
        Me.VScroll.TabStop = False
        Me.VScroll.Visible = False
        Me.VScroll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'pic1
        '
        Me.pic1.Name = "pic1"
        Me.pic1.Size = New System.Drawing.Size(591, 115)
        Me.pic1.Location = New System.Drawing.Point(0, 76)
        Me.pic1.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.ccFlat
        Me.pic1.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
        Me.pic1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pic1.TabIndex = 0
        Me.pic1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pic1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pic1.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.pic1.BackColor = System.Drawing.SystemColors.Control
        '
        'chkNoNotes_000
        '
        Me.chkNoNotes_000.Name = "chkNoNotes_000"
        Me.chkNoNotes_000.Size = New System.Drawing.Size(137, 17)
        Me.chkNoNotes_000.Location = New System.Drawing.Point(412, 90)
        Me.chkNoNotes_000.Caption = "No Note Required"
        Me.chkNoNotes_000.TabIndex = 16
        Me.chkNoNotes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoNotes_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkNoNotes_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtDate_000
        '
        Me.txtDate_000.Name = "txtDate_000"
        Me.txtDate_000.Size = New System.Drawing.Size(135, 19)
        Me.txtDate_000.Location = New System.Drawing.Point(304, 2)
        Me.txtDate_000.ReadOnly = True
        Me.txtDate_000.TabIndex = 5
        Me.txtDate_000.TabStop = False
        Me.txtDate_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtRecID_000
        '
        Me.txtRecID_000.Name = "txtRecID_000"
        Me.txtRecID_000.Size = New System.Drawing.Size(25, 19)
        Me.txtRecID_000.Location = New System.Drawing.Point(458, 2)
        Me.txtRecID_000.MaxLength = 14
        Me.txtRecID_000.TabIndex = 9
        Me.txtRecID_000.Visible = False
        Me.txtRecID_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtLockName_000
        '
        Me.txtLockName_000.Name = "txtLockName_000"
        Me.txtLockName_000.Size = New System.Drawing.Size(101, 19)
        Me.txtLockName_000.Location = New System.Drawing.Point(144, 2)
        Me.txtLockName_000.ReadOnly = True
        Me.txtLockName_000.TabIndex = 8
        Me.txtLockName_000.TabStop = False
        Me.txtLockName_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtNotes_000
        '
        Me.txtNotes_000.Name = "txtNotes_000"
        Me.txtNotes_000.Size = New System.Drawing.Size(331, 19)
        Me.txtNotes_000.Location = New System.Drawing.Point(56, 88)
        Me.txtNotes_000.MaxLength = 50
        Me.txtNotes_000.TabIndex = 7
        Me.txtNotes_000.TabStop = False
        Me.txtNotes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtStatus_000
        '
        Me.txtStatus_000.Name = "txtStatus_000"
        Me.txtStatus_000.Multiline = True
        Me.txtStatus_000.Size = New System.Drawing.Size(493, 57)
        Me.txtStatus_000.Location = New System.Drawing.Point(56, 26)
        Me.txtStatus_000.ReadOnly = True
        Me.txtStatus_000.MaxLength = 200
        Me.txtStatus_000.TabIndex = 6
        Me.txtStatus_000.TabStop = False
        Me.txtStatus_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblDate_000
        '
        Me.lblDate_000.Name = "lblDate_000"
        Me.lblDate_000.Size = New System.Drawing.Size(37, 17)
        Me.lblDate_000.Location = New System.Drawing.Point(262, 4)
        Me.lblDate_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblDate_000.Caption = "Date"
        Me.lblDate_000.TabIndex = 15
        Me.lblDate_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate_000.AutoSize = False
        Me.lblDate_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblDate_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLockName_000
        '
        Me.lblLockName_000.Name = "lblLockName_000"
        Me.lblLockName_000.Size = New System.Drawing.Size(71, 13)
        Me.lblLockName_000.Location = New System.Drawing.Point(66, 4)
        Me.lblLockName_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblLockName_000.Caption = "Lock Name"
        Me.lblLockName_000.TabIndex = 14
        Me.lblLockName_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockName_000.AutoSize = False
        Me.lblLockName_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockName_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblNotes_000
        '
        Me.lblNotes_000.Name = "lblNotes_000"
        Me.lblNotes_000.Size = New System.Drawing.Size(41, 17)
        Me.lblNotes_000.Location = New System.Drawing.Point(8, 90)
        Me.lblNotes_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblNotes_000.Caption = "Notes"
        Me.lblNotes_000.TabIndex = 13
        Me.lblNotes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotes_000.AutoSize = False
        Me.lblNotes_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblNotes_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblStatus_000
        '
        Me.lblStatus_000.Name = "lblStatus_000"
        Me.lblStatus_000.Size = New System.Drawing.Size(43, 17)
        Me.lblStatus_000.Location = New System.Drawing.Point(6, 28)
        Me.lblStatus_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblStatus_000.Caption = "Status"
        Me.lblStatus_000.TabIndex = 12
        Me.lblStatus_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus_000.AutoSize = False
        Me.lblStatus_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'pic1_ShapeContainer
        '
        Me.pic1_ShapeContainer.Name = "pic1_ShapeContainer"
        Me.pic1_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Line1_000
        '
        Me.Line1_000.Name = "Line1_000"
        Me.Line1_000.X1_ = 12
        Me.Line1_000.X2_ = 578
        Me.Line1_000.Y1_ = 110
        Me.Line1_000.Y2_ = 110
        Me.pic1_ShapeContainer.Location = New System.Drawing.Point(3, 3)
        Me.pic1_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.pic1_ShapeContainer.Size = New System.Drawing.Size(2048, 2048)
        Me.pic1_ShapeContainer.TabStop = False
        Me.pic1_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1_000})
        '
        'frmNotesReqd
        '
        Me.Name = "frmNotesReqd"
        Me.Caption = "Alarm Notes Entry"
        Me.ControlBox = False
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.ClientSize = New System.Drawing.Size(629, 231)
        Me.Controls.Add(Me.fraHeader)
        Me.fraHeader.Controls.Add(Me.chkSelectAll)
        Me.fraHeader.Controls.Add(Me.lblLeaveNew)
        Me.Controls.Add(Me.fraButtons)
        Me.fraButtons.Controls.Add(Me.cmdSave)
        Me.fraButtons.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.VScroll)
        Me.Controls.Add(Me.pic1)
        Me.pic1.Controls.Add(Me.chkNoNotes_000)
        Me.pic1.Controls.Add(Me.txtDate_000)
        Me.pic1.Controls.Add(Me.txtRecID_000)
        Me.pic1.Controls.Add(Me.txtLockName_000)
        Me.pic1.Controls.Add(Me.txtNotes_000)
        Me.pic1.Controls.Add(Me.txtStatus_000)
        Me.pic1.Controls.Add(Me.lblDate_000)
        Me.pic1.Controls.Add(Me.lblLockName_000)
        Me.pic1.Controls.Add(Me.lblNotes_000)
        Me.pic1.Controls.Add(Me.lblStatus_000)
        Me.pic1.Controls.Add(Me.pic1_ShapeContainer)
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraHeader.ResumeLayout(False)
        Me.fraButtons.ResumeLayout(False)
        Me.pic1.ResumeLayout(False)
        Me.pic1_ShapeContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
