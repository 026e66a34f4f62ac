''' <summary>
''' Trace levels of the library's own diagnostics (DebugHelpers.Trace writes a message when its
''' level is at most the configured TraceLevel); reflection scans are the most detailed.
''' </summary>
Friend Enum TraceFlags
    Reflection = 3
End Enum
