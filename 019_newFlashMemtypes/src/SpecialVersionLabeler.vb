''' <summary>
''' Provides empty startup hooks and answers False to both the forced setup-mode and forced
''' user-clearing queries.
''' </summary>
Class SpecialVersionLabeler
    Public Shared Sub SetSpecialWindowAppearanceIfNeeded()
    End Sub

    Public Shared Function ForceSetupMode() As Boolean
        Return False
    End Function

    Public Shared Function ForceClearUsers() As Boolean
        Return False
    End Function

    Public Shared Sub ShowStartupMessages()
    End Sub

End Class
