' Finds FTDI devices through the FTD2XX library and tracks plugging by location id. getPort
' returns a serial connection on the first device with the matching ID that reports a COM port, or
' Nothing if none does. scanPorts updates per-location timestamps in recentPorts and logs plug and
' unplug events. Each call hands out at most one pending new connection.
Imports FTD2XX_NET
Imports System.IO.Ports

Class ftdiFind
    Private Shared newConnectionsPending As Integer
    Private Shared newConnectionEligibleTime As DateTime

    Public Class dateTimePair
        Public lastComm As DateTime
        Public lastLaunch As DateTime
    End Class
    Private Shared recentPorts As New Dictionary(Of UInteger, dateTimePair)

    ''' <summary>
    ''' Starts at the largest date, so on the first scan every matching device counts as newly
    ''' plugged.
    ''' </summary>
    Shared PrevCommTime As DateTime = #12/31/9999#

    Public Shared Function getPort() As clsComm
        Dim myFtdiDevice As New FTDI()
        Dim numDevices As UInteger

        myFtdiDevice.GetNumberOfDevices(numDevices)
        ' With zero devices the upper bound is -1, so the array is empty and the loop is skipped.
        Dim DeviceList(CInt(numDevices) - 1) As FTDI.FT_DEVICE_INFO_NODE
        myFtdiDevice.GetDeviceList(DeviceList)

        For i As Integer = 0 To CInt(numDevices) - 1
            Dim portStr As String = ""
            If DeviceList(i).ID = &H1C411003UI Then
                myFtdiDevice.OpenByLocation(DeviceList(i).LocId)
                myFtdiDevice.GetCOMPort(portStr)
                myFtdiDevice.Close()

                If Not String.IsNullOrEmpty(portStr) Then
                    Return clsSerComm.newSerComm(portStr, 833333, Handshake.RequestToSend)
                End If
            End If
        Next
        myFtdiDevice.Close()

        Return Nothing
    End Function

    Public Shared Function scanPorts() As Boolean
        Dim myFtdiDevice As New FTDI()
        Dim numDevices As UInteger

        myFtdiDevice.GetNumberOfDevices(numDevices)
        Dim DeviceList(CInt(numDevices) - 1) As FTDI.FT_DEVICE_INFO_NODE
        myFtdiDevice.GetDeviceList(DeviceList)

        For i As Integer = 0 To CInt(numDevices) - 1
            If DeviceList(i) IsNot Nothing AndAlso (DeviceList(i).ID = &H1C411003UI Or DeviceList(i).ID = &H1C411003UI + 1UI) Then
                Dim thr As dateTimePair = Nothing
                If Not recentPorts.TryGetValue(DeviceList(i).LocId, thr) Then
                    thr = New dateTimePair()
                    recentPorts.Add(DeviceList(i).LocId, thr)
                End If

                ' A device counts as newly plugged when its last contact is over 2 s older than
                ' the previous scan. Example: a previous scan at t=10 s and lastComm at t=7 s
                ' gives 9 < 10. A never-seen or unplugged entry holds MinValue and always
                ' qualifies.
                If thr.lastComm.AddSeconds(2) < PrevCommTime Then
                    modGlobal.showMsg("PORT PLUGGED IN " & DeviceList(i).LocId)
                    newConnectionsPending += 1
                    thr.lastLaunch = AdjDateTime.AdjNow()
                    thr.lastComm = AdjDateTime.AdjNow()
                Else
                    thr.lastComm = AdjDateTime.AdjNow()
                End If
            End If
        Next

        For Each kvp As KeyValuePair(Of UInteger, dateTimePair) In recentPorts
            ' Entries not seen for over 2 s are reset to MinValue, so each unplug is logged once
            ' and a later return counts as a new plug.
            If kvp.Value.lastComm > DateTime.MinValue Then
                If (kvp.Value.lastComm.AddSeconds(2)) < AdjDateTime.AdjNow() Then
                    modGlobal.showMsg("PORT UNPLUGGED " & kvp.Key)
                    kvp.Value.lastComm = DateTime.MinValue
                End If
            End If
        Next

        PrevCommTime = AdjDateTime.AdjNow()

        myFtdiDevice.Close()

        ' Releases one pending connection and then blocks the next for 0.25 s, so devices plugged
        ' together are reported one per call.
        If (newConnectionsPending > 0) AndAlso (AdjDateTime.AdjNow() > newConnectionEligibleTime) Then
            newConnectionsPending -= 1
            newConnectionEligibleTime = AdjDateTime.AdjNow().AddSeconds(0.25)
            Return True
        End If

        Return False
    End Function
End Class
