''' <summary>
''' Exposes a single shared clsLiveWatcher instance through one module-level field.
''' </summary>
Friend Module liveWatchers
    Public theLiveWatcher As clsLiveWatcher = New clsLiveWatcher()
End Module
