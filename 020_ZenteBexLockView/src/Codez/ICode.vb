Namespace Codez

    ''' <summary>
    ''' Generic interface for a code action
    ''' </summary>
    Public Interface ICode
        ''' <summary>
        ''' Gets the ID of this code
        ''' </summary>
        ReadOnly Property Code As String

        ''' <summary>
        ''' Gets the action label
        ''' </summary>
        ReadOnly Property Label As String

        ''' <summary>
        ''' Gets a short description for this code
        ''' </summary>
        ReadOnly Property Description As String

        ''' <summary>
        ''' Gets or sets a command line from corresponding COM option
        ''' </summary>
        ''' <remarks>DLL scripting only</remarks>
        Property Cmd As String

        ''' <summary>
        ''' Checks preconditions to trigger the action. Must not interact with the user.
        ''' </summary>
        ''' <returns>True is the action can be triggered, False is it should be ignored.</returns>
        Function Trigger() As Boolean

        ''' <summary>
        ''' Executes the action
        ''' </summary>
        ''' <returns>True in the action has succeeded</returns>
        Function Action() As Boolean

        ''' <summary>
        ''' Gets if this code can be exported to DLL scripting 
        ''' </summary>
        Function IsExportable() As Boolean

        ''' <summary>
        ''' Declared as a Function like IsExportable, so implementers may work out the answer on
        ''' each call.
        ''' </summary>
        Function IsInMoreWindows() As Boolean
    End Interface

End Namespace
