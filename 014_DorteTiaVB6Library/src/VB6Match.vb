Option Explicit On
Option Strict On

''' <summary>
''' Contains the details of a match made with the RegExp object. A match is an object that exposes the first character position and the length of a pattern in a string. This class is always accessed through the Match object of the VB6MatchCollection class.
''' </summary>
<VB6Object("VBScript_RegExp_55.Match", DefaultMember:="Value")> _
Public Class VB6Match

    Private m_FirstIndex As Integer = 0
    ''' <summary>
    ''' Gets the character position where the match in a string takes place.
    ''' </summary>
    ''' <value>An Integer value that represents the character position where the match in the string takes place.</value>
    Public ReadOnly Property FirstIndex() As Integer
        Get
            Return m_FirstIndex
        End Get
    End Property

    Private m_Length As Integer = 0
    ''' <summary>
    ''' Gets the length of a match in a string.
    ''' </summary>
    ''' <value>An Integer value that represents the length of the matched string.</value>
    Public ReadOnly Property Length() As Integer
        Get
            Return m_Length
        End Get
    End Property

    Private m_SubMatches As Object
    ''' <summary>
    ''' Returns a SubMatches collection that contains a collection of all submatches found during the pattern-matching process. Each member of the collection contains a substring that matched a parenthesized expression in the regular expression pattern.
    ''' </summary>
    ''' <value>The SubMatches collection.</value>
    Public ReadOnly Property SubMatches() As Object
        Get
            Return m_SubMatches
        End Get
    End Property

    Private m_Value As String = ""
    ''' <summary>
    ''' Returns the value of a Match object's matched string.
    ''' </summary>
    ''' <value>The matched string.</value>
    Public ReadOnly Property Value() As String
        Get
            Return m_Value
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Value
    End Function

    Friend Sub New(ByVal index As Integer, ByVal len As Integer, ByVal matches As Object, ByVal val As String)
        m_FirstIndex = index
        m_Length = len
        m_SubMatches = matches
        m_Value = val
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Match
        Return VB6Variant.ConvertToType(Of VB6Match)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6Match) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Match)(obj)
    End Operator

End Class
