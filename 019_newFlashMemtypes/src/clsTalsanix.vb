''' <summary>
''' Declares updateLock, which takes a lock serial with temperature, battery and set-point readings,
''' and the clsTalsanixComm class.
''' </summary>
Public Class clsTalsanix
    Public Sub updateLock(lockSN As String, currTemp As Integer, MinTemp As Integer, MaxTemp As Integer, BatteryState As Integer, Moredata As Integer, LowSet As Integer, HighSet As Integer)
    End Sub
End Class

Public Class clsTalsanixComm

#Region "Initializers"

#End Region

End Class
