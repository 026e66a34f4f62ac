' Hosts the entry assembly's entry point inside a hidden form's message loop. Run records the
' arguments and the entry point, then blocks in Application.Run. On activation the form hides and
' invokes the entry point. It closes itself, ending the loop, once no forms are open, either right
' after the entry point returns or when NotifyFormClosed reports that the last form closed.
Imports System.Reflection

Partial Friend Class VB6HiddenStartupForm

    Public Shared Instance As VB6HiddenStartupForm

    Private Shared MainMethod As MethodBase
    Private Shared MainArguments As Object()

    Friend Shared Function Run(ByVal ParamArray arguments As String()) As Boolean
        ' A second call, including one made from inside the invoked entry point, returns False and
        ' does not start another loop.
        If Instance IsNot Nothing Then
            Return False
        End If

        MainArguments = arguments
        MainMethod = Assembly.GetEntryAssembly.EntryPoint

        Instance = New VB6HiddenStartupForm()
        Application.Run(Instance)
        Return True
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The form is moved off-screen to the left so it is not seen before Hide runs.
        Left = -Width
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        Hide()

        If MainMethod.GetParameters.Length = 0 Then
            MainMethod.Invoke(Nothing, Nothing)
        Else
            ' The whole argument array is passed as one parameter, matching an entry point that
            ' takes a String array.
            MainMethod.Invoke(Nothing, New Object() {MainArguments})
        End If

        If Not Forms6.HasOpenForms(Nothing) Then
            Close()
        End If
    End Sub

    Public Shared Sub NotifyFormClosed(ByVal form As Form)
        If Instance Is Nothing Then Exit Sub
        If Forms6.HasOpenForms(form) = False Then
            Instance.Close()
        End If
    End Sub

End Class
