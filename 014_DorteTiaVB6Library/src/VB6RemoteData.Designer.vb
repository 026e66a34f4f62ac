Partial Class VB6RemoteData
    Inherits VB6DataControlBase

    Private Sub InitializeComponent()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPosition
        '
        Me.lblPosition.Text = "MSRDC"
        '
        'VB6RemoteData
        '
        Me.Caption = "MSRDC"
        Me.Name = "VB6RemoteData"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
