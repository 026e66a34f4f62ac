' Turns a scanner report given as a hex string into labelled text lines. ScanReportItem describes
' one field by its character offset, its length and a delegate that formats its hex text.
' ScanReport holds the fixed layout together with the report string. ToString cuts each field out
' of the string, passes it to its converter and joins the results, one field per line.
Imports IxlaLix.Extension

Namespace Models.RfidScanner
''' <summary>
''' Offset and Length count characters of the hex string, not bytes.
''' </summary>
Public Structure ScanReportItem
    Public ReadOnly Label As String
    Public ReadOnly Length As Integer
    Public ReadOnly Offset As Integer
    Public ReadOnly Converter As MyConverter

    Delegate Function MyConverter(str As String) As String

    Sub New(ByVal label As String, length As Integer, offset As Integer, converter As MyConverter)
        Me.Label = label
        Me.Length = length
        Me.Offset = offset
        Me.Converter = converter
    End Sub
End Structure

Public Class ScanReport
    Public ReadOnly ReportItems As List(Of ScanReportItem)
    Public ReadOnly Original As String

    ''' <summary>
    ''' Leaves Original as Nothing, so ToString returns an empty string. The layout is the same as
    ''' in Sub New(str).
    ''' </summary>
    Sub New()
        ReportItems = New List(Of ScanReportItem) From {
            New ScanReportItem("Report Header", 8, 0, AddressOf AsNumber),
            New ScanReportItem("Time the Scan started", 8, 8, AddressOf AsTime),
            New ScanReportItem("Scan Duration", 8, 16, AddressOf AsDuration),
            New ScanReportItem("Time until last Tag observed", 8, 24, AddressOf AsDuration),
            New ScanReportItem("Time until last Tag confirmed", 8, 32, AddressOf AsDuration),
            New ScanReportItem("Number of Tampered Tags", 4, 40, AddressOf AsNumber),
            New ScanReportItem("Number of Intact Tags", 4, 44, AddressOf AsNumber),
            New ScanReportItem("Total Tags with mixed Tamper Reports", 4, 48, AddressOf AsNumber),
            New ScanReportItem("Maximum False 'Not Tampered' reports on a Tampered Tag", 2, 52, AddressOf AsNumber),
            New ScanReportItem("Maximum False 'Tampered' reports on an Intact Tag", 2, 54, AddressOf AsNumber),
            New ScanReportItem("Current Scan Status", 2, 56, AddressOf AsNumber)
        }
    End Sub

    Sub New(str As String)
        ' Fields lie end to end from offset 0 to 58, so a full report needs 58 characters.
        ReportItems = New List(Of ScanReportItem) From {
            New ScanReportItem("Report Header", 8, 0, AddressOf AsNumber),
            New ScanReportItem("Time the Scan started", 8, 8, AddressOf AsTime),
            New ScanReportItem("Scan Duration", 8, 16, AddressOf AsDuration),
            New ScanReportItem("Time until last Tag observed", 8, 24, AddressOf AsDuration),
            New ScanReportItem("Time until last Tag confirmed", 8, 32, AddressOf AsDuration),
            New ScanReportItem("Number of Tampered Tags", 4, 40, AddressOf AsNumber),
            New ScanReportItem("Number of Intact Tags", 4, 44, AddressOf AsNumber),
            New ScanReportItem("Total Tags with mixed Tamper Reports", 4, 48, AddressOf AsNumber),
            New ScanReportItem("Maximum False 'Not Tampered' reports on a Tampered Tag", 2, 52, AddressOf AsNumber),
            New ScanReportItem("Maximum False 'Tampered' reports on an Intact Tag", 2, 54, AddressOf AsNumber),
            New ScanReportItem("Current Scan Status", 2, 56, AddressOf AsNumber)
        }
        Original = str
    End Sub

    Public Overrides Function ToString() As String
        Dim ret As New Text.StringBuilder()
        For Each item In ReportItems
            ' Fields that run past the end of the string are left out, so a 44-character string
            ' prints only the first six fields.
            If Original Is Nothing OrElse Original.Length < item.Offset + item.Length Then
                Continue For
            End If
            Dim str As String = Original.Substring(item.Offset, item.Length)
            ' Every listed field is longer than one character, so each one goes through its
            ' converter.
            If item.Length > 1 Then
                str = item.Converter.Invoke(str)
            End If

            ret.Append($"{item.Label}: {str}{Environment.NewLine}")
        Next
        Return ret.ToString
    End Function

    Private Function AsNumber(str As String) As String
        Return str.FromHexString(Endianness.LittleEndian).ToString
    End Function

    Private Function AsDuration(str As String) As String
        ' Integer division by 65536 keeps whole seconds, so a decoded 196608 gives 3 seconds.
        Return $"{CLng(str.FromHexString(Endianness.LittleEndian).ToString) \ 65536} seconds"
    End Function

    Private Function AsTime(str As String) As String
        ' Adds the decoded seconds to midnight of 1 January 2000. That date has no kind, so
        ' ToLocalTime treats it as UTC before converting, and the resulting Date is turned into
        ' text on return.
        Return DateAdd(DateInterval.Second, CDbl(str.FromHexString(Endianness.LittleEndian)), CDate("2000-1-1")).ToLocalTime()
    End Function
End Class
End Namespace
