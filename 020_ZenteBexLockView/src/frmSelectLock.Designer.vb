<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectLock
    Inherits DorteTia.VB6Library.VB6Form

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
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

    Public WithEvents lstLocks As DorteTia.VB6Library.VB6ListBox
    Public WithEvents CancelButton_RENAMED As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents OKButton As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblLockSerial As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelectLock))
        Me.lstLocks = New DorteTia.VB6Library.VB6ListBox()
        Me.CancelButton_RENAMED = New DorteTia.VB6Library.VB6CommandButton()
        Me.OKButton = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblLockSerial = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'lstLocks
        '
        Me.lstLocks.Name = "lstLocks"
        Me.lstLocks.Size = New System.Drawing.Size(265, 160)
        Me.lstLocks.Location = New System.Drawing.Point(20, 32)
        Me.lstLocks.TabIndex = 2
        Me.lstLocks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'CancelButton_RENAMED
        '
        Me.CancelButton_RENAMED.Name = "CancelButton_RENAMED"
        Me.CancelButton_RENAMED.Size = New System.Drawing.Size(81, 25)
        Me.CancelButton_RENAMED.Location = New System.Drawing.Point(310, 154)
        Me.CancelButton_RENAMED.Caption = "Cancel"
        Me.CancelButton_RENAMED.TabIndex = 1
        Me.CancelButton_RENAMED.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton_RENAMED.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton_RENAMED.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'OKButton
        '
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(81, 25)
        Me.OKButton.Location = New System.Drawing.Point(310, 84)
        Me.OKButton.Caption = "OK"
        Me.OKButton.TabIndex = 0
        Me.OKButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLockSerial
        '
        Me.lblLockSerial.Name = "lblLockSerial"
        Me.lblLockSerial.Size = New System.Drawing.Size(255, 17)
        Me.lblLockSerial.Location = New System.Drawing.Point(24, 10)
        Me.lblLockSerial.Caption = "Lock Serial Number      Lock Name"
        Me.lblLockSerial.TabIndex = 3
        Me.lblLockSerial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockSerial.AutoSize = False
        Me.lblLockSerial.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockSerial.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmSelectLock
        '
        Me.Name = "frmSelectLock"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.Caption = "Choose Lock"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpManual
        Me.Location = New System.Drawing.Point(181, 225)
        Me.ClientSize = New System.Drawing.Size(402, 213)
        Me.Controls.Add(lstLocks)
        Me.Controls.Add(CancelButton_RENAMED)
        Me.Controls.Add(OKButton)
        Me.Controls.Add(lblLockSerial)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
