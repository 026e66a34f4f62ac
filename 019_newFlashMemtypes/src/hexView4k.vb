''' <summary>
''' Shows one 4096-byte flash block as a 64-by-64 grid of hex bytes, coloured by the structure the
''' block's type implies. On each grid refresh the whole block is read again and one of three
''' highlighters fills hilite, chosen by block type. Only cells whose byte or colour differs from
''' the prev arrays are then sent to the grid. Device blockChanged events for the shown block and
''' pageNumber changes request that refresh. The grid then asks for each cell's text and colour, and
''' the byte offset is worked out from the cell position.
''' </summary>
Class hexView4k

    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        ' Size is fixed to the grid layout whatever the caller asks for.
        MyBase.SetBoundsCore(x, y, 64 * 9 + 16, 64 * 7 + 16, specified)

    End Sub
    WithEvents myDevice As ijFlash
    ''' <summary>
    ''' True only when attachDevice created the device itself, so it is disposed when a caller's
    ''' device replaces it.
    ''' </summary>
    Dim myOwnDevice As Boolean
    Dim _pageNumber As Int32

    ''' <summary>
    ''' Passing Nothing makes the view create its own device of 1024 blocks of 4096 bytes. Either
    ''' way the view returns to block 0 and redraws.
    ''' </summary>
    Public Sub attachDevice(ByVal jd As ijFlash)
        If jd Is Nothing Then
            myOwnDevice = True
            myDevice = New jFlash(1024, 4096)
        Else
            If myOwnDevice AndAlso myDevice IsNot Nothing Then
                myDevice.Dispose()
            End If
            myOwnDevice = False
            myDevice = jd
        End If
        pageNumber = 0
    End Sub

    Dim dat(4095) As Byte
    Dim hilite(4095) As Byte ' used to hilite stuff
    Dim prevDat(4095) As Byte
    Dim prevHilite(4095) As Byte

    WithEvents ggc As GenGridControl

    Sub New()
        ggc = New GenGridControl
        ggc.Show()
        ggc.Parent = Me
    End Sub

    ''' <summary>
    ''' Colours each of slots 1 to 15, both its 16-byte header and its 256-byte data area: orange
    ''' when header byte 1 is written, light green when byte 0 is written, yellow when only the page
    ''' id at offset 2 is set, and grey when the slot is unused.
    ''' </summary>
    Private Sub handleDataBlock()
        For J = 0 To 4095
            hilite(J) = 0
        Next
        Dim cB As Byte
        For I = 1 To 15
            cB = 0
            If dat(I * 16 + 1) <> 255 Then
                cB = 4
            ElseIf dat(I * 16) <> 255 Then
                cB = 3
            ElseIf getUI(dat, I * 16 + 2) <> 65535 Then
                cB = 2
            End If
            For J = 0 To 15
                hilite(I * 16 + J) = cB
            Next
            For J = 0 To 255
                hilite(I * 256 + J) = cB
            Next
        Next I

    End Sub
    ''' <summary>
    ''' From offset 256, a byte below 128 counts as a record count n, followed by n+1 two-byte
    ''' entries that must fit in the block. The count is marked yellow and the entries green. For
    ''' each parameter (the low 7 bits of an entry's first byte), fwdPage remembers the last entry
    ''' seen. In fwdPage a 0 means none found, since entries start at 258; such parameters get their
    ''' base byte at 128+index highlighted instead.
    ''' </summary>
    Private Sub handleFancyBlock()
        Dim fwdPage(127) As Int32

        For I = 0 To 4095
            hilite(I) = 0
        Next
        For I = 256 To 4094 Step 2
            If dat(I) < 128 Then
                If I + 2 + 2 * dat(I) < 4096 Then
                    hilite(I) = 2
                    hilite(I + 1) = 2

                    For J = 1 To dat(I) + 1
                        hilite(I + 2 * J) = 1
                        hilite(I + 2 * J + 1) = 1
                        fwdPage(dat(I + 2 * J) And &H7F) = I + 2 * J
                    Next
                End If
            End If
        Next
        For I = 0 To 127
            If fwdPage(I) = 0 Then
                hilite(128 + I) = 3
            Else
                hilite(fwdPage(I)) = 3
                hilite(fwdPage(I) + 1) = 3
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each byte from offset 16 is a record length to jump by, so length 10 at 16 moves to 26.
    ''' &amp;HFF ends the chain, and 0 ends it too, which also keeps the loop from running forever.
    ''' </summary>
    Private Sub handleLogBlock()
        Dim ptr As Int32 = 16
        For J = 0 To 4095
            hilite(J) = 0
        Next
        Do
            If dat(ptr) = 255 Then Exit Do
            If dat(ptr) = 0 Then Exit Do
            hilite(ptr) = 1
            ptr = ptr + dat(ptr)
        Loop While ptr <= 4095
    End Sub

    Private Sub myDevice_blockChanged(ByVal sender As Object, ByVal e As ijFlash.blockChangedArgs) Handles myDevice.blockChanged
        If e.block = _pageNumber Then
            ggc.reqUpdate()
        End If
    End Sub

    Private Sub gcc_PreUpdateNotify(ByVal sender As Object, ByVal e As GenGridControl.ggPreUpdateNotifyEventArgs) Handles ggc.PreUpdateNotify
        If myDevice IsNot Nothing Then
            myDevice.readBlock(_pageNumber, 0, 4096, dat, 0)

            If FlashConstants.getBlockType(myDevice, _pageNumber) = FlashConstants.qbt.sysParam Then
                Me.handleFancyBlock()
            ElseIf FlashConstants.getBlockType(myDevice, _pageNumber) < &H8000 Then
                handleDataBlock()
            ElseIf FlashConstants.getBlockType(myDevice, _pageNumber) = FlashConstants.qbt.logRec Then
                handleLogBlock()
            Else
                Array.Clear(hilite, 0, 4096)
            End If

            For J = 0 To 4095
                If (hilite(J) <> prevHilite(J)) OrElse (dat(J) <> prevDat(J)) Then
                    prevHilite(J) = hilite(J)
                    prevDat(J) = dat(J)
                    ' Cell row is (offset mod 1024) \ 16, and the column adds 16 for each
                    ' 1024-byte band. So offset 1040 goes to row 1, column 16, and ReqCellData
                    ' turns this back into the offset.
                    ggc.updateThing(((J \ 16) And &H3F), (J And 15) + ((J \ 1024) * 16))
                End If
            Next
        End If
    End Sub

    Private Sub gcc_ReqCellData(ByVal sender As Object, ByVal e As GenGridControl.ggReqCellEventArgs) Handles ggc.ReqCellData
        Dim ofs As Int32 = (e.x And 15) + e.y * 16 + 1024 * (e.x \ 16)
        e.theDataItem.tl.msg = hex2(dat(ofs))
        Select Case hilite(ofs)
            Case 0
                e.theDataItem.setColors(Color.LightGray, Color.Black)
            Case 1
                e.theDataItem.setColors(Color.Green, Color.Black)
            Case 2
                e.theDataItem.setColors(Color.Yellow, Color.Black)
            Case 3
                e.theDataItem.setColors(Color.LightGreen, Color.Black)
            Case 4
                e.theDataItem.setColors(Color.Orange, Color.Black)
            Case Else
                e.theDataItem.setColors(Color.Pink, Color.Black)
        End Select
    End Sub

    Private Sub ggc_ReqSetupInfo(ByVal sender As Object, ByVal e As GenGridControl.ggReqSetupEventArgs) Handles ggc.ReqSetupInfo
        Dim xc(63) As Int32
        Dim yc(63) As Int32

        e.Bounds = New System.Drawing.Rectangle(0, 0, 64 * 9 + 16, 64 * 7 + 16)

        e.XCoords = xc
        e.YCoords = yc
        e.bgColor = Color.Turquoise

        For I = 0 To 63
            ' Cells are 9 by 7 pixels with an extra 4-pixel gap after every 16, so column 16
            ' starts at 148.
            xc(I) = I * 9 + (I \ 16) * 4
            yc(I) = I * 7 + (I \ 16) * 4

        Next

    End Sub

    Public Property pageNumber As Int32
        Get
            Return _pageNumber
        End Get
        Set(ByVal value As Int32)
            Dim dat(4095) As Byte
            _pageNumber = value
            ' The refresh reads the new block itself, so only a redraw request is needed.
            If myDevice IsNot Nothing Then
                ggc.reqUpdate()
            End If
        End Set
    End Property

End Class
