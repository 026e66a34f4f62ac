' Opens a print preview and export window for either a whole layout control or a single grid.
' Before that, it turns on detail printing in each grid view so detail rows print too. Each
' overload builds a new printing system holding one component link and shows the preview form
' without blocking.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrintingLinks

Namespace Helpers
Public Module PrintHelper

    ''' <summary>
    ''' Preview Print for Layout Form objs (LC, GCs)
    ''' </summary>
    Sub SendToPrintExport(ByRef lc As LayoutControl, ByRef ctrls As ICollection, title As String)
        ' Only grids found among ctrls get detail printing, while the layout control itself is the
        ' printed component.
        For Each gc As GridControl In AllControlsByType(Of GridControl)(ctrls)
            For Each gv As GridView In gc.Views.OfType(Of GridView)
                gv.OptionsPrint.PrintDetails = True
            Next
        Next
        Dim ps = New PrintingSystem()
        Dim pcl As PrintableComponentLink = New PrintableComponentLink With {.Component = lc}
        ps.Links.Add(pcl)
        Dim f As New PrintingExportingForm(ps, title)
        f.Show()
    End Sub
    ''' <summary>
    ''' Preview Print and Export for a GC
    ''' </summary>
    Sub SendToPrintExport(ByRef gc As GridControl, title As String)
        For Each gv As GridView In gc.Views.OfType(Of GridView)
            gv.OptionsPrint.PrintDetails = True
        Next
        Dim ps = New PrintingSystem()
        Dim pcl As PrintableComponentLink = New PrintableComponentLink With {.Component = gc}
        ps.Links.Add(pcl)
        Dim f As New PrintingExportingForm(ps, title)
        f.Show()
    End Sub

End Module
End Namespace
