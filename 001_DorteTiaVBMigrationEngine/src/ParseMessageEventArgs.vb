''' <summary>
''' Defines the event arguments delegate for parsing Messages.
''' </summary>
''' <param name="sender">Sender of the event</param>
''' <param name="e">Event arguments</param>
Public Delegate Sub ParseMessageEventHandler(ByVal sender As Object, ByVal e As ParseMessageEventArgs)
