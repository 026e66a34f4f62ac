' Decodes a scan report received as a hex string into named fields. The ScanReport constructor
' builds a table of ReportItems, one per ReportElement, each with its byte offset and size.
' GetRawElement cuts a field's hex characters out of the raw string and reverses their byte order.
' The other methods parse that result as hex to get counts, durations, a start date or a status
' text. Callers should check IsComplete first, because a string that is too short makes
' GetRawElement log the error and return "00" instead of throwing.
Partial Public Class frmScanParams
#Region "ScanReport"
    ''' <summary>
    ''' Each value is also the index of that field's entry in ReportItems, so the constructor must
    ''' build its array in this same order.
    ''' </summary>
    Private Enum ReportElement
        RH = 0 'Report Header 4 bytes
        TimeOfScan = 1
        ScanDur = 2
        TimeToLastObs = 3
        TimeToLastConf = 4
        TagsTamp = 5
        TagsOK = 6
        TagsMix = 7
        MaxFalseNotTamp = 8
        MaxFalseTamp = 9
        ScanStatus = 10
    End Enum

    Private Class ScanReport
        Private ReportItems() As ReportItem
        Private rawReport As String

        Public ReadOnly itemsInReport As Int16

        ''' <summary>
        ''' Reads the TimeOfScan field as a hex count of seconds after 2000-01-01. The base date has
        ''' no kind, so ToLocalTime treats it as UTC and shifts it to local time.
        ''' </summary>
        Private Function GetDateScanStart() As DateTime
            Return DateAdd(DateInterval.Second, Int32.Parse(GetRawElement(1), System.Globalization.NumberStyles.HexNumber), CDate("2000-1-1")).ToLocalTime
        End Function

        Public Function GetRawElement(idx As Int16) As String
            Try
                ' Offsets and sizes are in bytes, but rawReport holds two hex characters per byte,
                ' so both are doubled; for example, ScanDur (offset 8, size 4) takes characters 16
                ' to 23.
                Return ReverseEndian(rawReport.Substring(ReportItems(idx).ItemOffset * 2, ReportItems(idx).ItemSize * 2))
            Catch ex As Exception
                LogThisIDE(ex)
            End Try

            ' Reached only after a failure, such as a raw string too short for the field; numeric
            ' callers then read the result as zero.
            Return "00"

        End Function

        Public Function GetDateOfReport() As DateTime
            Dim theDate As DateTime = GetDateScanStart()
            Return DateAdd(DateInterval.Second, GetSimpleQty(ReportElement.ScanDur), theDate)
        End Function

        Private Function GetSimpleQty(elem As ReportElement) As Integer
            Select Case elem
                Case ReportElement.TimeToLastConf, ReportElement.TimeToLastObs, ReportElement.ScanDur
                    ' The three time fields keep only their upper 16 bits: a reordered value of
                    ' 000A8000 is 688128, and 688128 \ 65536 gives 10.
                    Return Int32.Parse(GetRawElement(elem), System.Globalization.NumberStyles.HexNumber) \ 65536
                Case Else
                    Return Int32.Parse(GetRawElement(elem), System.Globalization.NumberStyles.HexNumber)
            End Select
        End Function

        Private Function GetScanStatusDescription(byteStr As String) As String
            Select Case byteStr
                Case ScanStatusIdle
                    Return "Idle"
                Case ScanStatusPending
                    Return "Pending"
                Case ScanStatusBusy
                    Return "In Progress"
                Case ScanStatusError
                    Return "Errored"
                Case Else
                    Return "Unrecognized Scan Status"
            End Select

        End Function

        Public Function ItemDetailsToString(elem As ReportElement) As String
            Dim elemStr As String = ""
            Select Case elem
                Case ReportElement.ScanDur, ReportElement.TimeToLastObs, ReportElement.TimeToLastConf _
                    , ReportElement.TagsTamp, ReportElement.TagsOK, ReportElement.TagsMix _
                    , ReportElement.MaxFalseNotTamp, ReportElement.MaxFalseTamp
                    elemStr = GetSimpleQty(elem)
                Case ReportElement.TimeOfScan
                    ' The date becomes text through implicit conversion, so it follows the current
                    ' culture's format.
                    elemStr = GetDateScanStart()
                Case ReportElement.ScanStatus
                    elemStr = GetScanStatusDescription(GetRawElement(elem))
                Case ReportElement.RH
                    elemStr = GetRawElement(elem)
                Case Else
                    Return "Undefined ItemDetailsToString: " & elem
            End Select

            ' Units are appended even when empty, which leaves a trailing space after the value.
            Return String.Format("DESCR: {0} -- VALUE: {1} {2}", ReportItems(elem).NameLong, elemStr, ReportItems(elem).PostConversionUnits)

        End Function

        ''' <summary>
        ''' Swaps byte order two characters at a time, working from the end: "A1B2C3D4" gives
        ''' "D4C3B2A1", and a one-byte "80" stays "80".
        ''' </summary>
        Private Function ReverseEndian(str As String) As String
            Try
                Dim i As Int16 = str.Length - 1
                Dim newStr As String = ""
                While i > 0
                    newStr &= Mid(str, i, 2)
                    i -= 2
                End While
                Return newStr
            Catch ex As Exception
                LogThisIDE(ex)
            End Try

            Return "00"

        End Function

        Public Function IsComplete() As Boolean
            If String.IsNullOrWhiteSpace(rawReport) Then Return False
            ' 58 hex characters are 29 bytes, exactly enough to reach the last field, ScanStatus,
            ' at offset 28 with size 1.
            If rawReport.Length < 58 Then Return False
            Return True
        End Function

        Public Sub New(raw As String)
            rawReport = raw
            ReportItems = New ReportItem() {
                New ReportItem("Report Header", ReportElement.RH, 4, 0, ""),
                New ReportItem("Time the Scan started", ReportElement.TimeOfScan, 4, 4, "Date"),
                New ReportItem("Scan Duration", ReportElement.ScanDur, 4, 8, "seconds"),
                New ReportItem("Time until last Tag observed", ReportElement.TimeToLastObs, 4, 12, "seconds"),
                New ReportItem("Time until last Tag confirmed", ReportElement.TimeToLastConf, 4, 16, "seconds"),
                New ReportItem("Number of Tampered Tags", ReportElement.TagsTamp, 2, 20, ""),
                New ReportItem("Number of Intact Tags", ReportElement.TagsOK, 2, 22, ""),
                New ReportItem("Total Tags with mixed Tamper Reports", ReportElement.TagsMix, 2, 24, ""),
                New ReportItem("Maximum False 'Not Tampered' reports on a Tampered Tag", ReportElement.MaxFalseNotTamp, 1, 26, ""),
                New ReportItem("Maximum False 'Tampered' reports on an Intact Tag", ReportElement.MaxFalseTamp, 1, 27, ""),
                New ReportItem("Current Scan Status", ReportElement.ScanStatus, 1, 28, "")
            }

            ' Always 11 here, one per ReportElement.
            itemsInReport = ReportItems.Length

        End Sub

        Private Class ReportItem
            Public Property NameLong As String
            Public Property NameShort As String
            Public Property ItemSize As Short  'in bytes
            Public Property ItemOffset As Short 'in bytes
            Public Property PostConversionUnits As String 'for display
            Public Property ItemValue As String

            Public Sub New(name As String, elem As ReportElement, size As Short, offset As Short, units As String)
                NameLong = name
                ' The short name is the element's enum name, for example "ScanDur".
                NameShort = elem.ToString
                ItemSize = size
                ItemOffset = offset
                PostConversionUnits = units
            End Sub
        End Class

    End Class

#End Region

End Class
