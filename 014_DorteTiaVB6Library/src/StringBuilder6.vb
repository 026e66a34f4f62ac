' Wraps one StringBuilder so code can build text with the + and & operators. Both operators append
' to the left operand's buffer in place. Conversions to and from String and VB6Variant let the
' object stand wherever a string or variant is expected.
Imports System.Text

' This class routes most of its members to a StringBuilder object,
' but it implements an Append method compatible with the legacy 
' VB6 StringBuilder class 
Public Class StringBuilder6

    Private m_buffer As New StringBuilder

    Public Overrides Function ToString() As String
        Return Buffer.ToString()
    End Function

    Public ReadOnly Property Buffer() As StringBuilder
        Get
            Return m_buffer
        End Get
    End Property

    ''' <summary>
    ''' Appends op2 to op1's own buffer and returns op1 itself, so sb &amp; "a" &amp; "b" changes sb
    ''' rather than producing a new object.
    ''' </summary>
    Public Shared Operator +(op1 As StringBuilder6, op2 As String) As StringBuilder6
        op1.Buffer.Append(op2)
        Return op1
    End Operator

    Public Shared Operator &(op1 As StringBuilder6, op2 As String) As StringBuilder6
        op1.Buffer.Append(op2)
        Return op1
    End Operator

    Public Shared Widening Operator CType(op As StringBuilder6) As String
        Return op.ToString()
    End Operator

    ''' <summary>
    ''' Each conversion from String creates a separate new builder that starts with str.
    ''' </summary>
    Public Shared Widening Operator CType(str As String) As StringBuilder6
        Dim result As New StringBuilder6
        result.Buffer.Append(str)
        Return result
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As StringBuilder6
        Return VB6Variant.ConvertToType(Of StringBuilder6)(var)
    End Operator

    Public Shared Widening Operator CType(Obj As StringBuilder6) As VB6Variant
        Return VB6Variant.ConvertFromType(Obj)
    End Operator

End Class
