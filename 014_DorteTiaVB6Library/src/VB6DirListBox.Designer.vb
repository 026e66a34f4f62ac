Partial Class VB6DirListBox
	Inherits System.Windows.Forms.TreeView

#Region "Windows Form Designer generated code "
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Private components As System.ComponentModel.IContainer

	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VB6DirListBox))
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.SuspendLayout()
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.White
		Me.ImageList1.Images.SetKeyName(0, "Folder Close.bmp")
		Me.ImageList1.Images.SetKeyName(1, "Folder Open.bmp")
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
