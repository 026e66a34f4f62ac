Imports DorteTia.VB6Library

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmProxEntry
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
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        MyBase.ObjectIsInitializing = False
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents cmdOkay As VB6CommandButton
    Public WithEvents cmdCancel As VB6CommandButton
    Public WithEvents txtCardNum As VB6TextBox
    Public WithEvents txtFacilityCode As VB6TextBox
    Public WithEvents Frame1 As VB6Frame
    Public WithEvents fraReadertype As VB6Frame
    Public WithEvents optIClass As VB6OptionButton
    Public WithEvents optStd As VB6OptionButton
    Public WithEvents txData As VB6TextBox
    Public WithEvents lblCardNum As VB6Label
    Public WithEvents Label2 As VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProxEntry))
        Me.cmdOkay = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtCardNum = New DorteTia.VB6Library.VB6TextBox()
        Me.txtFacilityCode = New DorteTia.VB6Library.VB6TextBox()
        Me.Frame1 = New DorteTia.VB6Library.VB6Frame()
        Me.VB6Label1 = New DorteTia.VB6Library.VB6Label()
        Me.chkFCUser = New DevExpress.XtraEditors.CheckEdit()
        Me.cmbProxFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.fraReadertype = New DorteTia.VB6Library.VB6Frame()
        Me.optIClass = New DorteTia.VB6Library.VB6OptionButton()
        Me.optStd = New DorteTia.VB6Library.VB6OptionButton()
        Me.txData = New DorteTia.VB6Library.VB6TextBox()
        Me.lblCardNum = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.cmdCSN = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        CType(Me.chkFCUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbProxFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraReadertype.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOkay
        '
        Me.cmdOkay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOkay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOkay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOkay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOkay.Location = New System.Drawing.Point(179, 199)
        Me.cmdOkay.Name = "cmdOkay"
        Me.cmdOkay.Size = New System.Drawing.Size(97, 25)
        Me.cmdOkay.TabIndex = 7
        Me.cmdOkay.Text = "OK"
        Me.cmdOkay.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(282, 199)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(97, 25)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtCardNum
        '
        Me.txtCardNum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCardNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCardNum.Location = New System.Drawing.Point(266, 24)
        Me.txtCardNum.MaxLength = 11
        Me.txtCardNum.Name = "txtCardNum"
        Me.txtCardNum.Size = New System.Drawing.Size(107, 20)
        Me.txtCardNum.TabIndex = 1
        Me.txtCardNum.Text = "0"
        '
        'txtFacilityCode
        '
        Me.txtFacilityCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFacilityCode.Location = New System.Drawing.Point(89, 24)
        Me.txtFacilityCode.MaxLength = 7
        Me.txtFacilityCode.Name = "txtFacilityCode"
        Me.txtFacilityCode.Size = New System.Drawing.Size(101, 20)
        Me.txtFacilityCode.TabIndex = 0
        Me.txtFacilityCode.Text = "0"
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.VB6Label1)
        Me.Frame1.Controls.Add(Me.chkFCUser)
        Me.Frame1.Controls.Add(Me.cmbProxFormat)
        Me.Frame1.Controls.Add(Me.fraReadertype)
        Me.Frame1.Controls.Add(Me.txData)
        Me.Frame1.Controls.Add(Me.lblCardNum)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(371, 177)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "HID Prox/iCLASS Card Properties"
        '
        'VB6Label1
        '
        Me.VB6Label1.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VB6Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label1.Location = New System.Drawing.Point(10, 85)
        Me.VB6Label1.Name = "VB6Label1"
        Me.VB6Label1.Size = New System.Drawing.Size(65, 13)
        Me.VB6Label1.TabIndex = 21
        Me.VB6Label1.Text = "Card Format:"
        Me.VB6Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkFCUser
        '
        Me.chkFCUser.Location = New System.Drawing.Point(9, 44)
        Me.chkFCUser.Name = "chkFCUser"
        Me.chkFCUser.Properties.Caption = "Facility Code User"
        Me.chkFCUser.Size = New System.Drawing.Size(173, 19)
        Me.chkFCUser.TabIndex = 20
        Me.chkFCUser.ToolTip = "A Facility Code User is defined by Facility Code only; a lock to which this User " &
    "is granted access can be opened by any proximity card encoded with the Facility " &
    "Code."
        Me.chkFCUser.ToolTipAnchor = DevExpress.Utils.ToolTipAnchor.Object
        Me.chkFCUser.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Application
        Me.chkFCUser.ToolTipTitle = "Facility Code User"
        Me.chkFCUser.Visible = False
        '
        'cmbProxFormat
        '
        Me.cmbProxFormat.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbProxFormat.Location = New System.Drawing.Point(9, 101)
        Me.cmbProxFormat.Name = "cmbProxFormat"
        Me.cmbProxFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbProxFormat.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbProxFormat.Size = New System.Drawing.Size(231, 20)
        Me.cmbProxFormat.TabIndex = 18
        '
        'fraReadertype
        '
        Me.fraReadertype.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraReadertype.BackColor = System.Drawing.SystemColors.Control
        Me.fraReadertype.Controls.Add(Me.optIClass)
        Me.fraReadertype.Controls.Add(Me.optStd)
        Me.fraReadertype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraReadertype.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraReadertype.Location = New System.Drawing.Point(246, 85)
        Me.fraReadertype.Name = "fraReadertype"
        Me.fraReadertype.Size = New System.Drawing.Size(119, 57)
        Me.fraReadertype.TabIndex = 17
        Me.fraReadertype.TabStop = False
        Me.fraReadertype.Text = "Reader Type"
        Me.fraReadertype.Visible = False
        '
        'optIClass
        '
        Me.optIClass.BackColor = System.Drawing.SystemColors.Control
        Me.optIClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optIClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optIClass.Location = New System.Drawing.Point(6, 38)
        Me.optIClass.Name = "optIClass"
        Me.optIClass.Size = New System.Drawing.Size(107, 17)
        Me.optIClass.TabIndex = 19
        Me.optIClass.TabStop = True
        Me.optIClass.Text = "iClass"
        Me.optIClass.UseVisualStyleBackColor = False
        '
        'optStd
        '
        Me.optStd.BackColor = System.Drawing.SystemColors.Control
        Me.optStd.Checked = True
        Me.optStd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optStd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStd.Location = New System.Drawing.Point(6, 19)
        Me.optStd.Name = "optStd"
        Me.optStd.Size = New System.Drawing.Size(107, 17)
        Me.optStd.TabIndex = 18
        Me.optStd.TabStop = True
        Me.optStd.Text = "Standard Prox"
        Me.optStd.UseVisualStyleBackColor = False
        '
        'txData
        '
        Me.txData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txData.Location = New System.Drawing.Point(9, 148)
        Me.txData.Name = "txData"
        Me.txData.ReadOnly = True
        Me.txData.Size = New System.Drawing.Size(356, 20)
        Me.txData.TabIndex = 5
        Me.txData.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCardNum
        '
        Me.lblCardNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblCardNum.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCardNum.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCardNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCardNum.Location = New System.Drawing.Point(188, 18)
        Me.lblCardNum.Name = "lblCardNum"
        Me.lblCardNum.Size = New System.Drawing.Size(64, 20)
        Me.lblCardNum.TabIndex = 4
        Me.lblCardNum.Text = "Card Number"
        Me.lblCardNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(10, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Facility Code"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCSN
        '
        Me.cmdCSN.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCSN.Location = New System.Drawing.Point(8, 199)
        Me.cmdCSN.Name = "cmdCSN"
        Me.cmdCSN.Size = New System.Drawing.Size(92, 25)
        Me.cmdCSN.TabIndex = 8
        Me.cmdCSN.Text = "CSN Reader"
        Me.cmdCSN.UseVisualStyleBackColor = True
        '
        'frmProxEntry
        '
        Me.AcceptButton = Me.cmdOkay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(387, 236)
        Me.Controls.Add(Me.cmdCSN)
        Me.Controls.Add(Me.cmdOkay)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtCardNum)
        Me.Controls.Add(Me.txtFacilityCode)
        Me.Controls.Add(Me.Frame1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-4, -7)
        Me.Name = "frmProxEntry"
        Me.ShowInTaskbar = False
        Me.Text = "HID Prox/iCLASS Card Entry"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.chkFCUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbProxFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraReadertype.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbProxFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkFCUser As DevExpress.XtraEditors.CheckEdit
    Public WithEvents VB6Label1 As DorteTia.VB6Library.VB6Label
    Friend WithEvents cmdCSN As Button
#End Region
End Class
