''' <summary>
''' Form that shows one ijFlash device through several child views, wired up once the form loads.
''' Page requests from the overview drive the hex view, and the query button runs text lookups
''' against the same device.
''' </summary>
Public Class frmNewFlashView

    Private WithEvents theDevice As ijFlash

    Public Sub New(theDevice As ijFlash)
        Me.theDevice = theDevice

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Turns the form red when the device raises Disposing, as a visible cue that the shown data
    ''' may no longer be live.
    ''' </summary>
    Private Sub theDevice_Disposing(sender As Object, e As EventArgs) Handles theDevice.Disposing
        Me.BackColor = Color.Red
    End Sub

    Private Sub JFlashOverview1_pageReq(sender As Object, e As jFlashOverview.pageReqEventArgs) Handles JFlashOverview1.pageReq
        HexView4k1.pageNumber = e.newPage
    End Sub

    Private Sub frmFlashView2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        JFlashOverview1.attachDevice(theDevice)
        HexView4k1.attachDevice(theDevice)
        JSParamView1.attachDevice(theDevice)
        VblockLister1.attachDevice(theDevice)
    End Sub

    Private Sub GenGridControl1_ReqCellData(sender As Object, e As GenGridControl.ggReqCellEventArgs)
        e.theDataItem = New GenGridControl.fullTextThing(Color.Red, Color.Brown, 0, "HEY")
    End Sub

    Private Sub GenGridControl1_ReqSetupInfo(sender As Object, e As GenGridControl.ggReqSetupEventArgs)
        Dim xc(3) As Integer
        Dim yc(3) As Integer
        ' Builds four evenly spaced grid lines: x at 0, 16, 32, 48 and y at 0, 8, 16, 24.
        For ct = 0 To 3
            xc(ct) = ct * 16
            yc(ct) = ct * 8
        Next
        e.XCoords = xc
        e.YCoords = yc
        e.bgColor = Color.Yellow
    End Sub

    Private Sub btnQuery_Click(sender As Object, e As EventArgs) Handles btnQuery.Click
        If txtQuery.Text = "m" Then
            txtResult.Text = testVMap(theDevice)
        Else
            Dim k As Integer
            ' Input is read as bare hex, so "1F" gives 31; a "0x" prefix or a sign fails and shows
            ' "Blah".
            If Integer.TryParse(txtQuery.Text, Globalization.NumberStyles.AllowHexSpecifier, Nothing, k) Then
                txtResult.Text = "Blocks:" & vbCrLf & findVblocks(theDevice, k)
            Else
                txtResult.Text = "Blah"
            End If

        End If
    End Sub
End Class
