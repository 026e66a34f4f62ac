Partial Public Class impH
    ''' <summary>
    ''' Writes a raw report to the device without waiting for it to go out; a write still under way
    ''' is waited for first. Does nothing while no device is open.
    ''' </summary>
    Private Sub doSendTest(dat() As Byte, ofs As Integer, length As Integer)
        Dim fs = fileStreamDeviceData
        If fs Is Nothing Then Return
        SyncLock waitObj
            Do Until writeDone
                Monitor.Wait(waitObj)
            Loop
            writeDone = False
        End SyncLock
        ezLogger.logRxTx("TxTest", dat, ofs, length)
        Try
            fs.BeginWrite(dat, ofs, length, AddressOf endWrite, Nothing)
        Catch ex As Exception
            SyncLock waitObj
                writeDone = True
            End SyncLock
            Throw
        End Try
    End Sub
End Class
