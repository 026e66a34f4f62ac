Partial Class hexView4k
    Inherits System.Windows.Forms.UserControl

End Class
