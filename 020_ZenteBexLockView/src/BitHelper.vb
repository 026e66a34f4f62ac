''' <summary>
''' Turns each two-digit hex pair into one character; an odd-length input makes Substring throw.
''' </summary>
Public Module BitHelper
    Public Function HexStringToAscii(ByVal str As String) As String
        Dim str1 As String = ""
        For I = 0 To str.Length - 1 Step 2
            str1 += ChrW(CInt("&H" + str.Substring(I, 2)))
        Next
        Return str1
    End Function
End Module
