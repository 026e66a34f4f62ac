Imports System.Text.RegularExpressions

Public Module StrHelper

    ''' <summary>
    ''' Returns Date time in parenthesis with incoming string
    ''' Example "Testing (Jan 22 2018)" = 22/01/2018
    ''' "Testing (2018-01-22 16:23:27.000)" = 22/01/2018 16:23:27.000
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    Public Function ExtractDateInParentheses(str As String) As Date
        Try
            ' With no parentheses, group 1 is empty and the conversion throws.
            Dim m As Match = Regex.Match(str, "\((.+)\)")
            Dim fromParenthesis As String = m.Groups(0).Value
            Dim fwDateRaw As Date = Convert.ToDateTime(m.Groups(1).Value)

            Return fwDateRaw
        Catch ex As Exception
            ' Failure is logged and returns New Date (01/01/0001 00:00:00) instead of throwing.
            LogThisIDE(ex.Message, "", True, "ERROR")
        End Try

        Return New Date
    End Function

    Public Function IsNothingOrEmpty(ByRef subject As Object) As Boolean
        ' True for anything that is not a String, including Nothing and numbers, and for empty or
        ' whitespace-only strings.
        Return Not TypeOf subject Is String OrElse String.IsNullOrWhiteSpace(CStr(subject))
    End Function

    ''' <summary>
    ''' Will return the same input if the search string is empty or nothing
    ''' </summary>
    ''' <param name="subject">The string to perform the replacement on</param>
    ''' <param name="search">String to search for</param>
    ''' <param name="replacea">The replacement text</param>
    ''' <returns>String</returns>
    Public Function Replace(subject As String, search As String, replacea As String) As String
        If (String.IsNullOrEmpty(search)) Then
            Return subject
        End If

        ' A Nothing subject with a non-empty search raises NullReferenceException.
        Return subject.Replace(search, replacea)
    End Function


    ''' <summary>Will return the ToString or Zero Length String on Nothing or DbNull</summary>
    ''' <param name="subject">Object as string</param>
    ''' <returns>String</returns>
    Public Function ToString(ByRef subject As Object) As String
        If (IsDBNull(subject)) Then
            Return ""
        End If

        ' Only DBNull becomes ""; Nothing stays Nothing, and other values follow VB conversion
        ' rules, e.g. 5 becomes "5".
        Return CType(subject, String)
    End Function


End Module
