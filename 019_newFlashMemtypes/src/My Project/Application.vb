<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("LockServ.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("LockView.Tests")>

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

Namespace My
    Partial Friend Class MyApplication
        ''' <summary>Writes one line to the LockServ log.</summary>
        Public Sub LogString(st As String)
            showEvtMsg(st)
        End Sub
    End Class
End Namespace
