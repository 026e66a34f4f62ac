Namespace View.Forms
    ''' <summary>
    ''' The proposed main form (development), opened by the NEWMAIN window code; its designer and
    ''' code were missing. While it is the top form, ModTCP leaves the status bar alone.
    ''' </summary>
    <System.ComponentModel.DesignerCategory("")>
    Public Class MainExperimentalForm
        Inherits FormTemplates.BaseFormTemplate

        Public Overrides ReadOnly Property Title As String
            Get
                Return "Main Form (Development)"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(800, 600)
            End Get
        End Property

        Public Overrides Sub SetupLayout()
            Controls.Add(Nav)
            Controls.Add(Rb)
        End Sub
    End Class
End Namespace
