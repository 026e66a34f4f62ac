<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmStart
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuMain As MenuStrip
    Friend WithEvents mnuFile As ToolStripMenuItem
    Friend WithEvents mnuBackground As ToolStripMenuItem
    Friend WithEvents mnuLockImage As ToolStripMenuItem
    Friend WithEvents mnuExit As ToolStripMenuItem
    Friend WithEvents lstMsgs As ListBox
    Friend WithEvents tmrMain As System.Windows.Forms.Timer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        mnuMain = New MenuStrip()
        mnuFile = New ToolStripMenuItem("&File")
        mnuBackground = New ToolStripMenuItem("Run in &background") With {.CheckOnClick = True}
        mnuLockImage = New ToolStripMenuItem("&Lock image...")
        mnuExit = New ToolStripMenuItem("E&xit")
        lstMsgs = New ListBox() With {.Dock = DockStyle.Fill, .IntegralHeight = False}
        tmrMain = New System.Windows.Forms.Timer(components) With {.Interval = 200, .Enabled = True}
        mnuFile.DropDownItems.AddRange({mnuBackground, mnuLockImage, mnuExit})
        mnuMain.Items.Add(mnuFile)
        ClientSize = New Size(640, 400)
        Controls.Add(lstMsgs)
        Controls.Add(mnuMain)
        MainMenuStrip = mnuMain
        Name = "frmStart"
        Text = "LockServ"
    End Sub
End Class
