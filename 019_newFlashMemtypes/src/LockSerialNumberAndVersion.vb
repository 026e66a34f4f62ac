''' <summary>
''' Holds an 8-byte serial number as the hex string that hexArr produces, together with a version
''' string. Both constructors throw jxDataErr unless there are exactly 8 bytes. The string
''' constructor also requires the input to equal hexArr's re-encoding of the decoded bytes, so a
''' serial can be stored in only one spelling. AsBytes decodes the stored string again.
''' </summary>
Public Structure LockSerialNumberAndVersion
    Public ReadOnly SnString As String
    Public ReadOnly VerString As String

    Public Sub New(ByVal St As String, ByVal ver As String)
        Dim snBytes As Byte() = HexToArr(St)
        If snBytes Is Nothing Then
            Throw New jxDataErr("LockSerialNumber.ctor: HexToArr rejected string")
        End If
        If snBytes.Length <> 8 Then
            Throw New jxDataErr("LockSerialNumber.ctor: Invalid string length")
        End If
        SnString = hexArr(snBytes)
        If SnString <> St Then
            Throw New jxDataErr("LockSerialNumber.ctor: String does not match hex form")
        End If
        VerString = ver
    End Sub

    Public Sub New(ByVal b As Byte(), ByVal ver As String)
        If b Is Nothing Then
            Throw New jxDataErr("LockSerialNumber.ctor: Null array received")
        End If
        If b.Length <> 8 Then
            Throw New jxDataErr("LockSerialNumber.ctor: Invalid array length")
        End If
        SnString = hexArr(b)
        VerString = ver
    End Sub

    Public Function AsBytes() As Byte()
        Return HexToArr(SnString)
    End Function
End Structure
