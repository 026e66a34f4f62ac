''' <summary>
''' Hex helpers: hexArr writes n bytes from ofs as uppercase two-digit pairs, and hexToArr parses
''' such pairs back, ignoring an odd trailing character.
''' </summary>
Module misc
    Public Function hexArr(arr() As Byte, ofs As Integer, n As Integer) As String
        Dim sb As New Text.StringBuilder
        For i = 0 To n - 1
            sb.AppendFormat("{0:X2}", arr(ofs + i))
        Next
        hexArr = sb.ToString
    End Function

    Public Function hexToArr(st As String) As Byte()
        Dim arr(st.Length \ 2 - 1) As Byte
        For i = 0 To arr.Length - 1
            arr(i) = Byte.Parse(st.Substring(i * 2, 2), Globalization.NumberStyles.HexNumber)
        Next
        hexToArr = arr
    End Function
End Module
