''' <summary>
''' Draws a map of the blocks on an ijFlash device, one labelled, coloured cell per block on a
''' 64-column grid, and reports clicks through pageReq. reqUpdateBlock reads block types into
''' curBlockTypes when a device is attached, when a block header changes and when the selection
''' moves. Before each grid refresh, updateScan relabels the system parameter blocks. It also copies
''' every changed entry into prevBlockTypes, the table getCellValue draws from. The selected block
''' gets a white border.
''' </summary>
Public Class jFlashOverview
    WithEvents ggc As GenGridControl
    Public Class pageReqEventArgs
        Public ReadOnly newPage As Int32
        Public Sub New(ByVal newPage As Int32)
            MyBase.New()
            Me.newPage = newPage
        End Sub
    End Class
    Event pageReq(ByVal sender As Object, ByVal e As pageReqEventArgs)

    Dim numBlocks As Int32
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        MyBase.SetBoundsCore(x, y, 875, 120, specified)

    End Sub

    Private Sub ggc_ReqSetupInfo(ByVal sender As Object, ByVal e As GenGridControl.ggReqSetupEventArgs) Handles ggc.ReqSetupInfo

        Dim X(63) As Int32
        Dim Y(15) As Int32
        For I = 0 To 15
            Y(I) = I * 7 + (I \ 4) * 2
        Next

        For I = 0 To 63
            ' Columns are 13 pixels wide, with 2 extra pixels after every 4 and 2 more after every
            ' 16, so column 16 starts at 208 + 8 + 2 = 218. Rows are 7 pixels with a 2-pixel gap
            ' after every 4.
            X(I) = I * 13 + (I \ 4) * 2 + (I \ 16) * 2
        Next

        e.XCoords = X
        e.YCoords = Y

        e.Bounds = New System.Drawing.Rectangle(0, 0, 875, 120)

        e.bgColor = Color.LavenderBlush

    End Sub

    WithEvents myDevice As ijFlash
    ''' <summary>
    ''' Types as last drawn, compared with curBlockTypes so that only changed cells are redrawn.
    ''' </summary>
    Dim prevBlockTypes() As Int32
    Dim curBlockTypes() As Int32

    ''' <summary>
    ''' Set when any block in the system parameter range is read again, so the next updateScan
    ''' reclassifies the whole range.
    ''' </summary>
    Dim sysParamWasHit As Boolean

    Public Sub New(ByVal jd As ijFlash)
        ggc = New GenGridControl
        ggc.Show()
        ggc.Parent = Me
        attachDevice(jd)

    End Sub
    ''' <summary>
    ''' Sizes both tables to the device and reads every block's type. With Nothing, the tables are
    ''' left as they were.
    ''' </summary>
    Public Sub attachDevice(ByVal jd As ijFlash)
        myDevice = jd
        If myDevice IsNot Nothing Then
            Me.numBlocks = Me.myDevice.numBlocks

            Me.prevBlockTypes = New Int32(Me.numBlocks - 1) {}
            Me.curBlockTypes = New Int32(Me.numBlocks - 1) {}
            Dim dummyData(jd.blockSize - 1) As Byte
            For iter = 0 To Me.numBlocks - 1
                Me.reqUpdateBlock(iter)
            Next
        End If

    End Sub
    Public Sub New()
        MyClass.New(Nothing)
        ReDim prevBlockTypes(4095)

    End Sub

    Private Sub jFlashOverview_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If ggc IsNot Nothing Then ggc.Dispose()
    End Sub

    Public Sub updateScan()

        If Me.sysParamWasHit Then
            Me.sysParamWasHit = False
            Dim t As Int32
            Dim ppused As Boolean = False
            ' Starting from block 7 makes the range wrap around: block 4's predecessor is block 7.
            Dim prevT As Int32 = FlashConstants.getBlockType(myDevice, 7)

            For I = 0 To 3
                Dim absblock As Int32 = FlashConstants.SysParamStart + I
                t = FlashConstants.getBlockType(myDevice, absblock)
                curBlockTypes(absblock) = t
                If t = FlashConstants.qbt.sysParam Then
                    If ppused Then
                        curBlockTypes(absblock) = FlashConstants.qbt.faultySysParam
                    ElseIf prevT = FlashConstants.qbt.sysParam Then
                        curBlockTypes(absblock) = FlashConstants.qbt.secondSysParam
                    End If
                End If
                prevT = t
            Next
        End If

        ' Only entries that differ from what was drawn are redrawn and copied over.
        For I = 0 To Me.numBlocks - 1
            If prevBlockTypes(I) <> curBlockTypes(I) Then
                updateGgcBlock(I)
                prevBlockTypes(I) = curBlockTypes(I)
            End If
        Next

    End Sub

    Sub updateGgcBlock(ByVal blocknum As Int32)
        ' Cell row is block \ 64 and column is block Mod 64, matching the x + 64*y mapping used
        ' for clicks and cell data.
        ggc.updateThing(blocknum \ 64, blocknum Mod 64)
    End Sub

    Sub reqUpdateBlock(ByVal blockNum As Int32)
        ' Does nothing while curBlockTypes is unallocated, that is, before a device has been
        ' attached.
        If curBlockTypes IsNot Nothing Then
            curBlockTypes(blockNum) = FlashConstants.getBlockType(Me.myDevice, blockNum)

            If (blockNum >= FlashConstants.SysParamStart) AndAlso (blockNum - FlashConstants.SysParamStart < FlashConstants.SysParamCount) Then
                sysParamWasHit = True

            End If

            updateGgcBlock(blockNum)
        End If
    End Sub

    Private Sub getCellValue(ByVal block As Integer, ByRef val As GenGridControl.fullTextThing)
        Select Case prevBlockTypes(block)
            Case FlashConstants.qbt.faultySysParam
                val.setAll(Color.Yellow, Color.Red, 0, "=P=")
            Case FlashConstants.qbt.secondSysParam
                val.setAll(Color.Cyan, Color.Black, 0, "PAR")
            Case FlashConstants.qbt.zapBlock
                val.setAll(Color.Orange, Color.Black, 0, "ZAP")
            Case FlashConstants.qbt.errBlock
                val.setAll(Color.Yellow, Color.Red, 0, "=E=")
            Case FlashConstants.qbt.blankBlock
                val.setAll(Color.Gray, Color.Black, 0, "---")
            Case FlashConstants.qbt.mainParam
                val.setAll(Color.Violet, Color.Black, 0, "CFG")
            Case FlashConstants.qbt.sysParam
                val.setAll(Color.LightCyan, Color.Black, 0, "PAR")
            Case FlashConstants.qbt.logRec
                val.setAll(Color.Tan, Color.Black, 0, "Log")
            Case FlashConstants.qbt.dispos
                val.setAll(Color.Brown, Color.Black, 0, "Dis")
            Case Else

                ' A data block shows its number in three hex digits. Type &HFFFF reads the whole
                ' block and shows '###' in magenta if any byte is not &HFF. &HCEnn shows as '=nn',
                ' and anything else shows as 'xxx'.
                Select Case prevBlockTypes(block)
                    Case Is <= &HFFF
                        val.setAll(Color.LightBlue, Color.Black, 0, prevBlockTypes(block).ToString("X3"))
                    Case &HFFFF
                        Dim allFF As Int32 = 255
                        Dim dat(myDevice.blockSize - 1) As Byte
                        myDevice.readBlock(block, 0, myDevice.blockSize, dat, 0)
                        For I = 0 To myDevice.blockSize - 1
                            allFF = allFF And dat(I)
                        Next
                        If allFF <> 255 Then
                            val.setAll(Color.DarkGray, Color.Magenta, 0, "###")
                        Else
                            val.setAll(Color.DarkGray, Color.Black, 0, "---")
                        End If
                    Case Else
                        If (prevBlockTypes(block) And &HFF00) = &HCE00 Then
                            val.setAll(Color.LightPink, Color.Black, 0, "=" + (prevBlockTypes(block) And &HFF).ToString("X2"))
                        Else
                            val.setAll(Color.Magenta, Color.Orange, 0, "xxx")
                        End If
                End Select

        End Select

        If block = m_selectedPage Then

            ' Or-ing in &HFF000000 forces full opacity on the ARGB value.
            val.border = Color.White.ToArgb Or &HFF000000

        End If
    End Sub

    Dim m_selectedPage As Int32
    Public Property selectedPage As Int32
        Get
            Return m_selectedPage
        End Get
        Set(ByVal value As Int32)
            ' Both the old and the new selection are read again and redrawn, so the border moves.
            reqUpdateBlock(Me.m_selectedPage)
            m_selectedPage = value
            reqUpdateBlock(Me.m_selectedPage)
        End Set
    End Property
    Private Sub myDevice_blockChanged(ByVal sender As Object, ByVal e As ijFlash.blockChangedArgs) Handles myDevice.blockChanged
        ' Only writes that start in the first 16 bytes, where the type header lives, can change a
        ' block's type.
        If e.startOfs < 16 Then

            reqUpdateBlock(e.block)
        End If
    End Sub

    Private Sub ggc_clicked(ByVal sender As Object, ByVal e As GenGridControl.ggClickedEventArgs) Handles ggc.clicked
        selectedPage = e.X + 64 * e.Y
        RaiseEvent pageReq(Me, New pageReqEventArgs(e.X + 64 * e.Y))
    End Sub

    Private Sub ggc_PreUpdateNotify(ByVal sender As Object, ByVal e As GenGridControl.ggPreUpdateNotifyEventArgs) Handles ggc.PreUpdateNotify
        ' Applies pending type changes before the grid asks for cell data.
        updateScan()
    End Sub

    Private Sub ggc_ReqCellData(ByVal sender As Object, ByVal e As GenGridControl.ggReqCellEventArgs) Handles ggc.ReqCellData

        getCellValue(e.x + e.y * 64, e.theDataItem)

    End Sub
End Class
