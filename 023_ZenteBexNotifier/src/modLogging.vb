' Buffers application log messages in memory and collapses runs of identical consecutive messages
' into a count line. The buffer is flushed to the notifier's log file once it passes 500
' characters.
Imports ZenteBex.lvAppLogging

Module modLogging
    Public MyLogString As String = ""
    Public MyLogPath As String = ""

    Private LastMsg As String = ""
    Private LastMsgDupeCnt As Integer

    Public Sub LogThisIDE(ByVal MyMsg As String)
        If MyMsg = LastMsg Then
            'same message 2x in a row--dup it
            LastMsgDupeCnt += 1
            ' The count is reset in DupeCntString. After a message, repeats one to nine are only
            ' counted, and the tenth appends a "duplicated 10 times" line.
            If LastMsgDupeCnt > 9 Then
                'enuf of da dupes--say something
                MyLogString &= DupeCntString()
            End If
        Else
            'hey--a new message--just spit it out with a time stamp
            LastMsg = MyMsg
            MyLogString &= DupeCntString() & Now & " : " & MyMsg
        End If

        dwl(Now & " NT: " & MyMsg)

        If Len(MyLogString) > 500 Then SaveLog()

    End Sub

    Public Function DupeCntString() As String
        If LastMsgDupeCnt > 0 Then
            DupeCntString = String.Format("{0}{1} : --------- Previous log entry duplicated {2} times ---------{0}", vbCrLf, Now, LastMsgDupeCnt)
            LastMsgDupeCnt = 0
        Else
            DupeCntString = vbCrLf
        End If
    End Function

    Public Sub SaveLog()

        Try
            If MyLogString <> "" Then
                Call clsAppLogging.LogToFile(MyLogString, clsAppLogging.SOURCE_APP.APPID_NOTIFIER)

                MyLogString = ""
            End If
        Catch ex As Exception
            ' On failure the buffer is replaced by this one error line, so the unsent text is not
            ' kept.
            MyLogString = "Error during LogToFile: " & Date.Now.ToString("yyyy-MM-dd") & " " & ex.Message
        End Try

    End Sub
End Module
