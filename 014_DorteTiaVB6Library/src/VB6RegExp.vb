Option Explicit On
Option Strict On

Imports DorteTia.VB6Library.VB6SpecialMethods
Imports System.Text.RegularExpressions

''' <summary>
''' Contains regular expressions that can be used to pattern match against a string. Examples: simple character matches (a will match "a"), or complex matches (\d{3}(-\d{4})? will match 3 digits followed by an optional 4-digit US Zip code extension). This class provides framework from VBScript.RegExp 5.5 type library.
''' </summary>
''' <remarks>
''' Programming with regular expressions in Visual Basic 6 is outside the scope of this project. However, you can find out more at MSDN: http://msdn.microsoft.com/en-us/library/ms974570.aspx, Microsoft KB (http://support.microsoft.com/kb/818802), or in many blogs.
''' </remarks>
<VB6Object("VBScript_RegExp_55.RegExp")> _
Public Class VB6RegExp

    Private m_Global As Boolean = False
    Private m_IgnoreCase As Boolean = False
    Private m_MultiLine As Boolean = False
    Private m_Pattern As String = ""

    ''' <summary>
    ''' Sets or returns whether the regular expression can match more than one instance of a pattern. If Global is True, then the regular expression matches all possible instances of a pattern; otherwise only the first instance is matched.
    ''' </summary>
    ''' <value>Returns Boolean value indicating if regex should match all instances of a patter.</value>
    Public Property [Global]() As Boolean
        Get
            Return m_Global
        End Get
        Set(ByVal value As Boolean)
            m_Global = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or returns if the pattern search ignores case. If IgnoreCase is True, the pattern is looked for regardless of case; otherwise, the search matches only the exact case of the pattern.
    ''' </summary>
    ''' <value>Boolean value indicating if search ignores case.</value>
    Public Property IgnoreCase() As Boolean
        Get
            Return m_IgnoreCase
        End Get
        Set(ByVal value As Boolean)
            m_IgnoreCase = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or returns if the regex works with newlines (ASCII chars 13 and 10). This actually only dictates whether the "^" and "$" match chars should match "\n" in the input string.
    ''' </summary>
    Public Property MultiLine() As Boolean
        Get
            Return m_MultiLine
        End Get
        Set(ByVal value As Boolean)
            m_MultiLine = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or returns the regular expression pattern being searched for.
    ''' </summary>
    ''' <value>The regular expression pattern being searched for.</value>
    Public Property Pattern() As String
        Get
            Return m_Pattern
        End Get
        Set(ByVal value As String)
            m_Pattern = value
        End Set
    End Property

    ''' <summary>
    ''' Performs a search and replace operation on a string using a regular expression. Returns a modified copy of the source string with the matching characters replaced by the replacement string.
    ''' </summary>
    ''' <param name="sourceString">Required. The string that's to be changed.</param>
    ''' <param name="replaceVar">Required. The string to replace the replaceed text.</param>
    ''' <returns>A String.</returns>
    ''' <remarks>
    ''' Unless the Global property is True, only the first instance is replaced.
    ''' </remarks>
    Public Function Replace(ByVal sourceString As String, ByVal replaceVar As String) As String

        Dim rgx As New Regex(Pattern, IIF(Of RegexOptions)(MultiLine, RegexOptions.Multiline, RegexOptions.None) Or IIF(Of RegexOptions)(IgnoreCase, RegexOptions.IgnoreCase, RegexOptions.None))
        If [Global] Then
            Return rgx.Replace(sourceString, replaceVar)
        Else
            Return rgx.Replace(sourceString, replaceVar, 1)
        End If
    End Function

    ''' <summary>
    ''' Executes a search on a string using a regular expression. Returns a Boolean value that indicates if a match is found.
    ''' </summary>
    ''' <param name="sourceString"></param>
    ''' <returns>Boolean value indicating whether or not a match is found in the search string.</returns>
    Public Function Test(ByVal sourceString As String) As Boolean

        Dim rgx As New Regex(Pattern, IIF(Of RegexOptions)(MultiLine, RegexOptions.Multiline, RegexOptions.None) Or IIF(Of RegexOptions)(IgnoreCase, RegexOptions.IgnoreCase, RegexOptions.None))
        Return rgx.IsMatch(sourceString)
    End Function

    ''' <summary>
    ''' Executes a search on a string using a regular expression (property Pattern) and returns the matched strings in a VB6MatchCollection object.
    ''' </summary>
    ''' <param name="sourceString">Required. The string that's to be searched.</param>
    ''' <returns>Returns a VB6MatchCollection object that represents collection of match results (VB6Match objects).</returns>
    ''' <remarks>
    ''' When a regular expression is matched, a collection of Match objects is created which contains all of the matched substrings.
    ''' Unless the Global property is set to True, only the first match is returned. The VB6MatchCollection object contains
    ''' the complete set of Match objects. Each match is exposed by the Match object's FirstIndex, Length, SubMatches, and Value properties.
    ''' </remarks>
    Public Function [Execute](ByVal sourceString As String) As Object

        Dim rgx As New Regex(Pattern, IIF(Of RegexOptions)(MultiLine, RegexOptions.Multiline, RegexOptions.None) Or IIF(Of RegexOptions)(IgnoreCase, RegexOptions.IgnoreCase, RegexOptions.None))
        If [Global] Then
            'execute
            Dim colM As MatchCollection = rgx.Matches(sourceString)
            'collect
            Dim lst As New List(Of VB6Match)
            For Each m As Match In colM
                lst.Add(GetVB6Match(m))
            Next
            'use
            Return New VB6MatchCollection(lst.ToArray)
        Else
            'execute
            Dim m As Match = rgx.Match(sourceString)
            'use
            If m.Success Then
                Return New VB6MatchCollection(New VB6Match() {GetVB6Match(m)})
            Else
                Return New VB6MatchCollection(New VB6Match() {})
            End If
        End If
    End Function

    Private Function GetVB6Match(ByVal m As Match) As VB6Match
        Dim lsSM As New List(Of String) 'submatches
        If m.Groups.Count > 1 Then
            For i As Integer = 1 To m.Groups.Count - 1
                lsSM.Add(m.Groups(i).Value)
            Next
        End If
        Dim sm As New VB6SubMatches(lsSM.ToArray)
        Return New VB6Match(m.Index, m.Length, sm, m.Value)
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6RegExp
        Return VB6Variant.ConvertToType(Of VB6RegExp)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6RegExp) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6RegExp)(obj)
    End Operator

End Class

''' <summary>
''' Contains the collection of found matches after a regular expression search. This object is returned from the VB6RegExp.Execute method.
''' </summary>
<VB6Object("VBScript_RegExp_55.MatchCollection", DefaultMember:="Item")> _
Public Class VB6MatchCollection
    Inherits VB6ReadOnlyCollection(Of VB6Match)

    Friend Sub New(ByVal ParamArray matches() As VB6Match)
        For Each m As VB6Match In matches
            Add(Guid.NewGuid.ToString, m)
        Next
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MatchCollection
        Return VB6Variant.ConvertToType(Of VB6MatchCollection)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6MatchCollection) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6MatchCollection)(obj)
    End Operator

End Class
