<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPersonalMessages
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

    Public WithEvents fraTop As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents lstMsgs As DorteTia.VB6Library.VB6ListBox
    Public WithEvents cmdAdd As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEdit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdDelete As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraCalendar As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdCancelCalendar As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents calendar As DorteTia.VB6Library.VB6MonthView
    Public WithEvents fraBottom As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdNever As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmbRepeats As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtExpires As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCalendarExpires As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtFullMsg As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdCalendarBegins As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblCurrCharCnt As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCountLabel As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCurrMsgCnt As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblBegins As DorteTia.VB6Library.VB6Label
    Public WithEvents lblType0 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblRepeats As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLimits As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPersonalMessages))
        Me.fraTop = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.lstMsgs = New DorteTia.VB6Library.VB6ListBox()
        Me.cmdAdd = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEdit = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDelete = New DorteTia.VB6Library.VB6CommandButton()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.fraCalendar = New DorteTia.VB6Library.VB6Frame()
        Me.cmdCancelCalendar = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.calendar = New DorteTia.VB6Library.VB6MonthView()
        Me.fraBottom = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdNever = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbRepeats = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtExpires = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCalendarExpires = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtFullMsg = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdCalendarBegins = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblCurrCharCnt = New DorteTia.VB6Library.VB6Label()
        Me.lblCountLabel = New DorteTia.VB6Library.VB6Label()
        Me.lblCurrMsgCnt = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.lblBegins = New DorteTia.VB6Library.VB6Label()
        Me.lblType0 = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label9 = New DorteTia.VB6Library.VB6Label()
        Me.lblRepeats = New DorteTia.VB6Library.VB6Label()
        Me.Label8 = New DorteTia.VB6Library.VB6Label()
        Me.lblLimits = New DorteTia.VB6Library.VB6Label()
        Me.fraTop.SuspendLayout()
        Me.fraCalendar.SuspendLayout()
        Me.fraBottom.SuspendLayout()
        CType(Me.calendar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraTop
        '
        Me.fraTop.Name = "fraTop"
        Me.fraTop.Size = New System.Drawing.Size(403, 239)
        Me.fraTop.Location = New System.Drawing.Point(18, 2)
        Me.fraTop.TabIndex = 11
        Me.fraTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTop.BackColor = System.Drawing.SystemColors.Control
        Me.fraTop.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lstMsgs
        '
        Me.lstMsgs.Name = "lstMsgs"
        Me.lstMsgs.Size = New System.Drawing.Size(377, 173)
        Me.lstMsgs.Location = New System.Drawing.Point(12, 22)
        Me.lstMsgs.TabIndex = 15
        Me.lstMsgs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdAdd
        '
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdd.Size = New System.Drawing.Size(73, 23)
        Me.cmdAdd.Location = New System.Drawing.Point(42, 210)
        Me.cmdAdd.Caption = "Add"
        Me.cmdAdd.TabIndex = 14
        Me.cmdAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdEdit
        '
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEdit.Size = New System.Drawing.Size(73, 23)
        Me.cmdEdit.Location = New System.Drawing.Point(164, 210)
        Me.cmdEdit.Caption = "Edit"
        Me.cmdEdit.TabIndex = 13
        Me.cmdEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdDelete
        '
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelete.Size = New System.Drawing.Size(73, 23)
        Me.cmdDelete.Location = New System.Drawing.Point(272, 210)
        Me.cmdDelete.Caption = "Delete"
        Me.cmdDelete.TabIndex = 12
        Me.cmdDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(183, 15)
        Me.Label4.Location = New System.Drawing.Point(32, 4)
        Me.Label4.Caption = "List of Current Messages:"
        Me.Label4.TabIndex = 30
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.AutoSize = False
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraCalendar
        '
        Me.fraCalendar.Name = "fraCalendar"
        Me.fraCalendar.Size = New System.Drawing.Size(205, 213)
        Me.fraCalendar.Location = New System.Drawing.Point(446, 176)
        Me.fraCalendar.BackColor = System.Drawing.Color.FromArgb(12640511)
        Me.fraCalendar.Caption = "Calendar"
        Me.fraCalendar.TabIndex = 0
        Me.fraCalendar.Visible = False
        Me.fraCalendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCancelCalendar
        '
        Me.cmdCancelCalendar.Name = "cmdCancelCalendar"
        Me.cmdCancelCalendar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancelCalendar.Size = New System.Drawing.Size(63, 27)
        Me.cmdCancelCalendar.Location = New System.Drawing.Point(116, 180)
        Me.cmdCancelCalendar.Caption = "Cancel"
        Me.cmdCancelCalendar.TabIndex = 20
        Me.cmdCancelCalendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancelCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Size = New System.Drawing.Size(63, 27)
        Me.cmdOK.Location = New System.Drawing.Point(28, 180)
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'calendar
        '
        Me.calendar.Name = "calendar"
        Me.calendar.Size = New System.Drawing.Size(180, 158)
        Me.calendar.Location = New System.Drawing.Point(14, 16)
        Me.calendar.TabIndex = 1
        Me.calendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.calendar.TitleBackColor = System.Drawing.Color.FromArgb(16761024)
        Me.calendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.calendar.StartOfWeek = DorteTia.VB6Library.MSComCtl2.DayConstants.mvwSunday
        Me.calendar.MaxSelectionCount = 1
        Me.calendar.SelectionRange = New System.Windows.Forms.SelectionRange(New Date(2008, 4, 8, 0, 0, 0), New Date(2008, 4, 8, 0, 0, 0))
        '
        'fraBottom
        '
        Me.fraBottom.Name = "fraBottom"
        Me.fraBottom.Size = New System.Drawing.Size(403, 259)
        Me.fraBottom.Location = New System.Drawing.Point(18, 242)
        Me.fraBottom.TabIndex = 3
        Me.fraBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraBottom.BackColor = System.Drawing.SystemColors.Control
        Me.fraBottom.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdNever
        '
        Me.cmdNever.Name = "cmdNever"
        Me.cmdNever.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNever.Size = New System.Drawing.Size(83, 15)
        Me.cmdNever.Location = New System.Drawing.Point(272, 198)
        Me.cmdNever.Caption = "Never Expires"
        Me.cmdNever.TabIndex = 31
        Me.cmdNever.Visible = False
        Me.cmdNever.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNever.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNever.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmbRepeats
        '
        Me.cmbRepeats.Name = "cmbRepeats"
        Me.cmbRepeats.Size = New System.Drawing.Size(115, 21)
        Me.cmbRepeats.Location = New System.Drawing.Point(110, 168)
        Me.cmbRepeats.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat2D
        Me.cmbRepeats.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbRepeats.TabIndex = 24
        Me.cmbRepeats.Visible = False
        Me.cmbRepeats.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRepeats.ItemDataValues = "Daily\r0\rWeekly\r0\rMonthly\r0\rAnnually\r0\rDoes\ Not\ Repeat\r0"
        '
        'txtExpires
        '
        Me.txtExpires.Name = "txtExpires"
        Me.txtExpires.Size = New System.Drawing.Size(127, 17)
        Me.txtExpires.Location = New System.Drawing.Point(102, 198)
        Me.txtExpires.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat2D
        Me.txtExpires.ReadOnly = True
        Me.txtExpires.TabIndex = 23
        Me.txtExpires.Text = "txtExpires"
        Me.txtExpires.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Size = New System.Drawing.Size(73, 23)
        Me.cmdClose.Location = New System.Drawing.Point(156, 228)
        Me.cmdClose.Caption = "Close"
        Me.cmdClose.TabIndex = 22
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCalendarExpires
        '
        Me.cmdCalendarExpires.Name = "cmdCalendarExpires"
        Me.cmdCalendarExpires.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCalendarExpires.Size = New System.Drawing.Size(21, 19)
        Me.cmdCalendarExpires.Location = New System.Drawing.Point(234, 196)
        Me.cmdCalendarExpires.Caption = "*"
        Me.cmdCalendarExpires.TabIndex = 18
        Me.cmdCalendarExpires.Visible = False
        Me.cmdCalendarExpires.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalendarExpires.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalendarExpires.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Size = New System.Drawing.Size(73, 23)
        Me.cmdCancel.Location = New System.Drawing.Point(216, 228)
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Visible = False
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdSave
        '
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Size = New System.Drawing.Size(73, 23)
        Me.cmdSave.Location = New System.Drawing.Point(100, 228)
        Me.cmdSave.Caption = "Save"
        Me.cmdSave.TabIndex = 16
        Me.cmdSave.Visible = False
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtFullMsg
        '
        Me.txtFullMsg.Name = "txtFullMsg"
        Me.txtFullMsg.Size = New System.Drawing.Size(343, 37)
        Me.txtFullMsg.Location = New System.Drawing.Point(14, 72)
        Me.txtFullMsg.ReadOnly = True
        Me.txtFullMsg.MaxLength = 100
        Me.txtFullMsg.Multiline = True
        Me.txtFullMsg.TabIndex = 5
        Me.txtFullMsg.Text = "txtFullMsg" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtFullMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdCalendarBegins
        '
        Me.cmdCalendarBegins.Name = "cmdCalendarBegins"
        Me.cmdCalendarBegins.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCalendarBegins.Size = New System.Drawing.Size(21, 19)
        Me.cmdCalendarBegins.Location = New System.Drawing.Point(220, 140)
        Me.cmdCalendarBegins.Caption = "*"
        Me.cmdCalendarBegins.TabIndex = 4
        Me.cmdCalendarBegins.Visible = False
        Me.cmdCalendarBegins.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalendarBegins.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalendarBegins.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblCurrCharCnt
        '
        Me.lblCurrCharCnt.Name = "lblCurrCharCnt"
        Me.lblCurrCharCnt.Size = New System.Drawing.Size(43, 11)
        Me.lblCurrCharCnt.Location = New System.Drawing.Point(254, 24)
        Me.lblCurrCharCnt.Caption = "199999"
        Me.lblCurrCharCnt.TabIndex = 29
        Me.lblCurrCharCnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrCharCnt.AutoSize = True
        Me.lblCurrCharCnt.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrCharCnt.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblCountLabel
        '
        Me.lblCountLabel.Name = "lblCountLabel"
        Me.lblCountLabel.Size = New System.Drawing.Size(213, 17)
        Me.lblCountLabel.Location = New System.Drawing.Point(32, 24)
        Me.lblCountLabel.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblCountLabel.Caption = "Current System Character Count:"
        Me.lblCountLabel.TabIndex = 28
        Me.lblCountLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountLabel.AutoSize = False
        Me.lblCountLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountLabel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblCurrMsgCnt
        '
        Me.lblCurrMsgCnt.Name = "lblCurrMsgCnt"
        Me.lblCurrMsgCnt.Size = New System.Drawing.Size(29, 11)
        Me.lblCurrMsgCnt.Location = New System.Drawing.Point(254, 8)
        Me.lblCurrMsgCnt.Caption = "16"
        Me.lblCurrMsgCnt.TabIndex = 27
        Me.lblCurrMsgCnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrMsgCnt.AutoSize = False
        Me.lblCurrMsgCnt.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrMsgCnt.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(213, 17)
        Me.Label3.Location = New System.Drawing.Point(32, 6)
        Me.Label3.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label3.Caption = "Current Message Count:"
        Me.Label3.TabIndex = 26
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.AutoSize = False
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblBegins
        '
        Me.lblBegins.Name = "lblBegins"
        Me.lblBegins.Size = New System.Drawing.Size(127, 17)
        Me.lblBegins.Location = New System.Drawing.Point(88, 140)
        Me.lblBegins.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat2D
        Me.lblBegins.BackColor = System.Drawing.SystemColors.Window
        Me.lblBegins.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.FixedSingle
        Me.lblBegins.Caption = "lblBegins"
        Me.lblBegins.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblBegins.TabIndex = 25
        Me.lblBegins.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBegins.AutoSize = False
        '
        'lblType0
        '
        Me.lblType0.Name = "lblType0"
        Me.lblType0.Size = New System.Drawing.Size(105, 17)
        Me.lblType0.Location = New System.Drawing.Point(272, 164)
        Me.lblType0.Caption = "(0 or blank for 'Never')"
        Me.lblType0.TabIndex = 19
        Me.lblType0.Visible = False
        Me.lblType0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType0.AutoSize = True
        Me.lblType0.BackColor = System.Drawing.SystemColors.Control
        Me.lblType0.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(201, 13)
        Me.Label1.Location = New System.Drawing.Point(12, 52)
        Me.Label1.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.Label1.Caption = "Full Message"
        Me.Label1.TabIndex = 10
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.AutoSize = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 15)
        Me.Label2.Location = New System.Drawing.Point(22, 168)
        Me.Label2.Caption = "Display Repeats:"
        Me.Label2.TabIndex = 9
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.AutoSize = False
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label9
        '
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 15)
        Me.Label9.Location = New System.Drawing.Point(24, 140)
        Me.Label9.Caption = "Begin Date:"
        Me.Label9.TabIndex = 8
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.AutoSize = False
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblRepeats
        '
        Me.lblRepeats.Name = "lblRepeats"
        Me.lblRepeats.Size = New System.Drawing.Size(92, 17)
        Me.lblRepeats.Location = New System.Drawing.Point(114, 170)
        Me.lblRepeats.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat2D
        Me.lblRepeats.BackColor = System.Drawing.SystemColors.Window
        Me.lblRepeats.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.FixedSingle
        Me.lblRepeats.Caption = "Monthly"
        Me.lblRepeats.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblRepeats.TabIndex = 7
        Me.lblRepeats.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepeats.AutoSize = False
        '
        'Label8
        '
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 15)
        Me.Label8.Location = New System.Drawing.Point(22, 198)
        Me.Label8.Caption = "Expiration Date:"
        Me.Label8.TabIndex = 6
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.AutoSize = False
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLimits
        '
        Me.lblLimits.Name = "lblLimits"
        Me.lblLimits.Size = New System.Drawing.Size(315, 95)
        Me.lblLimits.Location = New System.Drawing.Point(62, 128)
        Me.lblLimits.TabIndex = 21
        Me.lblLimits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLimits.AutoSize = False
        Me.lblLimits.BackColor = System.Drawing.SystemColors.Control
        Me.lblLimits.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmPersonalMessages
        '
        Me.Name = "frmPersonalMessages"
        Me.Caption = "Messages"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
        Me.ShowInTaskbar = False
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.ClientSize = New System.Drawing.Size(678, 505)
        Me.Controls.Add(Me.fraTop)
        Me.fraTop.Controls.Add(Me.lstMsgs)
        Me.fraTop.Controls.Add(Me.cmdAdd)
        Me.fraTop.Controls.Add(Me.cmdEdit)
        Me.fraTop.Controls.Add(Me.cmdDelete)
        Me.fraTop.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.fraCalendar)
        Me.fraCalendar.Controls.Add(Me.cmdCancelCalendar)
        Me.fraCalendar.Controls.Add(Me.cmdOK)
        Me.fraCalendar.Controls.Add(Me.calendar)
        Me.Controls.Add(Me.fraBottom)
        Me.fraBottom.Controls.Add(Me.cmdNever)
        Me.fraBottom.Controls.Add(Me.cmbRepeats)
        Me.fraBottom.Controls.Add(Me.txtExpires)
        Me.fraBottom.Controls.Add(Me.cmdClose)
        Me.fraBottom.Controls.Add(Me.cmdCalendarExpires)
        Me.fraBottom.Controls.Add(Me.cmdCancel)
        Me.fraBottom.Controls.Add(Me.cmdSave)
        Me.fraBottom.Controls.Add(Me.txtFullMsg)
        Me.fraBottom.Controls.Add(Me.cmdCalendarBegins)
        Me.fraBottom.Controls.Add(Me.lblCurrCharCnt)
        Me.fraBottom.Controls.Add(Me.lblCountLabel)
        Me.fraBottom.Controls.Add(Me.lblCurrMsgCnt)
        Me.fraBottom.Controls.Add(Me.Label3)
        Me.fraBottom.Controls.Add(Me.lblBegins)
        Me.fraBottom.Controls.Add(Me.lblType0)
        Me.fraBottom.Controls.Add(Me.Label1)
        Me.fraBottom.Controls.Add(Me.Label2)
        Me.fraBottom.Controls.Add(Me.Label9)
        Me.fraBottom.Controls.Add(Me.lblRepeats)
        Me.fraBottom.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblLimits)
        CType(Me.calendar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraTop.ResumeLayout(False)
        Me.fraCalendar.ResumeLayout(False)
        Me.fraBottom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
