' Shows Yes/No prompts as dialogs, but logs every other message as a fatal error and returns
' Cancel. The rest encodes values as escaped text: numToBlob and BlobToNum form a matched pair
' built on hex4's four-digit words, and stringToBlob escapes characters that blobToString
' restores.
Option Explicit On
Option Strict On

Friend Module jMsgBox
    Public Function MsgBox(ByVal msg As String, Optional ByVal mode As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal titleBarMsg As String = Nothing) As MsgBoxResult
        If mode = MsgBoxStyle.YesNo Then
            Return Interaction.MsgBox(msg, mode, titleBarMsg)
        Else
            Dim logMsg = String.Format("Fatal error Message {0}/{1}" & vbCrLf, msg, titleBarMsg)
            ZenteBex.clsAppLogging.LogToFile(logMsg, ZenteBex.clsAppLogging.SOURCE_APP.FATAL_ERROR)
            Return MsgBoxResult.Cancel
        End If
    End Function


End Module

Friend Module blobTranslators

    Function jcDiff(ByVal inThis As jCol, ByVal notInThis As jCol, ByVal diffType As Short) As jCol
        Return jCol.jcDiff(inThis, notInThis, diffType)
    End Function

    Public Function jcSect(ByVal set1 As jCol, ByVal set2 As jCol) As jCol
        Return jCol.jcSect(set1, set2)
    End Function

    Public Function jcUnion(ByVal set1 As jCol, ByVal set2 As jCol) As jCol
        Return jCol.jcUnion(set1, set2)
    End Function

    Public Function numToBlob(ByVal n As Double) As String
        Dim s As String
        ' Whole numbers under a billion in magnitude are stored as plain decimal text after '#'.
        If n = Int(n) And Math.Abs(n) < 1000000000.0# Then
            s = "#" & n
        Else
            If n < 0.0# Then s = "-" Else s = "+"
            n = Math.Abs(n)
            Dim e As Integer = 0
            Dim jj1 As Double, j As Integer
            ' Halving and then doubling leaves n as an odd whole mantissa with original = n * 2^e;
            ' for example, 0.5 gives mantissa 1 and e = -1, so the blob is $FFFF0000000000000001+.
            While n = Int(n) And e > -32767
                n = n / 2.0# : e = e + 1
            End While
            While n <> Int(n) And e < 32767
                n = n * 2.0# : e = e - 1
            End While
            ' Four 16-bit groups are prepended lowest first, so the hex reads from high to low and
            ' the sign character ends the string.
            For j = 1 To 4
                jj1 = Int(n / 65536.0#)
                n = n - jj1 * 65536.0#
                s = hex4(CInt(n)) & s
                n = jj1
            Next j
            s = "$" & hex4(e) & s
        End If
        Return s
    End Function

    Function BlobToNum(ByRef st As String, ByRef def As Double) As Double
        If Left(st, 1) = "#" Then
            Return Val(Mid(st, 2))
        ElseIf Left(st, 1) = "$" Then
            ' The trailing & makes Val read a Long, so FFFF stays 65535 before the 16-bit sign
            ' extension below.
            Dim exp As Integer = CInt(Val("&h" & Mid(st, 2, 4) & "&"))
            If (exp And &H8000) > 0 Then exp = exp - &H10000
            Dim n As Double = 0
            For i = 6 To Len(st) - 4 Step 4 'NB 4, not 5 std value
                n = n * 65536.0#
                n = n + Val("&h" & Mid(st, i, 4) & "&")
            Next
            n = n * 2.0# ^ exp
            If Right(st, 1) = "-" Then
                Return -n
            Else
                Return n
            End If
        Else
            Return def
        End If
    End Function

    Public Function stringToBlob(ByVal st As String) As String
        ' The tilde is escaped first so that the escapes added for '|' and '=' are not escaped
        ' again.
        st = Replace(st, "~", "~>", 1, -1)
        st = Replace(st, "|", "~<", 1, -1)
        st = Replace(st, "=", "~}", 1, -1)
        Return st
    End Function

    Public Function blobToString(ByVal st As String) As String
        Dim tilPos As Integer
        Do
            tilPos = InStr(tilPos + 1, st, "~")
            If tilPos = 0 Or tilPos = Len(st) Then blobToString = st : Exit Function
            ' XOR 64 undoes each escape ('>' to '~', '<' to '|', '}' to '='), and the next search
            ' starts past the decoded character.
            st = Left(st, tilPos - 1) & Chr(Asc(Mid(st, tilPos + 1, 1)) Xor 64) & Mid(st, tilPos + 2)
        Loop
    End Function

    Public Function hex4(ByVal n As Integer) As String
        ' Masking keeps the low 16 bits, so negative values give two's-complement digits; for
        ' example, -1 gives FFFF.
        Return Right("000" & Hex(n And 65535), 4)
    End Function

End Module
