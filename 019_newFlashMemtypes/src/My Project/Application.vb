Namespace My
    ' The lock server starts through My.Application with frmStart as its start form.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New frmStart()
        End Sub
    End Class
End Namespace

Namespace My.Resources
    Friend Module Resources
        ''' <summary>The version this server reports in its greeting ("LS" + Version).</summary>
        Friend ReadOnly Property Version As String
            Get
                Return My.Application.Info.Version.ToString
            End Get
        End Property
    End Module
End Namespace
