' Emulates a VB6 fixed-length string by holding a buffer that Truncate keeps at BufferSize
' characters, cutting long input and padding short input. Value pads with spaces on set, while
' ValueAsciiZ pads with null characters and trims trailing whitespace on get. ToString, the String
' conversion and Clone all go through Value. Conversions to and from VB6Variant go through the
' VB6Variant helpers.
Imports System.Runtime.InteropServices

Public Class VB6FixedString
    Implements IVB6FixedString, ICloneable

    Private Buffer As String
    Private BufferSize As Integer

    Public Sub New(ByVal size As Integer)
        BufferSize = size
        ' The buffer starts as nulls rather than spaces, so reading Value before any set returns
        ' size null characters.
        Buffer = GetEmptyBuffer(size)
    End Sub

    <DispId(0)>
    Public Property Value() As String Implements IVB6FixedString.Value
        Get
            Return Truncate(Buffer, BufferSize, ChrW(0))
        End Get
        Set(ByVal value As String)
            Buffer = Truncate(value, BufferSize, " "c)
        End Set
    End Property

    Public Property ValueAsciiZ() As String
        Get
            ' Trailing whitespace is trimmed, then the rest is padded with nulls, so for size 5
            ' the buffer "ab   " reads as "ab" followed by three nulls.
            Return Truncate(Buffer.TrimEnd(), BufferSize, ChrW(0))
        End Get
        Set(ByVal value As String)
            Buffer = Truncate(value, BufferSize, ChrW(0))
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Value
    End Function

    Public Shared Widening Operator CType(ByVal string1 As VB6FixedString) As String
        Return string1.Value
    End Operator

    Public Shared Function GetEmptyBuffer(ByVal size As Integer) As String
        Return New String(ChrW(0), size)
    End Function

    ''' <summary>
    ''' For size 4, "abcdef" becomes "abcd", "ab" becomes "ab" plus two pad characters, and Nothing
    ''' becomes four pad characters.
    ''' </summary>
    Public Shared Function Truncate(ByVal value As String, ByVal size As Integer, Optional ByVal padChar As Char = " "c) As String
        If value Is Nothing Then
            Return New String(padChar, size)
        End If
        If value.Length > size Then
            Return value.Remove(size)
        End If
        Return value.PadRight(size, padChar)
    End Function

    Public Shared Function MakeAsciiZ(ByVal value As String, ByVal size As Integer) As String
        ' Trailing whitespace is removed before padding, so the null padding starts right after
        ' the last visible character.
        Return Truncate(Functions.FixNullString(value).TrimEnd(), size, ChrW(0))
    End Function

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    Public Function Clone() As VB6FixedString
        Dim copy As New VB6FixedString(BufferSize)
        ' Value is already BufferSize long, so the setter's Truncate leaves it unchanged and the
        ' copy holds the same characters.
        copy.Value = Value
        Return copy
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FixedString
        Return VB6Variant.ConvertToType(Of VB6FixedString)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6FixedString) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6FixedString)(obj)
    End Operator

End Class
