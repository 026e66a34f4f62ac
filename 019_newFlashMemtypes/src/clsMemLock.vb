' Holds an in-memory image of a lock's paged memory and moves it between raw byte dumps, rows of a
' database table and diagnostic windows. setupMemFormat turns a numeric layout array into page
' sizes and zone bounds, and it must run before the pages array is sized, either by the
' constructor or later by importBytes. Each page keeps its data bytes, and its metadata is packed
' right after them by importPageBytes and exportPageBytes. exportDatabaseFast writes only changed
' pages to lsLockBin, where negative page numbers hold the ROM version, the layout parameters and
' the lock write count, and importDatabase rebuilds an object from those rows. Passwords live in
' lsPasscodes as hex or enciphered text, and the finder methods scan single zones by blockType.
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Represents the contents and properties of a linear-mapped mem lock.
''' </summary>
Class clsMemLock
    Implements ICloneable

    Public lastCommType As String
    ''' <summary>
    ''' Serial bytes; exportDatabaseFast requires exactly 8 of them, and their hex form (16 digits)
    ''' is the LockSN key in both tables.
    ''' </summary>
    Public lockSN() As Byte
    ''' <summary>
    ''' Password bytes; savePassword stores them only when there are exactly 16.
    ''' </summary>
    Public lockPW() As Byte
    ''' <summary>
    ''' One page. In the byte image, dat is followed by blockType at offset dataSize, iparam at +4,
    ''' mainblockRef at +6, writeCount at +8 and param1 at +12. For example, with dataSize 512
    ''' blockType sits at byte 512 and writeCount at bytes 520 to 523. Bytes +1 to +3 are neither
    ''' read nor written.
    ''' </summary>
    Structure memPage
        Public dat() As Byte
        Public blockType As Byte
        Public param1 As Byte
        Public iparam As UInt16
        Public writeCount As UInt32
        Public mainblockRef As UInt16
    End Structure
    ''' <summary>
    ''' Gives the format id and array length for error messages, e.g. "1/16". It reads the stored
    ''' copy, which setupMemFormat assigns before it checks the length.
    ''' </summary>
    ReadOnly Property structInfoText As String
        Get
            Return structInfo(0).ToString & "/" & structInfo.Length
        End Get
    End Property
    ''' <summary>
    ''' Allocated as numPages entries; a blockType of plPageERR marks a page with no known contents.
    ''' </summary>
    Public pages() As memPage
    ''' <summary>
    ''' Lock-level write counter, passed in and out by importBytes/exportBytes and saved as database
    ''' page -3.
    ''' </summary>
    Public writeCount As UInt32
    ''' <summary>
    ''' Saved in the first 4 bytes of the database parameter row (page -2), so changing it forces a
    ''' full rewrite on the next export.
    ''' </summary>
    Public changeSeed As Integer

    Public numPages As Integer
    Public dataSize As Integer
    Public pageSize As Integer
    ''' <summary>
    ''' For every zone, End is Start plus Count and is exclusive: start 10 with count 4 covers pages
    ''' 10 to 13.
    ''' </summary>
    Public sysZoneStart, sysZoneCount, sysZoneEnd As Integer
    Public pZoneStart, pZoneCount, pzoneEnd As Integer
    Public uZoneStart, uZoneCount, uzoneEnd As Integer
    Public lZoneStart, lZoneCount, lzoneEnd As Integer
    ''' <summary>
    ''' cZoneInterval is the last layout entry in both formats; nothing else in this class reads it.
    ''' </summary>
    Public cZoneStart, cZoneCount, cZoneEnd, cZoneInterval As Integer
    Public ffMax, numUsers As Integer
    Public ffHCStart, ffHCCount, ffUTStart, ffUTCount, ffUlStart, ffUlCount As Integer
    ''' <summary>
    ''' Keeps the array as the caller passed it, before setupMemFormat pads format 1 to 21 entries.
    ''' The database parameter row is built from this unpadded copy.
    ''' </summary>
    Public structInfo() As UInt16
    Public romVersion As String
    ''' <summary>
    ''' Reads the entries in a fixed order that depends on the format id in entry 0, then derives
    ''' the exclusive zone ends. Any unknown id, a length under 16, or a final length other than the
    ''' one the format expects throws jxErr.
    ''' </summary>
    Public Sub setupMemFormat(structInfo() As UInt16) ' Init struct from array
        Dim si As UShort

        If structInfo Is Nothing OrElse structInfo.Length < 16 Then
            Throw New jxErr("Struct format unspecified.")
        End If
        If structInfo(0) = 1 Then
            ' The clone is taken before padding. Later writes go to the local parameter, so the
            ' stored copy keeps its original length.
            Me.structInfo = structInfo.Clone
            ' A 16-entry format 1 array becomes 18 entries, with indexes 15 to 17 set to 4, 8 and
            ' 32.
            If structInfo.Length = 16 Then
                ReDim Preserve structInfo(17)
                structInfo(15) = 4
                structInfo(16) = 8
                structInfo(17) = 32
            End If
            ' An 18-entry array, whether supplied or padded just above, is extended to 21 with
            ' fixed values for the last three entries, which are cZoneStart, cZoneCount and
            ' cZoneInterval.
            If structInfo.Length = 18 Then
                ReDim Preserve structInfo(20)
                structInfo(18) = &HF00
                structInfo(19) = &H100
                structInfo(20) = &H80
            End If
            If structInfo.Length <> 21 Then
                Throw New jxErr("Struct format length unknown (format=" & structInfoText & ")")
            End If

            si = 1
            numPages = structInfo(si) : si += 1
            dataSize = structInfo(si) : si += 1
            pageSize = structInfo(si) : si += 1

            sysZoneStart = structInfo(si) : si += 1
            sysZoneCount = structInfo(si) : si += 1
            sysZoneEnd = sysZoneStart + sysZoneCount
            pZoneStart = structInfo(si) : si += 1
            pZoneCount = structInfo(si) : si += 1
            pzoneEnd = pZoneStart + pZoneCount
            uZoneStart = structInfo(si) : si += 1
            uZoneCount = structInfo(si) : si += 1
            uzoneEnd = uZoneStart + uZoneCount
            lZoneStart = structInfo(si) : si += 1
            lZoneCount = structInfo(si) : si += 1
            lzoneEnd = lZoneStart + lZoneCount

            ffMax = structInfo(si) : si += 1
            numUsers = structInfo(si) : si += 1

            ffHCStart = structInfo(si) : si += 1
            ffHCCount = structInfo(si) : si += 1
            ffUTStart = structInfo(si) : si += 1
            ffUTCount = structInfo(si) : si += 1
            ' Format 1 carries no ffUl fields, so they are zeroed.
            ffUlStart = 0
            ffUlCount = 0

            cZoneStart = structInfo(si) : si += 1
            cZoneCount = structInfo(si) : si += 1
            cZoneEnd = cZoneStart + cZoneCount
            cZoneInterval = structInfo(si) : si += 1
        ElseIf structInfo(0) = 3 Then
            Me.structInfo = structInfo.Clone
            If structInfo.Length <> 23 Then
                Throw New jxErr("Struct format length unknown (format=" & structInfoText & ")")
            End If
            si = 1
            numPages = structInfo(si) : si += 1
            dataSize = structInfo(si) : si += 1
            pageSize = structInfo(si) : si += 1

            sysZoneStart = structInfo(si) : si += 1
            sysZoneCount = structInfo(si) : si += 1
            sysZoneEnd = sysZoneStart + sysZoneCount
            pZoneStart = structInfo(si) : si += 1
            pZoneCount = structInfo(si) : si += 1
            pzoneEnd = pZoneStart + pZoneCount
            uZoneStart = structInfo(si) : si += 1
            uZoneCount = structInfo(si) : si += 1
            uzoneEnd = uZoneStart + uZoneCount
            lZoneStart = structInfo(si) : si += 1
            lZoneCount = structInfo(si) : si += 1
            lzoneEnd = lZoneStart + lZoneCount

            ffMax = structInfo(si) : si += 1
            numUsers = structInfo(si) : si += 1

            cZoneStart = structInfo(si) : si += 1
            cZoneCount = structInfo(si) : si += 1
            cZoneEnd = cZoneStart + cZoneCount

            ffHCStart = structInfo(si) : si += 1
            ffHCCount = structInfo(si) : si += 1
            ffUTStart = structInfo(si) : si += 1
            ffUTCount = structInfo(si) : si += 1
            ffUlStart = structInfo(si) : si += 1
            ffUlCount = structInfo(si) : si += 1

            cZoneInterval = structInfo(si) : si += 1

        Else
            Throw New jxErr("Unfamiliar lock mem format (" & structInfo(0).ToString & ")")
        End If
    End Sub


    ''' <summary>
    ''' The layout must parse first because it supplies numPages and dataSize. Every page starts as
    ''' an empty buffer marked plPageERR until data is imported.
    ''' </summary>
    Public Sub New(structinfo() As UInt16, lockSN() As Byte, lockPW() As Byte)
        Me.lockSN = lockSN.Clone
        Me.lockPW = lockPW.Clone
        setupMemFormat(structinfo)
        ReDim pages(numPages - 1)
        For ipage = 0 To numPages - 1
            ReDim pages(ipage).dat(dataSize - 1)
            pages(ipage).blockType = plPageERR
        Next

    End Sub

    ''' <summary>
    ''' Unpacks the page that starts at offset in dat into pages(pageNum): dataSize data bytes, then
    ''' the metadata at the offsets listed on memPage. A Nothing source leaves a zeroed buffer
    ''' marked plPageERR.
    ''' </summary>
    Public Sub importPageBytes(dat() As Byte, offset As Integer, pageNum As Integer)

        ReDim pages(pageNum).dat(dataSize - 1)
        If dat Is Nothing Then
            pages(pageNum).blockType = plPageERR
            Return
        End If
        With pages(pageNum)
            If .dat Is Nothing OrElse .dat.Length <> dataSize Then
                ReDim .dat(dataSize - 1)
            End If
            Dim i As Integer = offset
            Array.Copy(dat, i, pages(pageNum).dat, 0, dataSize)
            i += dataSize
            .blockType = dat(i)
            .iparam = getUI(dat, i + 4)
            .mainblockRef = getUI(dat, i + 6)
            .writeCount = getUL(dat, i + 8)
            .param1 = dat(i + 12)
        End With

    End Sub

    ''' <summary>
    ''' The dump must be exactly numPages * pageSize bytes. For example, 4 pages of 528 bytes need
    ''' 2112 bytes, and page n begins at n * pageSize.
    ''' </summary>
    Public Sub importBytes(mem() As Byte, writecount As UInt32)
        If mem Is Nothing OrElse mem.Length <> numPages * pageSize Then Throw New jxErr("Import: Wrong size memory.")
        Me.writeCount = (writecount)
        ' Replaces the pages array, so every page is rebuilt from the dump and no old metadata
        ' remains.
        ReDim pages(numPages - 1)
        For ipage = 0 To numPages - 1
            importPageBytes(mem, (ipage * pageSize), ipage)
        Next
    End Sub
    ''' <summary>
    ''' The reverse of importPageBytes. It fills dataSize bytes plus the metadata offsets at destOfs
    ''' and leaves the other bytes of the page slot unchanged.
    ''' </summary>
    Public Sub exportPageBytes(destMem() As Byte, destOfs As Integer, pagenum As Integer)
        With pages(pagenum)
            Array.Copy(.dat, 0, destMem, destOfs, dataSize)
            Dim i As Integer = destOfs + dataSize
            destMem(i) = .blockType
            putUI(destMem, i + 4, .iparam)
            putUI(destMem, i + 6, .mainblockRef)
            putL(destMem, i + 8, .writeCount)
            destMem(i + 12) = .param1
        End With
    End Sub
    ''' <summary>
    ''' Returns a fresh image of numPages * pageSize bytes and hands the lock write count back
    ''' through the ByRef argument.
    ''' </summary>
    Public Function exportBytes(ByRef writeCount As UInt32) As Byte()
        Dim mem(0 To pageSize * numPages - 1) As Byte
        writeCount = (Me.writeCount)
        For ipage = 0 To numPages - 1
            exportPageBytes(mem, ipage * pageSize, ipage)
        Next
        Return mem
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the field references, so the pages array and every page's dat buffer
    ''' are copied again by hand. This lets edits to the clone's pages leave the original alone.
    ''' lockSN, lockPW and structInfo stay shared.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Dim L As clsMemLock = MemberwiseClone()
        If Me.pages IsNot Nothing Then
            L.pages = CType(pages.Clone, memPage())
            For i = 0 To L.pages.Length - 1
                L.pages(i).dat = CType(L.pages(i).dat.Clone, Byte())
            Next
        End If
        Return L

    End Function

    Public Shared Sub doPutString(jc As jsql, lockSNhex As String, subID As Integer, page As Integer, st As String)

        ' Inserts one text row with changeCount -1E37, a value no real page write count takes.
        ' exportDatabaseFast uses this for the metadata rows at pages -1 to -3.
        jc.startCommand("INSERT INTO lsLockBIN (LockSN,SubID,Page,changeCount,Data) VALUES (@@LockSN,@@SubID,@@Page,-1E37,@@Data)")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@SubID", subID)
        jc.addParam("@@Page", page)
        jc.addParam("@@Data", st)
        jc.doCmd()
    End Sub
    Public Shared Sub doPutBytes(jc As jsql, lockSNhex As String, subID As Integer, page As Integer, dat() As Byte)

        ' Stores raw bytes as plain base64 with no changeCount column.
        jc.startCommand("INSERT INTO lsLockBIN (LockSN,SubID,Page,Data) VALUES (@@LockSN,@@SubID,@@Page,@@Data)")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@SubID", subID)
        jc.addParam("@@Page", page)
        jc.addParam("@@Data", Convert.ToBase64String(dat))
        jc.doCmd()
    End Sub
    ''' <summary>
    ''' Copies the first 16 bytes and runs skipjack_encrypt at offsets 0 to 7, then 8 down to 0,
    ''' three times over. The result is "y" plus 32 hex digits, the form that getPassword and
    ''' stringToPassword recognise.
    ''' </summary>
    Public Shared Function passwordToString(thePW() As Byte) As String
        Const skk = "00000000000000000000" 'set to the deployment key (20 hex digits)
        Dim pw1(0 To 15) As Byte
        Dim theKey() As Byte = HexToArr(skk)
        Array.Copy(thePW, pw1, 16)

        Dim j, json As Integer
        For json = 1 To 3
            For j = 0 To 7 : skipjack_encrypt(pw1, j, theKey, 0) : Next
            For j = 8 To 0 Step -1 : skipjack_encrypt(pw1, j, theKey, 0) : Next
        Next

        Return "y" & hexArr(pw1, 0, 16)
    End Function
    Public Shared Function stringToPassword(st As String) As Byte()
        Const skk = "00000000000000000000" 'set to the deployment key (20 hex digits)
        Dim thePW() As Byte
        Dim theKey() As Byte = HexToArr(skk)
        ' The first character is always dropped. Only a "y" prefix leads to decryption; any other
        ' prefix returns the hex bytes as they are.
        thePW = HexToArr(st.Substring(1))
        If st(0) = "y" Then
            Dim j, json As Integer
            For json = 1 To 3
                For j = 0 To 7 : skipjack_decrypt(thePW, j, theKey, 0) : Next
                For j = 8 To 0 Step -1 : skipjack_decrypt(thePW, j, theKey, 0) : Next
            Next
        End If
        Return thePW
    End Function


    ''' <summary>
    ''' Chooses the decoding from the prefix and length together: "#" or "y" with 33 characters
    ''' gives 16 bytes, "$" or "z" with 17 characters gives 8 bytes. A missing row or any other
    ''' shape shows a message and returns Nothing.
    ''' </summary>
    Public Shared Function getPassword(theSN As String) As Byte()
        Using jc As jsql = newJSQL(ConnectString2)
            jc.startCommand("SELECT Passcode FROM lsPasscodes WHERE lockSN=@@LockSN;")
            jc.addParam("@@LockSN", theSN)
            Dim pc As String = TryCast(jc.doObjScalar(), String)
            If Not String.IsNullOrEmpty(pc) Then
                If pc(0) = "#"c AndAlso pc.Length = 33 Then
                    Return HexToArr(pc.Substring(1))
                ElseIf pc(0) = "y"c AndAlso pc.Length = 33 Then
                    Return stringToPassword(pc)
                ElseIf pc(0) = "$"c AndAlso pc.Length = 17 Then
                    Return HexToArr(pc.Substring(1))
                ElseIf pc(0) = "z"c AndAlso pc.Length = 17 Then
                    Dim thePW() As Byte
                    thePW = HexToArr(pc.Substring(1))
                    ' Only the "z" form is deciphered with a single skipjack_decrypt call at
                    ' offset 0.
                    skipjack_decrypt(thePW, 0, HexToArr("00000000000000000000"), 0) 'is key.
                    Return thePW
                End If
            End If
            showMsg("getPassword: None in database")
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Silently skips passwords that are not exactly 16 bytes. plaintextPasswords() chooses between
    ''' the "#"-hex form and the enciphered "y" form.
    ''' </summary>
    Public Shared Sub savePassword(lockSNString As String, lockPw As Byte())
        showMsg("Call to savePassword")
        If lockPw Is Nothing OrElse lockPw.Length <> 16 Then Return

        Dim pwString As String
        If plaintextPasswords() Then
            pwString = "#" & hexArr(lockPw)
        Else
            pwString = passwordToString(lockPw)
        End If

        Using jc As jsql = newJSQL(ConnectString2)
            jc.startCommand("SELECT Passcode FROM lsPasscodes WHERE lockSN=@@LockSN;")
            jc.addParam("@@LockSN", lockSNString)
            Dim pc As String = TryCast(jc.doObjScalar(), String)

            ' Rewrites only when the stored text differs. The old row is deleted before the
            ' insert, so each lock keeps one passcode row.
            If pc Is Nothing OrElse pc <> pwString Then
                jc.startCommand("DELETE FROM lsPasscodes WHERE lockSN=@@LockSN;")
                jc.addParam("@@LockSN", lockSNString)
                jc.doCmd()
                jc.startCommand("INSERT INTO lsPasscodes (LockSN,Passcode) VALUES (@@LockSN,@@Passcode);")
                jc.addParam("@@LockSN", lockSNString)
                jc.addParam("@@Passcode", pwString)
                jc.doCmd()
            End If
        End Using
    End Sub

    Public Sub savePassword()
        savePassword(hexArr(lockSN), lockPW)
    End Sub

    ''' <summary>
    ''' Writes the lock to lsLockBin incrementally. It compares each page's write count with the
    ''' changeCount already stored and only deletes and inserts pages that differ, then rewrites the
    ''' three metadata rows at pages -1, -2 and -3. The password is saved first.
    ''' </summary>
    Public Sub exportDatabaseFast(subID As Integer)
        Dim writeCountArray() As Double 'single for each page.
        ReDim writeCountArray(numPages - 1)
        savePassword()
        frmWait.updateMsg("Export mem database", 0, numPages)

        If lockSN.Length <> 8 Then
            Throw New jxErr("exportDatabase: LockSN not 8 bytes")
        End If
        Dim lockSNstring As String = hexArr(lockSN)

        Using cn As jsql = newJSQL(ConnectString2)
            ' The parameter row is 4 bytes of changeSeed followed by 2 bytes per layout entry. For
            ' example, 21 entries give 46 bytes, written as 92 hex digits.
            Dim param1(0 To structInfo.Length * 2 - 1 + 4) As Byte
            putL(param1, 0, changeSeed)
            Buffer.BlockCopy(structInfo, 0, param1, 4, structInfo.Length * 2)
            Dim param1str = hexArr(param1)

            For i = 0 To numPages - 1
                ' -1E38 stands for "no stored row"; empty local pages use the same value below, so
                ' an empty page with no row needs no work.
                writeCountArray(i) = -1.0E+38
            Next
            Dim p1Str As String = (doGetString(cn, lockSNstring, subID, -2)) 'param1 page
            ' If the seed or layout changed, every row for this lock and subID is removed. All
            ' pages then keep the -1E38 value, so only inserts follow.
            If p1Str <> param1str Then
                cn.startCommand("DELETE FROM lsLockBin WHERE LockSN=@@LockSN AND SubID=@@SubID;")
                cn.addParam("@@LockSN", lockSNstring)
                cn.addParam("@@SubID", subID)
                cn.doCmd()

            Else

                ' Removes the metadata rows and out-of-range pages. Until the final doPutString
                ' calls run, no page -2 row exists, so an export that stops partway forces a full
                ' rewrite next time.
                cn.startCommand("DELETE FROM lsLockBin WHERE LockSN=@@LockSN AND SubID=@@SubID AND (Page < 0 OR Page >= @@NumPages);")
                cn.addParam("@@LockSN", lockSNstring)
                cn.addParam("@@SubID", subID)
                cn.addParam("@@NumPages", numPages)
                cn.doCmd()

                cn.startCommand("SELECT Page,ChangeCount FROM lsLockBin WHERE LockSN=@@LockSN AND SubID=@@SubID;")
                cn.addParam("@@LockSN", lockSNstring)
                cn.addParam("@@SubID", subID)
                Using rd As IDataReader = cn.doReader()
                    While rd.Read
                        Dim pg As Integer = CInt(rd(0))
                        If pg >= 0 And pg < numPages Then
                            writeCountArray(pg) = CDbl(rd(1))
                        End If
                    End While

                End Using

            End If

            Dim dat(0 To pageSize - 1) As Byte
            ' Statements are batched into one command. @@LockSN and @@subID are re-added after
            ' every flush, which is why a parameter count above 2 means statements are still
            ' pending.
            cn.startCommand("")
            cn.addParam("@@LockSN", lockSNstring)
            cn.addParam("@@subID", subID)
            For ipage = 0 To numPages - 1
                frmWait.updateMsg(ipage, numPages)
                Dim localWC As Double = pages(ipage).writeCount
                ' Pages whose blockType is plPageEMPTY or higher count as absent, so they are
                ' deleted from the database and never inserted.
                If pages(ipage).blockType >= plPageEMPTY Then localWC = -1.0E+38

                If writeCountArray(ipage) <> localWC Then

                    If writeCountArray(ipage) <> -1.0E+38 Then
                        ' The text returned by insertParam starts with a separator, because the
                        ' INSERT below appends it directly after @@SubID. The first character is
                        ' dropped here for use in the WHERE clause.
                        Dim pagestr As String = cn.insertParam(ipage)
                        cn.append("DELETE FROM lsLockBin WHERE LockSN=@@LockSN AND SubId = @@SubID AND Page=" & pagestr.Substring(1) & ";")
                        ' The batch is sent after more than 100 parameters, or after every
                        ' statement when nowFunction is "NOW".
                        If cn.myParamCount > 100 OrElse nowFunction = "NOW" Then
                            cn.doCmd() : cn.startCommand("")
                            cn.addParam("@@LockSN", lockSNstring)
                            cn.addParam("@@subID", subID)
                        End If
                    End If
                    If pages(ipage).blockType < plPageEMPTY Then
                        exportPageBytes(dat, 0, ipage)
                        cn.append("INSERT INTO lsLockBin (LockSN,SubId,Page,changeCount,Data) VALUES (")
                        cn.append("@@LockSN,@@SubID")
                        cn.append(cn.insertParam(ipage))
                        ' The write count is stored as a Double in changeCount. Every UInt32
                        ' converts exactly, so the comparison above with the stored value is
                        ' exact.
                        cn.append(cn.insertParam(CDbl(pages(ipage).writeCount)))
                        ' datToString may deflate the page; importDatabase reverses this with
                        ' stringToDat.
                        cn.append(cn.insertParam(datToString(dat)))
                        cn.append(");")
                        If cn.myParamCount > 100 OrElse nowFunction = "NOW" Then
                            cn.doCmd() : cn.startCommand("")
                            cn.addParam("@@LockSN", lockSNstring)
                            cn.addParam("@@subID", subID)
                        End If
                    End If
                End If
            Next

            If cn.myParamCount > 2 Then cn.doCmd() 'run pending ending commands.
            ' The metadata rows are written last, after all pending page statements have been
            ' sent.
            doPutString(cn, lockSNstring, subID, -1, romVersion) 'ROM version
            doPutString(cn, lockSNstring, subID, -2, param1str) 'param1 page
            doPutString(cn, lockSNstring, subID, -3, writeCount.ToString) 'payload
        End Using
        frmWait.updateMsg("Export mem database done", numPages, numPages)
    End Sub
    Public Sub exportDatabase(subID As Integer)
        exportDatabaseFast(subID)
    End Sub

    ''' <summary>
    ''' Deflates the bytes and keeps the result only if it is shorter, marking it with "!" before
    ''' the base64. Otherwise it returns plain base64, so incompressible pages never grow.
    ''' </summary>
    Public Shared Function datToString(dat() As Byte) As String
        Dim resu As String
        Using ms As New MemoryStream
            Using ds As New DeflateStream(ms, CompressionMode.Compress, True)
                ds.Write(dat, 0, dat.Length)
                ' Closing the DeflateStream flushes the compressed data. leaveOpen True keeps ms
                ' usable for the length check and ToArray.
                ds.Close()
                If ms.Length < dat.Length Then
                    resu = "!" & Convert.ToBase64String(ms.ToArray)
                Else
                    resu = Convert.ToBase64String(dat)
                End If
            End Using
        End Using
        Return resu
    End Function
    ''' <summary>
    ''' Returns Nothing for empty or null input. "!"-prefixed text is inflated and anything else is
    ''' decoded as plain base64.
    ''' </summary>
    Public Shared Function stringToDat(st As String, expectLength As Integer) As Byte()
        If String.IsNullOrEmpty(st) Then Return Nothing
        If st(0) = "!" Then
            Dim resu() As Byte
            Using ms As New MemoryStream(Convert.FromBase64String(st.Substring(1)))
                Using ds As New DeflateStream(ms, CompressionMode.Decompress)
                    Dim readLength As Integer = expectLength
                    Dim bytesRead As Integer = 0
                    ReDim resu(readLength - 1)
                    Dim s As Integer = ds.Read(resu, bytesRead, readLength - bytesRead)
                    ' The buffer starts at expectLength and doubles when full, then is trimmed to
                    ' the bytes read. For example, with a 528-byte page the buffer fills, grows to
                    ' 1056, the next Read returns 0, and the result is cut back to 528.
                    Do
                        bytesRead += s
                        If bytesRead >= readLength Then
                            readLength *= 2
                            ReDim Preserve resu(readLength - 1)
                        End If
                        s = ds.Read(resu, bytesRead, readLength - bytesRead)
                    Loop Until s = 0
                    If bytesRead <> readLength Then
                        ReDim Preserve resu(bytesRead - 1)
                    End If
                End Using
            End Using
            Return resu
        Else
            Return Convert.FromBase64String(st)
        End If

    End Function

    ''' <summary>
    ''' Decodes the Data column as plain base64 only, with no "!" handling. It returns Nothing when
    ''' no row matches.
    ''' </summary>
    Public Shared Function doGetBytes(jc As jsql, lockSNhex As String, subID As Integer, page As Integer) As Byte()
        jc.startCommand("SELECT (Data) FROM lsLockBin WHERE LockSN=@@LockSN AND subID=@@subID AND Page=@@page")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@subID", subID)
        jc.addParam("@@page", page)
        Dim st As String = TryCast(jc.doObjScalar(), String)
        If st Is Nothing Then Return Nothing
        Return Convert.FromBase64String(st)
    End Function
    ''' <summary>
    ''' Returns the raw Data text, or Nothing when no row matches.
    ''' </summary>
    Public Shared Function doGetString(jc As jsql, lockSNhex As String, subID As Integer, page As Integer) As String
        jc.startCommand("SELECT (Data) FROM lsLockBin WHERE LockSN=@@LockSN AND subID=@@subID AND Page=@@page")
        jc.addParam("@@LockSN", lockSNhex)
        jc.addParam("@@subID", subID)
        jc.addParam("@@page", page)
        Return TryCast(jc.doObjScalar(), String)
    End Function

    ''' <summary>
    ''' Rebuilds a lock from lsLockBin. It reads the parameter row (-2) for seed and layout, the
    ''' write count (-3) and the ROM version (-1), then the page rows. Any failure is shown to the
    ''' user and turns into a Nothing result, as does a missing password.
    ''' </summary>
    Public Shared Function importDatabase(lockSNhex As String, subID As Integer) As clsMemLock
        Try
            frmWait.updateMsg("Import mem database")
            ' 16 hex digits correspond to the 8-byte serial that exportDatabaseFast requires.
            If lockSNhex.Length <> 16 Then
                Throw New jxErr("importDatabase(mem): LockSNhex not 16 digits")
            End If

            Using jc As jsql = newJSQL(ConnectString2)
                Dim lockPW() As Byte = getPassword(lockSNhex)
                If lockPW Is Nothing Then Return Nothing

                Dim b() As Byte
                Dim cv As String = doGetString(jc, lockSNhex, subID, -2)
                ' Eight hex digits are the minimum because the first 4 bytes hold changeSeed.
                If cv Is Nothing OrElse cv.Length < 8 Then
                    Throw New jxErr("importDatabase(mem): Params missing")
                End If
                b = HexToArr(cv)
                ' The layout entry count is half the bytes minus the 2 entries' worth taken by the
                ' seed. For example, 46 bytes give 21 UInt16 entries.
                Dim si(0 To b.Length \ 2 - 2 - 1) As UInt16
                Dim changeSeed As Integer = getSL(b, 0)
                Buffer.BlockCopy(b, 4, si, 0, b.Length - 4)
                Dim cm As String
                ' Construction marks every page plPageERR, so pages with no row (empty pages,
                ' which are never exported) stay that way.
                Dim L As clsMemLock = New clsMemLock(si, HexToArr(lockSNhex), lockPW)
                Dim wc As UInt32
                cm = doGetString(jc, lockSNhex, subID, -3)
                If Not UInt32.TryParse(cm, wc) Then
                    Throw New jxErr("importDatabase(mem): Invalid change count")
                End If
                cm = doGetString(jc, lockSNhex, subID, -1)
                If cm Is Nothing Then
                    Throw New jxErr("importDatabase(mem): ROM version missing")
                End If
                L.romVersion = cm

                ' Only page rows are read here; negative pages hold metadata. A page number at or
                ' above numPages throws.
                jc.startCommand("SELECT Page,Data FROM lsLockBin WHERE LockSN=@@LockSN AND subID=@@subID AND Page>=0")
                jc.addParam("@@LockSN", lockSNhex)
                jc.addParam("@@subID", subID)
                Dim i As Integer
                Using rd As IDataReader = jc.doReader()
                    While rd.Read
                        i = CInt(rd(0))
                        If i >= L.numPages Then
                            Throw New jxErr("importDatabase(mem): Invalid page number:" & CStr(i))
                        End If
                        ' Every decoded page must be exactly pageSize bytes before importPageBytes
                        ' unpacks it.
                        b = stringToDat(CStr(rd(1)), L.pageSize)
                        If b.Length <> L.pageSize Then
                            Throw New jxErr("importDatabase(mem): Invalid page " & i & " size (" & b.Length & "/" & L.pageSize & ")")
                        End If
                        L.importPageBytes(b, 0, i)
                    End While
                End Using
                L.writeCount = wc
                L.changeSeed = changeSeed
                Return L
            End Using
        Catch ex As Exception
            showErrMsg("ImportDatabase error: " & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sys-zone pages are checked in pairs (ipage, ipage + 1). A pair counts only when the first
    ''' has blockType 1 and pagesDifferent finds the two equal. The pair with the highest writeCount
    ''' wins: with valid pairs at 0 (count 5) and 2 (count 7) the result is 2. Because the
    ''' comparison is strict against a start of 0, the result is -1 when no pair qualifies.
    ''' </summary>
    Public Function findSysParamPage() As Integer
        Dim wc As UInt32 = 0
        Dim res As Integer = -1
        For ipage = sysZoneStart To sysZoneEnd - 2 Step 2
            If pages(ipage).blockType = 1 AndAlso Not clsSyncMem.pagesDifferent(pages(ipage), pages(ipage + 1)) Then
                If pages(ipage).writeCount > wc Then
                    res = ipage
                    wc = pages(ipage).writeCount
                End If
            End If
        Next
        Return res
    End Function
    ''' <summary>
    ''' Returns the first p-zone page with blockType 2 whose param1 matches vpage, or plNowhere.
    ''' </summary>
    Public Function findFParamPage(vpage As Integer) As Integer
        For ipage = pZoneStart To pzoneEnd - 1
            If pages(ipage).blockType = 2 AndAlso pages(ipage).param1 = vpage Then Return ipage
        Next
        Return plNowhere
    End Function

    ''' <summary>
    ''' The first log-zone page with blockType 30 marks the end of the log; plNowhere means none was
    ''' found.
    ''' </summary>
    Public Function findEndOfLog() As Integer
        For ipage = lZoneStart To lzoneEnd - 1
            If pages(ipage).blockType = 30 Then Return ipage
        Next
        Return plNowhere

    End Function

    ''' <summary>
    ''' Scans the log zone in a circle, starting just after currentpage, for a page with blockType
    ''' plPageEMPTY or higher. At most lZoneCount pages are checked. For example, with a zone of 100
    ''' to 109 and currentpage 105, it checks 106 to 109, then 100 to 105, so currentpage itself
    ''' comes last.
    ''' </summary>
    Public Function nextFreebiePage(currentpage As Integer) As Integer
        Dim j As Integer = lZoneCount
        Do
            currentpage += 1
            If currentpage >= lzoneEnd Then currentpage = lZoneStart
            If pages(currentpage).blockType >= plPageEMPTY Then Return currentpage
            j -= 1
        Loop While j > 0
        Return plNowhere
    End Function
    ''' <summary>
    ''' Same scan as nextFreebiePage but blockType 64 also counts as available; throws when nothing
    ''' is found.
    ''' </summary>
    Public Function nextAvailPage(currentPage As Integer) As Integer
        ' The counter limits the scan to one lap of the log zone, so the throw below is reached
        ' only when no page in the zone qualifies.
        Dim j As Integer = lZoneCount
        Do
            currentPage += 1
            If currentPage >= lzoneEnd Then currentPage = lZoneStart
            Dim bt As Integer = pages(currentPage).blockType
            If bt >= plPageEMPTY Or bt = 64 Then
                Return currentPage
            End If
            j -= 1
        Loop While j > 0
        Throw New jxErr("nextAvailpage: No pages available!")
    End Function


    '====================================================================
    '==== DIAGNOSTICS
    '====================================================================


    Public Sub showMemLock(Title As String)
        ' Builds a device image of pageSize bytes per page for frmFlashView from a single reused
        ' buffer.
        Dim dd = New jDataDevice(numPages, pageSize)
        Dim ffv As frmFlashView = New frmFlashView(dd)
        Dim dat(0 To pageSize - 1) As Byte
        For ipage = 0 To numPages - 1
            If pages(ipage).blockType <> plPageERR Then
                exportPageBytes(dat, 0, ipage)
            Else
                ' Pages marked plPageERR are shown as 528 bytes of 255 instead of exported
                ' contents.
                For i = 0 To 527 : dat(i) = 255 : Next
            End If

            dd.writeBlock(ipage, dat, 0)
        Next
        ffv.Text = Title
        ffv.Show()
    End Sub

    Public Sub showMemLock()
        showMemLock("SnapTest Mem " & AdjDateTime.AdjNow())
    End Sub

    ''' <summary>
    ''' Fills diff with a new lock of lock1's layout that holds only the differing pages. Pages
    ''' empty on both sides are skipped. For a differing page, lock1's copy is taken unless it is
    ''' empty, in which case lock2's is used. All other pages stay plPageERR, so showMemLock draws
    ''' them as 255. lock2 needs at least lock1.numPages pages.
    ''' </summary>
    Public Shared Function DiffMemLocks(lock1 As clsMemLock, lock2 As clsMemLock, ByRef diff As clsMemLock) As Boolean
        'This procedure compares two memLocks.
        'I will try to indicate differences between them.
        diff = New clsMemLock(lock1.structInfo, lock1.lockSN, lock1.lockPW)
        DiffMemLocks = False
        For ipage = 0 To lock1.numPages - 1
            If lock1.pages(ipage).blockType < plPageEMPTY OrElse lock2.pages(ipage).blockType < plPageEMPTY Then
                If clsSyncMem.pagesDifferent(lock1.pages(ipage), lock2.pages(ipage)) Then
                    DiffMemLocks = True
                    If lock1.pages(ipage).blockType < plPageEMPTY Then
                        diff.pages(ipage) = lock1.pages(ipage)
                    Else
                        diff.pages(ipage) = lock2.pages(ipage)
                    End If
                End If
            End If
        Next
    End Function
    Private Shared Sub detailDiff(page1 As clsMemLock.memPage, page2 As clsMemLock.memPage)
        For i = 0 To 511
            Dim bx1 As Byte = page1.dat(i)
            Dim bx2 As Byte = page2.dat(i)
        Next
    End Sub

    ''' <summary>
    ''' Compares only pages that are non-empty on at least one side and passes IgnoreLogs on to
    ''' pagesDifferent. It returns True if any page differs.
    ''' </summary>
    Public Shared Function DiffMemLocks(lock1 As clsMemLock, lock2 As clsMemLock, IgnoreLogs As Boolean) As Boolean
        DiffMemLocks = False
        For ipage = 0 To lock1.numPages - 1
            If lock1.pages(ipage).blockType < plPageEMPTY OrElse lock2.pages(ipage).blockType < plPageEMPTY Then
                If clsSyncMem.pagesDifferent(lock1.pages(ipage), lock2.pages(ipage), IgnoreLogs) Then
                    DiffMemLocks = True
                    detailDiff(lock1.pages(ipage), lock2.pages(ipage))
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Compares with IgnoreLogs set to False.
    ''' </summary>
    Public Shared Function DiffMemLocks(lock1 As clsMemLock, lock2 As clsMemLock) As Boolean
        Return DiffMemLocks(lock1, lock2, False)
    End Function
    ''' <summary>
    ''' Opens a window only when differences exist, showing just the differing pages.
    ''' </summary>
    Public Shared Sub showDiffMemLocks(lock1 As clsMemLock, lock2 As clsMemLock)
        Dim diffs As clsMemLock = Nothing
        If clsMemLock.DiffMemLocks(lock1, lock2, diffs) Then
            diffs.showMemLock("Diffs " & AdjDateTime.AdjNow())

        End If
    End Sub

    ''' <summary>
    ''' Only registers the object with liveWatchers. Layout and pages stay unset, so setupMemFormat
    ''' must run before importBytes or any page access.
    ''' </summary>
    Public Sub New()
        liveWatchers.theLiveWatcher.AddThing("clsMemLock", Me)
    End Sub

End Class
