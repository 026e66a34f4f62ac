' Holds a lock's flash memory image as a sparse map of numbered pages and converts it to and from
' the lsLockBin table and the logical jcLock tree. Each page keeps its bytes as an array, as a
' compact string (raw ASCII, deflated base 64 or plain base 64), or both, and copies shared
' buffers on first write so clones and blank pages cost little until changed. setupMemFormat
' creates the page set from a layout record, loadFromDatabase fills pages row by row and then
' reads the status pages 2 and 3, and storeToDatabase writes back only what differs from a
' reference image, with page 3 written last. mergeWithJclock encodes users, lock parameters, LAN
' timing, arming entries and latch settings from a jcLock into pages, and ExportToJcLock decodes
' the same byte positions back, so the two must stay in step field for field. Credentials and PINs
' are stored encrypted under the lock password and exchanged as lock-independent "z" strings.
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports ZenteBex

Friend Class clsNewFlash
    Implements iMemLock

    ''' <summary>
    ''' Offset inside the assembled 128-byte user record where packing format 1 places the 16-byte
    ''' slice from the &amp;H18000 page group; getUserRecPtrReadOnly and saveUserRec both use it, so
    ''' they must agree.
    ''' </summary>
    Private Const myE5RecLength As Integer = 64

    ''' <summary>
    ''' Firmware version text; appended after the serial in lockDescString and copied into
    ''' verInfo.romVersion by ExportToJcLock.
    ''' </summary>
    Public _firmwareVerString As String

    ''' <summary>
    ''' Lock serial; loadFromDatabase and storeToDatabase require exactly 8 bytes, and its hex form
    ''' is the LockSN key in every table used here.
    ''' </summary>
    Public lockSN() As Byte
    ''' <summary>
    ''' Lock password used as the key for credential and PIN encryption, at key offsets 0, 3 and 6;
    ''' savePassword only stores it when it is 16 bytes long.
    ''' </summary>
    Public lockPW() As Byte

    ' format of the memory board and blocks...

    Structure memLayout
        ''' <summary>
        ''' Layout parsed from the lock's format record: fifteen page-group counts plus block
        ''' geometry and the user count. UserPackingFormat selects how user records are split across
        ''' pages; only 0 and 1 are handled, and any other value makes user access throw.
        ''' </summary>
        Dim UserPackingFormat As Integer
        Dim numBlocks As Integer
        Dim pageCounts() As Integer
        Dim blockSize As Integer
        Dim pageSize As Integer
        Dim pagesPerBlock As Integer
        Dim numUsers As Integer

        ''' <summary>
        ''' Structure assignment copies the fields but leaves both copies pointing at one pageCounts
        ''' array; ReDim Preserve allocates a fresh array so the clone's counts can change
        ''' independently.
        ''' </summary>
        Function nestClone() As memLayout
            Dim r As memLayout = Me
            If Not pageCounts Is Nothing Then ReDim Preserve r.pageCounts(0 To pageCounts.Length - 1)
            Return r
        End Function
        Public Sub New(ByVal memFormat() As Byte, ByVal ofs As Integer)
            ' At least the 2-byte format id must follow ofs before anything is parsed.
            If memFormat Is Nothing OrElse memFormat.Length < ofs + 2 Then
                Throw New jxErr("Memory format unspecified")
            End If

            Dim dat As New datRW(memFormat, ofs)
            ' Format id 5 is the only layout accepted. 42 bytes hold 21 two-byte words: the id,
            ' fifteen page counts and the five geometry values read below.
            If dat.getUI <> 5 Then Throw New jxErr("Memory format unknown: " & hexArr(memFormat))
            If memFormat.Length < 42 Then Throw New jxErr("Memory format length too short: " & hexArr(memFormat))

            ReDim pageCounts(14)
            For n As Integer = 0 To 14
                pageCounts(n) = dat.getUI
            Next
            numBlocks = dat.getUI
            blockSize = dat.getUI
            pageSize = dat.getUI
            pagesPerBlock = dat.getUI
            numUsers = dat.getUI

            UserPackingFormat = 0
            ' A record of 48 bytes or more carries the packing format word after the 21 base
            ' words; shorter ones mean format 0, two full 128-byte users per page.
            If memFormat.Length >= 48 Then
                UserPackingFormat = dat.getUI
            End If
        End Sub
        ''' <summary>
        ''' Writes the 42-byte form the constructor accepts: id 5, the fifteen counts, then the five
        ''' geometry words. UserPackingFormat is not included, so a layout rebuilt from this output
        ''' reads as format 0.
        ''' </summary>
        Public Function exportData() As Byte()
            Dim r(41) As Byte
            Dim dat As New datRW(r)
            dat.putI(5)
            For n As Integer = 0 To 14
                dat.putI(Me.pageCounts(n))
            Next
            dat.putI(Me.numBlocks)
            dat.putI(Me.blockSize)
            dat.putI(Me.pageSize)
            dat.putI(Me.pagesPerBlock)
            dat.putI(Me.numUsers)
            Return r
        End Function
    End Structure


    ' the memory blocks...
    Class memPage

        ' page accessor sub classes....
        Class rw
            Implements IDisposable

            ''' <summary>
            ''' Cursor over the owning page's _dat. Reads go straight to the array; writes compare
            ''' first and call owner.prepWrite only on the first byte that actually changes, so
            ''' writing identical data leaves a shared buffer and the cached string untouched.
            ''' </summary>
            Dim owner As memPage
            ''' <summary>
            ''' Set once prepWrite has run; later writes go straight into the now private buffer.
            ''' </summary>
            Dim preppedOwner As Boolean
            Dim ptr As Integer

            ''' <summary>
            ''' Each getter advances ptr by its width before reading, then indexes back from the new
            ''' position.
            ''' </summary>
            Function getB() As Integer
                ptr += 1
                Return owner._dat(ptr - 1)
            End Function
            Function getUI() As Integer
                ptr += 2
                ' Little-endian: bytes 34 12 give &H1234.
                Return owner._dat(ptr - 2) + 256 * owner._dat(ptr - 1)
            End Function
            Function getSI() As Integer
                Dim r As Integer
                ptr += 2
                r = owner._dat(ptr - 2) + 256 * owner._dat(ptr - 1)
                ' Two's complement for 16 bits: 65535 becomes -1 and 32768 becomes -32768.
                If r >= 32768 Then r -= 65536
                Return r
            End Function
            Function getUL() As UInteger
                ptr += 4
                ' The top byte is widened to Long so the 32-bit sum cannot overflow Integer before
                ' CUInt.
                Return CUInt(owner._dat(ptr - 4) + 256 * owner._dat(ptr - 3) + _
                             65536 * owner._dat(ptr - 2) + _
                             16777216 * CLng(owner._dat(ptr - 1)))

            End Function
            Function getSL() As Integer
                ptr += 4
                Dim t As Long = owner._dat(ptr - 4) + 256 * owner._dat(ptr - 3) + _
                                65536 * owner._dat(ptr - 2) + _
                                16777216 * CLng(owner._dat(ptr - 1))
                Dim r As Integer
                ' Maps the unsigned 32-bit value onto Integer two's complement: bytes FF FF FF FF
                ' give t = 4294967295, and subtracting 2^32 gives -1.
                If t >= 2147483648 Then
                    r = t - 2147483648 - 2147483648
                Else
                    r = t
                End If
                Return r
            End Function
            Sub putB(ByVal dat As Integer)
                If preppedOwner Then
                    owner._dat(ptr) = CByte(dat And &HFF)
                ElseIf owner._dat(ptr) <> dat Then
                    owner.prepWrite()
                    preppedOwner = True
                    owner._dat(ptr) = CByte(dat And &HFF)
                End If
                ptr += 1
            End Sub
            Sub putI(ByVal dat As Integer)
                putB(dat)
                ' Low byte first; putB keeps only the low 8 bits of each part. putUL and putSL
                ' build 32-bit little-endian values from two of these calls.
                putB(dat >> 8)
            End Sub
            Sub putUL(ByVal dat As UInteger)
                putI(CInt(dat And 65535))
                putI(CInt(dat >> 16))
            End Sub
            Sub putSL(ByVal dat As Integer)
                putI(dat)
                ' The arithmetic shift keeps the sign and putB masks each byte, so -1 is written
                ' as FF FF FF FF.
                putI(dat >> 16)
            End Sub

            ''' <summary>
            ''' Creating a cursor decodes the page string into bytes, so reads work on a compacted
            ''' page too; ptr starts at 0.
            ''' </summary>
            Sub New(ByVal owner As memPage)
                Me.owner = owner
                owner.PrepRead()
            End Sub

            ''' <summary>
            ''' Only drops the page reference; changes are already in the owner's array.
            ''' </summary>
            Sub Dispose() Implements IDisposable.Dispose
                Me.owner = Nothing
            End Sub

        End Class

        ''' <summary>
        ''' A page holds its content as _dat, _datSt or both, and either may be Nothing. The string
        ''' is built lazily by datSt and dropped by every write, and the bytes are rebuilt lazily by
        ''' PrepRead, so whichever form exists is the current content.
        ''' </summary>
        Dim _dat As Byte()
        Dim _datSt As String

        ''' <summary>
        ''' True while _dat may be referenced by another page (after Clone or setDatShared); the
        ''' next write must copy the array before changing it.
        ''' </summary>
        Dim datShared As Boolean

        ''' <summary>
        ''' Change counter saved as the changeCount column; storeToDatabase updates the row when
        ''' only this value differs.
        ''' </summary>
        Public seqCount As UInteger

        ''' <summary>
        ''' MemberwiseClone copies the array reference, so the flag is set on this page before
        ''' cloning and thus lands on both; whichever page writes first gets its own copy.
        ''' </summary>
        Public Function Clone() As memPage
            datShared = True
            Return DirectCast(MemberwiseClone, memPage)
        End Function

        Public Property datSt() As String
            Get
                ' Encoded on demand and cached until the next write clears it.
                If _datSt Is Nothing Then _datSt = datToString(_dat)
                Return _datSt
            End Get
            Set(ByVal value As String)
                _datSt = value
                ' Dropping the bytes makes the string the only form; PrepRead decodes it when
                ' bytes are next needed.
                _dat = Nothing
            End Set
        End Property

        Public Sub PrepRead()
            ' Decodes only when no byte form exists; a page with neither form stays Nothing.
            If _dat Is Nothing Then
                _dat = stringToDat(_datSt)
            End If
        End Sub

        ''' <summary>
        ''' Must run before any in-place change: it invalidates the cached string, and ReDim
        ''' Preserve to the same length gives this page a private copy of a shared array.
        ''' </summary>
        Public Sub prepWrite()
            _datSt = Nothing
            If datShared Then
                ReDim Preserve _dat(_dat.Length - 1)
                datShared = False
            End If
        End Sub

        Public Sub prepWrite(ByVal size As Integer)
            PrepRead()
            _datSt = Nothing
            ' Resizes to size, padding with zeros or truncating; a shared array is copied even
            ' when the size already matches.
            If datShared OrElse _dat Is Nothing OrElse size <> _dat.Length Then
                ReDim Preserve _dat(size - 1)
                datShared = False
            End If
        End Sub

        ''' <summary>
        ''' Returns the live array, not a copy; changing it directly would bypass copy-on-write and
        ''' leave a cached string stale.
        ''' </summary>
        ReadOnly Property datAsReadonly() As Byte()
            Get
                PrepRead()
                Return _dat
            End Get
        End Property

        ''' <summary>
        ''' Sizes the page to destArrayLength, copies srcLength bytes to destOfs and fills the rest
        ''' of the destLength window with 255. For example saveUserRec for slot 5 in format 0 copies
        ''' 128 bytes to offset 128 of a 256-byte page.
        ''' </summary>
        Sub writeDatwithfill(ByVal dat() As Byte, ByVal srcOfs As Integer, ByVal srcLength As Integer, ByVal destOfs As Integer, ByVal destLength As Integer, ByVal destArrayLength As Integer)
            prepWrite(destArrayLength)
            If srcLength > 0 Then
                Array.Copy(dat, srcOfs, _dat, destOfs, srcLength)
            End If
            If srcLength < destLength Then
                fillArray(_dat, destOfs + srcLength, destLength - srcLength, 255)
            End If
        End Sub

        ''' <summary>
        ''' Always allocates a fresh private array, so the caller may keep reusing its buffer.
        ''' </summary>
        Sub setDat(ByVal dat() As Byte, ByVal ofs As Integer, ByVal length As Integer)
            ReDim Me._dat(length - 1)
            Me._datSt = Nothing
            Array.Copy(dat, ofs, Me._dat, 0, length)
            datShared = False
        End Sub
        Sub setDat(ByVal dat() As Byte)
            ReDim Me._dat(dat.Length - 1)
            Me._datSt = Nothing
            Array.Copy(dat, Me._dat, dat.Length)
            datShared = False
        End Sub
        ''' <summary>
        ''' Adopts the caller's array by reference; setupMemFormat hands one blank 256-byte buffer
        ''' to every new page this way, and datShared makes the first write copy it.
        ''' </summary>
        Sub setDatShared(ByVal dat() As Byte)
            _datSt = Nothing
            _dat = dat
            datShared = True
        End Sub

        ''' <summary>
        ''' When both pages hold strings they are compared as text without decoding; otherwise byte
        ''' by byte, caching this page's decoded bytes but decoding the other page only into a
        ''' local.
        ''' </summary>
        Function pageEquals(ByVal other As memPage) As Boolean
            If _datSt IsNot Nothing AndAlso other._datSt IsNot Nothing Then
                Return _datSt = other._datSt
            Else
                Dim datOtherLocal() As Byte = other._dat
                If datOtherLocal Is Nothing Then datOtherLocal = stringToDat(other._datSt)
                If _dat Is Nothing Then _dat = stringToDat(_datSt)

                If _dat.Length <> datOtherLocal.Length Then Return False
                For n As Integer = 0 To _dat.Length - 1
                    If _dat(n) <> datOtherLocal(n) Then Return False
                Next
                Return True

            End If
        End Function


        ''' <summary>
        ''' Frees the byte array after making sure the string form exists, so memory is held only as
        ''' encoded text; PrepRead restores the bytes on the next access.
        ''' </summary>
        Sub Compact()
            If _datSt Is Nothing Then _datSt = datToString(_dat)
            _dat = Nothing
        End Sub


        ''' <summary>
        ''' Builds 4112 bytes by encrypting each 8-byte block of a zero buffer under a key whose
        ''' leading bytes hold that block's offset, then encodes the result with datToString. Such
        ''' noise-like data is unlikely to compress, so it shows the length of encoded text for a
        ''' page that does not shrink.
        ''' </summary>
        Shared Function findLongestStringFor4K() As String
            Dim dat(4111) As Byte
            Dim ary(9) As Byte

            For n As Integer = 0 To 4111 Step 8
                putUI(ary, 0, n)
                skipjack_encrypt(dat, n, ary, 0)
            Next
            Return datToString(dat)
        End Function

        Shared Function datToString(ByVal dat As Byte()) As String
            ' some heuristics:  if the data is all ascii, we treat it as ascii data starting with an equals char.
            ' if not, we run the compressor and see how well it does.  If it does ok we return it, starting with
            ' a bang.  Finally, if compression is a waste we fall back to pure base 64, lead chars ASCII 0x23

            Dim asciiOnly As Boolean = True
            ' Any byte outside 32..126 rules out the ASCII form; an empty array counts as ASCII
            ' and encodes as the single character '='.
            For n As Integer = 0 To dat.Length - 1
                If dat(n) < 32 Or dat(n) > 126 Then
                    asciiOnly = False
                    Exit For
                End If
            Next
            If asciiOnly Then
                ' Pre-filled with '=' so index 0 keeps the prefix and byte n lands at n + 1; bytes
                ' 'AB' become '=AB'.
                Dim s As New StringBuilder(New String("="c, dat.Length + 1))
                For n As Integer = 0 To dat.Length - 1
                    s(n + 1) = Chr(dat(n))
                Next
                Return s.ToString
            Else
                Using os As New System.IO.MemoryStream
                    ' leaveOpen True lets os be read after ds.Close, which flushes the final
                    ' deflate block; reading os before the close would give incomplete output.
                    Using ds As New System.IO.Compression.DeflateStream(os, Compression.CompressionMode.Compress, True)
                        ds.Write(dat, 0, dat.Length)
                        ds.Close()
                        ' Compression is kept only when it saves more than 5 bytes, roughly the
                        ' cost of the length header; the result looks like '!256!' followed by
                        ' base 64 of the deflated bytes.
                        If os.Length + 5 < dat.Length Then
                            Return "!" & dat.Length.ToString & "!" & Convert.ToBase64String(os.ToArray)
                        Else
                            Return "#" & Convert.ToBase64String(dat)
                        End If
                    End Using
                End Using

            End If
        End Function

        ''' <summary>
        ''' Inverse of datToString, chosen by the first character. Nothing or empty text returns
        ''' Nothing rather than an empty array.
        ''' </summary>
        Shared Function stringToDat(ByVal st As String) As Byte()
            Dim BangEnd As Integer
            Dim dLen As Integer
            Dim b() As Byte = New Byte() {0}

            If String.IsNullOrEmpty(st) Then Return Nothing
            If st(0) = "!" Then
                BangEnd = st.IndexOf("!"c, 1)
                ' BangEnd below 2 means no digits between the two '!' marks, or no closing mark at
                ' all (IndexOf gives -1).
                If BangEnd < 2 Then
                    Throw New jxErr("Unable to parse data (" & Mid(st, 1, 8) & ")")
                End If

                Using ms As New System.IO.MemoryStream(Convert.FromBase64String(st.Substring(BangEnd + 1)))
                    Using zs As New System.IO.Compression.DeflateStream(ms, Compression.CompressionMode.Decompress)
                        ' The decimal length between the marks is converted implicitly;
                        ' non-numeric text throws.
                        Dim tLen As Integer = st.Substring(1, BangEnd - 1)
                        Dim curOfs As Integer = 0
                        Dim r2() As Byte
                        ReDim r2(tLen - 1)
                        ' Read may return fewer bytes than asked, so it loops until exactly tLen
                        ' bytes arrive; a zero read before that means the stream ended early.
                        Do
                            dLen = zs.Read(r2, curOfs, tLen - curOfs)
                            If dLen = 0 Then Throw New jxErr("Premature EOF")
                            curOfs += dLen
                        Loop While curOfs < tLen
                        ' A further successful read means the stream held more than the declared
                        ' length, which is rejected rather than truncated.
                        If zs.Read(b, 0, 1) > 0 Then
                            Throw New jxErr("Incorrect length on data record")
                        End If
                        Return r2
                    End Using
                End Using
            ElseIf st(0) = "#" Then
                Return Convert.FromBase64String(st.Substring(1))
            ElseIf st(0) = "=" Then
                ' Each character after the '=' maps back to one byte; '=' alone gives an empty
                ' array.
                Dim ary(st.Length - 2) As Byte
                For n As Integer = 1 To st.Length - 1
                    ary(n - 1) = Asc(st(n))
                Next
                Return ary
            Else
                Throw New jxErr("Unknown record prefix " & st(0))
            End If
        End Function
    End Class


    ''' <summary>
    ''' Orders page numbers normally except that page 3 sorts after every other page.
    ''' storeToDatabase uses it so the page 3 row, which carries the sequence counters, is written
    ''' last: keys 2, 3 and &amp;H10000 come out as 2, &amp;H10000, 3.
    ''' </summary>
    Public Class PageNumberComparer
        Implements IComparer(Of Integer)

        Private NormalComparer As IComparer(Of Integer)

        Public Sub New()
            NormalComparer = Comparer(Of Integer).Default
        End Sub

        Public Function Compare(ByVal x As Integer, ByVal y As Integer) As Integer _
                    Implements System.Collections.Generic.IComparer(Of Integer).Compare

            If x = 3 Then x = Int32.MaxValue
            If y = 3 Then y = Int32.MaxValue

            Return NormalComparer.Compare(x, y)
        End Function
    End Class


    ''' <summary>
    ''' Orders user names with VB's &lt; and &gt; operators, treating the same reference as equal;
    ''' figureSortOrder uses the shared instance.
    ''' </summary>
    Class userNameComparer
        Implements IComparer(Of String)

        Public Shared Comparer As New userNameComparer

        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            If x Is y Then
                Return 0
            ElseIf y Is Nothing Then
                Return 1
            ElseIf x Is Nothing Then
                Return 0
            ElseIf x > y Then
                Return 1
            ElseIf x < y Then
                Return -1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Read-only view of the 128-byte status block stored as page 2. loadValues takes fields from
    ''' fixed offsets: version at 0, initPageSeq at 84, changeSeed and initTime at 88 and 92,
    ''' logBlock and logWriteOfs at 96 and 98, blockSeq and pageSeq at 104 and 108.
    ''' </summary>
    Class statParams
        Private _blockSeq As UInteger
        Public ReadOnly Property blockSeq() As UInteger
            Get
                Return _blockSeq
            End Get
        End Property
        Private _pageSeq As UInteger
        Public ReadOnly Property pageSeq() As UInteger
            Get
                Return _pageSeq
            End Get
        End Property
        Private _initPageSeq As UInteger
        Public ReadOnly Property initPageSeq() As UInteger
            Get
                Return _initPageSeq
            End Get
        End Property
        Private _changeSeed As Integer
        Public ReadOnly Property changeSeed() As Integer
            Get
                Return _changeSeed
            End Get
        End Property
        Private _initTime As UInteger
        Public ReadOnly Property initTime() As UInteger
            Get
                Return _initTime
            End Get
        End Property
        Private _logBlock As UShort
        Public ReadOnly Property logBlock() As UShort
            Get
                Return _logBlock
            End Get
        End Property
        Private _logWriteOfs As UShort
        Public ReadOnly Property logWriteOfs() As UShort
            Get
                Return _logWriteOfs
            End Get
        End Property

        ''' <summary>
        ''' Block returned by datAsReadOnly and written back as page 2 by storeToDatabase; starts as
        ''' 128 zero bytes.
        ''' </summary>
        Private theDat() As Byte = New Byte(127) {}
        Sub loadValues(ByVal dat() As Byte, Optional ByVal expectMaybeBlank As Boolean = False)
            Dim t As datRW

            If dat Is Nothing Then
                Throw New jxErr("Statparams empty")
            End If

            If dat.Length <> 128 Then
                Throw New jxErr("Statparams length invalid: " & hexArr(dat).Length)
            End If
            ' ReDim Preserve allocates a new 128-byte array, so theDat becomes a private copy and
            ' later changes to the caller's page bytes do not reach it.
            Me.theDat = dat
            ReDim Preserve Me.theDat(127)


            t = New datRW(dat)
            ' A version byte of 0 marks a blank block: the sequence values are zeroed, and an
            ' error is shown unless the caller said a blank block is expected, as Clear and
            ' loadFromDatabase do when page 2 is missing.
            If t.getB < 1 Then
                If Not expectMaybeBlank Then
                    showErrMsg("Statparams version invalid: " & hexArr(dat))
                End If
                Me._changeSeed = 0
                Me._blockSeq = 0
                Me._pageSeq = 0
            Else
                ' Each Seek jumps to a field group's fixed offset; the bytes in between are not
                ' read here.
                t.Seek(84)
                Me._initPageSeq = t.getUL
                t.Seek(88)
                Me._changeSeed = t.getSL
                Me._initTime = t.getUL
                t.Seek(96)
                Me._logBlock = t.getUI
                Me._logWriteOfs = t.getUI
                t.Seek(104)
                Me._blockSeq = t.getUL
                Me._pageSeq = t.getUL
            End If
        End Sub

        Sub New()
        End Sub

        ReadOnly Property datAsReadOnly() As Byte()
            Get
                Return Me.theDat
            End Get
        End Property
    End Class

    Public Structure ConnInfo
        Public romVersion As String
    End Structure

    ''' <summary>
    ''' Set by setupMemFormat; numUsers and UserPackingFormat drive every user loop and user address
    ''' calculation below.
    ''' </summary>
    Public myLayout As memLayout
    ''' <summary>
    ''' Reloaded in place by Clear and loadFromDatabase; Clone shares this same instance with the
    ''' copy.
    ''' </summary>
    ReadOnly _myStatus As New statParams

    ''' <summary>
    ''' Pages keyed by id: 2 and 3 hold the status block and sequence counters, ids from &amp;H10000
    ''' come from mfPageId as group * &amp;H1000 + index, and the &amp;H40100, &amp;H40200 and
    ''' &amp;H411xx pages are read and written as multi-latch data.
    ''' </summary>
    Public pages As New sparseArray(Of memPage)

    ''' <summary>
    ''' Sequence counters kept as the first 12 bytes of page 3, in block, log, page order, written
    ''' by storeToDatabase and restored by loadFromDatabase.
    ''' </summary>
    Public lastBlockSeq As UInteger
    Public lastPageSeq As UInteger
    Public lastLogSeq As UInteger


    Public ReadOnly Property lockDescString() As String Implements iMemLock.lockDescString
        Get
            Dim sn() As Byte = lockSN
            ' An unknown serial is shown as a fixed 16-character placeholder so the text keeps the
            ' shape of an 8-byte serial in hex.
            Return If(sn IsNot Nothing, hexArr(sn), "--------UNKNOWN-") & "/" & _firmwareVerString
        End Get
    End Property

    Private ReadOnly Property lockSNData As Byte() Implements iMemLock.lockSN
        Get
            ' ReDim Preserve hands out a copy, so callers through the interface cannot change
            ' lockSN.
            If lockSN Is Nothing Then Return Nothing
            Dim ary() As Byte = lockSN
            ReDim Preserve ary(ary.Length - 1)
            Return ary
        End Get
    End Property


    ''' <summary>
    ''' Short codes for the reader type, lock parameter byte 28; 2 and 8 both map to MAG, and
    ''' unlisted values become 'X' plus hex. ExportToJcLock uses this as the key and
    ''' readerDescription as the value.
    ''' </summary>
    Public Shared Function readerType(ByVal n As Integer) As String
        Dim r As String
        Select Case n
            Case 0
                r = "UNK"
            Case 2
                r = "MAG"
            Case 4
                r = "PRX"
            Case 6
                r = "BAR"
            Case 8
                r = "MAG"
            Case 10
                r = "NIL"
            Case Else
                r = "X" & hex2(n)
        End Select
        Return r
    End Function

    Public Shared Function readerDescription(ByVal n As Integer) As String
        Dim r As String
        Select Case n
            Case 0
                r = "Unknown"
            Case 2
                r = "Old magstripe"
            Case 4
                r = "Prox reader"
            Case 6
                r = "Barcode reader"
            Case 8
                r = "New magstripe"
            Case 10
                r = "No reader"
            Case Else
                r = "Unknown type " & hex2(n)
        End Select
        Return r
    End Function


    ' read a "manual" page from the server
    Public Shared Function doGetBytes(ByVal jc As jsql, ByVal lockSNhex As String, ByVal subID As Integer, ByVal page As Integer) As Byte()
        ' Reads one page's Data column directly; rows written by doPutBytes start with '%', which
        ' is removed before base-64 decoding. A missing row or a non-string value returns Nothing.
        Dim st As String
        jc.startCommand("SELECT (Data) FROM lsLockBin WHERE LockSN=@@LockSN AND subID=@@subID AND Page=@@page")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@subID", subID)
        jc.addParam("@@page", page)
        st = TryCast(jc.doObjScalar, String)
        If st Is Nothing Then Return Nothing
        If st.Length > 0 AndAlso st(0) = "%"c Then st = st.Substring(1)
        Return Convert.FromBase64String(st)
    End Function

    ''' <summary>
    ''' Returns a read view of one user's 128-byte record. Format 0 stores two full records per
    ''' page, so user 5 is the second half (offset 128) of page &amp;H11002. Format 1 stores 16
    ''' users per page in 16-byte slices across three page groups and builds a 128-byte buffer: the
    ''' &amp;H11000 slice at 0, the &amp;H19000 slice at 16 and the &amp;H18000 slice at 64, other
    ''' bytes zero. A missing page is reported together with the page ranges present.
    ''' </summary>
    Function getUserRecPtrReadOnly(ByVal userNumber As Integer) As datRO
        Dim pg As memPage
        Dim dat() As Byte

        If myLayout.UserPackingFormat = 0 Then
            pg = pages(&H11000 + userNumber \ 2)
            If pg Is Nothing Then
                showErrMsg("** USER " & userNumber.ToString & " PAGE " & (&H11000 + userNumber \ 2).ToString("X6") & " does not exist")
                showErrMsg("Ranges: " & Me.GetPageRanges)
            End If
            dat = pg.datAsReadonly
            Return New datRO(dat, 128 * (userNumber And 1))

        ElseIf myLayout.UserPackingFormat = 1 Then
            Dim sMainp As memPage = pages(&H11000 + userNumber \ 16)
            Dim sShared As memPage = pages(&H18000 + userNumber \ 16)
            Dim sOpens As memPage = pages(&H19000 + userNumber \ 16)
            If sMainp Is Nothing Then
                showErrMsg("** USER " & userNumber.ToString & " PAGE " & (&H11000 + userNumber \ 4).ToString("X6") & " does not exist")
                showErrMsg("Ranges: " & Me.GetPageRanges)
            End If
            If sShared Is Nothing Then
                showErrMsg("** USER " & userNumber.ToString & " PAGE " & (&H18000 + userNumber \ 4).ToString("X6") & " does not exist")
                showErrMsg("Ranges: " & Me.GetPageRanges)
            End If
            If sOpens Is Nothing Then
                showErrMsg("** USER " & userNumber.ToString & " PAGE " & (&H19000 + userNumber \ 4).ToString("X6") & " does not exist")
                showErrMsg("Ranges: " & Me.GetPageRanges)
            End If
            Dim tdat((8 * 16) - 1) As Byte
            ' User 37 uses slice offset 16 * (37 And 15) = 80 on pages &H11002, &H18002 and
            ' &H19002.
            Array.Copy(sMainp.datAsReadonly, 16 * (userNumber And 15), tdat, 0, 16)
            Array.Copy(sShared.datAsReadonly, 16 * (userNumber And 15), tdat, myE5RecLength, 16)
            Array.Copy(sOpens.datAsReadonly, 16 * (userNumber And 15), tdat, 16, 16)

            Return New datRO(tdat, 0)
        Else
            Throw New jxDataErr("Unknown user packing format on load")
        End If
    End Function

    ''' <summary>
    ''' Inverse of getUserRecPtrReadOnly: writes the record back into the same page slices, each
    ''' page padded out to 256 bytes. The 16-byte statistics block goes to page &amp;H12000 + slot \
    ''' 16 at offset 16 * (slot And 15); slot 0 and a Nothing statDat skip it. In format 1 only
    ''' bytes 0-31 and 64-79 of userDat are kept, since the other record bytes have no slice.
    ''' </summary>
    Public Sub saveUserRec(ByVal userDat() As Byte, ByVal statDat() As Byte, ByVal slotNumber As Integer)
        If myLayout.UserPackingFormat = 0 Then
            pages(&H11000 + slotNumber \ 2).writeDatwithfill(userDat, 0, 128, 128 * (slotNumber And 1), 128, 256)
            If slotNumber > 0 AndAlso statDat IsNot Nothing Then pages(&H12000 + slotNumber \ 16).writeDatwithfill(statDat, 0, 16, 16 * (slotNumber And 15), 16, 256)

        ElseIf myLayout.UserPackingFormat = 1 Then
            pages(&H11000 + slotNumber \ 16).writeDatwithfill(userDat, 0, 16, 16 * (slotNumber And 15), 16, 256)
            pages(&H18000 + slotNumber \ 16).writeDatwithfill(userDat, myE5RecLength, 16, 16 * (slotNumber And 15), 16, 256)
            pages(&H19000 + slotNumber \ 16).writeDatwithfill(userDat, 16, 16, 16 * (slotNumber And 15), 16, 256)
            If slotNumber > 0 AndAlso statDat IsNot Nothing Then pages(&H12000 + slotNumber \ 16).writeDatwithfill(statDat, 0, 16, 16 * (slotNumber And 15), 16, 256)

        Else
            Throw New jxDataErr("Unknown user packing format on store")

        End If
    End Sub


    ''' <summary>
    ''' Wraps st in a jCol under Debug.Val1, stamps all four time fields with AdjNow and passes the
    ''' record to jcLock.copyLockRecToLogDatabase with code 'I' and 9; LockWas carries an empty
    ''' jCol.
    ''' </summary>
    Shared Sub logSillyString(ByVal st As String, ByVal lockSn As String)
        Dim tlockI As New jCol
        Dim tLockW As New jCol
        Dim t As jcLock.LockDbRecord

        tlockI.get_qi("Debug").get_qi("Val1").st = st
        t.IsTime = AdjNow()
        t.WasTime = AdjNow()
        t.PollTime = AdjNow()
        t.UpdateTime = AdjNow()
        t.LockSN = lockSn
        t.LockIs = tlockI.dumpString
        t.LockWas = tLockW.dumpString
        jcLock.copyLockRecToLogDatabase("I"c, 9, lockSn, t)

    End Sub


    ''' <summary>
    ''' Returns the original indexes of userNames in sorted order: Array.Sort reorders the keys and
    ''' the index array together, so { "b", "a" } gives {1, 0}. The caller's userNames array is left
    ''' sorted as well.
    ''' </summary>
    Public Function figureSortOrder(ByVal userNames() As String) As Integer()
        Dim r(userNames.Length - 1) As Integer
        For n As Integer = 0 To userNames.Length - 1
            r(n) = n
        Next
        Array.Sort(userNames, r, userNameComparer.Comparer)
        Return r
    End Function

    ''' <summary>
    ''' Writes a logical lock description into this memory image. Users are matched to existing
    ''' slots by their lock-independent credential string, new users take free slots, and every
    ''' slot's record, statistics, arming entry and reverse-lookup word are rebuilt, with unused
    ''' slots filled with 255. The lock parameter page &amp;H10001, LAN page &amp;H10003, arming
    ''' page &amp;H10004, reverse pages from &amp;H13000 and existing multi-latch pages are then
    ''' rewritten; most fields lgLock does not supply keep the current page bytes.
    ''' </summary>
    Public Shared Sub mergeWithJclock(ByVal newLock As clsNewFlash, ByVal lgLock As jcLock)
        ' first, we need to make sure we can take all the data in the lgLock and deal with it.
        ' so we get to work determining ID of a super user, ID of a standard user, hammering both
        ' together to a unitary list, and then sorting the resulting list alphabetically.

        ' current traits:  adding users only.  We keep any users not mentioned in general (may want to
        ' change this later).  

        lgLock = lgLock.clone()

        ' Slots run from 0 to UserLimit, so a limit of 500 gives 501 slots; with no UserLimit the
        ' default of numUsers - 1 leaves the count as it was.
        newLock.myLayout.numUsers = lgLock.get_qi("UserLimit").get_i(newLock.myLayout.numUsers - 1) + 1


        ' STEP 0:  clear the "slot" data of any previous import.
        For Each tU As jCol In lgLock.get_qi("Users")
            ' Reset so only users placed by this merge end up with a slot number; the rest keep
            ' -1.
            tU.get_qi("Slot").i = -1
        Next

        ' STEP 1:  enumerate existing lock as map name->slot
        Dim lgMap As New Dictionary(Of String, Integer)
        Dim sb As New dummyStringBuilder

        sb.append("Lock: ")
        ' Slot 0 is the default record and is never matched by name. Byte 8 is the record version
        ' and 255 marks an empty slot; when two slots decode to the same name, the lower slot
        ' keeps it.
        For slot As Integer = 1 To newLock.myLayout.numUsers - 1
            Dim tdat() As Byte = newLock.getUserRecPtrReadOnly(slot).getBA(9)
            If tdat(8) <> 255 Then
                ' The string does not depend on this lock's password, so it can match the user
                ' keys in lgLock.
                Dim utName As String = CredToString(tdat, newLock.lockPW)
                If Not lgMap.ContainsKey(utName) Then
                    lgMap.Add(utName, slot)
                    sb.appendFormat("{0}={1}; ", utName, slot)
                End If
            End If
        Next
        sb.append(vbCrLf)

        ' STEP 2: match users that can be found
        Dim newslots(newLock.myLayout.numUsers) As jCol
        System.Array.Clear(newslots, 0, newslots.Length)
        Dim nsSlot As Integer

        sb.append("Merge: ")
        For Each impUser As jCol In lgLock.get_qi("Users")
            Dim u2 As jCol = impUser
            If u2.Contains("AccessLevel") Then
                nsSlot = -1
                ' Names absent from lgMap are left for step 3; a name on the lock claims its slot
                ' here if the slot is in range and not yet taken.
                If lgMap.TryGetValue(u2.name, nsSlot) AndAlso nsSlot > 0 Then
                    If nsSlot < newLock.myLayout.numUsers AndAlso newslots(nsSlot) Is Nothing Then
                        sb.appendFormat("{0}={1}; ", u2.name, nsSlot)
                        newslots(nsSlot) = impUser
                        u2.get_qi("Slot").i = nsSlot
                    Else
                        sb.appendFormat("{0}=?{1}?", u2.name, nsSlot)
                        u2.get_qi("Slot").i = -1
                    End If
                End If
                u2 = Nothing
            End If
        Next
        sb.append(vbCrLf)

        ' STEP 3: go through and find unused slots, matching those up
        sb.append("New: ")
        ' nsScan only moves forward, so free slots are handed out in increasing order from 1 and
        ' each is given once.
        Dim nsScan As Integer = 0
        For Each impUser As jCol In lgLock.get_qi("Users")
            Dim u2 As jCol = impUser

            If u2.Contains("AccessLevel") Then
                nsSlot = -1
                If nsSlot < 0 Then
                    Dim nsName As String = u2.name
                    ' Only names not already on the lock look for a free slot; when none is left
                    ' below numUsers the user gets -1 and is not written.
                    If Not lgMap.TryGetValue(nsName, nsSlot) Then
                        ' need to find an empty slot.
                        Do
                            nsScan += 1
                        Loop While nsScan < newLock.myLayout.numUsers AndAlso newslots(nsScan) IsNot Nothing
                        If nsScan < newLock.myLayout.numUsers Then
                            nsSlot = nsScan
                        Else
                            nsSlot = -1
                        End If
                        sb.appendFormat("{0}={1}", nsName, nsSlot)
                    End If
                    u2.get_qi("Slot").i = nsSlot
                    If nsSlot >= 0 Then newslots(nsSlot) = u2
                End If

                u2 = Nothing
            End If
        Next

        ' STEP 4: go through and count up existing combinations
        Dim pinTally As New Dictionary(Of String, Integer())

        ' Counts how many assigned users share each Pin string; a count above one forces the
        ' red-flag bit for those users below.
        For n As Integer = 0 To newLock.myLayout.numUsers - 1
            Dim stTmp As String = Nothing
            Dim tmpObj As Integer() = Nothing

            If newslots(n) IsNot Nothing AndAlso newslots(n).Contains("Pin") Then
                stTmp = newslots(n).get_qi("Pin")("")
                If pinTally.TryGetValue(stTmp, tmpObj) Then
                    tmpObj(0) += 1
                Else
                    ReDim tmpObj(0)
                    tmpObj(0) = 1
                    pinTally.Add(stTmp, tmpObj)
                End If
            End If
        Next

        Dim armPlant As New List(Of Byte())


        ' Each slot's current 128-byte record is read first, so bytes the merge does not set
        ' (54-63 and those after 79) carry over unchanged.
        For slot As Integer = 0 To newLock.myLayout.numUsers - 1
            Dim slotUserRecDat(15) As Byte
            Dim slotDat() As Byte = newLock.getUserRecPtrReadOnly(slot).getBA(128)
            Dim m As New datRW(slotDat, 0)
            Dim slotUser As jCol

            If slot < newLock.myLayout.numUsers Then
                slotUser = newslots(slot)
            Else
                slotUser = Nothing
            End If

            ' ForceClearUsers sends every slot to the empty branch, so all are filled with 255.
            If slotUser IsNot Nothing AndAlso slotUser.Contains("AccessLevel") AndAlso Not SpecialVersionLabeler.ForceClearUsers() Then
                Dim tUse As jCol = slotUser
                Dim me_cred(7) As Byte
                Dim me_cred_str As String = tUse.name

                ' me_cred receives the plain 8-byte credential, while me_cred_bin is the
                ' lock-encrypted form written to the record.
                Dim me_cred_bin() As Byte = stringToCred(me_cred_str, newLock.lockPW, me_cred)
                ' A plain credential ending in &HFC with byte 4 below 48 produces an arming entry,
                ' provided byte 4 is zero or bytes 5 + 6 sum to less than byte 4.
                If me_cred(7) = &HFC AndAlso me_cred(4) < 48 Then
                    If me_cred(4) = 0 OrElse me_cred(5) + me_cred(6) < me_cred(4) Then

                        Dim plantRecord(19) As Byte
                        Dim pwStart, pwSpan, pwTimeV As Long


                        If me_cred(4) = 0 Then
                            pwStart = 0
                            pwSpan = 0
                        Else
                            ' With byte 4 = k, pwStart gets ones from bit k - 1 upward and pwSpan
                            ' gets bit k - 1; for k = 0 both start at 0.
                            pwStart = CLng(-1) << (me_cred(4) - 1)
                            pwSpan = CLng(1) << (me_cred(4) - 1)
                        End If
                        ' Bytes 6 and 5 add a run of ones: byte 6 = 2 and byte 5 = 4 give binary
                        ' 110000 (48). pwTimeV is bytes 0-3 taken big-endian, shifted up by byte 5
                        ' into pwSpan.
                        pwStart = pwStart Or (((CLng(1) << me_cred(6)) - 1) << me_cred(5))
                        pwTimeV = (CLng(me_cred(0)) << 24 Or (me_cred(1) * 65536) Or (me_cred(2) * 256)) Or me_cred(3)
                        pwSpan = pwSpan Or (pwTimeV << me_cred(5))

                        ' Bytes 0-1 hold the slot little-endian; bytes 2 and 3 stay zero.
                        plantRecord(0) = byt(slot And 255)
                        plantRecord(1) = byt(slot >> 8)

                        ' Packs the low 48 bits of each value six bits per byte, the lowest group
                        ' into bytes 18 and 19, working down to bytes 4 and 5. Bits 0-2 stay and
                        ' bits 3-5 move up one, so 63 becomes 119; start bytes also get +136,
                        ' which sets bits 3 and 7, turning 63 into 255.
                        For n As Integer = 0 To 7
                            plantRecord(18 - n * 2) = CInt(pwStart And 7) + 2 * (pwStart And 56) + 136
                            plantRecord(19 - n * 2) = CInt(pwSpan And 7) + 2 * (pwSpan And 56)
                            pwStart = pwStart >> 6
                            pwSpan = pwSpan >> 6
                        Next
                        armPlant.Add(plantRecord)


                    End If
                End If


                Dim pin_cred() As Byte = Nothing
                Dim pin_cred_str As String = Nothing

                ' pin_cred from stringToPin is 9 bytes: 8 encrypted bytes plus type byte 2.
                ' Without a PIN it is all zeros, so type 0 is stored and ExportToJcLock reads no
                ' Pin back.
                If tUse.Contains("PIN") Then
                    Dim tPin(7) As Byte
                    pin_cred_str = tUse.get_qi("Pin").st
                    pin_cred = stringToPin(pin_cred_str, me_cred_bin, newLock.lockPW)
                End If
                If pin_cred Is Nothing Then pin_cred = New Byte(8) {}


                ' Record layout shared with ExportToJcLock: bytes 0-7 credential, 8 version (6), 9
                ' access level, 10 flags, 11 PIN type, 12-15 CanOpen bits, 16-23 PIN, 24-37 day
                ' limits, 38-51 day times, 52-53 relock time, 64-79 name.
                m.putBA(me_cred_bin, 0, 8)
                m.putB(6)
                m.putB(slotUser.get_qi("AccessLevel").i)
                Dim lo As Integer = slotUser.get_qi("Flags").get_i(0)

                ' Bit 0 follows PassageMode, defaulting to the current bit, and bit 7 follows
                ' RedFlag; other bits come from Flags unchanged.
                If slotUser.get_qi("PassageMode").get_i(lo And 1) > 0 Then lo = lo Or 1 Else lo = lo And (Not 1)
                If slotUser.get_qi("RedFlag").get_i(0) > 0 Then lo = lo Or &H80 Else lo = lo And (Not &H80)

                ' ok, if the user is up for international arming, we 
                ' bump up the risk flag so as to avoid a user code
                ' permitting an enable
                If Not pin_cred_str Is Nothing Then
                    ' if the pin is consistently used, it's safe to use a lower level of code
                    ' if this code is used multiple times, turn it up high
                    Dim tallied() As Integer = Nothing
                    ' A PIN counted for more than one user sets bit 7 as well, whatever RedFlag
                    ' says.
                    If pinTally.TryGetValue(pin_cred_str, tallied) AndAlso tallied(0) <> 1 Then
                        lo = lo Or &H80
                    End If
                End If

                m.putB(lo)

                m.putB(pin_cred(8))
                Dim canOpens As Long = 0
                If slotUser.Contains("CanOpen") Then
                    ' Counting down and shifting left puts L1 in bit 0 and L32 in bit 31, the
                    ' order ExportToJcLock reads them back.
                    For n As Integer = 32 To 1 Step -1
                        canOpens = canOpens * 2
                        If slotUser.get_qi("CanOpen").get_qi("L" & n.ToString).get_i(0) > 0 Then canOpens = canOpens Or 1
                    Next
                End If
                m.putL(canOpens)
                m.putBA(pin_cred, 0, 8)

                Dim xd(6) As UShort
                Dim xt(6) As UShort
                For n As Integer = 0 To 6
                    xd(n) = 0
                    xt(n) = 0
                    If slotUser.Contains("TimeRest") And slotUser.get_qi("TimeRest").Contains("D" & n.ToString) Then
                        Dim tr As String = slotUser.get_qi("TimeRest").get_qi("D" & n.ToString).st
                        ' An 8-digit value such as '08001700' splits into 0800 and 1700; the first
                        ' half is turned from hhmm into minutes, 800 - 8 * 40 = 480, while the
                        ' second is stored as given. Text containing '-' or of another length
                        ' leaves both at 0.
                        If Len(tr) = 8 AndAlso tr.IndexOf("-") < 0 Then
                            xd(n) = CUShort(tr.Substring(0, 4))
                            xt(n) = CUShort(tr.Substring(4, 4))
                            xd(n) -= CUShort(xd(n) \ 100 * 40)
                        End If
                    End If
                Next
                For n As Integer = 0 To 6
                    m.putI(xd(n))
                Next
                For n As Integer = 0 To 6
                    m.putI(xt(n))
                Next

                Dim permzTime As Integer = slotUser.get_qi("RelockTime").get_i(0)
                ' A negative relock time is stored as 65535.
                If permzTime < 0 Then permzTime = 65535

                m.putI(permzTime)

                ' Steps over the five lockout words, bytes 54-63, which ExportToJcLock reads but
                ' the merge keeps from the current record.
                m.SkipOver(10)

                Dim nameBit As String = slotUser.get_qi("NameText")("")

                ' Names are cut to 16 characters and padded with zero bytes.
                For k As Integer = 0 To 15
                    If k < nameBit.Length Then
                        m.putB(Asc(nameBit(k)))
                    Else
                        m.putB(0)
                    End If
                Next

                ' Statistics block: 4-byte LockoutTime, 4-byte LastAccess, 1-byte BadTries,
                ' remaining bytes zero; saveUserRec stores it on the &H12000 pages.
                Dim userStat As New datRW(slotUserRecDat)
                userStat.putL(slotUser.get_qi("Stat").get_qi("LockoutTime").get_i(0))
                userStat.putL(slotUser.get_qi("Stat").get_qi("LastAccess").get_i(0))
                userStat.putB(slotUser.get_qi("Stat").get_qi("BadTries").get_i(0))

                slotUser = Nothing

                newLock.saveUserRec(slotDat, slotUserRecDat, slot)
            Else
                ' An unused slot becomes 128 bytes of 255, so byte 8 reads 255 and both this merge
                ' and ExportToJcLock treat it as empty; no statistics block is written for it.
                For n As Integer = 1 To 128
                    m.putB(&HFF)
                Next

                newLock.saveUserRec(slotDat, Nothing, slot)
            End If
        Next


        ' Lock parameter page: fields are written in order over a copy of the current 256 bytes,
        ' so skipped positions keep their values.
        Dim tSys() As Byte = New datRO(newLock.pages(&H10001).datAsReadonly).getBA(256)
        Dim nowTf As Integer
        Dim tSS As New datRW(tSys)

        tSS.putB(2)

        ' The timezone is biased by 12 into the low 5 bits and DST goes in bit 7: zone -5 with DST
        ' gives 7 + 128 = 135, and ExportToJcLock recovers (135 And 127) - 12 = -5.
        nowTf = (lgLock.get_qi("Time").get_qi("Timezone").i + 12) And 31
        If lgLock.get_qi("Time").get_qi("UseDST").i = 1 Then nowTf = nowTf + 128
        tSS.putB(nowTf)
        tSS.putB(lgLock.get_qi("Time").get_qi("firstSpring").i)
        tSS.putB(lgLock.get_qi("Time").get_qi("lastFall").i)

        ' Nine 16-bit words, count, base time and penalty for keys, cards and PINs, in the order
        ' ExportToJcLock reads them.
        tSS.putI(lgLock.get_qi("badKeyPenalties").get_qi("Count").i)
        tSS.putI(lgLock.get_qi("badKeyPenalties").get_qi("BaseTime").i)
        tSS.putI(lgLock.get_qi("badKeyPenalties").get_qi("Penalty").i)
        tSS.putI(lgLock.get_qi("badCardPenalties").get_qi("Count").i)
        tSS.putI(lgLock.get_qi("badCardPenalties").get_qi("BaseTime").i)
        tSS.putI(lgLock.get_qi("badCardPenalties").get_qi("Penalty").i)
        tSS.putI(lgLock.get_qi("badPinPenalties").get_qi("Count").i)
        tSS.putI(lgLock.get_qi("badPinPenalties").get_qi("BaseTime").i)
        tSS.putI(lgLock.get_qi("badPinPenalties").get_qi("Penalty").i)
        tSS.putB(lgLock.get_qi("audVolume").get_i(1))
        tSS.putB(lgLock.get_qi("maxPinTries").get_i(255))

        ' Flag byte 24: bit 0 no PIN required, 1 drawer alarm, 2 set from the DbKeys BSC row, 3
        ' passage mode, 4 second latch mode, 5 CanOpen in use, 6 CanOpen required (which clears
        ' bit 4 unless multi-latch open mode 2 then sets both), 7 setup mode.
        nowTf = 0
        If lgLock.get_qi("noPinReq").get_i(0) > 0 Then nowTf = nowTf Or 1
        If lgLock.get_qi("drawerAlarm").get_i(0) > 0 Then nowTf = nowTf Or 2

        Using tmpDB As jsql = newJSQL(ConnectString2)
            ' Bit 2 comes from a database setting rather than lgLock: it is set when DbKeys holds
            ' BSC = 'True'.
            Using rdr4 As IDataReader = tmpDB.doReader("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'BSC' AND DbKeyValue = 'True'")
                If rdr4.Read Then
                    showErrMsg(String.Format("HEY!  NON-EMPTY RESULT", rdr4))
                    nowTf = nowTf Or 4
                Else
                    showErrMsg(String.Format("HEY!  EMPTY RESULT", rdr4))
                End If
            End Using

        End Using
        If lgLock.get_qi("PassageMode").get_i(0) > 0 Then nowTf = nowTf Or 8

        If lgLock.Contains("LatchFunc") AndAlso Not lgLock.get_qi("LatchFunc").Contains("MultiLatch") Then
            If lgLock.get_qi("LatchFunc").get_qi("Latch2Mode").get_i(0) >= 2 Then nowTf = nowTf Or 16
        End If
        If lgLock.get_qi("UseCanOpen").get_i(0) > 0 Then nowTf = nowTf Or 32
        If lgLock.get_qi("RequireCanOpen").get_i(0) > 0 Then nowTf = (nowTf Or 64) And (Not 16)
        If lgLock.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("OpenMode").get_i(0) = 2 Then nowTf = nowTf Or 64 Or 16
        If lgLock.get_qi("SetupMode").get_i(0) > 0 Then nowTf = nowTf Or 128
        If SpecialVersionLabeler.ForceSetupMode Then nowTf = nowTf Or 128


        tSS.putB(nowTf)
        nowTf = lgLock.get_qi("TiltSens").get_i(0)
        ' Tilt sensitivity 0-99 is scaled to 0-8: 50 gives CInt(4.04) = 4, and ExportToJcLock
        ' multiplies by 12.375 to get 49.5, which CInt rounds to 50.
        nowTf = CInt(nowTf / 99 * 8)
        If nowTf < 0 Then nowTf = 0
        If nowTf > 99 Then nowTf = 99
        tSS.putB(nowTf)
        ' The open time is capped at 65534 and a negative value becomes 65535, which
        ' ExportToJcLock reads back as -1.
        nowTf = lgLock.get_qi("lockOpenTime").i
        If nowTf > 65534 Then nowTf = 65534
        If nowTf < 0 Then nowTf = 65535

        tSS.putI(nowTf)
        ' one fewer byte in the export....
        tSS.SkipOver(1)

        ' Byte 28, the reader type, was stepped over just above; byte 29 packs Latch1 in the low
        ' nibble (default 1) and Latch2 in the high nibble.
        If lgLock.Contains("LatchFunc") Then
            nowTf = (lgLock.get_qi("LatchFunc").get_qi("Latch1").get_i(1) And 15) + 16 * (lgLock.get_qi("LatchFunc").get_qi("Latch2").get_i(0) And 15)
            tSS.putB(nowTf)
        Else
            tSS.SkipOver(1)
        End If


        tSS.putI(lgLock.get_qi("TiltAlarmTime").get_i(0))
        tSS.putI(lgLock.get_qi("DrawerAlarmTime").get_i(0))

        ' Byte 34 starts from its current value; only the fields lgLock supplies change it.
        nowTf = tSS.dat(tSS.ptr)
        If lgLock.Contains("DispOptions") Then
            ' Replaces only the low 5 bits with DateStyle: current &H85 and style 3 give &H85 Xor
            ' ((&H85 Xor 3) And 31) = &H83. AmPm sets bit 7 for 1, clears it for 0 and leaves it
            ' for any other value, including the default 2.
            nowTf = nowTf Xor ((nowTf Xor lgLock.get_qi("DispOptions").get_qi("DateStyle").get_i(nowTf And 31)) And 31)
            Dim xTmp As Integer = lgLock.get_qi("DispOptions").get_qi("AmPm").get_i(2)
            If xTmp = 1 Then
                nowTf = nowTf Or 128
            ElseIf xTmp = 0 Then
                nowTf = nowTf And (Not 128)
            End If
        End If
        If lgLock.Contains("TempList") Then
            ' Units 'F' sets bit 6 and 'C' clears it; the default 'Q' matches neither and keeps
            ' the bit.
            Dim xTmp As String = lgLock.get_qi("TempList").get_qi("Units")("Q")
            If xTmp = "F" Then
                nowTf = nowTf Or 64
            ElseIf xTmp = "C" Then
                nowTf = nowTf And (Not 64)
            End If
        End If
        tSS.putB(nowTf)
        If lgLock.Contains("DispOptions") Then
            tSS.putB(lgLock.get_qi("DispOptions").get_qi("Brightness").get_i(tSS.dat(tSS.ptr)))
            tSS.putB(lgLock.get_qi("DispOptions").get_qi("Contrast").get_i(tSS.dat(tSS.ptr)))
        Else
            tSS.SkipOver(2)
        End If

        ' Byte 37 starts from the stored byte or TempList.Enables, then bit 0 alarm, bit 1 chirp
        ' and bit 2 break-in are set or cleared only when their setting is 1 or 0.
        nowTf = tSS.dat(tSS.ptr)
        If lgLock.Contains("TempList") Then
            nowTf = lgLock.get_qi("TempList").get_qi("Enables").get_i(nowTf)
            Dim xTmp As Integer = lgLock.get_qi("TempList").get_qi("AlarmEnabled").get_i(2)
            If xTmp = 1 Then
                nowTf = nowTf Or 1
            ElseIf xTmp = 0 Then
                nowTf = nowTf And (Not 1)
            End If
            xTmp = lgLock.get_qi("TempList").get_qi("ChirpEnabled").get_i(2)
            If xTmp = 1 Then
                nowTf = nowTf Or 2
            ElseIf xTmp = 0 Then
                nowTf = nowTf And (Not 2)
            End If
        End If

        If lgLock.Contains("DoorAlarm") Then
            Dim xTmp As Integer = lgLock.get_qi("DoorAlarm").get_qi("BreakIn").get_i(2)
            If xTmp = 1 Then
                nowTf = nowTf Or 4
            ElseIf xTmp = 0 Then
                nowTf = nowTf And (Not 4)
            End If
        End If
        tSS.putB(nowTf)

        ' Bytes 38 and 39 hold the end offset of the extended fields, at least 64, which is where
        ' this layout ends, and that value Xor &HA5 as a check. ExportToJcLock reads from byte 40
        ' onward only up to this offset and only when the check matches.
        nowTf = tSS.dat(tSS.ptr)
        If nowTf < 64 Then nowTf = 64
        tSS.putB(nowTf)
        tSS.putB(nowTf Xor &HA5)

        If lgLock.Contains("TempList") Then
            ' Supervisor flags (bytes 40-41) are evaluated at level 9 and user flags (42-43) at
            ' level 1; ExportToJcLock hands them to makePermissions in the same order.
            tSS.putI(permissionsVal(lgLock.get_qi("TempList"), 65535, 9))
            tSS.putI(permissionsVal(lgLock.get_qi("TempList"), 3, 1))
            tSS.putB(lgLock.get_qi("TempList").get_qi("AlarmVolume").get_i(3))
            tSS.putB((lgLock.get_qi("TempList").get_qi("ChirpVolume").get_i(3) And 15) + 16 * (lgLock.get_qi("TempList").get_qi("ChirpEscalate").get_i(3) And 15))
            tSS.putI(lgLock.get_qi("TempList").get_qi("AlarmDelay").get_i(60))
            tSS.putI(lgLock.get_qi("TempList").get_qi("AlarmTime").get_i(180))
        Else
            tSS.putI(65527)
            tSS.putI(1)
            tSS.putB(3)
            tSS.putB(3)
            tSS.putI(60)
            tSS.putI(180)
        End If

        tSS.putB(lgLock.get_qi("Voltage").get_i(9))
        ' Byte 51 keeps the bits outside &H37 from the stored value; bit 0 power save, 1
        ' low-battery protection, 2 aux switch, 4 temperature lock, 5 set when NetworkLock is 0, 6
        ' for a user limit of 5000 or more.
        nowTf = tSS.dat(tSS.ptr) And (Not &H37)
        If lgLock.get_qi("PwrSave").get_i(0) > 0 Then nowTf = nowTf Or 1
        If lgLock.get_qi("LowBattProt").get_i(0) > 0 Then nowTf = nowTf Or 2
        If lgLock.get_qi("DoorAlarm").get_qi("AuxSwitch").get_i(0) > 0 Then nowTf = nowTf Or 4
        If lgLock.get_qi("TempLock").get_i(1) > 0 Then nowTf = nowTf Or 16
        If lgLock.get_qi("NetworkLock").get_i(1) = 0 Then nowTf = nowTf Or 32
        If lgLock.get_qi("UserLimit").get_i(1) >= 5000 Then nowTf = nowTf Or 64
        tSS.putB(nowTf)
        tSS.putI(lgLock.get_qi("DoorAlarm").get_qi("Ajar").get_i(0))
        tSS.putB(lgLock.get_qi("DoorAlarm").get_qi("DoorVolume").get_i(2))
        tSS.putB(lgLock.get_qi("DoorAlarm").get_qi("BreakinVolume").get_i(2))

        ' A time of day in minutes 0-1439 is stored as hour and minute bytes, so 615 becomes 10
        ' and 15; anything else is stored as 255, 0, which ExportToJcLock reads back as -1.
        nowTf = lgLock.get_qi("Galletec").get_qi("TimeSpecific").get_i(-1)
        If nowTf < 0 Or nowTf > 23 * 60 + 59 Then
            tSS.putB(255)
            tSS.putB(0)
        Else
            tSS.putB(nowTf \ 60)
            tSS.putB(nowTf Mod 60)
        End If

        nowTf = lgLock.get_qi("Galletec").get_qi("RelockWarn").get_i(0)
        If nowTf < 0 Then nowTf = 0
        If nowTf > 3600 Then nowTf = 3600

        tSS.putI(nowTf)
        ' Bytes 60-61 are written as 65535; ExportToJcLock reads them as
        ' FormerlyMaxUserTimeExtend.
        tSS.putI(65535)

        Dim narc0 As Integer = 0
        Dim narc1 As Integer = 0

        ' Bytes 62 and 63: bit 0 of each marks that NarcID settings are present, and
        ' ExportToJcLock decodes the other bits only when bit 0 of byte 62 is set.
        If lgLock.Contains("NarcID") Then
            narc0 = 1 : narc1 = 1
            If lgLock.get_qi("NarcID").get_qi("IncidentOn").get_i(0) > 0 Then narc0 = narc0 Or 2
            If lgLock.get_qi("NarcID").get_qi("BeepMissing").get_i(0) > 0 Then narc0 = narc0 Or 4
            If lgLock.get_qi("NarcID").get_qi("FlashMissing").get_i(0) > 0 Then narc0 = narc0 Or 8
            ' LockView's list of active fates decides; a lock image exported without it keeps its own.
            Dim fatesKey As String = If(lgLock.get_qi("NarcID").Contains("NarcFates"), "NarcFates", "Fates")
            If lgLock.get_qi("NarcID").Contains(fatesKey) Then
                If lgLock.get_qi("NarcID").get_qi(fatesKey).Contains("7870") Then narc1 = narc1 Or 2      ' expired
                If lgLock.get_qi("NarcID").get_qi(fatesKey).Contains("6c73") Then narc1 = narc1 Or 4      ' lost
                If lgLock.get_qi("NarcID").get_qi(fatesKey).Contains("6272") Then narc1 = narc1 Or 8      ' broken
                If lgLock.get_qi("NarcID").get_qi(fatesKey).Contains("7472") Then narc1 = narc1 Or 16     ' transferred
            End If
        End If
        tSS.putB(narc0)
        tSS.putB(narc1)
        ' Stored as a private copy of all 256 bytes, replacing any shared buffer.
        newLock.pages(&H10001).setDat(tSys, 0, 256)

        ' LAN page: version 1 at byte 0, byte 1 kept, retry count at byte 2, bytes 3-7 kept; the
        ' 32-bit value at 8 is read, moved later by OtherConnectionCount and written back.
        Dim tLan() As Byte = New datRO(newLock.pages(&H10003).datAsReadonly).getBA(256)
        Dim tLanRW As New datRW(tLan)
        tLanRW.putB(1) ' version
        tLanRW.SkipOver(1)
        tLanRW.putB(lgLock.get_qi("LanTimes").get_qi("RetryCount").get_i(3))
        tLanRW.SkipOver(1)
        tLanRW.SkipOver(4)
        nowTf = tLanRW.getSL
        tLanRW.SkipOver(-4)
        ' Negative values, and values within OtherConnectionCount of Integer.MaxValue, are written
        ' back unchanged so the sum cannot overflow.
        If nowTf >= 0 AndAlso nowTf < Integer.MaxValue - clsTcpConn.OtherConnectionCount Then
            nowTf = nowTf + clsTcpConn.OtherConnectionCount
        End If

        showMsg(String.Format("Updated {2} nextupdate={0} {1} (UTC) [{3} others]", nowTf, (#1/1/2000#).AddSeconds(nowTf).ToLongTimeString, lgLock.lockSN, clsTcpConn.OtherConnectionCount))


        ' Bytes 8-11 next retry, 12-15 FailureRepeat, 16-17 RetryRepeat, 18-19 CommTimeout times
        ' 16, 20-23 SuccessRepeat; ExportToJcLock reads the same offsets except CommTimeout.
        tLanRW.putL(nowTf)
        tLanRW.putL(lgLock.get_qi("LanTimes").get_qi("FailureRepeat").get_i(3600))
        tLanRW.putI(lgLock.get_qi("LanTimes").get_qi("RetryRepeat").get_i(300))
        tLanRW.putI(lgLock.get_qi("LanTimes").get_qi("CommTimeout").get_i(45) * 16)
        tLanRW.putL(lgLock.get_qi("LanTimes").get_qi("SuccessRepeat").get_i(43200))
        newLock.pages(&H10003).setDat(tLan, 0, 256)

        ' At most 12 twenty-byte arming entries fit (240 bytes); further entries are dropped and
        ' unused bytes stay zero.
        Dim armPlantDat(255) As Byte


        For n As Integer = 0 To armPlant.Count - 1
            If n >= 12 Then Exit For
            Array.Copy(armPlant(n), 0, armPlantDat, n * 20, 20)
        Next

        newLock.pages(&H10004).setDat(armPlantDat, 0, 256)

        ' Reverse lookup pages: 128 slots per page at two bytes each on page &H13000 + slot \ 128,
        ' unused entries 65535. Each page is stored when the loop moves on to the next group of
        ' 128, and the last one after the loop.
        Dim reverse() As Byte = New Byte(255) {}
        fillArray(reverse, 0, 256, 255)
        Dim ns As New datRW(reverse)

        Dim tReverseSlot As Integer = -1
        For slot As Integer = 0 To newLock.myLayout.numUsers - 1
            Dim Bslicer As Integer

            Bslicer = slot \ 128
            If Bslicer <> tReverseSlot Then
                If tReverseSlot >= 0 Then newLock.pages(tReverseSlot + &H13000).setDat(reverse)
                fillArray(reverse, 0, 256, 255)
                ns.Seek(0)
                tReverseSlot = Bslicer
            End If
            Dim slotData16 As datRO = newLock.getUserRecPtrReadOnly(slot)
            ' Byte 8 or 9 at 255 means an empty slot or no access level, stored as 65535.
            If slotData16(8) = 255 OrElse slotData16(9) = 255 Then
                ' user not defined
                ns.putI(65535)
            Else
                Dim tv As Integer
                ' The entry is the first credential word inverted, so &H1234 gives &HEDCB; if that
                ' yields 65535 (a zero word) the second word is used, and a final 65535 becomes
                ' 65534 so it cannot read as empty.
                tv = slotData16.getUI
                tv = tv Xor 65535
                If tv = 65535 Then
                    tv = slotData16.getUI
                    tv = tv Xor 65535
                End If
                If tv = 65535 Then tv = 65534
                ns.putI(tv)
            End If
        Next
        newLock.pages(tReverseSlot + &H13000).setDat(reverse)

        ' Multi-latch pages are changed only when they already exist.
        If lgLock.Contains("LatchFunc") AndAlso lgLock.get_qi("LatchFunc").Contains("MultiLatch") Then
            For n As Integer = 0 To 31
                Dim pg2 As memPage = newLock.pages(&H40100 + n)
                If Not pg2 Is Nothing Then
                    Dim dat2() As Byte = pg2.datAsReadonly

                    ' ReDim without Preserve gives a zeroed array of the page's length, so the
                    ' name is zero-padded and cut to that length. The default for latch index n is
                    ' 'Unit' with (n + 8) \ 8 and (n And 7) + 1, so index 9 gives 'Unit 2.2'.
                    ReDim dat2(dat2.Length - 1)
                    Dim usefulName As String = lgLock.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("L" & (n + 1).ToString).get_qi("Lname")("Unit " & ((n + 8) \ 8).ToString & "." & ((n And 7) + 1).ToString)
                    Dim kk As Integer
                    For kk = 0 To usefulName.Length - 1
                        If kk >= dat2.Length Then Exit For
                        dat2(kk) = byt(Asc(usefulName(kk)))
                    Next
                    pg2.setDat(dat2)
                End If
            Next

            Dim pg4 As memPage = newLock.pages(&H41100)
            If Not pg4 Is Nothing Then
                Dim dat4() As Byte = pg4.datAsReadonly
                ' ReDim Preserve copies the page so only bit 0 of each of the first 32 bytes
                ' changes, taken from the latch's Active value.
                ReDim Preserve dat4(dat4.Length - 1)
                For n As Integer = 0 To 31
                    If dat4.Length > n Then
                        If lgLock.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("L" & (n + 1).ToString).get_qi("Active").get_i(0) = 0 Then
                            dat4(n) = byt(dat4(n) And &HFE)

                        Else
                            dat4(n) = byt(dat4(n) Or 1)
                        End If

                    End If
                Next
                pg4.setDat(dat4)
            End If

            pg4 = newLock.pages(&H41101)
            If Not pg4 Is Nothing Then
                Dim dat4() As Byte = pg4.datAsReadonly
                ' A zeroed array of the same length: byte 0 takes OpenMode and every other byte
                ' becomes 0.
                ReDim dat4(dat4.Length - 1)
                If dat4.Length > 0 Then
                    dat4(0) = byt(lgLock.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("OpenMode").get_i(0))
                    showEvtMsg(String.Format("Setting open mode bytes to {0}", dat4(0)))
                End If
                pg4.setDat(dat4)
            End If

        End If

    End Sub

    Public Sub MergeWithJcLock(ByVal theLock As jcLock)
        mergeWithJclock(Me, theLock)
    End Sub

    ''' <summary>
    ''' Lists runs of present pages from &amp;H10000 to &amp;H12FFF, shown relative to &amp;H10000,
    ''' as a start and the first missing page after it; used in the missing user page messages.
    ''' </summary>
    Public Function GetPageRanges() As String
        Dim inrange As Boolean = False
        Dim sb As New Text.StringBuilder
        For n As Integer = &H10000 To &H12FFF
            If pages(n) IsNot Nothing Then
                If Not inrange Then
                    sb.AppendFormat(" {0:X6}.", n - &H10000) : inrange = True
                End If
            Else
                If inrange Then
                    sb.AppendFormat(".{0:X6} ", n - &H10000) : inrange = False
                End If
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Resets to an empty image with a blank status block. myLayout is not reset, but every page is
    ''' gone until setupMemFormat or loadFromDatabase adds pages again.
    ''' </summary>
    Public Sub Clear()
        myStatus.loadValues(NewArray(Of Byte)(128), True)
        pages = New sparseArray(Of memPage)
        lastBlockSeq = 0
        lastPageSeq = 0
        lastLogSeq = 0
    End Sub


    ''' <summary>
    ''' Adds every lsLockBin row for this serial and subID with Page &gt;= 0 as a page, keeping the
    ''' stored text undecoded until first use, then reads the sequence counters from page 3 and the
    ''' status block from page 2. Pages already held are not cleared first. Any exception is shown
    ''' and turns into False, keeping whatever was loaded before it.
    ''' </summary>
    Public Function loadFromDatabase(ByVal subID As Integer) As Boolean Implements iMemLock.loadFromDatabase
        Dim page As Integer
        Dim lockSNhex As String = hexArr(lockSN)
        Try
            frmWait.updateMsg("Import mem database")
            If lockSN Is Nothing OrElse lockSN.Length <> 8 Then Throw New jxErr("importDatabase(mem): LockSN not 8 bytes")

            Dim statusPage As memPage
            Dim dat() As Byte

            Using jc As jsql = newJSQL(ConnectString2)
                getPassword(lockSNhex)
                jc.startCommand("SELECT Page,changeCount,Data FROM lsLockBin WHERE LockSN=@@LockSN AND subID=@@subID AND Page>=0")
                jc.addParam("@@LockSN", lockSNhex)
                jc.addParam("@@subID", subID)
                Using rdr As IDataReader = jc.doReader
                    Do While rdr.Read
                        Dim pg As New memPage
                        page = CInt(rdr(0))
                        ' changeCount is stored signed; slToUl maps it back to the unsigned
                        ' seqCount that storeToDatabase writes with ulToSl.
                        pg.seqCount = slToUl(CInt(rdr(1)))
                        pg.datSt = CStr(rdr(2))
                        pages(page) = pg
                    Loop
                End Using

            End Using

            lastBlockSeq = 0
            lastLogSeq = 0
            lastPageSeq = 0
            statusPage = pages(3)
            dat = Nothing
            If statusPage IsNot Nothing Then
                dat = statusPage.datAsReadonly
            End If
            ' Page 3 needs at least 12 bytes: block, log and page sequence at offsets 0, 4 and 8;
            ' a missing or short page leaves all three at 0.
            If safeLen(dat) >= 12 Then
                lastBlockSeq = getUL(dat, 0)
                lastLogSeq = getUL(dat, 4)
                lastPageSeq = getUL(dat, 8)
            End If

            statusPage = pages(2)
            If statusPage IsNot Nothing Then
                dat = statusPage.datAsReadonly
                myStatus.loadValues(dat)
            Else
                ' With no page 2 the status block is loaded blank, with no error message.
                dat = New Byte(127) {}
                myStatus.loadValues(dat, True)
            End If


            Return True

        Catch ex As Exception
            showErrMsg("ImportDatabase error: " & ex.ToString)
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Writes a row whose Data is '=' plus st, the ASCII form stringToDat reads byte for byte, with
    ''' the fixed changeCount -1E37.
    ''' </summary>
    Public Shared Sub doPutString(ByVal jc As jsql, ByVal lockSNhex As String, ByVal subID As Integer, ByVal page As Integer, ByVal st As String)
        jc.startCommand("INSERT INTO lsLockBIN (LockSN,SubID,Page,changeCount,Data) VALUES (@@LockSN,@@SubID,@@Page,-1E37,@@Data)")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@SubID", subID)
        jc.addParam("@@Page", page)
        jc.addParam("@@Data", "=" & st)
        jc.doCmd()
    End Sub

    ''' <summary>
    ''' Writes a row whose Data is '%' plus base 64, the form doGetBytes decodes.
    ''' </summary>
    Public Shared Sub doPutBytes(ByVal jc As jsql, ByVal lockSNhex As String, ByVal subID As Integer, ByVal page As Integer, ByVal seq As Integer, ByVal dat() As Byte)
        jc.startCommand("INSERT INTO lsLockBIN (LockSN,SubID,Page,ChangeCount,Data) VALUES (@@LockSN,@@SubID,@@Page,@@Seq,@@Data)")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@SubID", subID)
        jc.addParam("@@Page", page)
        jc.addParam("@@Seq", seq)
        jc.addParam("@@Data", "%" & Convert.ToBase64String(dat))
        jc.doCmd()
    End Sub


    ''' <summary>
    ''' Decodes the stored passcode by first character and length: '#' plus 32 hex digits is the
    ''' 16-byte password in plain hex, 'y' plus 32 digits goes through stringToPassword, '$' plus 16
    ''' digits is 8 plain bytes, and 'z' plus 16 digits is decrypted with a fixed key. Anything
    ''' else, or no row, returns Nothing.
    ''' </summary>
    Public Shared Function getPassword(ByVal theSN As String) As Byte()
        Using queryDB As jsql = newJSQL(ConnectString2)
            Dim st As String
            queryDB.startCommand("SELECT Passcode FROM lsPasscodes WHERE lockSN=@@LockSN;")
            queryDB.addParam("@@LockSN", theSN)
            st = TryCast(queryDB.doObjScalar, String)
            If Not String.IsNullOrEmpty(st) Then
                If st(0) = "#"c AndAlso st.Length = 33 Then
                    Return hexToArr(st.Substring(1))
                ElseIf st(0) = "y"c AndAlso st.Length = 33 Then
                    Return stringToPassword(st)
                ElseIf st(0) = "$"c AndAlso st.Length = 17 Then
                    Return hexToArr(st.Substring(1))
                ElseIf st(0) = "z"c AndAlso st.Length = 17 Then
                    Dim r() As Byte = hexToArr(st.Substring(1))
                    skipjack_decrypt(r, 0, HexToArr("<SKIPJACK_KEY_HEX>"))
                    Return r
                End If
            End If
            Return Nothing
        End Using

    End Function
    ''' <summary>
    ''' Undoes passwordToString. The window offsets, 0 to 7 then 8 down to 0, read the same
    ''' backwards, so decrypting in that same order for three rounds reverses the encryption. Text
    ''' not starting with 'y' comes back as plain hex bytes.
    ''' </summary>
    Public Shared Function stringToPassword(ByVal st As String) As Byte()
        Dim baseBytes As Byte() = hexToArr("<SKIPJACK_KEY_HEX>")

        Dim r() As Byte = hexToArr(st.Substring(1))
        If st(0) = "y"c Then
            For lp As Integer = 1 To 3
                For n As Integer = 0 To 7
                    skipjack_decrypt(r, n, baseBytes)
                Next
                For n As Integer = 8 To 0 Step -1
                    skipjack_decrypt(r, n, baseBytes)
                Next
            Next
        End If
        Return r
    End Function
    ''' <summary>
    ''' Encrypts overlapping 8-byte windows of a 16-byte copy, offsets 0 to 7 then 8 down to 0,
    ''' three times, and returns 'y' plus 32 hex digits; the input needs at least 16 bytes.
    ''' </summary>
    Public Shared Function passwordToString(ByVal thePW() As Byte) As String
        Dim baseBytes As Byte() = hexToArr("<SKIPJACK_KEY_HEX>")
        Dim r(15) As Byte

        Array.Copy(thePW, r, 16)
        For lp As Integer = 1 To 3
            For n As Integer = 0 To 7
                skipjack_encrypt(r, n, baseBytes)
            Next
            For n As Integer = 8 To 0 Step -1
                skipjack_encrypt(r, n, baseBytes)
            Next
        Next

        Return "y" & hexArr(r, 0, 16)

    End Function

    Public Sub savePassword() Implements iMemLock.savePassword
        savePassword(lockSN, lockPW)
    End Sub
    ''' <summary>
    ''' Saves only 16-byte passwords, as plain '#' hex or the 'y' form depending on
    ''' plaintextPasswords. The row is deleted and re-inserted only when its text differs, so
    ''' repeated saves write nothing.
    ''' </summary>
    Public Shared Sub savePassword(ByVal theSN() As Byte, ByVal lockPW() As Byte)
        If lockPW Is Nothing OrElse lockPW.Length <> 16 Then : Return : End If

        Dim st As String
        If plaintextPasswords() Then
            st = "#" & hexArr(lockPW)
        Else
            st = passwordToString(lockPW)
        End If

        Using u As jsql = newJSQL(ConnectString2)
            u.startCommand("SELECT Passcode FROM lsPasscodes WHERE lockSN=@@LockSN;")
            u.addParam("@@LockSN", hexArr(theSN))
            Dim st2 As String = TryCast(u.doObjScalar(), String)
            If st2 <> st Then
                u.startCommand("DELETE FROM lsPasscodes WHERE lockSN=@@LockSN;")
                u.addParam("@@LockSN", hexArr(theSN))
                u.doCmd()
                u.startCommand("INSERT INTO lsPasscodes (LockSN,Passcode) VALUES (@@LockSN,@@Passcode);")
                u.addParam("@@LockSN", hexArr(theSN))
                u.addParam("@@Passcode", st)
                u.doCmd()
            End If
        End Using
    End Sub


    ' export ALL database data to the database.  Oh man, this one's tough.
    Public Sub storeToDatabase(ByVal subVer As Integer, ByVal refLock As iMemLock)
        ' Values are 1 for pages only in this image (insert), 2 for pages in both (compare) and 3
        ' for pages only in refLock (delete); page 3 sorts last.
        Dim pglist As New SortedDictionary(Of Integer, Integer)(New PageNumberComparer)

        ' refLock must be a clsNewFlash or Nothing; with Nothing, every row for this serial and
        ' subID is deleted and all pages inserted.
        Dim myLock As clsNewFlash = DirectCast(refLock, clsNewFlash)

        frmWait.updateMsg("Prep export mem database", 0, 0)
        If lockSN.Length <> 8 Then Throw New jxErr("exportDatabase: LockSN not 8 bytes")
        Dim lockSNhex As String = hexArr(lockSN)

        savePassword()

        ' Pages 3 and 2 are rebuilt from the counters and the status block before the page lists
        ' are built, so both are part of every write.
        Dim buildstatus(11) As Byte
        putL(buildstatus, 0, Me.lastBlockSeq)
        putL(buildstatus, 4, Me.lastLogSeq)
        putL(buildstatus, &H8, Me.lastPageSeq)

        pages(3) = New memPage
        pages(3).writeDatwithfill(buildstatus, 0, 12, 0, 12, 12)

        pages(2) = New memPage
        pages(2).setDat(myStatus.datAsReadOnly)
        ' 1. add all the pages from the current (new) lock to the update pagelist
        ' 2. add all pages from the database (old) which are in the reference list.
        '    mark as "update" if in both pagelists.
        ' 3. loop through all pages in database (old) list which are NOT in the new list.  Mark them for deletion.

        For Each kvp In pages
            pglist(kvp.Key) = 1
        Next
        If refLock IsNot Nothing Then
            For Each kvp As KeyValuePair(Of Integer, memPage) In myLock.pages
                If pglist.ContainsKey(kvp.Key) Then
                    pglist(kvp.Key) = 2
                Else
                    pglist(kvp.Key) = 3
                End If
            Next
        End If

        frmWait.updateMsg("Export mem database", 0, pglist.Count)
        Dim ctr As Integer = 0

        ' Every statement uses @@LockSN and @@subID, which count as the first two parameters. A
        ' batch is sent once more than 100 parameters build up, or after every statement when
        ' nowFunction is 'NOW', and both parameters are added again for the next batch.
        Using s As jsql = newJSQL(ConnectString2)
            s.startCommand("")
            s.addParam("@@LockSN", lockSNhex)
            s.addParam("@@subID", subVer)
            Dim nCreates As Integer = 0
            Dim nUpdates As Integer = 0
            Dim nDeletes As Integer = 0

            If refLock Is Nothing Then
                s.append("DELETE FROM lsLockBin WHERE LockSN=@@LockSN AND SubId = @@SubID;")
                ' When nowFunction is 'NOW' the delete runs on its own before the inserts.
                If nowFunction = "NOW" Then
                    s.doCmd()
                    s.startCommand("")
                    s.addParam("@@LockSN", lockSNhex)
                    s.addParam("@@subID", subVer)
                End If
            End If
            For Each kvp As KeyValuePair(Of Integer, Integer) In pglist
                frmWait.updateMsg(ctr, pglist.Count)
                If kvp.Value = 1 Then
                    Dim pg As memPage = pages(kvp.Key)
                    s.append("INSERT INTO lsLockBin (LockSN,SubId,Page,changeCount,Data) VALUES (")
                    s.append("@@LockSN,@@SubID")
                    s.append(s.insertParam(kvp.Key))
                    ' seqCount goes out signed through ulToSl, matching slToUl in
                    ' loadFromDatabase.
                    s.append(s.insertParam(ulToSl(pg.seqCount)))
                    s.append(s.insertParam(pg.datSt))
                    s.append(");")

                    nCreates += 1
                ElseIf kvp.Value = 2 Then
                    ' examine and make sure we need to update.  If changeCount has changed, then data has changed
                    ' PRACTICALLY, if we're UO'ing a new version of a block from the server, it won't have any fancy
                    ' delta data on the record.  So, we can update it with impunity.

                    Dim refPg As memPage = myLock.pages(kvp.Key)
                    Dim newpg As memPage = pages(kvp.Key)

                    ' Data and count are written when the contents differ, only the count when
                    ' just seqCount differs, and nothing when both match; count-only updates are
                    ' not added to nUpdates.
                    If Not refPg.pageEquals(newpg) Then
                        s.append("UPDATE lsLockBin SET Data=" & s.insertParamNoComma(newpg.datSt) & _
                                                        ",changeCount=" & s.insertParamNoComma(ulToSl(newpg.seqCount)))
                        s.append(" WHERE LockSN=@@LockSN AND SubId = @@subID AND Page=" & s.insertParamNoComma(kvp.Key) & ";")

                        nUpdates += 1
                    ElseIf refPg.seqCount <> newpg.seqCount Then
                        s.append("UPDATE lsLockBin SET changeCount=" & s.insertParamNoComma(ulToSl(newpg.seqCount)))
                        s.append(" WHERE LockSN=@@LockSN AND SubId = @@subID AND Page=" & s.insertParamNoComma(kvp.Key) & ";")
                    End If
                ElseIf kvp.Value = 3 Then
                    ' insertParam's text follows '@@LockSN,@@SubID' directly in the INSERT, so it
                    ' starts with a separator; Substring(1) drops it so the parameter stands
                    ' alone.
                    Dim qs As String = s.insertParam(kvp.Key)
                    s.append("DELETE FROM lsLockBin WHERE LockSN=@@LockSN AND SubId = @@SubID AND Page=" & qs.Substring(1) & ";")

                    nDeletes += 1
                End If
                If s.myParamCount > 100 OrElse (s.myParamCount > 2 AndAlso nowFunction = "NOW") Then
                    frmWait.updateMsg("Exporting " & nCreates.ToString & "/" & nUpdates.ToString & "/" & nDeletes.ToString & "...", ctr, pglist.Count)
                    s.doCmd()
                    frmWait.updateMsg("Exporting " & nCreates.ToString & "/" & nUpdates.ToString & "/" & nDeletes.ToString, ctr, pglist.Count)
                    s.startCommand("")
                    s.addParam("@@LockSN", lockSNhex)
                    s.addParam("@@subID", subVer)
                End If
                ctr += 1
            Next


            ' Sends the last batch only if something beyond the two shared parameters was added.
            If s.myParamCount > 2 Then s.doCmd()
        End Using

    End Sub


    ''' <summary>
    ''' Full export with no reference image: all rows for the subID are deleted and rewritten.
    ''' </summary>
    Public Sub storeToDatabase(ByVal subID As Integer) Implements iMemLock.storeToDatabase
        storeToDatabase(subID, Nothing)
    End Sub


    ''' <summary>
    ''' Returns the Data column as stored, prefix included, or Nothing when there is no string
    ''' value.
    ''' </summary>
    Shared Function doGetString(ByVal jc As jsql, ByVal lockSNhex As String, ByVal subID As Integer, ByVal page As Integer) As String

        jc.startCommand("SELECT (Data) FROM lsLockBin WHERE LockSN=@@LockSN AND subID=@@subID AND Page=@@page")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@subID", subID)
        jc.addParam("@@page", page)

        Return TryCast(jc.doObjScalar, String)
    End Function

    Public Function ExportToJcLock() As jcLock Implements iMemLock.ExportToJcLock
        Return ExportToJcLock(Me)
    End Function


    ' ========================================================================================================
    ' IMPORT/EXPORT ROUTINES
    ' ========================================================================================================


    '  this should take values from the database and store them in the current obect.

    Public Shared Function ExportToJcLock(ByVal memLock As clsNewFlash) As jcLock
        ' first load user information
        Dim jl As New jcLock
        ' Decodes the image into a new jcLock: every user slot, then pages &H10000 to &H10003,
        ' then the multi-latch pages when &H4FFFF exists. The byte positions mirror
        ' mergeWithJclock, so a change to either must be matched in the other. The lockPW entry is
        ' set to 'zz', not to the real password.
        Dim isMultiLatch As Integer
        frmWait.updateMsg("Mem->Logical")
        With memLock
            jl.lockSN = hexArr(.lockSN, 0, 8)
            jl.get_qi("lockPW").st = "zz"
            jl.get_qi("verInfo").get_qi("romVersion").st = memLock._firmwareVerString

            For n As Integer = 0 To .myLayout.numUsers - 1
                Dim pCred(8) As Byte
                Dim dp As datRO = memLock.getUserRecPtrReadOnly(n)

                Dim cred() As Byte = dp.getBA(8)
                Dim credStr As String = clsNewFlash.CredToString(cred, memLock.lockPW)
                ' Slot 0 is named DEFAULT whatever credential it holds.
                If n = 0 Then credStr = "DEFAULT"

                Dim ver As Integer = dp.getB
                ' Version byte 255 marks an empty slot, which adds no user.
                If ver <> 255 Then
                    Dim jlu As jCol = jl.get_qi("Users").get_qi(credStr).mk
                    Dim accessLevel As Integer = dp.getB
                    Dim baseFlags As Integer = dp.getB
                    pCred(8) = dp.getB
                    Dim accessFlags As Long = dp.getUL
                    dp.readBA(pCred, 0, 8)

                    Dim maxTimeLeft() As UShort = dp.getIA(7)
                    Dim curTimeLeft() As UShort = dp.getIA(7)

                    Dim permzLockout As Integer = dp.getUI
                    Dim loutStart As Integer = dp.getUI
                    Dim lastAccess As Integer = dp.getUI
                    Dim loutDuration As Integer = dp.getUI
                    Dim loutLevel As Integer = dp.getUI ' total number of openings if the user is squashing
                    Dim loutTimes As Integer = dp.getUI
                    Dim userNameText As String = dp.getNS_sanitized(16)

                    jlu.get_qi("Slot").i = n
                    jlu.get_qi("Version").i = ver
                    jlu.get_qi("AccessLevel").i = accessLevel
                    jlu.get_qi("Flags").i = baseFlags
                    ' Passage mode and red flag are bits 0 and 7 of the flags byte, which is also
                    ' kept whole as Flags.
                    jlu.get_qi("PassageMode").i = (baseFlags \ 1) And 1
                    jlu.get_qi("RedFlag").i = (baseFlags \ &H80) And 1
                    jlu.get_qi("RelockTime").i = permzLockout
                    jlu.get_qi("NameText").st = userNameText

                    For lp As Integer = 1 To 32
                        If (accessFlags And 1) > 0 Then
                            jlu.get_qi("CanOpen").get_qi("L" & lp.ToString).i = 1
                        End If
                        accessFlags = accessFlags \ 2
                    Next
                    ' PIN type 0 means no PIN; pinToString only decodes type 2 and returns Nothing
                    ' otherwise.
                    If pCred(8) <> 0 Then jlu.get_qi("Pin").st = clsNewFlash.pinToString(pCred, cred, memLock.lockPW)
                    For lp As Integer = 0 To 6
                        ' Turns stored minutes back into hhmm: 480 gives 480 + 8 * 40 = 800,
                        ' formatted with the second value 1700 as '08001700'. Values of 4799 and
                        ' above are left as they are.
                        If maxTimeLeft(lp) < 4799 Then maxTimeLeft(lp) += (maxTimeLeft(lp) \ 60) * 40
                        jlu.get_qi("TimeRest").get_qi("D" & lp.ToString).st = String.Format("{0:00000000}", maxTimeLeft(lp) * 10000 + curTimeLeft(lp))
                    Next

                    ' Same page and offset as saveUserRec: slot 37 reads 16 bytes at offset 80 of
                    ' page &H12002.
                    Dim userStatPg As Integer = &H12000 + (n * 16) \ 256
                    dp = New datRW(memLock.pages(userStatPg).datAsReadonly, (n * 16) Mod 256)

                    jlu.get_qi("Stat").get_qi("LockoutTime").i = dp.getSL()
                    jlu.get_qi("Stat").get_qi("LastAccess").i = dp.getSL()
                    jlu.get_qi("Stat").get_qi("BadTries").i = dp.getB

                    jlu = Nothing

                    If userNameText Is Nothing Then
                        ' we've found some weird cred, so make it go away.
                        showErrMsg(String.Format("Nixing invalid credential from slot {0}", n))
                        jl.get_qi("Users").get_qi(credStr).ZAP()
                    End If
                End If
                dp = Nothing
            Next
            Dim msPage() As Byte

            msPage = memLock.pages(&H10000).datAsReadonly
            If msPage Is Nothing Then Throw New jxErr("Can't find sysparam page!")

            jl.get_qi("verInfo").get_qi("sysParamVer").i = msPage(0)
            jl.get_qi("hardTempEnable").i = (msPage(1) And 1) \ 1
            jl.get_qi("hardNetEnable").i = (msPage(1) And 2) \ 2
            jl.get_qi("Stat").get_qi("changeSeed").i = getSL(msPage, 4)
            jl.get_qi("Stat").get_qi("totalAccess").i = getSL(msPage, 8)
            ' Masked to 31 bits so the unsigned time fits a non-negative Integer.
            jl.get_qi("Stat").get_qi("initTime").i = CInt(memLock.myStatus.initTime And &H7FFFFFFFUL)
            jl.get_qi("FeatureByte").i = msPage(1)


            msPage = memLock.pages(&H10001).datAsReadonly
            If msPage Is Nothing Then Throw New jxErr("Can't find lockparam page!")
            With New datRW(msPage, 0)
                jl.get_qi("verInfo").get_qi("lockParamVer").i = .getB
                Dim u As Integer = .getB
                ' Bits 0-6 minus 12 give the zone and bit 7 is DST, the reverse of the encoding in
                ' mergeWithJclock.
                jl.get_qi("Time").get_qi("TimeZone").i = (u And 127) - 12
                jl.get_qi("Time").get_qi("UseDST").i = (u And 128) >> 7
                jl.get_qi("Time").get_qi("FirstSpring").i = .getB
                jl.get_qi("Time").get_qi("LastFall").i = .getB
                jl.get_qi("badKeyPenalties").get_qi("Count").i = .getUI
                jl.get_qi("badKeyPenalties").get_qi("BaseTime").i = .getUI
                jl.get_qi("badKeyPenalties").get_qi("Penalty").i = .getUI
                jl.get_qi("badCardPenalties").get_qi("Count").i = .getUI()
                jl.get_qi("badCardPenalties").get_qi("BaseTime").i = .getUI()
                jl.get_qi("badCardPenalties").get_qi("Penalty").i = .getUI()
                jl.get_qi("badPinPenalties").get_qi("Count").i = .getUI()
                jl.get_qi("badPinPenalties").get_qi("BaseTime").i = .getUI()
                jl.get_qi("badPinPenalties").get_qi("Penalty").i = .getUI()
                jl.get_qi("AudVolume").i = .getB

                ' Volumes above 9 are logged and clamped to 9.
                If jl.get_qi("AudVolume").i > 9 Then
                    clsAppLogging.LogToFile(String.Format("Weird volume ({0}:{1})" & vbCrLf, hexArr(memLock.lockSN), jl.get_qi("AudVolume").i), clsAppLogging.SOURCE_APP.LockServ)
                    jl.get_qi("AudVolume").i = 9
                End If
                jl.get_qi("MaxPinTries").i = .getB
                u = .getB
                jl.get_qi("NoPinReq").i = u And 1
                jl.get_qi("DrawerAlarm").i = (u And 2) \ 2
                jl.get_qi("LockOnShake").i = (u And 4) \ 4
                jl.get_qi("PassageMode").i = (u And 8) \ 8
                ' Bit 4 of the flags byte gives Latch2Mode 1 or 2 and also marks multi-latch for
                ' OpenMode; RequireCanOpen raises Latch2Mode to 3, and a latch byte below 16 later
                ' sets it to 0.
                jl.get_qi("LatchFunc").get_qi("Latch2Mode").i = 1 + (u And 16) \ 16

                isMultiLatch = (u And 16) \ 16

                jl.get_qi("UseCanOpen").i = (u And 32) \ 32
                jl.get_qi("RequireCanOpen").i = (u And 64) \ 64
                If jl.get_qi("RequireCanOpen").i > 0 Then jl.get_qi("LatchFunc").get_qi("Latch2Mode").i = 3

                jl.get_qi("SetupModeReadback").i = (u And 128) \ 128
                u = .getB
                u = CInt(u * 12.375)
                jl.get_qi("TiltSens").i = u
                u = .getUI
                If u = 65535 Then u = -1
                jl.get_qi("LockOpenTime").i = u

                u = .getB
                ' CardAccessType is rebuilt with the keypad entry plus one entry for the reader
                ' type byte, so 4 adds PRX = 'Prox reader'.
                jl.get_qi("CardAccessType").ZAP()
                jl.get_qi("CardAccessType").get_qi("KBD").st = "Keypad"

                jl.get_qi("CardAccessType").get_qi(readerType(u)).st = readerDescription(u)
                u = .getB

                jl.get_qi("LatchFunc").get_qi("Latch1").i = u And 15
                jl.get_qi("LatchFunc").get_qi("Latch2").i = (u \ 16) And 15
                If u < 16 Then jl.get_qi("LatchFunc").get_qi("Latch2Mode").i = 0

                jl.get_qi("TiltAlarmTime").i = .getUI
                jl.get_qi("DrawerAlarmTime").i = .getUI
                u = .getB
                If (u And &H80) <> 0 Then jl.get_qi("DispOptions").get_qi("AmPm").i = 1 Else jl.get_qi("DispOptions").get_qi("AmPm").i = 0
                jl.get_qi("DispOptions").get_qi("DateStyle").i = u And &H1F
                If (u And &H40) <> 0 Then jl.get_qi("TempList").get_qi("Units").st = "F" Else jl.get_qi("TempList").get_qi("Units").st = "C"
                jl.get_qi("DispOptions").get_qi("Brightness").i = .getB
                jl.get_qi("DispOptions").get_qi("Contrast").i = .getB

                u = .getB
                If (u And 1) <> 0 Then jl.get_qi("TempList").get_qi("AlarmEnabled").i = 1 Else jl.get_qi("TempList").get_qi("AlarmEnabled").i = 0
                If (u And 2) <> 0 Then jl.get_qi("TempList").get_qi("ChirpEnabled").i = 1 Else jl.get_qi("TempList").get_qi("ChirpEnabled").i = 0
                jl.get_qi("DoorAlarm").get_qi("BreakIn").i = (u And 4) \ 4
                jl.get_qi("TempList").get_qi("Enables").i = u

                Dim refUEx As Integer
                refUEx = .getB
                u = .getB
                ' A check byte other than end Xor &HA5 cuts the end to the current position, 40,
                ' so no extended field is read. Each nested block reads only if its bytes fit
                ' before the end offset, so an image with a shorter end stops partway.
                If u <> (refUEx Xor &HA5) Then refUEx = .ptr

                If .ptr + 6 <= refUEx Then
                    Dim tv1, tv2 As Integer

                    tv1 = .getUI
                    tv2 = .getUI
                    makePermissions(jl.get_qi("TempList"), tv2, tv1)
                    u = .getB
                    jl.get_qi("TempList").get_qi("AlarmVolume").i = u
                    u = .getB
                    jl.get_qi("TempList").get_qi("ChirpVolume").i = (u And 15)
                    jl.get_qi("TempList").get_qi("ChirpEscalate").i = (u >> 4) And 15


                    If .ptr + 4 <= refUEx Then
                        jl.get_qi("TempList").get_qi("AlarmDelay").i = .getUI
                        jl.get_qi("TempList").get_qi("AlarmTime").i = .getUI

                        If .ptr + 2 <= refUEx Then
                            jl.get_qi("Voltage").i = .getB
                            u = .getB
                            jl.get_qi("PwrSave").i = u And 1
                            jl.get_qi("LowBattProt").i = (u And 2) \ 2
                            jl.get_qi("DoorAlarm").get_qi("AuxSwitch").i = (u And 4) \ 4
                            jl.get_qi("TempLock").i = (u And 16) \ 16
                            jl.get_qi("NetworkLock").i = ((Not u) And 32) \ 32

                            If (u And 64) > 0 Then jl.get_qi("UserLimit").i = 5000

                            If .ptr + 4 <= refUEx Then
                                jl.get_qi("DoorAlarm").get_qi("Ajar").i = .getUI
                                jl.get_qi("DoorAlarm").get_qi("DoorVolume").i = .getB
                                jl.get_qi("DoorAlarm").get_qi("BreakinVolume").i = .getB

                                Dim ha As Integer = .getB
                                Dim mi As Integer = .getB
                                ' Hour bytes above 24 mean no set time; mergeWithJclock writes 255
                                ' for that case.
                                If ha > 24 Then
                                    jl.get_qi("Galletec").get_qi("TimeSpecific").i = -1
                                Else
                                    jl.get_qi("Galletec").get_qi("TimeSpecific").i = ha * 60 + mi
                                End If
                                jl.get_qi("Galletec").get_qi("RelockWarn").i = .getUI
                                jl.get_qi("Stat").get_qi("FormerlyMaxUserTimeExtend").i = .getUI
                                Dim narcId0 As Integer = .getB
                                Dim narcId1 As Integer = .getB
                                If (narcId0 And 1) <> 0 Then
                                    jl.get_qi("NarcId").get_qi("IncidentOn").i = (narcId0 And 2) >> 1
                                    jl.get_qi("NarcId").get_qi("BeepMissing").i = (narcId0 And 4) >> 2
                                    jl.get_qi("NarcId").get_qi("FlashMissing").i = (narcId0 And 8) >> 3
                                    ' Consumed or Incident, never both, comes from bit 1 of byte
                                    ' 62; the other fates come from bits 1-4 of byte 63.
                                    If (narcId0 And 2) = 0 Then jl.get_qi("NarcId").get_qi("Fates").get_qi("636e").st = "Consumed"
                                    If (narcId0 And 2) <> 0 Then jl.get_qi("NarcId").get_qi("Fates").get_qi("696e").st = "Incident"

                                    If (narcId1 And 2) <> 0 Then jl.get_qi("NarcId").get_qi("Fates").get_qi("7870").st = "Expired"
                                    If (narcId1 And 4) <> 0 Then jl.get_qi("NarcId").get_qi("Fates").get_qi("6c73").st = "Lost"
                                    If (narcId1 And 8) <> 0 Then jl.get_qi("NarcId").get_qi("Fates").get_qi("6272").st = "Broken"
                                    If (narcId1 And &H10) <> 0 Then jl.get_qi("NarcId").get_qi("Fates").get_qi("7472").st = "Transferred"
                                End If
                            End If
                        End If
                    End If
                End If

            End With
            msPage = memLock.pages(&H10002).datAsReadonly
            If msPage Is Nothing Then Throw New jxErr("Can't find statparam page!")
            ' Status parameter page: byte 0 is passed over, then lockout times at 4 and 8 and
            ' temperature values from 12; the two log intervals are stored divided by 15.
            With New datRW(msPage)
                .getB()
                .Seek(4)
                jl.get_qi("Stat").get_qi("KeyLockoutTime").i = .getSL
                jl.get_qi("Stat").get_qi("CardLockoutTime").i = .getSL()
                jl.get_qi("TempList").get_qi("MinK").i = .getUI
                jl.get_qi("TempList").get_qi("MaxK").i = .getUI
                jl.get_qi("TempList").get_qi("LogFreqIn").i = .getUI * 15
                jl.get_qi("TempList").get_qi("LogFreqOut").i = .getUI * 15

            End With

            msPage = memLock.pages(&H10003).datAsReadonly
            If msPage Is Nothing Then Throw New jxErr("Can't find lanparam page!")

            ' Only version 1 is decoded; any other LAN page adds nothing.
            If msPage(0) = 1 Then
                jl.get_qi("LanTimes").get_qi("VerInfo").i = msPage(0)
                If msPage(0) < 128 Then
                    jl.get_qi("Stat").get_qi("LanRetriesLeft").i = msPage(1)
                    jl.get_qi("LanTimes").get_qi("RetryCount").i = msPage(2)
                    jl.get_qi("Stat").get_qi("LanNextBigTry").i = getSL(msPage, 4)
                    jl.get_qi("Stat").get_qi("LanNextRetry").i = getSL(msPage, 8)
                    jl.get_qi("LanTimes").get_qi("FailureRepeat").i = getSL(msPage, 12)
                    jl.get_qi("LanTimes").get_qi("RetryRepeat").i = getUI(msPage, 16)
                    jl.get_qi("LanTimes").get_qi("SuccessRepeat").i = getSL(msPage, 20)

                End If
            End If
        End With


        Dim mlm As memPage
        mlm = memLock.pages(&H4FFFF)
        ' Multi-latch data is read only when page &H4FFFF exists, and Latch2Mode is then removed.
        If Not mlm Is Nothing Then
            Dim mlmPage() As Byte = mlm.datAsReadonly
            For n As Integer = 0 To 31
                Dim pg As memPage = memLock.pages(&H40100 + n)
                If Not pg Is Nothing Then
                    Dim dat() As Byte = pg.datAsReadonly
                    Dim s As New datRW(dat, 0)
                    ' Latch names are read as zero-terminated text.
                    Dim st As String = s.getZS
                    jl.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("L" & (n + 1).ToString).get_qi("Lname").st = st
                End If
            Next

            Dim lpPage As memPage = memLock.pages(&H40200)
            If Not lpPage Is Nothing Then
                Dim lpDat() As Byte = lpPage.datAsReadonly
                For n As Integer = 0 To lpDat.Length - 1
                    Dim v As Integer = lpDat(n)
                    ' Types with bit 7 set are stored less &H80; other values read as 0.
                    If v >= &H80 Then
                        jl.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("L" & (n + 1).ToString).get_qi("LType").i = v - &H80
                    Else
                        jl.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("L" & (n + 1).ToString).get_qi("LType").i = 0
                    End If
                Next
            End If


            Dim lstPage As memPage = memLock.pages(&H41100)
            If Not lstPage Is Nothing Then
                Dim lstDat() As Byte = lstPage.datAsReadonly
                For n As Integer = 0 To lstDat.Length - 1
                    jl.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("L" & (n + 1).ToString).get_qi("Active").i = lstDat(n) And 1
                Next
            End If
            lstPage = memLock.pages(&H41101)
            If Not lstPage Is Nothing Then
                Dim lstDat() As Byte = lstPage.datAsReadonly
                If lstDat.Length >= 1 Then
                    ' OpenMode is bit 0 of the byte plus 2 when flags bit 4 marked multi-latch;
                    ' mergeWithJclock writing OpenMode 2 sets flag bits 4 and 6 and byte 0 to 2,
                    ' which reads back as 0 + 2 = 2.
                    jl.get_qi("LatchFunc").get_qi("MultiLatch").get_qi("OpenMode").i = (lstDat(0) And 1) + 2 * isMultiLatch
                    showEvtMsg(String.Format("Setting !OpenMode using {0} {1}", lstDat(0), isMultiLatch))
                End If
            End If

            jl.get_qi("LatchFunc").get_qi("Latch2Mode").ZAP()
        End If
        ' Marks the user list as needing cleaning and runs the check before returning.
        jl.get_qi("Users").needsCleaning = True
        jl.get_qi("Users").checkClean()

        frmWait.updateMsg(1, 1)


        Return jl
    End Function


    ''' <summary>
    ''' Expands two flag words into named entries, bit i going to PermissionNames(i): 1 when the
    ''' user word has the bit, otherwise 9 when the supervisor word has it, otherwise 0. The raw
    ''' words are kept too as userFlags and supFlags.
    ''' </summary>
    Private Shared Sub makePermissions(ByVal theList As jCol, ByVal userPermissions As Integer, ByVal supPermissions As Integer)
        Dim vm As Integer = 1

        theList.mk()
        For Each stPerm As String In PermissionNames
            If (userPermissions And vm) > 0 Then
                theList.get_qi(stPerm).i = 1
            ElseIf (supPermissions And vm) > 0 Then
                theList.get_qi(stPerm).i = 9
            Else
                theList.get_qi(stPerm).i = 0
            End If
            vm *= 2
        Next
        theList.get_qi("userFlags").i = userPermissions
        theList.get_qi("supFlags").i = supPermissions
    End Sub

    ''' <summary>
    ''' Bit order of the permission words: index i is bit i, so reordering the names changes the
    ''' meaning of stored words.
    ''' </summary>
    Private Shared PermissionNames() As String = _
        {"OpenInAlarm", "Mute", "SetLimits", "SetVol", "SetAlarmOnOff", "ResetMinMax", "SelectFC", "Choice7", "ExtendOpenTime", "SetUserOpenTime"}

    ''' <summary>
    ''' Rebuilds a flag word for one level from the named entries. It starts from the stored
    ''' supFlags (level above 1) or userFlags, falling back to Defaults, then for each entry present
    ''' sets the bit when 1 &lt;= value &lt;= userLevel and clears it otherwise. SetVol = 9 sets bit
    ''' 3 at level 9 but clears it at level 1, the reverse of makePermissions.
    ''' </summary>
    Private Shared Function permissionsVal(ByVal theList As jCol, ByVal Defaults As Integer, ByVal userLevel As Integer) As Integer
        If userLevel > 1 Then
            Defaults = theList.get_qi("supFlags").get_i(Defaults)
        Else
            Defaults = theList.get_qi("userFlags").get_i(Defaults)
        End If
        showMsg("Permissionsval: " & Defaults.ToString("X4") & "/" & userLevel.ToString & ":" & theList.vs(0))
        Dim mask As Integer = 1
        Dim r, t As Integer
        r = Defaults
        Dim sb As New dummyStringBuilder
        For Each stPerm As String In PermissionNames
            t = theList.get_qi(stPerm).get_i(-1)
            sb.append(stPerm & "=" & t.ToString & "; ")
            If t >= 0 Then
                If t > 0 AndAlso t <= userLevel Then
                    r = r Or mask
                Else
                    r = r And (Not mask)
                End If
            End If
            mask <<= 1
        Next
        showMsg("PermissionsvalResult: " & r.ToString("X4") & ": " & sb.ToString)
        Return r
    End Function


    ''' <summary>
    ''' Undoes encryptedCredential on the first 8 bytes: a mask made by encrypting eight &amp;HFF
    ''' bytes with the lock key at offsets 0, 3 and 6 is removed by Xor, then the three encryptions
    ''' are reversed in opposite order. Bytes past 8 of a longer input stay as they were, which
    ''' keeps a PIN's type byte.
    ''' </summary>
    Public Shared Function decryptedCredential(ByVal lockPW() As Byte, ByVal cred() As Byte) As Byte()
        Dim rawPage(7) As Byte
        Dim rpCred(7) As Byte

        For lp As Integer = 0 To 7
            rawPage(lp) = &HFF
        Next
        rpCred = CType(cred.Clone, Byte())

        skipjack_encrypt(rawPage, 0, lockPW, 0)
        skipjack_encrypt(rawPage, 0, lockPW, 3)
        skipjack_encrypt(rawPage, 0, lockPW, 6)
        For lp As Integer = 0 To 7
            rpCred(lp) = rpCred(lp) Xor rawPage(lp)
        Next
        skipjack_decrypt(rpCred, 0, lockPW, 6)
        skipjack_decrypt(rpCred, 0, lockPW, 3)
        skipjack_decrypt(rpCred, 0, lockPW, 0)

        Return rpCred
    End Function

    ''' <summary>
    ''' Encrypts the first 8 bytes with the lock key at offsets 0, 3 and 6 in turn, then applies the
    ''' same Xor mask as decryptedCredential. The result keeps the input's length, so a 9-byte PIN
    ''' keeps its type byte in clear.
    ''' </summary>
    Shared Function encryptedCredential(ByVal lockPW() As Byte, ByVal cred() As Byte) As Byte()
        Dim rawPage(7) As Byte
        Dim rpCred(7) As Byte

        For lp As Integer = 0 To 7
            rawPage(lp) = &HFF
        Next
        rpCred = CType(cred.Clone, Byte())

        skipjack_encrypt(rawPage, 0, lockPW, 0)
        skipjack_encrypt(rawPage, 0, lockPW, 3)
        skipjack_encrypt(rawPage, 0, lockPW, 6)
        skipjack_encrypt(rpCred, 0, lockPW, 0)
        skipjack_encrypt(rpCred, 0, lockPW, 3)
        skipjack_encrypt(rpCred, 0, lockPW, 6)

        For lp As Integer = 0 To 7
            rpCred(lp) = rpCred(lp) Xor rawPage(lp)
        Next
        Return rpCred
    End Function
    ''' <summary>
    ''' Removes the lock's encryption and re-encrypts with a fixed key, giving 'z' plus 16 hex
    ''' digits that are the same for one credential on any lock; mergeWithJclock relies on this to
    ''' match users by name.
    ''' </summary>
    Public Shared Function CredToString(ByVal cred() As Byte, ByVal lockPW() As Byte) As String
        Dim cBin() As Byte = Nothing

        cBin = decryptedCredential(lockPW, cred)
        skipjack_encrypt(cBin, 0, HexToArr("<SKIPJACK_KEY_HEX>"))
        Return "z" & hexArr(cBin, 0, 8)
    End Function

    ''' <summary>
    ''' Reverses CredToString for this lock. Only 'z' strings are converted; other text returns
    ''' Nothing, as does any length other than 17 or 19. unencryptedVersion, when given, receives
    ''' the plain 8 bytes.
    ''' </summary>
    Public Shared Function stringToCred(ByVal st As String, ByVal lockPW() As Byte, Optional ByVal unencryptedVersion() As Byte = Nothing) As Byte()
        Dim cBin() As Byte = Nothing

        If st Is Nothing OrElse (st.Length <> 17 And st.Length <> 19) Then Return Nothing

        If st(0) = "z"c Then
            cBin = HexToArr(st.Substring(1))
            skipjack_decrypt(cBin, 0, HexToArr("<SKIPJACK_KEY_HEX>"))
            If unencryptedVersion IsNot Nothing Then Array.Copy(cBin, unencryptedVersion, 8)
            cBin = encryptedCredential(lockPW, cBin)
        End If

        Return cBin
    End Function
    ''' <summary>
    ''' Decodes a stored PIN of type 2: the lock layer is removed, four decryptions keyed by the
    ''' user's credential and round bytes 3 down to 0 undo stringToPin, and the result is
    ''' re-encrypted with the fixed key as 'z' plus 16 hex digits. Any other type returns Nothing.
    ''' </summary>
    Public Shared Function pinToString(ByVal ipin() As Byte, ByVal cred() As Byte, ByVal lockPW() As Byte) As String
        ' 10-byte key: the 8 credential bytes, the round number at byte 8 and a zero at byte 9.
        Dim wCred(9) As Byte

        Dim pCredB() As Byte = CType(ipin.Clone, Byte())
        If pCredB(8) = 2 Then
            pCredB = decryptedCredential(lockPW, pCredB)
            Array.Copy(cred, wCred, 8)

            For n As Integer = 3 To 0 Step -1
                wCred(8) = byt(n)
                skipjack_decrypt(pCredB, 0, wCred, 0)
            Next
            pCredB(8) = 1
            skipjack_encrypt(pCredB, 0, HexToArr("<SKIPJACK_KEY_HEX>"), 0)

            Return "z" & hexArr(pCredB, 0, 8)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Inverse of pinToString: a 17-character 'z' string gains a ninth byte, is decrypted with the
    ''' fixed key, encrypted four times keyed by the credential and rounds 0 to 3, typed 2 and
    ''' encrypted for the lock. Any other input returns Nothing.
    ''' </summary>
    Public Shared Function stringToPin(ByVal st As String, ByVal cred() As Byte, ByVal lockPW() As Byte) As Byte()
        Dim wPin(9) As Byte
        Dim wPinB() As Byte = Nothing

        If st Is Nothing OrElse st.Length <> 17 Then Return Nothing

        If st(0) = "z"c Then
            wPinB = HexToArr(st.Substring(1) & "01")
            skipjack_decrypt(wPinB, 0, HexToArr("<SKIPJACK_KEY_HEX>"))
            Array.Copy(cred, wPin, 8)
            For n As Integer = 0 To 3
                wPin(8) = byt(n)
                skipjack_encrypt(wPinB, 0, wPin)
            Next
            wPinB(8) = 2
            wPinB = encryptedCredential(lockPW, wPinB)
        End If
        Return wPinB
    End Function


    ''' <summary>
    ''' Copies serial, password, layout counts and every page so changes to the clone do not reach
    ''' this image; the pages start shared and copy on first write. The status block instance stays
    ''' shared by both.
    ''' </summary>
    Function Clone() As clsNewFlash
        Dim r As clsNewFlash = DirectCast(Me.MemberwiseClone, clsNewFlash)
        If pages Is Nothing = False Then
            If lockSN IsNot Nothing Then ReDim Preserve r.lockSN(lockSN.Length - 1)
            If lockPW IsNot Nothing Then ReDim Preserve r.lockPW(lockPW.Length - 1)
            r.myLayout = r.myLayout.nestClone
            r.pages = New sparseArray(Of memPage)
            For Each kvp As KeyValuePair(Of Integer, memPage) In Me.pages
                r.pages(kvp.Key) = kvp.Value.Clone
            Next
        End If
        Return r
    End Function


    Function intfCLone() As iMemLock Implements iMemLock.Clone
        Return Me.Clone()
    End Function


    ReadOnly Property myStatus() As statParams
        Get
            Return _myStatus
        End Get
    End Property

    ''' <summary>
    ''' Parses the layout, then adds any missing page of each group, index 0 up to its count, all
    ''' starting on one zeroed 256-byte buffer. Existing pages, including those beyond the new
    ''' counts, are kept.
    ''' </summary>
    Public Sub setupMemFormat(ByVal structInfo() As Byte) Implements iMemLock.setupMemFormat
        Dim mbp As Byte()

        ReDim mbp(255)
        myLayout = New memLayout(structInfo, 0)

        For group As Integer = 0 To 14
            For n As Integer = 0 To myLayout.pageCounts(group) - 1
                Dim pid As Integer = mfPageId(group, n)
                If Not pages.containsKey(pid) Then
                    Dim pg As New memPage
                    pg.setDatShared(mbp)
                    pages.Add(pid, pg)
                End If
            Next
        Next
    End Sub

    ' simple page id formation including both group & page number.  NOT the same as legacy formation (maybe same as "status" formation?)
    Function mfPageId(ByVal group As Integer, ByVal index As Integer) As Integer
        ' For example, group 1 with index 3 gives &H11003.
        Return &H10000 + group * 4096 + index
    End Function

    ''' <summary>
    ''' Describes differences from refVersion over relevant pages only: pages missing here, pages
    ''' added here, and changed pages with both contents in hex.
    ''' </summary>
    Public Function diffLock(ByVal refVersion As iMemLock, ByVal ignoreLogs As Boolean) As String Implements iMemLock.diffLock
        Dim refLock As clsNewFlash = TryCast(refVersion, clsNewFlash)
        Dim result As New Text.StringBuilder

        If refLock Is Nothing Then
            Throw New jxErr("Can't compare with this lock type")
        End If
        For Each pgref As KeyValuePair(Of Integer, memPage) In refLock.pages
            If pageIsRelevant(pgref.Key) Then
                If Not pages.containsKey(pgref.Key) Then
                    result.AppendFormat("Missing: {0:X6}" & vbCrLf & vbCrLf, pgref.Key)
                End If
            End If
        Next
        For Each kvpLive As KeyValuePair(Of Integer, memPage) In pages
            Dim pgLive As memPage = kvpLive.Value
            Dim pgRef As memPage = Nothing
            If pageIsRelevant(kvpLive.Key) Then
                If Not refLock.pages.tryGetValue(kvpLive.Key, pgRef) Then
                    result.AppendFormat("Added: {0:X6}" & vbCrLf & vbCrLf, kvpLive.Key)
                ElseIf Not pgLive.pageEquals(pgRef) Then
                    result.AppendFormat("Changed: {0:X6}" & vbCrLf & _
                                        hexArr(pgLive.datAsReadonly) & vbCrLf & _
                                        hexArr(pgRef.datAsReadonly) & vbCrLf & vbCrLf, kvpLive.Key)
                End If
            End If
        Next
        Return result.ToString
    End Function

    ''' <summary>
    ''' Same comparison as diffLock but returns False at the first difference, showing the diff for
    ''' missing and changed pages; a refVersion of another type never matches.
    ''' </summary>
    Function matchesLock(ByVal refVersion As iMemLock, ByVal ignoreLogs As Boolean) As Boolean Implements iMemLock.matchesLock
        Dim refLock As clsNewFlash = TryCast(refVersion, clsNewFlash)

        If refLock Is Nothing Then
            Return False
        End If
        For Each pgref As KeyValuePair(Of Integer, memPage) In refLock.pages
            If pageIsRelevant(pgref.Key) Then
                If Not pages.containsKey(pgref.Key) Then
                    showErrMsg("Status: " & diffLock(refLock, False))
                    Return False
                End If
            End If
        Next
        For Each kvpLive As KeyValuePair(Of Integer, memPage) In pages
            Dim pgLive As memPage = kvpLive.Value
            Dim pgRef As memPage = Nothing
            If pageIsRelevant(kvpLive.Key) Then
                If Not refLock.pages.tryGetValue(kvpLive.Key, pgRef) Then
                    Dim t As String = diffLock(refLock, False)
                    Return False
                End If
                If Not pgLive.pageEquals(pgRef) Then
                    showErrMsg("Status: " & diffLock(refLock, False))
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Relevant pages run from &amp;H10000 to &amp;H1FFFF, plus pages from &amp;H40000 to
    ''' &amp;H4FFFF with bit &amp;H100 set, so &amp;H41100 counts and &amp;H40200 does not.
    ''' </summary>
    Private Function pageIsRelevant(ByVal n As Integer) As Boolean
        If n >= &H10000 AndAlso n < &H20000 Then Return True
        If n >= &H40000 AndAlso n < &H50000 AndAlso (n And &H100) > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Each instance registers itself with the live watcher when created.
    ''' </summary>
    Sub New()
        liveWatchers.theLiveWatcher.AddThing("clsNewFlash", Me)
    End Sub

End Class
