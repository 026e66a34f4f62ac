' Sets shared DevExpress export defaults on an ExportOptions instance. Setup hides the PDF
' image-quality option and then fills in the HTML, PDF, print-preview and XLS sub-options, using
' PrintingExportingForm.Title as the sheet name, document title and default file name. The class
' has only shared members and a private constructor, so it is never instantiated.
Imports DevExpress.XtraPrinting

Public NotInheritable Class ExportConfigurator

    Private Sub New()

    End Sub

    Public Shared Sub Setup(exportOptions As ExportOptions)
        ' Hiding this option keeps users from overriding the quality that SetPdfOptions fixes at
        ' Medium.
        exportOptions.SetOptionVisibility(ExportOptionKind.PdfImageQuality, False)

        SetHtmlOptions(exportOptions.Html)
        SetPdfOptions(exportOptions.Pdf)
        SetPrintPreviewOptions(exportOptions.PrintPreview)
        SetXlsOptions(exportOptions.Xls)
    End Sub

    Private Shared Sub SetXlsOptions(xlsExportOptions As XlsExportOptions)
        xlsExportOptions.SheetName = PrintingExportingForm.Title
        xlsExportOptions.ShowGridLines = True
    End Sub
    Private Shared Sub SetPrintPreviewOptions(printPreviewOptions As PrintPreviewOptions)
        printPreviewOptions.DefaultFileName = PrintingExportingForm.Title
    End Sub

    Private Shared Sub SetPdfOptions(pdfExportOptions As PdfExportOptions)
        pdfExportOptions.DocumentOptions.Application = My.Application.Info.ProductName
        pdfExportOptions.DocumentOptions.Title = PrintingExportingForm.Title
        pdfExportOptions.ImageQuality = PdfJpegImageQuality.Medium
    End Sub

    Private Shared Sub SetHtmlOptions(htmlExportOptions As HtmlExportOptions)
        htmlExportOptions.Title = PrintingExportingForm.Title
        ' Writes the HTML as one file split page by page, with images embedded.
        htmlExportOptions.ExportMode = HtmlExportMode.SingleFilePageByPage
        htmlExportOptions.PageBorderColor = Color.Gray
        htmlExportOptions.EmbedImagesInHTML = True
    End Sub

End Class
