''' <summary>
''' Shows the current values of 128 system parameters as two rows of 64 hex cells. updateParams
''' finds the active system parameter block among blocks 4 to 7 and takes base values from offsets
''' 128 to 255. It then applies the override records that follow and redraws the cells whose value
''' changed. It runs on attach and before each grid refresh, and writes to blocks 4 to 7 request
''' such a refresh.
''' </summary>
Public Class jSParamView
    WithEvents ggc As GenGridControl

    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        MyBase.SetBoundsCore(x, y, 64 * 13 + 2, 16, specified)

    End Sub

    WithEvents myDevice As ijFlash

    ''' <summary>
    ''' A value of -1 marks that no active system parameter block was found.
    ''' </summary>
    Dim currentParams(127) As Integer
    Dim oldParams(127) As Integer

    Private Sub ggc_ReqSetupInfo(ByVal sender As Object, ByVal e As GenGridControl.ggReqSetupEventArgs) Handles ggc.ReqSetupInfo
        Dim xc(63) As Int32
        Dim yc(1) As Int32

        yc(0) = 0
        yc(1) = 7

        For iter = 0 To 63
            ' Cells are 11 pixels wide with a 4-pixel gap after every 4, so cell 4 starts at 48.
            xc(iter) = iter * 11 + iter \ 4 * 4
        Next

        e.XCoords = xc
        e.YCoords = yc

        e.Bounds = New System.Drawing.Rectangle(1, 1, 64 * 13, 14)

        e.bgColor = Color.Purple
    End Sub
    Public Sub New(ByVal jd As ijFlash)
        ggc = New GenGridControl
        ggc.Show()
        ggc.Parent = Me
        attachDevice(jd)
    End Sub
    Public Sub attachDevice(ByVal jd As ijFlash)
        myDevice = jd
        If myDevice IsNot Nothing Then Me.updateParams(True)

    End Sub
    ''' <summary>
    ''' With no argument, the view works on a device of its own with 1024 blocks of 4096 bytes.
    ''' </summary>
    Public Sub New()
        MyClass.New(New jFlash(1024, 4096))
    End Sub

    Private Sub jFlashOverview_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If ggc IsNot Nothing Then ggc.Dispose()
    End Sub

    Public Sub updateParams(ByVal force As Boolean)
        Dim dat(4095) As Byte

        Dim sysparamIdx As Int32 = -1

        ' The active block is the first sysParam block whose predecessor is not also sysParam,
        ' where block 4's predecessor is block 7.
        Dim prevT As Int32 = FlashConstants.getBlockType(myDevice, 7)

        For I = 0 To 3

            Dim t As Int32 = FlashConstants.getBlockType(myDevice, FlashConstants.SysParamStart + I)
            If t = FlashConstants.qbt.sysParam AndAlso prevT <> FlashConstants.qbt.sysParam Then
                sysparamIdx = I + FlashConstants.SysParamStart
                Exit For
            End If
            prevT = t
        Next

        If sysparamIdx >= 0 Then
            myDevice.readBlock(sysparamIdx, 0, 4096, dat, 0)
            For I = 0 To 127
                Me.currentParams(I) = dat(I + 128)
            Next

            For I = 256 To 4094 Step 2
                ' A record is a count n below 128, plus a check byte that makes the pair sum to
                ' 254, then n+1 key/value pairs that fit in the block. A key of 128 or more sets
                ' parameter key-128, and a key below 128 ends the record; later records override
                ' earlier ones. So 00 FE 85 10 sets parameter 5 to &H10.
                If CInt(dat(I)) + dat(I + 1) = 254 AndAlso dat(I) < 128 AndAlso I + 2 * dat(I) + 2 < 4096 Then

                    For j = 1 To dat(I) + 1
                        If dat(I + 2 * j) >= 128 Then

                            Me.currentParams(dat(I + 2 * j) - 128) = dat(I + 2 * j + 1)
                        Else : Exit For
                        End If
                    Next
                End If

            Next
        Else
            For I = 0 To 127
                currentParams(I) = -1
            Next
        End If

        For I = 0 To 127
            ' force redraws all 128 cells, as on attach.
            If currentParams(I) <> oldParams(I) OrElse force Then
                Me.oldParams(I) = Me.currentParams(I)
                Me.ggc.updateThing(I \ 64, I And 63)
            End If
        Next
    End Sub

    Private Sub myDevice_blockChanged(ByVal sender As Object, ByVal e As ijFlash.blockChangedArgs) Handles myDevice.blockChanged
        If (e.block >= 4) And (e.block - 4 < 4) Then
            ggc.reqUpdate()
        End If
    End Sub

    Private Sub ggc_PreUpdateNotify(ByVal sender As Object, ByVal e As GenGridControl.ggPreUpdateNotifyEventArgs) Handles ggc.PreUpdateNotify
        updateParams(False)
    End Sub

    Private Sub ggc_ReqCellData(ByVal sender As Object, ByVal e As GenGridControl.ggReqCellEventArgs) Handles ggc.ReqCellData
        ' Cell index is row * 64 + column, matching updateThing(I \ 64, I And 63).
        Dim idx As Int32 = e.y * 64 + e.x
        If oldParams(idx) < 0 Then
            e.theDataItem.setColors(Color.Yellow, Color.Black)
            e.theDataItem.tl.msg = "XX"
        Else
            e.theDataItem.setColors(Color.Yellow, Color.Black)
            e.theDataItem.tl.msg = hex2(oldParams(idx))
        End If
    End Sub
End Class
