' Ties a connection-test form to a navigation page and supplies the ribbon group shown for that
' page. The constructor sets the inherited Form to a new ConnTestForm. MainActionGroup builds a
' two-row "WiFi Actions" group holding Start and Pause large buttons.
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports ZenteBex.LockView.View.Forms.WiFi
Namespace View.NavigationPages.NarcId
    <DesignerCategory("")>
    Public Class ConnTestNavigationPage
        Inherits ZenteBex.LockView.View.Forms.FormTemplates.NavigationPageTemplate

        Public Sub New()
            MyBase.New()
            Form = New ConnTestForm()
        End Sub

        Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageGroup
            Dim ribbonPage1 As RibbonPageGroup = New RibbonPageGroup("WiFi Actions") With {.ItemsLayout = RibbonPageGroupItemsLayout.TwoRows}
            ' Each button takes its Id from the given ribbon's bar manager, so ids stay unique
            ' within that manager. Every call creates a fresh group and fresh buttons.
            Dim barLargeButtonStart = New BarLargeButtonItem(ctrl.Manager, "Start") With {.Id = ctrl.Manager.GetNewItemId, .Glyph = My.Resources.Play_32x32}
            Dim barLargeButtonStop = New BarLargeButtonItem(ctrl.Manager, "Pause") With {.Id = ctrl.Manager.GetNewItemId, .Glyph = My.Resources.Pause_32x32}
            ribbonPage1.ItemLinks.AddRange(New BarItem() {barLargeButtonStart, barLargeButtonStop})
            AddHandler barLargeButtonStart.ItemClick, Sub(a, b) Console.WriteLine("B1")
            AddHandler barLargeButtonStop.ItemClick, Sub(a, b) Console.WriteLine("B2")
            Return ribbonPage1
        End Function
    End Class
End Namespace
