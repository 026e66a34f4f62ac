Imports System.Diagnostics
Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

''' <summary>
''' This module implements the logic used when formatting code blocks that will be generated
''' by the migration engine.
''' </summary>
Module OutputCode
    ''' <summary>
    ''' Regular expression to replace the formatting tags inside format strings.
    ''' </summary>
    Private ReadOnly formatRegex As New Regex("§.")
    ''' <summary>
    ''' Holds the formatting arguments avoiding to pass then as parameter
    ''' </summary>
    Private formatArgs() As Object

    ''' <summary>
    ''' Line separators used to determine whether multiple lines of code must be output
    ''' </summary>
    Private ReadOnly lineSeps() As String = {vbCrLf}

    ''' <summary>
    ''' Formats a string containing escape sequences and parameter markers (starting with §) that
    ''' will be replaced with objects passed as parameters or with line terminations.
    ''' </summary>
    ''' <param name="format">A format string</param>
    ''' <param name="args">A list of objects to replace in the format string.</param>
    ''' <returns>The formatted string.</returns>
    Public Function FormatString(ByVal format As String, ByVal ParamArray args() As Object) As String
        ' Arguments are kept in module state so the match evaluator can reach them, so
        ' FormatString calls must not overlap, including calls made from an argument's ToString.
        formatArgs = args
        ' The regex "§." consumes two characters per match, left to right without overlap, so
        ' "§§0" yields a literal "§0" rather than the first argument.
        Return formatRegex.Replace(format, AddressOf FormatString_Replace)
    End Function

    ''' <summary>
    ''' Worker method called for each match of a special formatting sequence inside a format string.
    ''' </summary>
    ''' <param name="ma">A regular Expression match instance where ma.Value contains the recognized
    ''' special code sequence.</param>
    ''' <returns>The string to use as replacement for the entire code sequence.</returns>
    Private Function FormatString_Replace(ByVal ma As Match) As String
        Select Case ma.Value
            Case "§t" 'tab
                Return vbTab
            Case "§n" 'line change
                Return vbNewLine
            Case "§0" To "§9"
                'take the n-th argument
                Dim argNum As Integer = CInt(Val(ma.Value(1)))
                ' Only single-digit markers exist, so at most ten arguments are reachable. An
                ' index past the supplied arguments falls through and the marker stays: "§3" with
                ' two arguments remains "§3". A Nothing argument throws on ToString.
                If argNum < formatArgs.Length Then
                    Return formatArgs(argNum).ToString()
                End If
            Case "§§" 'escape of § character
                Return "§"
            Case "§h"
                Return TranslateHelpers.VB6HelpersClassName
            Case "§s"
                Return TranslateHelpers.VB6SupportClassName
            Case "§v"
                Return TranslateHelpers.VB6VariantMethodsClassName
            Case "§p"
                Return "VB6Project"
            Case "§o"
                Return GetType(VB6ObsoleteMethods).Name
        End Select

        ' Unrecognized sequences such as "§x" are kept verbatim.
        Return ma.Value
    End Function

    ''' <summary>
    ''' Format a generic text. Deprecated, use FormatString.
    ''' </summary>
    ''' <param name="text">The string to format.</param>
    ''' <param name="args">Optional formatting arguments.</param>
    ''' <returns>The formatted string.</returns>
    Public Function FormatCode(ByVal text As String, ByVal ParamArray args() As Object) As String
        ' An array passed to a ParamArray is forwarded as is, not wrapped in another array.
        Return FormatString(text, args)
    End Function

    ''' <summary>
    ''' Escapes any parameter maker inside a string, replacing any existing '§' character
    ''' by '§§'.
    ''' </summary>
    ''' <param name="text">The text to escape.</param>
    ''' <returns>The escaped string.</returns>
    Public Function UnescapeString(ByVal text As String) As String
        ' Doubling lets text pass through FormatString literally: "a§1" becomes "a§§1", which
        ' formats back to "a§1".
        Return text.Replace("§", "§§")
    End Function

    ''' <summary>
    ''' Formats a code template adding the necessary indentation and appends the resulting text
    ''' to a string builder.
    ''' </summary>
    ''' <param name="sb">The string builder used to append code.</param>
    ''' <param name="text">The code template.</param>
    ''' <param name="args">A list of parameters used as substitution in the format string.</param>
    Public Sub AppendCode(ByVal sb As StringBuilder, ByVal text As String, ByVal ParamArray args() As Object)
        AppendCode(sb, 0, text, args)
    End Sub

    ''' <summary>
    ''' Formats a code template adding the necessary indentation and appends the resulting text
    ''' to a string builder.
    ''' </summary>
    ''' <param name="sb">The string builder used to append code.</param>
    ''' <param name="indentLevel">The indentation level to apply</param>
    ''' <param name="text">The code template.</param>
    ''' <param name="args">A list of parameters used as substitution in the format string.</param>
    Public Sub AppendCode(ByVal sb As StringBuilder, ByVal indentLevel As Integer, ByVal text As String, ByVal ParamArray args() As Object)
        'useful to set a breakpoint here
        If indentLevel < 0 AndAlso VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()

        ' Formatting runs before splitting, so §n and arguments holding line breaks become
        ' separate, indented lines.
        text = FormatCode(text, args)

        Dim lines() As String = Functions.SplitLines(text)
        ' Negative levels clamp to zero tabs; level 2 gives two tabs.
        Dim indentText As String = StrDup(Math.Max(indentLevel, 0), ControlChars.Tab)
        Dim i As Integer

        For i = 0 To lines.Length - 2
            'the first n-1 lines are followed by a NewLine 
            AppendCodeLine(sb, indentText, lines(i))
            ' Every line but the last gets a break; a final line without one leaves the builder
            ' mid-line, so the next AppendCode continues that line unindented.
            sb.AppendLine()
        Next

        'append last line
        If lines(lines.Length - 1).Length > 0 Then
            ' An empty last piece after a trailing break is skipped, so no stray indentation is
            ' written.
            AppendCodeLine(sb, indentText, lines(lines.Length - 1))
        End If
    End Sub

    ''' <summary>
    ''' Indents only at the start of a line: an empty or one-character builder, or one ending in CR
    ''' LF. Text appended mid-line continues without tabs.
    ''' </summary>
    Private Sub AppendCodeLine(ByVal sb As StringBuilder, ByVal indentText As String, ByVal codeLine As String)
        'indent only when at beginning of line 
        Dim startsLine As Boolean = (sb.Length < 2 OrElse (sb(sb.Length - 2) = ControlChars.Cr AndAlso sb(sb.Length - 1) = ControlChars.Lf))

        ' Lines accepted by ParseHelpers.CheckLabel stay at column zero.
        If startsLine AndAlso Not ParseHelpers.CheckLabel(codeLine) Then
            sb.Append(indentText)
        End If
        sb.Append(codeLine)
    End Sub

End Module
