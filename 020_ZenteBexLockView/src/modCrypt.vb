''' <summary>
''' Holds string helpers. qdecrypt reverses a running, position-dependent substitution over a
''' 19-character alphabet for strings that start with "%%". BcpKeyOk accepts a decoded key whose
''' first six characters are today's date and whose remainder is the CPU id. NewCrypt and CheckCrypt
''' create and verify a 20-character salted hash made of 5 hex salt digits followed by the 15 hex
''' digits produced by PassCrypt.
''' </summary>
Module modCrypt

    Function qdecrypt(ByVal inCode As String) As String
        Dim x As Integer, c As Short, t As Short, code As String
        code = ""
        Dim s As String = "5AE93DX28F1B4Y0Z67C"
        ' Input without the "%%" prefix is returned unchanged. Characters outside the alphabet are
        ' kept as they are and do not advance t.
        If Left(inCode, 2) <> "%%" Then qdecrypt = inCode : Exit Function
        code = Mid(inCode, 3)
        t = 1
        For x = 1 To Len(code)
            c = CShort(InStr(s, Mid(code, x, 1)) - 1)
            If c >= 0 Then
                ' The next shift depends on the current encoded index, so decoding must proceed
                ' left to right.
                Dim t1 As Short = CShort((t + c) Mod 19)
                c = CShort(((c + 38) - t) Mod 19)
                t = t1
                Mid(code, x, 1) = Mid(s, c + 1, 1)
            End If
        Next x
        qdecrypt = code
    End Function

    Function BcpKeyOk(ByVal key As String,
        Optional ByVal pidOnly As Boolean = False) As Boolean
        Dim keySeg = decodeString(key)
        Dim passCode = Mid(keySeg, 7)
        Dim keyDate = Left(keySeg, 6)

        ' pidOnly skips the yyMMdd date comparison; the CPU id must always match.
        Return ((keyDate = DateTime.Now.ToString("yyMMdd")) Or pidOnly) And
            (passCode = GetCpuId())
    End Function

    Function GetCpuId() As String
        Dim searcher = New System.Management.ManagementObjectSearcher("Select ProcessorID From Win32_processor")
        Dim idList = searcher.Get().Cast(Of System.Management.ManagementBaseObject)()
        ' Concatenates the ProcessorId of every processor in the order they are returned.
        GetCpuId = idList.Aggregate("", Function(current, Item) current & Item("ProcessorId"))
    End Function

    Function CheckCrypt(ByVal passcode As String, ByVal hash As String) As Boolean
        Dim Salt As String = ""

        Dim hashOut As String = ""
        ' Hashes from NewCrypt are always 20 characters long, so any other length cannot match.
        If Len(hash) <> 20 Then Return False
        Salt = Left(hash, 5)

        hashOut = PassCrypt(Salt & passcode)
        Return (hash = Salt & hashOut)
    End Function

    Function NewCrypt(ByVal passcode As String) As String
        Dim Salt As String = Hex(NewSaltValue())

        Return (Salt & PassCrypt(Salt & passcode))
    End Function

    Private Function NewSaltValue() As Integer
        Dim bytes(3) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(bytes)
        End Using
        ' Keeps the salt between &H10000 and &HFFFFF, so Hex always yields exactly 5 digits.
        Return &H10000 + CInt(BitConverter.ToUInt32(bytes, 0) Mod &HF0000UI)
    End Function

    Private Function PassCrypt(ByVal net As String) As String
        Dim parity As Short
        Dim pos As Short
        Dim tint As Integer
        Dim tint2 As Integer
        Dim tint3 As Integer

        tint = 0
        tint2 = 0
        tint3 = 0

        For parity = 1 To 63
            For pos = 1 To Len(net)
                ' A character is mixed in on each pass whose bit pattern shares a bit with its
                ' position.
                If (parity And pos) Then
                    tint = (tint + Asc(Mid$(net, pos, 1))) Mod &HEFFC5
                    tint2 = (tint2 + tint * 1913) Mod &HEFD31
                    tint3 = (tint2 + tint * 1999) Mod &HEFE31
                    If (tint2 And &H800) Then
                        tint = (tint + tint3 * 2011) Mod &HEFFC5
                    Else
                        tint = (tint + tint3 * 1993 + 23) Mod &HEFFC5
                    End If
                End If
            Next pos
        Next parity

        ' Each value is below &HF0000, so adding 65536 gives exactly 5 hex digits, for 15 in
        ' total.
        PassCrypt = Hex$(tint + 65536) & Hex$(tint2 + 65536) & Hex$(tint3 + 65536)
    End Function

End Module
