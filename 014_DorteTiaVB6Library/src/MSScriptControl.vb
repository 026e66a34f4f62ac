' Exposes the script control's constants, using a class flagged TreatAsEnum for the String value
' because enums cannot hold Strings.
Imports Microsoft.VisualBasic

<VB6Object("MSScriptControl.ScriptControlConstants", TreatAsEnum:=True)>
Public Class ScriptControlConstants
    Public Const GlobalModule As String = "Global"
    Public Const NoTimeout As Integer = -1
End Class

Public Class MSScriptControl

    <VB6Object("MSScriptControl.ScriptControlStates")>
    Public Enum ScriptControlStates
        Initialized = 0
        Connected = 1
    End Enum

End Class
