' Shows a fixed 875 by 98 pixel grid that summarises 384 slots, indexed by
' FlashConstants.getBlockType for each device block. Rows 0 to 5 show which block fills each slot,
' and rows 6 to 11 show a status count for the same slot. updateParams scans the attached ijFlash,
' keeps locations and status in oldLocs and oldStat, and asks the GenGridControl to repaint only
' the cells that changed. ggc_ReqCellData then formats every cell from those caches. Writes near
' the start of a block request a grid update, and each PreUpdateNotify rescans before drawing.
Option Explicit On
Public Class vblockLister
    Private WithEvents ggc As GenGridControl
    ''' <summary>
    ''' Rows per half of the grid; 6 rows of 64 columns cover the 384 slots.
    ''' </summary>
    Private Const yCount As Integer = 6
    Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
        ' Width and height stay pinned whatever the caller asks for; only the position can change.
        MyBase.SetBoundsCore(x, y, 875, 98, specified)
    End Sub
    '*********************************************************************
    Private WithEvents myDevice As ijFlash
    '*********************************************************************
    Private Sub ggc_ReqSetupInfo(sender As Object, e As GenGridControl.ggReqSetupEventArgs) Handles ggc.ReqSetupInfo
        ' Block-number rows sit at 0,16,...,80 and status rows 7 pixels below each, so a slot's
        ' status lies directly under its block number.
        Dim xCoords(63) As Integer
        Dim yCoords(11) As Integer
        For yi As Integer = 0 To yCount - 1
            yCoords(yi) = yi * 16
            yCoords(yi + yCount) = (yi * 16 + 7)
        Next
        For xi As Integer = 0 To 63
            ' Columns are 13 pixels apart, plus 2 pixels every 4 columns and 2 more every 16;
            ' column 17 is at 221 + 8 + 2 = 231 and column 63 at 855.
            xCoords(xi) = xi * 13 + xi \ 4 * 2 + xi \ 16 * 2
        Next
        e.XCoords = xCoords
        e.YCoords = yCoords
        e.Bounds = New Rectangle(1, 1, 875, 96)
        e.bgColor = Color.Black
    End Sub
    '*********************************************************************
    Public Sub New(jd As ijFlash)
        ggc = New GenGridControl()
        ggc.Show()
        ggc.Parent = Me
        attachDevice(jd)
    End Sub
    Public Sub New()
        Me.New(New jFlash(1024, 4096))
    End Sub
    Public Sub attachDevice(jd As ijFlash)
        myDevice = jd
        ' A forced update repaints every cell for the new device.
        If myDevice IsNot Nothing Then updateParams(True)
    End Sub
    Private Sub jFlashOverview_Disposed(sender As [Object], e As EventArgs) Handles Me.Disposed
        If ggc IsNot Nothing Then
            ggc.Dispose()
        End If
    End Sub
    '*********************************************************************
    Dim currentLocs(383) As Integer
    ''' <summary>
    ''' Caches of what the grid last showed: -1 for no block, -2 for a duplicate, otherwise the
    ''' block number; oldStat holds the packed counters.
    ''' </summary>
    Dim oldLocs(383) As Integer
    Dim oldStat(383) As Integer
    ''' <summary>
    ''' Display strings for every 12-bit status value, built on first use.
    ''' </summary>
    Dim statStrings(4095) As String
    Public Sub updateParams(ByVal force As Boolean)
        ' Every slot is reset to -1 so a slot with no block shows "---".
        For xn As Integer = 0 To 383
            currentLocs(xn) = -1
        Next
        ' Blocks below 8 are never scanned. The first block of a type records its number, and any
        ' later block of the same type marks the slot -2.
        For bn As Integer = 8 To myDevice.numBlocks - 1
            Dim x As Integer = FlashConstants.getBlockType(myDevice, bn)
            If x >= 0 And x < FlashConstants.vBlockCount Then
                If currentLocs(x) = -1 Then
                    ' first time encountered
                    currentLocs(x) = bn
                Else
                    ' mark DUP
                    currentLocs(x) = -2
                End If
            End If
        Next
        For i As Integer = 0 To 383
            Dim stat As Integer
            If currentLocs(i) >= 0 Then
                ' if block defined
                '   get status
                stat = 0
                ' Classifies the 4-byte records at offsets 16 to 240 and counts each kind in its
                ' own hex digit: +1 when byte 1 is not FF, +16 when only byte 0 is not, +256 when
                ' all four are FF, +4096 otherwise. With fifteen records no count exceeds F, so
                ' the digits never carry; 3 of the first kind and 12 all-FF give &HC03.
                For j As Integer = 1 To 15
                    Dim irec(3) As Byte
                    myDevice.readBlock(currentLocs(i), j * 16, 4, irec, 0)
                    If irec(1) <> &HFF Then
                        stat += 1
                    Else
                        If irec(0) <> &HFF Then
                            stat += 16
                        Else
                            If irec(2) = &HFF AndAlso irec(3) = &HFF Then
                                stat += 256
                            Else
                                stat += 4096
                            End If
                        End If
                    End If
                Next
            End If
            ' Refreshes both cells of the slot, row i\64 and the status row six below it, at
            ' column i And 63; slot 130 updates rows 2 and 8 at column 2.
            If (currentLocs(i) <> oldLocs(i)) OrElse stat <> oldStat(i) OrElse force Then
                '   locs changed. just assign
                oldStat(i) = stat
                oldLocs(i) = currentLocs(i)
                ggc.updateThing(i \ 64, i And 63)
                ggc.updateThing((i \ 64) + yCount, i And 63)
            End If
        Next
    End Sub
    Private Sub myDevice_blockChanged(sender As Object, e As ijFlash.blockChangedArgs) Handles myDevice.blockChanged
        '   is this block in Blocklist? 
        Dim bt As Integer = FlashConstants.getBlockType(myDevice, e.block)
        ' AndAlso binds tighter than OrElse: a change starting in the first 16 bytes, or in the
        ' first 256 bytes of a block whose type is 0 to 4094, requests an update.
        If e.startOfs < 16 OrElse e.startOfs < 256 AndAlso bt >= 0 AndAlso bt < 4095 Then
            ggc.reqUpdate()
        End If
    End Sub
    Private Sub ggc_PreUpdateNotify(sender As Object, e As GenGridControl.ggPreUpdateNotifyEventArgs) Handles ggc.PreUpdateNotify
        ' Rescans without forcing, so only changed cells are repainted.
        updateParams(False)
    End Sub
    Private Sub ggc_ReqCellData(sender As Object, e As GenGridControl.ggReqCellEventArgs) Handles ggc.ReqCellData
        Dim BfC As Color
        Dim FfC As Color
        Dim BsC As Color
        Dim FsC As Color
        ' y Mod 6 maps both rows of a pair to the same slot; row 8, column 2 is slot 130.
        Dim i As Integer = ((e.y Mod yCount) * 64) + e.x
        Dim stat As Integer = oldStat(i)
        FfC = Color.Black
        FsC = Color.Black
        ' The text turns dark red when any record had byte 1 written.
        If (stat And &HF) <> 0 Then
            FfC = Color.DarkRed
            FsC = Color.DarkRed
        End If
        If stat And &HF0 Then
            BfC = Color.LightGreen
        Else
            ' &HF0F0 here only tests the &HF000 counter, because the &HF0 bits are already known
            ' to be zero.
            If (stat And &HF0F0) Then
                BfC = Color.Green
            Else
                If (stat And &HF00) Then
                    BfC = Color.Cyan
                Else
                    BfC = Color.Orange
                End If
            End If
        End If
        ' The status row checks the all-FF count first, whereas the block row checks the +16 count
        ' first.
        If (stat And &HF00) Then
            BsC = Color.Cyan
        Else
            If (stat And &HF0) Then
                BsC = Color.LightGreen
            Else
                If (stat And &HF0F0) Then
                    BsC = Color.Green
                Else
                    BsC = Color.Orange
                End If
            End If
        End If
        If e.y < yCount Then
            '   part1. print block#
            If oldLocs(i) = -1 Then
                e.theDataItem.setColors(Color.DarkRed, Color.Black)
                e.theDataItem.tl.msg = "---"
                Return
            End If
            If oldLocs(i) = -2 Then
                e.theDataItem.setColors(Color.Red, Color.Black)
                e.theDataItem.tl.msg = "DUP"
                Return
            End If
            ' Block numbers print as three hex digits; 4096 or more does not fit and shows ERR.
            If oldLocs(i) < 4096 Then
                e.theDataItem.setColors(BfC, FfC)
                e.theDataItem.tl.msg = oldLocs(i).ToString("X3")
                Return
            End If
            e.theDataItem.setColors(Color.Red, Color.Black)
            e.theDataItem.tl.msg = "ERR"
            Return
        End If
        '   part2. print status 'xxx'
        If oldLocs(i) >= 0 Then
            e.theDataItem.setColors(BsC, FsC)
            ' Dropping the +4096 counter keeps the index within statStrings; the three digits
            ' print with zeros as dashes, so &HC03 shows as "C-3".
            stat = stat And &HFFF
            Dim s As String = statStrings(stat)
            If (statStrings(stat) Is Nothing) Then
                s = stat.ToString("X3").Replace("0"c, "-"c)
                statStrings(stat) = s
            End If
            e.theDataItem.tl.msg = s
            Return
        End If
        e.theDataItem.setColors(Color.DarkRed, Color.Black)
        e.theDataItem.tl.msg = "---"
    End Sub

End Class
