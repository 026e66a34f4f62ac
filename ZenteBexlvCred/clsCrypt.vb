' Written for this build: the first commit calls ZenteBex.lvCred.clsCrypt but holds no copy of it.
' The plainest reversible pair for what the program itself stores and reads back: a credential is
' kept as "z" & material & its two-letter type, a password as Base64 of its UTF-8 bytes. It reads
' no string that the first commit holds encoded.
Public Class clsCrypt

    Public Function EncryptCredType(ByRef cred As String, type As String) As String
        Return "z" & cred & type
    End Function

    Public Function GetCredType(zCred As String) As String
        If zCred Is Nothing OrElse zCred.Length < 3 OrElse Not zCred.StartsWith("z") Then Return ""
        Return zCred.Substring(zCred.Length - 2)
    End Function

    Public Function DecryptCred(zCred As String) As String
        If GetCredType(zCred) = "" Then Return ""
        Return zCred.Substring(1, zCred.Length - 3)
    End Function

    Public Function GetPinLast3(zCred As String) As String
        Return Strings.Right(DecryptCred(zCred), 3)
    End Function

    ''' <summary>Same rules as LockView's ValidCred: FC/FD and an empty pair pass, a barcode must
    ''' code back to itself in 16 characters, EA is 4 to 14 digits, other types 2 to 16 digits.</summary>
    Public Function ValidCred(cred As String, type As String) As Boolean
        If type = "FC" OrElse type = "FD" OrElse (cred = "" AndAlso type = "") Then Return True
        If type = "EB" Then
            Dim enc As String = encode_barcode(cred)
            Return decode_barcode(enc) = UCase(cred) AndAlso enc.Length <= 16 AndAlso cred.Length >= 2
        End If
        Dim min As Integer = If(type = "EA", 4, 2)
        Dim max As Integer = If(type = "EA", 14, 16)
        Dim l As Long
        Return cred.Length >= min AndAlso cred.Length <= max AndAlso Long.TryParse(cred, l)
    End Function

    Public Function encrypt_password(plain As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(plain))
    End Function

    Public Function decrypt_password(encoded As String) As String
        ' a string this pair did not encode (a default such as MoreWindowsCode's "Sorry") reads as ""
        Try
            Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(encoded))
        Catch ex As FormatException
            Return ""
        End Try
    End Function

    ''' <summary>Two hex digits a character (upper case, " " to "_"); other characters become "3F"
    ''' ("?"), so decode_barcode shows they do not code back.</summary>
    Public Function encode_barcode(barcode As String) As String
        Dim sb As New Text.StringBuilder
        For Each ch As Char In UCase(barcode)
            sb.Append(If(ch >= " "c AndAlso ch <= "_"c, AscW(ch), 63).ToString("X2"))
        Next
        Return sb.ToString()
    End Function

    Public Function decode_barcode(hex As String) As String
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To hex.Length - 2 Step 2
            sb.Append(ChrW(Convert.ToInt32(hex.Substring(i, 2), 16)))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Packs a credential of hex digits (material and type, padded with F) two digits to a
    ''' character, as it goes to the lock; uncompressCred unpacks it.</summary>
    Public Function compressCred(cred As String) As String
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To cred.Length - 1 Step 2
            sb.Append(ChrW(Convert.ToInt32(cred.Substring(i, Math.Min(2, cred.Length - i)).PadRight(2, "F"c), 16)))
        Next
        Return sb.ToString()
    End Function

    Public Function uncompressCred(packed As String) As String
        Dim sb As New Text.StringBuilder
        For Each ch As Char In packed
            sb.Append((AscW(ch) And &HFF).ToString("X2"))
        Next
        Return sb.ToString()
    End Function
End Class
