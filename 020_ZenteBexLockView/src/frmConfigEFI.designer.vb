<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigEFI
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
        Me.ObjectIsInitializing = False
    End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdBrowseLog As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtLogFolder As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cdlgBrowser As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents cmdBrowseImport As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtImportFolder As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblLogNote As DorteTia.VB6Library.VB6Label
    Public WithEvents lblImportNote As DorteTia.VB6Library.VB6Label
    Public WithEvents lblEFINetwork As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLogFile As DorteTia.VB6Library.VB6Label
    Public WithEvents lblImportFolder As DorteTia.VB6Library.VB6Label


'NOTE: The following procedure is required by the Windows Form Designer
'It can be modified using the Windows Form Designer.
'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConfigEFI))
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdBrowseLog = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtLogFolder = New DorteTia.VB6Library.VB6TextBox()
        Me.cdlgBrowser = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.cmdBrowseImport = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtImportFolder = New DorteTia.VB6Library.VB6TextBox()
        Me.lblLogNote = New DorteTia.VB6Library.VB6Label()
        Me.lblImportNote = New DorteTia.VB6Library.VB6Label()
        Me.lblEFINetwork = New DorteTia.VB6Library.VB6Label()
        Me.lblLogFile = New DorteTia.VB6Library.VB6Label()
        Me.lblImportFolder = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Size = New System.Drawing.Size(65, 25)
        Me.cmdClose.Location = New System.Drawing.Point(520, 240)
        Me.cmdClose.Caption = "Close"
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdSave
        '
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Size = New System.Drawing.Size(65, 25)
        Me.cmdSave.Location = New System.Drawing.Point(264, 240)
        Me.cmdSave.Caption = "Save"
        Me.cmdSave.TabIndex = 6
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdBrowseLog
        '
        Me.cmdBrowseLog.Name = "cmdBrowseLog"
        Me.cmdBrowseLog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowseLog.Size = New System.Drawing.Size(65, 17)
        Me.cmdBrowseLog.Location = New System.Drawing.Point(520, 160)
        Me.cmdBrowseLog.Caption = "Browse"
        Me.cmdBrowseLog.TabIndex = 5
        Me.cmdBrowseLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseLog.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseLog.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtLogFolder
        '
        Me.txtLogFolder.Name = "txtLogFolder"
        Me.txtLogFolder.Size = New System.Drawing.Size(489, 19)
        Me.txtLogFolder.Location = New System.Drawing.Point(16, 160)
        Me.txtLogFolder.MaxLength = 255
        Me.txtLogFolder.TabIndex = 4
        Me.txtLogFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cdlgBrowser
        '
        Me.cdlgBrowser.Name = "cdlgBrowser"
        Me.cdlgBrowser.ParentForm = (Me)
        Me.cdlgBrowser.Name6 = "cdlgBrowser"
        '
        'cmdBrowseImport
        '
        Me.cmdBrowseImport.Name = "cmdBrowseImport"
        Me.cmdBrowseImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowseImport.Size = New System.Drawing.Size(65, 17)
        Me.cmdBrowseImport.Location = New System.Drawing.Point(520, 64)
        Me.cmdBrowseImport.Caption = "Browse"
        Me.cmdBrowseImport.TabIndex = 2
        Me.cmdBrowseImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseImport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseImport.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtImportFolder
        '
        Me.txtImportFolder.Name = "txtImportFolder"
        Me.txtImportFolder.Size = New System.Drawing.Size(489, 19)
        Me.txtImportFolder.Location = New System.Drawing.Point(16, 64)
        Me.txtImportFolder.MaxLength = 255
        Me.txtImportFolder.TabIndex = 1
        Me.txtImportFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblLogNote
        '
        Me.lblLogNote.Name = "lblLogNote"
        Me.lblLogNote.Size = New System.Drawing.Size(441, 17)
        Me.lblLogNote.Location = New System.Drawing.Point(56, 184)
        Me.lblLogNote.Caption = "The Lockview System will log import results to files in this folder"
        Me.lblLogNote.TabIndex = 10
        Me.lblLogNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogNote.AutoSize = False
        Me.lblLogNote.BackColor = System.Drawing.SystemColors.Control
        Me.lblLogNote.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblImportNote
        '
        Me.lblImportNote.Name = "lblImportNote"
        Me.lblImportNote.Size = New System.Drawing.Size(441, 17)
        Me.lblImportNote.Location = New System.Drawing.Point(56, 88)
        Me.lblImportNote.Caption = "The Lockview System will attempt to import from any file placed in this folder"
        Me.lblImportNote.TabIndex = 9
        Me.lblImportNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportNote.AutoSize = False
        Me.lblImportNote.BackColor = System.Drawing.SystemColors.Control
        Me.lblImportNote.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblEFINetwork
        '
        Me.lblEFINetwork.Name = "lblEFINetwork"
        Me.lblEFINetwork.Size = New System.Drawing.Size(169, 17)
        Me.lblEFINetwork.Location = New System.Drawing.Point(32, 8)
        Me.lblEFINetwork.Caption = "EFI Network File Paths"
        Me.lblEFINetwork.TabIndex = 8
        Me.lblEFINetwork.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEFINetwork.AutoSize = False
        Me.lblEFINetwork.BackColor = System.Drawing.SystemColors.Control
        Me.lblEFINetwork.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLogFile
        '
        Me.lblLogFile.Name = "lblLogFile"
        Me.lblLogFile.Size = New System.Drawing.Size(281, 17)
        Me.lblLogFile.Location = New System.Drawing.Point(8, 136)
        Me.lblLogFile.Caption = "Log File Folder:"
        Me.lblLogFile.TabIndex = 3
        Me.lblLogFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogFile.AutoSize = False
        Me.lblLogFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblLogFile.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblImportFolder
        '
        Me.lblImportFolder.Name = "lblImportFolder"
        Me.lblImportFolder.Size = New System.Drawing.Size(441, 17)
        Me.lblImportFolder.Location = New System.Drawing.Point(8, 40)
        Me.lblImportFolder.Caption = "Import File Folder:"
        Me.lblImportFolder.TabIndex = 0
        Me.lblImportFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportFolder.AutoSize = False
        Me.lblImportFolder.BackColor = System.Drawing.SystemColors.Control
        Me.lblImportFolder.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmConfigEFI
        '
        Me.Name = "frmConfigEFI"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.Caption = "Employee File Import Configuration"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpScreen
        Me.Location = New System.Drawing.Point(0, 0)
        Me.ClientSize = New System.Drawing.Size(595, 277)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdBrowseLog)
        Me.Controls.Add(Me.txtLogFolder)
        Me.Controls.Add(Me.cmdBrowseImport)
        Me.Controls.Add(Me.txtImportFolder)
        Me.Controls.Add(Me.lblLogNote)
        Me.Controls.Add(Me.lblImportNote)
        Me.Controls.Add(Me.lblEFINetwork)
        Me.Controls.Add(Me.lblLogFile)
        Me.Controls.Add(Me.lblImportFolder)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
