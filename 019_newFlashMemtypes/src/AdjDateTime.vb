''' <summary>
''' Returns the current local or UTC time shifted by SecondsAdjustment seconds, and AdjNow and Now
''' give the same result. setMainTimeDelta replaces the shift rather than adding to it, and passes
''' readings taken before and after the change to showMsg.
''' </summary>
Public Module AdjDateTime
    Dim SecondsAdjustment As Double = 0

    Public Function AdjNow() As DateTime
        Return DateTime.Now.AddSeconds(SecondsAdjustment)
    End Function
    Public Function Now() As DateTime
        Return DateTime.Now.AddSeconds(SecondsAdjustment)
    End Function
    Public Function UtcNow() As DateTime
        Return DateTime.UtcNow.AddSeconds(SecondsAdjustment)
    End Function
    Public Sub setMainTimeDelta(delta As Double)
        showMsg(String.Format("Time before adjustment: {0}", AdjNow()))
        SecondsAdjustment = delta
        showMsg(String.Format("Time after adjustment: {0}", AdjNow()))
    End Sub
End Module
