<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VB6DataControlBase
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnMoveFirst = New System.Windows.Forms.Button()
        Me.btnMovePrevious = New System.Windows.Forms.Button()
        Me.btnMoveNext = New System.Windows.Forms.Button()
        Me.btnMoveLast = New System.Windows.Forms.Button()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnMoveFirst
        '
        Me.btnMoveFirst.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoveFirst.Location = New System.Drawing.Point(3, 3)
        Me.btnMoveFirst.Name = "btnMoveFirst"
        Me.btnMoveFirst.Size = New System.Drawing.Size(26, 23)
        Me.btnMoveFirst.TabIndex = 0
        Me.btnMoveFirst.Text = "|◄"
        Me.btnMoveFirst.UseVisualStyleBackColor = True
        Me.btnMoveFirst.ForeColor = SystemColors.ControlText
        '
        'btnMovePrevious
        '
        Me.btnMovePrevious.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMovePrevious.Location = New System.Drawing.Point(35, 3)
        Me.btnMovePrevious.Name = "btnMovePrevious"
        Me.btnMovePrevious.Size = New System.Drawing.Size(26, 23)
        Me.btnMovePrevious.TabIndex = 1
        Me.btnMovePrevious.Text = "◄"
        Me.btnMovePrevious.UseVisualStyleBackColor = True
        Me.btnMovePrevious.ForeColor = SystemColors.ControlText
        '
        'btnMoveNext
        '
        Me.btnMoveNext.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoveNext.Location = New System.Drawing.Point(224, 3)
        Me.btnMoveNext.Name = "btnMoveNext"
        Me.btnMoveNext.Size = New System.Drawing.Size(26, 23)
        Me.btnMoveNext.TabIndex = 3
        Me.btnMoveNext.Text = "►"
        Me.btnMoveNext.UseVisualStyleBackColor = True
        Me.btnMoveNext.ForeColor = SystemColors.ControlText
        '
        'btnMoveLast
        '
        Me.btnMoveLast.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoveLast.Location = New System.Drawing.Point(256, 3)
        Me.btnMoveLast.Name = "btnMoveLast"
        Me.btnMoveLast.Size = New System.Drawing.Size(26, 23)
        Me.btnMoveLast.TabIndex = 4
        Me.btnMoveLast.Text = "►|"
        Me.btnMoveLast.UseVisualStyleBackColor = True
        Me.btnMoveLast.ForeColor = SystemColors.ControlText
        '
        'lblPosition
        '
        Me.lblPosition.BackColor = System.Drawing.SystemColors.Window
        Me.lblPosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPosition.Location = New System.Drawing.Point(67, 3)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(151, 23)
        Me.lblPosition.TabIndex = 5
        Me.lblPosition.Text = "Adodc"
        Me.lblPosition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VB6DataControlBase
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.lblPosition)
        Me.Controls.Add(Me.btnMoveLast)
        Me.Controls.Add(Me.btnMoveNext)
        Me.Controls.Add(Me.btnMovePrevious)
        Me.Controls.Add(Me.btnMoveFirst)
        Me.MinimumSize = New System.Drawing.Size(100, 24)
        Me.Name = "VB6DataControlBase"
        Me.Size = New System.Drawing.Size(291, 31)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents btnMoveFirst As System.Windows.Forms.Button
    Protected WithEvents btnMovePrevious As System.Windows.Forms.Button
    Protected WithEvents btnMoveNext As System.Windows.Forms.Button
    Protected WithEvents btnMoveLast As System.Windows.Forms.Button
    Protected WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
