<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLockBrowse
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstSerNums = New System.Windows.Forms.ListBox()
        Me.ReadSNs = New System.Windows.Forms.Button()
        Me.btnReadLock = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstSerNums
        '
        Me.lstSerNums.FormattingEnabled = True
        Me.lstSerNums.Location = New System.Drawing.Point(119, 1)
        Me.lstSerNums.Name = "lstSerNums"
        Me.lstSerNums.Size = New System.Drawing.Size(1093, 589)
        Me.lstSerNums.TabIndex = 0
        '
        'ReadSNs
        '
        Me.ReadSNs.Location = New System.Drawing.Point(21, 171)
        Me.ReadSNs.Name = "ReadSNs"
        Me.ReadSNs.Size = New System.Drawing.Size(75, 23)
        Me.ReadSNs.TabIndex = 1
        Me.ReadSNs.Text = "ReadNums"
        Me.ReadSNs.UseVisualStyleBackColor = True
        Me.ReadSNs.Visible = False
        '
        'btnReadLock
        '
        Me.btnReadLock.Location = New System.Drawing.Point(21, 200)
        Me.btnReadLock.Name = "btnReadLock"
        Me.btnReadLock.Size = New System.Drawing.Size(82, 23)
        Me.btnReadLock.TabIndex = 2
        Me.btnReadLock.Text = "readLock"
        Me.btnReadLock.UseVisualStyleBackColor = True
        Me.btnReadLock.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(21, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(82, 50)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Fix Seq #s"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmLockBrowse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1241, 607)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnReadLock)
        Me.Controls.Add(Me.ReadSNs)
        Me.Controls.Add(Me.lstSerNums)
        Me.Name = "frmLockBrowse"
        Me.Text = "Lock Fix Utilities"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstSerNums As System.Windows.Forms.ListBox
    Friend WithEvents ReadSNs As System.Windows.Forms.Button
    Friend WithEvents btnReadLock As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
