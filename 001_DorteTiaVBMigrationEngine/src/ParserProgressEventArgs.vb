''' <summary>
''' Defines the event arguments delegate for indicating transformation progress.
''' </summary>
''' <param name="sender">Sender of the event</param>
''' <param name="e">Event arguments</param>
Public Delegate Sub ParserProgressEventHandler(ByVal sender As Object, ByVal e As ParserProgressEventArgs)
