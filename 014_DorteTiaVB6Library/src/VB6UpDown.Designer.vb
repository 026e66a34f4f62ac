<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VB6UpDown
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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VB6UpDown))
        Me.splitVertical = New System.Windows.Forms.SplitContainer()
        Me.picUp = New System.Windows.Forms.PictureBox()
        Me.picDown = New System.Windows.Forms.PictureBox()
        Me.splitHorizontal = New System.Windows.Forms.SplitContainer()
        Me.picLeft = New System.Windows.Forms.PictureBox()
        Me.picRight = New System.Windows.Forms.PictureBox()
        Me.tmrIncrement = New System.Windows.Forms.Timer(Me.components)
        Me.splitVertical.Panel1.SuspendLayout()
        Me.splitVertical.Panel2.SuspendLayout()
        Me.splitVertical.SuspendLayout()
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitHorizontal.Panel1.SuspendLayout()
        Me.splitHorizontal.Panel2.SuspendLayout()
        Me.splitHorizontal.SuspendLayout()
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splitVertical
        '
        Me.splitVertical.IsSplitterFixed = True
        Me.splitVertical.Location = New System.Drawing.Point(5, 7)
        Me.splitVertical.Margin = New System.Windows.Forms.Padding(0)
        Me.splitVertical.Name = "splitVertical"
        Me.splitVertical.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitVertical.Panel1
        '
        Me.splitVertical.Panel1.Controls.Add(Me.picUp)
        Me.splitVertical.Panel1MinSize = 0
        '
        'splitVertical.Panel2
        '
        Me.splitVertical.Panel2.Controls.Add(Me.picDown)
        Me.splitVertical.Panel2MinSize = 0
        Me.splitVertical.Size = New System.Drawing.Size(65, 28)
        Me.splitVertical.SplitterDistance = 14
        Me.splitVertical.SplitterWidth = 1
        Me.splitVertical.TabIndex = 0
        '
        'picUp
        '
        Me.picUp.BackgroundImage = CType(resources.GetObject("picUp.BackgroundImage"), System.Drawing.Image)
        Me.picUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picUp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picUp.Location = New System.Drawing.Point(0, 0)
        Me.picUp.Name = "picUp"
        Me.picUp.Size = New System.Drawing.Size(65, 14)
        Me.picUp.TabIndex = 0
        Me.picUp.TabStop = False
        '
        'picDown
        '
        Me.picDown.BackgroundImage = CType(resources.GetObject("picDown.BackgroundImage"), System.Drawing.Image)
        Me.picDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picDown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picDown.ImageLocation = ""
        Me.picDown.Location = New System.Drawing.Point(0, 0)
        Me.picDown.Name = "picDown"
        Me.picDown.Size = New System.Drawing.Size(65, 13)
        Me.picDown.TabIndex = 1
        Me.picDown.TabStop = False
        '
        'splitHorizontal
        '
        Me.splitHorizontal.IsSplitterFixed = True
        Me.splitHorizontal.Location = New System.Drawing.Point(9, 42)
        Me.splitHorizontal.Margin = New System.Windows.Forms.Padding(0)
        Me.splitHorizontal.Name = "splitHorizontal"
        '
        'splitHorizontal.Panel1
        '
        Me.splitHorizontal.Panel1.Controls.Add(Me.picLeft)
        Me.splitHorizontal.Panel1MinSize = 0
        '
        'splitHorizontal.Panel2
        '
        Me.splitHorizontal.Panel2.Controls.Add(Me.picRight)
        Me.splitHorizontal.Panel2MinSize = 0
        Me.splitHorizontal.Size = New System.Drawing.Size(40, 18)
        Me.splitHorizontal.SplitterDistance = 20
        Me.splitHorizontal.SplitterWidth = 1
        Me.splitHorizontal.TabIndex = 1
        Me.splitHorizontal.Visible = False
        '
        'picLeft
        '
        Me.picLeft.BackgroundImage = CType(resources.GetObject("picLeft.BackgroundImage"), System.Drawing.Image)
        Me.picLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picLeft.Location = New System.Drawing.Point(0, 0)
        Me.picLeft.Name = "picLeft"
        Me.picLeft.Size = New System.Drawing.Size(20, 18)
        Me.picLeft.TabIndex = 1
        Me.picLeft.TabStop = False
        '
        'picRight
        '
        Me.picRight.BackgroundImage = CType(resources.GetObject("picRight.BackgroundImage"), System.Drawing.Image)
        Me.picRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picRight.ImageLocation = ""
        Me.picRight.Location = New System.Drawing.Point(0, 0)
        Me.picRight.Name = "picRight"
        Me.picRight.Size = New System.Drawing.Size(19, 18)
        Me.picRight.TabIndex = 2
        Me.picRight.TabStop = False
        '
        'VB6UpDown
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.splitHorizontal)
        Me.Controls.Add(Me.splitVertical)
        Me.Name = "VB6UpDown"
        Me.Size = New System.Drawing.Size(93, 78)
        Me.splitVertical.Panel1.ResumeLayout(False)
        Me.splitVertical.Panel2.ResumeLayout(False)
        Me.splitVertical.ResumeLayout(False)
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitHorizontal.Panel1.ResumeLayout(False)
        Me.splitHorizontal.Panel2.ResumeLayout(False)
        Me.splitHorizontal.ResumeLayout(False)
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splitVertical As System.Windows.Forms.SplitContainer
    Friend WithEvents picUp As System.Windows.Forms.PictureBox
    Friend WithEvents picDown As System.Windows.Forms.PictureBox
    Friend WithEvents splitHorizontal As System.Windows.Forms.SplitContainer
    Friend WithEvents picLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picRight As System.Windows.Forms.PictureBox
    Friend WithEvents tmrIncrement As System.Windows.Forms.Timer

End Class
