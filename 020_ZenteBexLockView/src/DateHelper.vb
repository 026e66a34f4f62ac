''' <summary>
''' Turns a count of seconds after January 1 of a start year into a local DateTime with time-zone
''' and daylight-saving offsets, and shows unset dates as "None".
''' </summary>
Public Module DateHelper

    Public Const None As String = "None"

    Public Function DateSinceUnixTimestamp(num As Integer, Optional startYear As Integer = 1970) As DateTime
        Dim dtDateTime = New DateTime(startYear, 1, 1, 0, 0, 0, 0, DateTimeKind.Local)
        ' The bias is used as whole hours; for example, num 0 and bias 2 give 02:00 on January 1,
        ' 1970.
        Dim tzbias As Short = GetTZbiasFromName(GetDefaultTzName())
        ' Consider DST.
        dtDateTime = dtDateTime.AddSeconds(CDbl(num + tzbias * 3600))
        If TimeZoneInfo.Local.IsDaylightSavingTime(dtDateTime) Then
            dtDateTime = dtDateTime.AddSeconds(3600)
        End If
        Return dtDateTime
    End Function

    Public Function DisplayDateOrNone([date] As Date) As String
        ' Date.MinValue counts as unset.
        Return If([date] <> Date.MinValue, [date].ToString(), None)
    End Function

End Module
