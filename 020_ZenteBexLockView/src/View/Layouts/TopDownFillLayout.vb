' Builds a new fill-docked, non-customizable LayoutControl that holds each given control in list
' order, with its caption hidden and aligned top-left, and returns it for the caller to place.
Imports System.Windows.Forms
Imports DevExpress.XtraLayout

Namespace View.Layouts
Public NotInheritable Class TopDownFillLayout
    Public Sub New()

    End Sub

    Public Function Init(ByVal controls As List(Of Control)) As LayoutControl
        Dim lc As New LayoutControl()
        lc.Dock = DockStyle.Fill
        lc.AllowCustomization = False

        For Each control In controls
            Dim lci = lc.AddItem("", control)
            lci.TextVisible = False
            lci.ControlAlignment = Drawing.ContentAlignment.TopLeft
        Next

        Return lc
    End Function
End Class


End Namespace
