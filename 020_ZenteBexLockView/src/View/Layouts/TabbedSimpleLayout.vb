' Fills a layout control with one tab page per dictionary entry, places each control of that entry
' on the page with its label text hidden, then selects the first tab.
Imports DevExpress.XtraLayout

Namespace View.Layouts
    Public NotInheritable Class TabbedSimpleLayout
        ''' <summary>
        ''' Shared across all calls, so generated tab names keep increasing and stay distinct
        ''' between layouts.
        ''' </summary>
        Private Shared _groupCtx As Integer = 1
        Public Shared Sub Init(ByRef lc As LayoutControl, ByVal pages As Dictionary(Of String, Dictionary(Of String, Control)))
            lc.AllowCustomization = False
            lc.Dock = DockStyle.Fill
            Dim g As TabbedControlGroup = lc.Root.AddTabbedGroup()
            For Each pg In pages
                Dim p As LayoutControlGroup = g.AddTabPage()
                p.Name = "tab" & _groupCtx
                p.Text = pg.Key
                For Each ct In pg.Value
                    Dim i As LayoutControlItem = p.AddItem()
                    i.Name = ct.Key
                    i.Control = ct.Value
                    i.TextVisible = False
                Next
                _groupCtx += 1
            Next
            If g.TabPages.Count > 0 Then g.SelectedTabPageIndex = 0
        End Sub
    End Class
End Namespace
