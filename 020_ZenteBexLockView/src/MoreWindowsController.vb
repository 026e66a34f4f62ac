''' <summary>
''' The window codes of the "More Windows..." box: every ICode class in Codez. DoIt hands the typed
''' code to each and runs the Action of the first whose Trigger accepts it.
''' </summary>
Public Class MoreWindowsController

    Public Shared ReadOnly Property Cmds As IEnumerable(Of Codez.ICode)
        Get
            Return From t In GetType(MoreWindowsController).Assembly.GetTypes()
                   Where GetType(Codez.ICode).IsAssignableFrom(t) AndAlso t.IsClass AndAlso Not t.IsAbstract
                   Select DirectCast(Activator.CreateInstance(t), Codez.ICode)
        End Get
    End Property

    Public Shared Function DoIt(code As String) As Boolean
        For Each cmd In Cmds
            cmd.Cmd = code
            If cmd.Trigger() Then Return cmd.Action()
        Next
        LogThisIDE("More Windows: no window answers the code entered.", "", True, "INFO")
        Return False
    End Function
End Class
