<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServerActivity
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
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Label4 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label4_001, Label4_000})
        Label2 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label2_001, Label2_000})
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
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public Label4 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public Label2 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public WithEvents txtPort As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtIP As DorteTia.VB6Library.VB6TextBox
    Public WithEvents tmrPersist As DorteTia.VB6Library.VB6Timer
    Public WithEvents cmdIpPort As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Winsock1 As ZenteBex.VB6Winsock.Winsock
    Public WithEvents cmdDone As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtPersist As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lstLocks As DorteTia.VB6Library.VB6ListBox
    Public WithEvents Label4_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmServerActivity))
        Me.txtPort = New DorteTia.VB6Library.VB6TextBox()
        Me.txtIP = New DorteTia.VB6Library.VB6TextBox()
        Me.tmrPersist = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.cmdIpPort = New DorteTia.VB6Library.VB6CommandButton()
        Me.Winsock1 = New ZenteBex.VB6Winsock.Winsock()
        Me.cmdDone = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtPersist = New DorteTia.VB6Library.VB6TextBox()
        Me.lstLocks = New DorteTia.VB6Library.VB6ListBox()
        Me.Label4_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label4_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.Label2_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label2_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'txtPort
        '
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(45, 19)
        Me.txtPort.Location = New System.Drawing.Point(280, 342)
        Me.txtPort.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.txtPort.Enabled = False
        Me.txtPort.TabIndex = 11
        Me.txtPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtIP
        '
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(93, 19)
        Me.txtIP.Location = New System.Drawing.Point(90, 342)
        Me.txtIP.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.txtIP.Enabled = False
        Me.txtIP.TabIndex = 10
        Me.txtIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'tmrPersist
        '
        Me.tmrPersist.Name = "tmrPersist"
        Me.tmrPersist.ParentForm = Me
        Me.tmrPersist.Name6 = "tmrPersist"
        Me.tmrPersist.Interval = 10000
        '
        'cmdIpPort
        '
        Me.cmdIpPort.Name = "cmdIpPort"
        Me.cmdIpPort.Size = New System.Drawing.Size(87, 33)
        Me.cmdIpPort.Location = New System.Drawing.Point(44, 384)
        Me.cmdIpPort.Caption = "Change Server IP : Port"
        Me.cmdIpPort.TabIndex = 7
        Me.cmdIpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIpPort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdIpPort.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIpPort.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Winsock1
        '
        Me.Winsock1.Name = "Winsock1"
        Me.Winsock1.ParentForm = Me
        Me.Winsock1.Name6 = "Winsock1"
        '
        'cmdDone
        '
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(87, 33)
        Me.cmdDone.Location = New System.Drawing.Point(240, 384)
        Me.cmdDone.Caption = "Close Viewer"
        Me.cmdDone.TabIndex = 6
        Me.cmdDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDone.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDone.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtPersist
        '
        Me.txtPersist.Name = "txtPersist"
        Me.txtPersist.Size = New System.Drawing.Size(23, 19)
        Me.txtPersist.Location = New System.Drawing.Point(260, 46)
        Me.txtPersist.MaxLength = 2
        Me.txtPersist.TabIndex = 4
        Me.txtPersist.Text = "10"
        Me.txtPersist.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lstLocks
        '
        Me.lstLocks.Name = "lstLocks"
        Me.lstLocks.Size = New System.Drawing.Size(287, 212)
        Me.lstLocks.Location = New System.Drawing.Point(36, 100)
        Me.lstLocks.TabIndex = 1
        Me.lstLocks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label4_001
        '
        Me.Label4_001.Name = "Label4_001"
        Me.Label4_001.Size = New System.Drawing.Size(63, 15)
        Me.Label4_001.Location = New System.Drawing.Point(212, 346)
        Me.Label4_001.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label4_001.Caption = "Server Port:"
        Me.Label4_001.TabIndex = 9
        Me.Label4_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4_001.AutoSize = False
        Me.Label4_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label4_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label4_000
        '
        Me.Label4_000.Name = "Label4_000"
        Me.Label4_000.Size = New System.Drawing.Size(63, 15)
        Me.Label4_000.Location = New System.Drawing.Point(22, 346)
        Me.Label4_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label4_000.Caption = "Server IP:"
        Me.Label4_000.TabIndex = 8
        Me.Label4_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4_000.AutoSize = False
        Me.Label4_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label4_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(199, 15)
        Me.Label3.Location = New System.Drawing.Point(54, 48)
        Me.Label3.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label3.Caption = "Minimum Persist Time (1 to 60 seconds)"
        Me.Label3.TabIndex = 5
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2_001
        '
        Me.Label2_001.Name = "Label2_001"
        Me.Label2_001.Size = New System.Drawing.Size(133, 15)
        Me.Label2_001.Location = New System.Drawing.Point(188, 82)
        Me.Label2_001.Caption = "Lock Serial Number"
        Me.Label2_001.TabIndex = 3
        Me.Label2_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2_001.AutoSize = False
        Me.Label2_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label2_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2_000
        '
        Me.Label2_000.Name = "Label2_000"
        Me.Label2_000.Size = New System.Drawing.Size(133, 15)
        Me.Label2_000.Location = New System.Drawing.Point(42, 82)
        Me.Label2_000.Caption = "Lock Name"
        Me.Label2_000.TabIndex = 2
        Me.Label2_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2_000.AutoSize = False
        Me.Label2_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label2_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(207, 23)
        Me.Label1.Location = New System.Drawing.Point(70, 10)
        Me.Label1.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
        Me.Label1.Caption = "Lock Connections"
        Me.Label1.TabIndex = 0
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.AutoSize = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmServerActivity
        '
        Me.Name = "frmServerActivity"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDouble
        Me.Caption = "LockServer Activity"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(369, 433)
        Me.Controls.Add(txtPort)
        Me.Controls.Add(txtIP)
        Me.Controls.Add(cmdIpPort)
        Me.Controls.Add(cmdDone)
        Me.Controls.Add(txtPersist)
        Me.Controls.Add(lstLocks)
        Me.Controls.Add(Label4_001)
        Me.Controls.Add(Label4_000)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2_001)
        Me.Controls.Add(Label2_000)
        Me.Controls.Add(Label1)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
