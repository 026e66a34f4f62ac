' Parses firmware description text into FwLine records. IsValidHead checks for the "COMPX:" prefix
' and a parenthesised part, then depends on GetDetailsFromLine succeeding. GetDetailsFromFwHeader
' reads a space-separated header form. Both parsers catch every exception and return a default
' FwLine with IsValid False, so callers test IsValid instead of catching.
Imports System.Text.RegularExpressions

Namespace Helpers
Public Module FwHelper
    Public Function IsValidHead(str As String) As Boolean
        If Left(str, 6) <> "COMPX:" Then
            Return False
        End If

        Dim m As Match = Regex.Match(str, "\(.+\)")
        If m.Success = False Then
            Return False
        End If

        Return GetDetailsFromLine(str).IsValid
    End Function

    Public Function GetDetailsFromLine(str As String) As FwLine
        Try
            ' After the six-character prefix, exactly three comma-separated fields are required:
            ' type, hardware, and text holding the parenthesised date.
            Dim parts() As String = Split(str.Substring(6), ",")

            If parts.Count <> 3 Then
                Throw New Exception("Invalid header.")
            End If

            Dim m As Match = Regex.Match(str, "\((.+)\)")
            ' Groups(0) is the whole "(...)" including the parentheses, which is removed from the
            ' third field; Groups(1) is the inner text parsed as a date. The greedy pattern spans
            ' from the first "(" to the last ")".
            Dim fromParenthesis As String = m.Groups(0).Value
            Dim fwDateRaw As Date = Convert.ToDateTime(m.Groups(1).Value)

            Dim obj As New FwLine With {
                .FwType = Trim(parts(0)),
                .Hardware = parts(1),
                .FwDateString = $"{Trim(parts(2).Replace(fromParenthesis, ""))} ({fwDateRaw.ToString("MMM dd yyyy")})",
                .FwDate = CDate(fwDateRaw.ToString("yyyy-MM-dd HH:mm:ss")),
                .FwDateRaw = fwDateRaw,
                .IsValid = True
            }
            Return obj
        Catch ex As Exception

        End Try

        Return New FwLine
    End Function

    Public Function GetDetailsFromFwHeader(str As String) As FwLine
        Try
            ' S3 v5.6.6 Jun 20 2018 (Jun 20 2018) V590 S3
            Dim delim As Char() = {" "c, "("c}
            ' With the sample header, splitting on space and "(" gives parts(0) "S3" and parts(1)
            ' "v5.6.6". The date comes from "(Jun 20 2018)". BootVersion is the first word after
            ' ")", "V590", and FwType is the text after the last space, "S3". FwDateString becomes
            ' "v5.6.6 (Jun 20 2018)".
            Dim parts() As String = str.Split(delim)

            Dim m As Match = Regex.Match(str, "\((.+)\)")
            Dim fromParenthesis As String = m.Groups(0).Value
            Dim fwDateRaw As Date = Convert.ToDateTime(m.Groups(1).Value)

            Dim spaceIndex As Integer = str.LastIndexOf(" ", StringComparison.Ordinal)
            Dim type As String = ""
            If spaceIndex <> -1 Then
                spaceIndex += 1
                type = str.Substring(spaceIndex, str.Length - spaceIndex)
            End If

            Dim obj As New FwLine With {
                .LockType = parts.ElementAt(0),
                .FwVersion = parts.ElementAt(1),
                .FwDateString = $"{Trim(parts(1).Replace(fromParenthesis, ""))} ({fwDateRaw.ToString("MMM dd yyyy")})",
                .FwDate = CDate(fwDateRaw.ToString("yyyy-MM-dd HH:mm:ss")),
                .FwDateRaw = fwDateRaw,
                .BootVersion = str.Substring(m.Index + m.Length).Trim().Split(" "c)(0),
                .FwType = type,
                .IsValid = True
            }
            Return obj
        Catch ex As Exception

        End Try

        Return New FwLine
    End Function

    ''' <summary>
    ''' BootVersion defaults to "0" and IsValid to False, which is what a failed parse returns.
    ''' </summary>
    Public Class FwLine
        Public Property LockType As String
        Public Property FwVersion As String
        Public Property FwDate As Date
        Public Property FwDateRaw As Date
        Public Property FwDateString As String
        Public Property BootVersion As String = "0"
        Public Property FwType As String
        Public Property Hardware As String
        Public Property IsValid As Boolean = False
    End Class
End Module
End Namespace
