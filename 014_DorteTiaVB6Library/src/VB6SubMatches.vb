Option Explicit On
Option Strict On

''' <summary>
''' Contains the detail of submatches made with the RegExp object. This class is always accessed  through the VB6Match.SubMatches property.
''' </summary>
<VB6Object("VBScript_RegExp_55.SubMatches", DefaultMember:="Item")> _
Public Class VB6SubMatches
    Inherits VB6ReadOnlyCollection(Of String)

    Friend Sub New(ByVal ParamArray matches() As String)
        For Each m As String In matches
            Add(Guid.NewGuid.ToString, m)
        Next
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SubMatches
        Return VB6Variant.ConvertToType(Of VB6SubMatches)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6SubMatches) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SubMatches)(obj)
    End Operator

End Class
