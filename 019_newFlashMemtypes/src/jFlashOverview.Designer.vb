Partial Class jFlashOverview
    Inherits System.Windows.Forms.UserControl

End Class
