''' <summary>
''' Classifies blocks of an ijFlash device from their four-byte headers and checks the page-mapping
''' data kept in data blocks. getBlockType is the shared entry point. findVblocks and testVMap call
''' it for every block, then walk the fifteen 16-byte slot headers at offsets 16 to 240 of each
''' block whose type is 0 to &amp;HFFF. The qbt codes hold both header values and negative codes set
''' by code, and the display controls classify blocks with them too.
''' </summary>
Public Class FlashConstants
    Public Const SysParamStart As Int32 = 4
    Public Const SysParamCount As Int32 = 4
    Public Const vBlockCount As Int32 = 384

    Public Enum qbt As Int32
        mainParam = &HF701
        sysParam = &HF702
        dispos = &HFE00
        logRec = &HFE01
        blankBlock = -1
        zapBlock = -2
        errBlock = -3
        secondSysParam = -4
        faultySysParam = -5
    End Enum

    ''' <summary>
    ''' Counts set bits by summing adjacent bit pairs, then pairs of pairs, then the two nibbles;
    ''' for &amp;HFF the steps give &amp;HAA, &amp;H44 and 8.
    ''' </summary>
    Public Shared Function compute1Count(ByVal dat As Byte) As Byte
        dat = ((dat And &HAA) >> 1) + (dat And &H55)
        dat = ((dat And &HCC) >> 2) + (dat And &H33)
        dat = ((dat And &HF0) >> 4) + (dat And &HF)
        Return dat
    End Function


    ''' <summary>
    ''' Returns blankBlock for a missing device or a blank block, and zapBlock when header byte 1 is
    ''' not &amp;HFF. Otherwise it returns the little-endian word in bytes 2 and 3, so bytes 02 F7
    ''' give &amp;HF702, sysParam.
    ''' </summary>
    Public Shared Function getBlockType(ByVal dev As ijFlash, ByVal block As Integer) As Int32
        Dim dat(3) As Byte

        If dev Is Nothing Then
            Return qbt.blankBlock
        End If
        If dev.isBlank(block) Then
            Return qbt.blankBlock
        End If
        dev.readBlock(block, 0, 4, dat, 0)
        If dat(1) <> 255 Then
            Return qbt.zapBlock
        Else
            Return dat(3) * 256 + dat(2)
        End If
    End Function
    ''' <summary>
    ''' Lists each slot whose byte 1 is &amp;HFF and whose word at offset 2 equals pageId, as
    ''' block@type/slot in hex. The prefix is '+' when slot byte 0 has been written and '-' while it
    ''' is still &amp;HFF. The mask rejects negative codes and types above &amp;HFFF.
    ''' </summary>
    Public Shared Function findVblocks(ByVal dev As ijFlash, ByVal pageId As Int32) As String
        Dim sb As New System.Text.StringBuilder
        For I = 0 To dev.numBlocks - 1
            Dim bt As Int32
            bt = getBlockType(dev, I)
            If (bt And &HFFFFF000) = 0 Then
                For J = 1 To 15
                    If dev.readByte(I, J * 16 + 1) = 255 AndAlso dev.readWord(I, J * 16 + 2) = pageId Then
                        If dev.readByte(I, J * 16) = 255 Then
                            sb.AppendFormat("-{0:X4}@{1:X4}/{2:X2}", I, bt, J)
                        Else
                            sb.AppendFormat("+{0:X4}@{1:X4}/{2:X2}", I, bt, J)
                        End If
                    End If
                Next
            End If
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns an error text at the first duplicate data-block number, duplicate committed page or
    ''' map mismatch. Otherwise it returns a log listing page ids whose slot is not yet committed as
    ''' temp.
    ''' </summary>
    Public Shared Function testVMap(ByVal dev As ijFlash) As String
        Dim rv As New System.Text.StringBuilder
        Dim blocksFound As New Dictionary(Of Int32, Int32)
        Dim pagesFound As New Dictionary(Of Int32, Int32)

        rv.AppendLine("VMAP test")
        For I = 0 To dev.numBlocks - 1
            Dim bt As Int32
            bt = getBlockType(dev, I)
            If bt >= 0 AndAlso bt <= 4095 Then
                If blocksFound.ContainsKey(bt) Then
                    Return String.Format("OOPS! Block {0:X4} at {1:X4} and {2:X4}", bt, I, blocksFound(bt))
                End If
                blocksFound(bt) = I
            End If
            If bt < 0 OrElse bt > 4095 Then Continue For
            For J = 1 To 15
                If dev.readByte(I, J * 16 + 1) = 255 Then
                    Dim pageId As Int32 = dev.readWord(I, J * 16 + 2)
                    If pageId = 4096 Then
                        If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                    End If


                    If dev.readByte(I, J * 16) <> 255 Then
                        If pagesFound.ContainsKey(pageId) Then
                            Return String.Format("OOPS! Page {0:X4} is duplicated!", pageId)
                        End If
                        ' The location packs the data-block number above four bits of slot number,
                        ' so type 3 slot 5 stores &H35 and pageqm >> 4 gives back 3.
                        pagesFound(pageId) = bt * 16 + J
                    ElseIf pageId <> 65535 Then
                        rv.AppendFormat("[temp {0:X4}]", pageId)
                    End If
                End If
            Next
        Next
        ' Pages &HF000 to &HFFFF are map pages: the words read from their slot area at J*256 must
        ' equal the stored location of each page they map, checked only for pages found. For page
        ' &HF102 and J=4, qSearch is &H1000 + &H100 + 4 = &H1104.
        For I = &HF000 To &HFFFF
            If pagesFound.ContainsKey(I) Then
                Dim pageqm As Int32 = pagesFound(I)
                Dim bank As Int32 = blocksFound(pageqm >> 4)
                Dim Ofs As Int32 = (pageqm And 15) * 256
                For J = 0 To 127 Step 2
                    Dim qSearch As Int32 = (I And &HF00) * 16 + (I And &HFF) * 128 + J
                    Dim qm As Int32 = 0
                    If pagesFound.TryGetValue(qSearch, qm) Then
                        Dim wt As Int32 = dev.readWord(bank, Ofs + J * 2)
                        If wt <> qm Then Return String.Format("Oops!  Looking up page {0:X4} ({1:X4} vs {2:X4})", qSearch, wt, qm)
                    End If
                Next
            End If
        Next
        rv.AppendLine()
        rv.Append("VMAP complete")

        Return rv.ToString
    End Function
End Class
