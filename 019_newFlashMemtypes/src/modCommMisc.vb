Imports lvSysParamUtil
Imports lvCSU

Module modCommMisc

    ''' <summary>
    ''' Packs 4 bytes into 5. The low four bits of t carry the top bit of each byte, bit 0 for the
    ''' first. Each data byte becomes 32 plus its low 7 bits, so it lies in 32..159. For example, 81
    ''' 05 00 FF with t = B0 hex gives B9, 33, 37, 32, 159.
    ''' </summary>
    Private Function doQuad(src() As Byte, srcOfs As Integer, t As Byte, dst() As Byte, dstOfs As Integer) As Integer
        If src(srcOfs + 3) >= 128 Then t = t Or 8
        If src(srcOfs + 2) >= 128 Then t = t Or 4
        If src(srcOfs + 1) >= 128 Then t = t Or 2
        If src(srcOfs + 0) >= 128 Then t = t Or 1
        dst(dstOfs) = t
        dst(dstOfs + 1) = 32 + (src(srcOfs + 0) And 127)
        dst(dstOfs + 2) = 32 + (src(srcOfs + 1) And 127)
        dst(dstOfs + 3) = 32 + (src(srcOfs + 2) And 127)
        dst(dstOfs + 4) = 32 + (src(srcOfs + 3) And 127)
        Return 5
    End Function
    Public Function arrToPacket(ByVal src() As Byte, ByVal ofs As Integer) As Byte()
        Return arrToPacket(src(ofs + 1), src, ofs, src(ofs + 3))
    End Function
    Public Function arrToPacket( _
           ByVal cmd As Byte, ByVal src() As Byte, ByVal ofs As Integer, ByVal len As Integer) As Byte()

        Dim p(319) As Byte, d() As Byte, c As Integer, k As Integer
        ' Only lengths from 3 to 255 are encoded. The rounded-up 256 bytes make 64 quads of 5,
        ' which fill p's 320 bytes exactly.
        If len < 3 OrElse len > 255 OrElse ofs + len > src.Length Then Return Nothing
        ' Sizes d to a multiple of 4. For example, len 6 gives 8 bytes, and the zero padding
        ' leaves the checksum unchanged.
        ReDim d(((len - 1) Or 3))
        Array.Copy(src, ofs, d, 0, len)
        d(3) = CByte(len)
        d(2) = src(ofs + 2)
        d(1) = cmd
        c = 255 'checksum
        For k = 1 To len - 1 '' make sure the checksum is linear... compute it in the original byte order
            c -= d(k)       ''so don't put this quadlet stuff before this
        Next
        ' Bytes 0 to len-1 sum to 255 modulo 256. For example, 5, 0, 4 gives a checksum of 246.
        d(0) = (c And 255)         'put the checksum into where we'll begin sending the packet
        len = (len + 3) And &HFC    ' round up to a quad boundary
        'In all cases, the first special cases must precede the main case in order to get the header label correct
        c = doQuad(d, 0, &HB0, p, 0)
        ' A single quad keeps the B0 header. Longer packets use B0 first, C0 in the middle and D0
        ' last.
        If len > 4 Then
            c = doQuad(d, 0, &HB0, p, 0)
            For k = 4 To len - 8 Step 4
                c += doQuad(d, k, &HC0, p, c)
            Next
            c += doQuad(d, len - 4, &HD0, p, c)
        End If
        ' Trims p to the bytes actually written.
        ReDim Preserve p(c - 1)
        Return p
    End Function
End Module
