Partial Class vblockLister
    Inherits System.Windows.Forms.UserControl

End Class
