''' <summary>006 VB6MSHFlexGrid as frmEntryLog and frmManufacturer use it: rows and columns of a bound
''' table, read and written through TextMatrix (row 0 is the header).</summary>
Public Class FlexGridTests

    Private Shared Function NewGrid(rows As Integer) As VB6MSHFlexGrid
        Dim t As New DataTable()
        t.Columns.Add("Name")
        t.Columns.Add("Time")
        For i = 1 To rows
            t.Rows.Add("", "")
        Next
        Dim g As New VB6MSHFlexGrid()
        g.ForceInitialize()
        g.DataSource = t
        Return g
    End Function

    <Fact>
    Public Sub TextMatrixWritesAndReadsCellsAndCounts()
        Dim g = NewGrid(3)
        g.TextMatrix(0, 0) = "Lock"
        For r = 1 To 3
            g.TextMatrix(r, 0) = "L" & r
            g.TextMatrix(r, 1) = "10:0" & r
        Next
        Assert.Equal(4, g.Rows)
        Assert.Equal(2, g.Cols)
        Assert.Equal("Lock", g.TextMatrix(0, 0))
        Assert.Equal("L2", g.TextMatrix(2, 0))
        Assert.Equal("10:03", g.TextMatrix(3, 1))
    End Sub

    <Fact>
    Public Sub ColumnsWithoutDataCountOnlyTheHeaderRow()
        Dim g = NewGrid(0)
        Assert.Equal(1, g.Rows)
        g.DataSource = Nothing
        Assert.Equal(0, g.Rows)
    End Sub

    <Fact>
    Public Sub ColWidthIsInTwipsAndZeroHidesTheColumn()
        Dim g = NewGrid(1)
        Dim twips = CInt(DorteTia.VB6Library.VB6Methods.Screen6.TwipsPerPixelX)
        g.ColWidth(1) = 100 * twips
        Assert.Equal(100 * twips, g.ColWidth(1))
        g.ColWidth(1) = 0
        Dim view = CType(g.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        Assert.False(view.Columns(1).Visible)
    End Sub

    <Fact>
    Public Sub ExportToXlsWritesAWorkbookOfTheCells()
        Dim g = NewGrid(1)
        g.TextMatrix(1, 0) = "Lock 7"
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "entrylog-" & Guid.NewGuid().ToString() & ".xls")
        g.ExportToXls(file)
        Using fs = IO.File.OpenRead(file)
            Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(fs).GetSheetAt(0)
            Assert.Equal("Name", sheet.GetRow(0).GetCell(0).StringCellValue)
            Assert.Equal("Lock 7", sheet.GetRow(1).GetCell(0).StringCellValue)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub RowCountsTheHeaderAndIgnoresRowsPastTheEnd()
        Dim g = NewGrid(2)
        g.Row = 2
        Assert.Equal(2, g.Row)
        g.Row = 5
        Assert.Equal(2, g.Row)
    End Sub
End Class
