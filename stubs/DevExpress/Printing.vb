' Stand-in for DevExpress.XtraPrinting, DevExpress.XtraPrintingLinks, the barcode generators and
' BarCodeControl (DevExpress is not to be had). Tables print through System.Drawing.Printing,
' spreadsheets are written by NPOI, barcodes are drawn by ZXing.Net.
Namespace DevExpress.XtraPrinting
    Public Enum ExportOptionKind
        PdfImageQuality
    End Enum
    Public Enum PdfJpegImageQuality
        Lowest
        Low
        Medium
        High
        Highest
    End Enum
    Public Enum HtmlExportMode
        SingleFilePageByPage
    End Enum

    Public Class XlsExportOptions
        Public Property SheetName As String = "Sheet"
        Public Property ShowGridLines As Boolean
    End Class
    Public Class PrintPreviewOptions
        Public Property DefaultFileName As String = "Document"
    End Class
    Public Class PdfDocumentOptions
        Public Property Application As String
        Public Property Title As String
    End Class
    Public Class PdfExportOptions
        Public ReadOnly Property DocumentOptions As New PdfDocumentOptions
        Public Property ImageQuality As PdfJpegImageQuality = PdfJpegImageQuality.Highest
    End Class
    Public Class HtmlExportOptions
        Public Property Title As String
        Public Property ExportMode As HtmlExportMode
        Public Property PageBorderColor As Color
        Public Property EmbedImagesInHTML As Boolean
    End Class
    Public Class ExportOptions
        Private ReadOnly hidden As New HashSet(Of ExportOptionKind)
        Public ReadOnly Property Xls As New XlsExportOptions
        Public ReadOnly Property Pdf As New PdfExportOptions
        Public ReadOnly Property Html As New HtmlExportOptions
        Public ReadOnly Property PrintPreview As New PrintPreviewOptions
        Public Sub SetOptionVisibility(kind As ExportOptionKind, visible As Boolean)
            If visible Then hidden.Remove(kind) Else hidden.Add(kind)
        End Sub
    End Class

    Public Class LinkBase
        Inherits Component
        Public Property PrintingSystem As PrintingSystem
        ''' <summary>The rows to print, as text.</summary>
        Friend Overridable Function Table() As List(Of String())
            Return New List(Of String())
        End Function
        Public Sub Print()
            TablePrinter.Print(Table(), "")
        End Sub
        Public Sub ExportToXls(filePath As String)
            SheetWriter.WriteXls(filePath, Table())
        End Sub
    End Class

    Public Class PrintingSystem
        Inherits Component
        Public ReadOnly Property Links As New List(Of LinkBase)
        Public ReadOnly Property ExportOptions As New ExportOptions
        Public Property Document As Object
        Private Function AllRows() As List(Of String())
            Return Links.SelectMany(Function(l) l.Table()).ToList()
        End Function
        Public Sub Print()
            TablePrinter.Print(AllRows(), ExportOptions.PrintPreview.DefaultFileName)
        End Sub
        Public Sub ExportToXls(filePath As String)
            SheetWriter.WriteXls(filePath, AllRows(), ExportOptions.Xls.SheetName)
        End Sub
    End Class

    ''' <summary>Writes rows of text as an Excel 97-2003 workbook.</summary>
    Friend Module SheetWriter
        Friend Sub WriteXls(filePath As String, rows As List(Of String()), Optional sheetName As String = "Sheet1")
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim sh = wb.CreateSheet(If(String.IsNullOrEmpty(sheetName), "Sheet1", sheetName))
            For r = 0 To rows.Count - 1
                Dim row = sh.CreateRow(r)
                For c = 0 To rows(r).Length - 1
                    Dim d As Double
                    If r > 0 AndAlso Double.TryParse(rows(r)(c), NumberStyles.Float, CultureInfo.CurrentCulture, d) Then
                        row.CreateCell(c).SetCellValue(d)
                    Else
                        row.CreateCell(c).SetCellValue(rows(r)(c))
                    End If
                Next
            Next
            Using fs = IO.File.Create(filePath)
                wb.Write(fs)
            End Using
        End Sub
    End Module

    ''' <summary>Prints rows of text as a plain table.</summary>
    Friend Module TablePrinter
        Private Function Document(rows As List(Of String()), title As String) As PrintDocument
            Dim doc As New PrintDocument With {.DocumentName = If(title, "")}
            Dim nextRow = 0
            AddHandler doc.PrintPage, Sub(s, e)
                                          Dim f = SystemFonts.DefaultFont
                                          Dim y = e.MarginBounds.Top
                                          Dim cols = If(rows.Count = 0, 1, rows.Max(Function(r) r.Length))
                                          Dim w = e.MarginBounds.Width \ Math.Max(1, cols)
                                          While nextRow < rows.Count AndAlso y + f.Height <= e.MarginBounds.Bottom
                                              For c = 0 To rows(nextRow).Length - 1
                                                  e.Graphics.DrawString(rows(nextRow)(c), f, Brushes.Black, New RectangleF(e.MarginBounds.Left + c * w, y, w, f.Height))
                                              Next
                                              y += f.Height + 2
                                              nextRow += 1
                                          End While
                                          e.HasMorePages = nextRow < rows.Count
                                          If Not e.HasMorePages Then nextRow = 0
                                      End Sub
            Return doc
        End Function
        Friend Sub Print(rows As List(Of String()), title As String)
            Document(rows, title).Print()
        End Sub
    End Module
End Namespace

Namespace DevExpress.XtraPrinting.Native
End Namespace

Namespace DevExpress.XtraPrintingLinks
    ''' <summary>Prints a grid's rows, or a layout's captions and editor texts.</summary>
    Public Class PrintableComponentLink
        Inherits XtraPrinting.LinkBase
        Public Property Component As Object
        Public Sub New()
        End Sub
        Public Sub New(ps As XtraPrinting.PrintingSystem)
            PrintingSystem = ps
        End Sub
        Friend Overrides Function Table() As List(Of String())
            Dim gc = TryCast(Component, XtraGrid.GridControl)
            If gc IsNot Nothing Then Return DirectCast(gc.MainView, XtraGrid.Views.Base.ColumnView).ExportTable()
            Dim rows As New List(Of String())
            Dim c = TryCast(Component, Control)
            If c IsNot Nothing Then AddTexts(c, rows)
            Return rows
        End Function
        Private Shared Sub AddTexts(c As Control, rows As List(Of String()))
            For Each child As Control In c.Controls
                If TypeOf child Is XtraGrid.GridControl Then
                    rows.AddRange(DirectCast(DirectCast(child, XtraGrid.GridControl).MainView, XtraGrid.Views.Base.ColumnView).ExportTable())
                ElseIf TypeOf child Is XtraEditors.BaseEdit OrElse child.Controls.Count = 0 Then
                    If child.Text <> "" Then rows.Add({child.Name, child.Text})
                Else
                    AddTexts(child, rows)
                End If
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraPrinting.BarCode
    Public MustInherit Class BarCodeGeneratorBase
        Friend MustOverride ReadOnly Property Format As ZXing.BarcodeFormat
        Friend Overridable Function NewOptions() As ZXing.Common.EncodingOptions
            Return New ZXing.Common.EncodingOptions()
        End Function
    End Class

    Public Class PDF417Generator
        Inherits BarCodeGeneratorBase
        ''' <summary>A truncated symbol is the compact form of PDF417.</summary>
        Public Property TruncateSymbol As Boolean
        Public Property YToXRatio As Single = 3
        Public Property Columns As Integer = 1
        Public Property Rows As Integer = 3
        Friend Overrides ReadOnly Property Format As ZXing.BarcodeFormat
            Get
                Return ZXing.BarcodeFormat.PDF_417
            End Get
        End Property
        Friend Overrides Function NewOptions() As ZXing.Common.EncodingOptions
            Return New ZXing.PDF417.PDF417EncodingOptions With {.Compact = TruncateSymbol}
        End Function
    End Class

    Public Class DataMatrixGenerator
        Inherits BarCodeGeneratorBase
        Friend Overrides ReadOnly Property Format As ZXing.BarcodeFormat
            Get
                Return ZXing.BarcodeFormat.DATA_MATRIX
            End Get
        End Property
        Friend Overrides Function NewOptions() As ZXing.Common.EncodingOptions
            Return New ZXing.Datamatrix.DatamatrixEncodingOptions With {.SymbolShape = ZXing.Datamatrix.Encoder.SymbolShapeHint.FORCE_SQUARE}
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    ''' <summary>Draws Text as the barcode Symbology names, through ZXing.Net.</summary>
    Public Class BarCodeControl
        Inherits Control
        Private _symbology As XtraPrinting.BarCode.BarCodeGeneratorBase = New XtraPrinting.BarCode.PDF417Generator()
        Public Property AutoModule As Boolean
        Public Property ShowText As Boolean = True
        Public Property [Module] As Double = 2
        Public Property HorizontalAlignment As HorzAlignment
        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            Size = New Size(200, 100)
        End Sub
        Public Property Symbology As XtraPrinting.BarCode.BarCodeGeneratorBase
            Get
                Return _symbology
            End Get
            Set(value As XtraPrinting.BarCode.BarCodeGeneratorBase)
                _symbology = value
                Invalidate()
            End Set
        End Property
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
        ''' <summary>The barcode of Text at the given size (Nothing when there is nothing to draw).</summary>
        Public Function GetBarcodeImage(width As Integer, height As Integer) As Bitmap
            If String.IsNullOrEmpty(Text) OrElse _symbology Is Nothing OrElse width <= 0 OrElse height <= 0 Then Return Nothing
            Dim o = _symbology.NewOptions()
            o.Width = width
            o.Height = If(ShowText, Math.Max(1, height - Font.Height), height)
            o.Margin = 2
            Dim w As New ZXing.BarcodeWriter With {.Format = _symbology.Format, .Options = o}
            Return w.Write(Text)
        End Function
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.Clear(BackColor)
            Using bmp = GetBarcodeImage(ClientSize.Width, ClientSize.Height)
                If bmp Is Nothing Then Return
                e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                e.Graphics.DrawImageUnscaled(bmp, 0, 0)
                If ShowText Then TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(0, bmp.Height, ClientSize.Width, Font.Height), ForeColor)
            End Using
        End Sub
    End Class
End Namespace
