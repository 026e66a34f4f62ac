' General helpers for file-lock checks, enum parsing and hex-to-text conversion.
Imports System.IO

Namespace Helpers
Public Module UtilHelper
    Public Function IsFileLocked(file As FileInfo) As Boolean
        Try
            ' Opening with FileShare.None fails with IOException while another handle holds the
            ' file; other exceptions propagate to the caller.
            Using stream As FileStream = file.Open(FileMode.Open, FileAccess.Read, FileShare.None)
                stream.Close()
            End Using
        Catch ex As IOException
            Return True
        End Try

        Return False
    End Function

    Public Function StrToEnum(Of T)(str As String) As T
        Return CType([Enum].Parse(GetType(T), str), T)
    End Function

    Public Function HexStringToAscii(ByVal str As String) As String
        Dim strAscii As String = ""

        For n As Integer = 0 To str.Length - 1 Step 2
            ' Each pair of hex digits becomes one character, e.g. "4142" gives "AB"; an odd length
            ' makes Substring throw.
            strAscii += ChrW(CInt("&H" + str.Substring(n, 2)))
        Next

        Return strAscii
    End Function
End Module
End Namespace
