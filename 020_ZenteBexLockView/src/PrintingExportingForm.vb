''' <summary>
''' The print and export window that PrintHelper opens for a layout or grid (its class was missing):
''' it prints the PrintingSystem or exports it to an Excel file, with the options ExportConfigurator
''' sets, named after Title.
''' </summary>
Public Class PrintingExportingForm
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>Title of the document shown; ExportConfigurator names the exports after it.</summary>
    Public Shared Property Title As String = ""

    Private ReadOnly _ps As DevExpress.XtraPrinting.PrintingSystem

    Public Sub New(ps As DevExpress.XtraPrinting.PrintingSystem, title As String)
        _ps = ps
        PrintingExportingForm.Title = title
        Text = title
        ExportConfigurator.Setup(ps.ExportOptions)
        Dim btnExport As New Button With {.Text = "Export to Excel...", .Dock = DockStyle.Top}
        Dim btnPrint As New Button With {.Text = "Print", .Dock = DockStyle.Top}
        AddHandler btnPrint.Click, Sub() _ps.Print()
        AddHandler btnExport.Click, AddressOf OnExport
        Controls.Add(btnExport)
        Controls.Add(btnPrint)
        ClientSize = New Size(260, 60)
    End Sub

    Private Sub OnExport(sender As Object, e As EventArgs)
        Using dlg As New SaveFileDialog With {.Filter = "Excel (*.xls)|*.xls", .FileName = _ps.ExportOptions.PrintPreview.DefaultFileName}
            If dlg.ShowDialog(Me) = DialogResult.OK Then _ps.ExportToXls(dlg.FileName)
        End Using
    End Sub
End Class
