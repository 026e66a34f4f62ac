Partial Class jSParamView
    Inherits System.Windows.Forms.UserControl

End Class
