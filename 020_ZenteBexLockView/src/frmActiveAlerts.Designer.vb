<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActiveAlerts
#Region "Windows Form Designer generated code "
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        ObjectIsInitializing = True
        InitializeComponent()
        ObjectIsInitializing = False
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
    'NOTE: The following procedure is required by the Windows Form Designer 
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor. 
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSquelch As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lstAlerts As DorteTia.VB6Library.VB6ListBox
    <Global.System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmActiveAlerts))
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSquelch = New DorteTia.VB6Library.VB6CommandButton()
        Me.lstAlerts = New DorteTia.VB6Library.VB6ListBox()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(113, 33)
        Me.cmdClose.Location = New System.Drawing.Point(710, 316)
        Me.cmdClose.Caption = "Close"
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdSquelch
        '
        Me.cmdSquelch.Name = "cmdSquelch"
        Me.cmdSquelch.Size = New System.Drawing.Size(113, 33)
        Me.cmdSquelch.Location = New System.Drawing.Point(386, 320)
        Me.cmdSquelch.Caption = "Squelch"
        Me.cmdSquelch.TabIndex = 1
        Me.cmdSquelch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSquelch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSquelch.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lstAlerts
        '
        Me.lstAlerts.Name = "lstAlerts"
        Me.lstAlerts.Size = New System.Drawing.Size(801, 264)
        Me.lstAlerts.Location = New System.Drawing.Point(30, 32)
        Me.lstAlerts.TabIndex = 0
        Me.lstAlerts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'frmActiveAlerts
        '
        Me.Name = "frmActiveAlerts"
        Me.Caption = "Active Alerts"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpManual
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.ClientSize = New System.Drawing.Size(860, 367)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSquelch)
        Me.Controls.Add(Me.lstAlerts)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
