''' <summary>
''' Helpers the lock code shares: database commands (newJSQL), hex text, little-endian numbers in
''' byte arrays, and the datRO/datRW readers and writers.
''' </summary>
Friend Module modMisc
    ''' <summary>SQL Server's word for the present time in the lock tables' statements.</summary>
    Public Const nowFunction As String = "GETDATE()"

    Public Function newJSQL(conString As String) As jsql
        Return New jSQLdb(conString)
    End Function

    ''' <summary>Lock passwords are kept in the database through passwordToString, never as plain hex.</summary>
    Public Function plaintextPasswords() As Boolean
        Return False
    End Function

    Public Function hexArr(arr() As Byte) As String
        If arr Is Nothing Then Return ""
        Return hexArr(arr, 0, arr.Length)
    End Function

    Public Function hexArr(arr() As Byte, ofs As Integer, n As Integer) As String
        Return BitConverter.ToString(arr, ofs, n).Replace("-", "")
    End Function

    Public Function HexToArr(st As String) As Byte()
        Dim arr(st.Length \ 2 - 1) As Byte
        For k As Integer = 0 To arr.Length - 1
            arr(k) = Byte.Parse(st.Substring(k * 2, 2), Globalization.NumberStyles.HexNumber)
        Next
        Return arr
    End Function

    Public Function hex2(n As Integer) As String
        Return (n And &HFF).ToString("X2")
    End Function

    ''' <summary>The low 8 bits as a byte.</summary>
    Public Function byt(n As Integer) As Byte
        Return CByte(n And &HFF)
    End Function

    Public Function byt(c As Char) As Byte
        Return CByte(AscW(c) And &HFF)
    End Function

    Public Function getUI(dat() As Byte, ofs As Integer) As Integer
        Return dat(ofs) + 256 * dat(ofs + 1)
    End Function

    Public Sub putUI(dat() As Byte, ofs As Integer, v As Integer)
        dat(ofs) = CByte(v And &HFF)
        dat(ofs + 1) = CByte((v >> 8) And &HFF)
    End Sub

    Public Function getUL(dat() As Byte, ofs As Integer) As UInteger
        Return BitConverter.ToUInt32(dat, ofs)
    End Function

    Public Function getSL(dat() As Byte, ofs As Integer) As Integer
        Return BitConverter.ToInt32(dat, ofs)
    End Function

    Public Sub putL(dat() As Byte, ofs As Integer, v As Long)
        putUI(dat, ofs, CInt(v And &HFFFF))
        putUI(dat, ofs + 2, CInt((v >> 16) And &HFFFF))
    End Sub

    Public Function ulToSl(v As UInteger) As Integer
        Return BitConverter.ToInt32(BitConverter.GetBytes(v), 0)
    End Function

    Public Function slToUl(v As Integer) As UInteger
        Return BitConverter.ToUInt32(BitConverter.GetBytes(v), 0)
    End Function

    Public Sub fillArray(dat() As Byte, ofs As Integer, n As Integer, v As Integer)
        For k As Integer = ofs To ofs + n - 1
            dat(k) = CByte(v)
        Next
    End Sub

    ''' <summary>A 16-bit number as two characters, low byte first.</summary>
    Public Function packuistring(v As Integer) As String
        Return ChrW(v And &HFF) & ChrW((v >> 8) And &HFF)
    End Function

    ''' <summary>The length of an array, 0 for Nothing.</summary>
    Public Function safeLen(dat As Array) As Integer
        Return If(dat Is Nothing, 0, dat.Length)
    End Function

    Public Function NewArray(Of T)(n As Integer) As T()
        Return New T(n - 1) {}
    End Function

    ''' <summary>Whether n elements of a from aOfs equal those of b from bOfs.</summary>
    Public Function arraysEqual(a() As Byte, aOfs As Integer, b() As Byte, bOfs As Integer, n As Integer) As Boolean
        If a Is Nothing OrElse b Is Nothing OrElse a.Length < aOfs + n OrElse b.Length < bOfs + n Then Return False
        For k As Integer = 0 To n - 1
            If a(aOfs + k) <> b(bOfs + k) Then Return False
        Next
        Return True
    End Function

    Public Sub showPurpleMsg(st As String)
        showMsg("*** " & st)
    End Sub

    ''' <summary>
    ''' Reads a byte array from a position that moves on with each read; numbers are little-endian,
    ''' strings one byte a character.
    ''' </summary>
    Public Class datRO
        Public ReadOnly dat As Byte()
        Public ptr As Integer
        Private ReadOnly baseOfs As Integer

        '' <summary>The byte i places after the position this reader started at.</summary>
        Default Public ReadOnly Property Item(i As Integer) As Byte
            Get
                Return dat(baseOfs + i)
            End Get
        End Property

        Public Sub New(dat As Byte(), Optional ofs As Integer = 0)
            Me.dat = dat
            ptr = ofs
            baseOfs = ofs
        End Sub

        Public Sub Seek(ofs As Integer)
            ptr = ofs
        End Sub

        Public Sub SkipOver(n As Integer)
            ptr += n
        End Sub

        Public Function getB() As Integer
            ptr += 1
            Return dat(ptr - 1)
        End Function

        Public Function getUI() As Integer
            ptr += 2
            Return dat(ptr - 2) + 256 * dat(ptr - 1)
        End Function

        Public Function getSI() As Integer
            Dim r As Integer = getUI()
            Return If(r >= 32768, r - 65536, r)
        End Function

        Public Function getUL() As UInteger
            ptr += 4
            Return BitConverter.ToUInt32(dat, ptr - 4)
        End Function

        Public Function getSL() As Integer
            ptr += 4
            Return BitConverter.ToInt32(dat, ptr - 4)
        End Function

        Public Function getBA(n As Integer) As Byte()
            Dim r(n - 1) As Byte
            readBA(r, 0, n)
            Return r
        End Function

        Public Sub readBA(dest As Byte(), ofs As Integer, n As Integer)
            Array.Copy(dat, ptr, dest, ofs, n)
            ptr += n
        End Sub

        ''' <summary>n 16-bit values.</summary>
        Public Function getIA(n As Integer) As UShort()
            Dim r(n - 1) As UShort
            For k As Integer = 0 To n - 1
                r(k) = CUShort(getUI())
            Next
            Return r
        End Function

        ''' <summary>A string of n bytes.</summary>
        Public Function getNS(n As Integer) As String
            Dim sb As New Text.StringBuilder(n)
            For k As Integer = 0 To n - 1
                sb.Append(ChrW(getB()))
            Next
            Return sb.ToString
        End Function

        ''' <summary>A string of n bytes, cut at its first zero, with control characters left out.</summary>
        Public Function getNS_sanitized(n As Integer) As String
            Dim st As String = getNS(n)
            Dim z As Integer = st.IndexOf(ChrW(0))
            If z >= 0 Then st = st.Substring(0, z)
            Return New String(st.Where(Function(c) AscW(c) >= 32).ToArray)
        End Function

        ''' <summary>A zero-terminated string (the zero is read and not returned).</summary>
        Public Function getZS() As String
            Dim sb As New Text.StringBuilder
            Do
                Dim b As Integer = getB()
                If b = 0 Then Exit Do
                sb.Append(ChrW(b))
            Loop While ptr < dat.Length
            Return sb.ToString
        End Function
    End Class

    ''' <summary>datRO that also writes at its position.</summary>
    Public Class datRW
        Inherits datRO

        Public Sub New(dat As Byte(), Optional ofs As Integer = 0)
            MyBase.New(dat, ofs)
        End Sub

        Public Sub putB(v As Integer)
            dat(ptr) = CByte(v And &HFF)
            ptr += 1
        End Sub

        Public Sub putI(v As Integer)
            putB(v)
            putB(v >> 8)
        End Sub

        Public Sub putL(v As Long)
            putI(CInt(v And &HFFFF))
            putI(CInt((v >> 16) And &HFFFF))
        End Sub

        ''' <summary>n bytes of src; with no src (the default user's credential) the n bytes are passed over.</summary>
        Public Sub putBA(src As Byte(), ofs As Integer, n As Integer)
            If src IsNot Nothing Then Array.Copy(src, ofs, dat, ptr, n)
            ptr += n
        End Sub

        ''' <summary>The string's bytes and a closing zero.</summary>
        Public Sub putZS(st As String)
            For Each c As Char In st
                putB(AscW(c))
            Next
            putB(0)
        End Sub
    End Class
End Module
