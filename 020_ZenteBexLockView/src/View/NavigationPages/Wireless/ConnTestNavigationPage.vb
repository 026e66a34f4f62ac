' Supplies a navigation page whose content is a new WiFiForm. Its ribbon contribution is a green
' "WiFi" category with one "Actions" page holding Start and Pause large buttons. The category is
' built on the first MainActionGroup call and then cached, so the buttons are created only once.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Forms.Wireless

Namespace View.NavigationPages.Wireless

    <System.ComponentModel.DesignerCategory("")>
    Public Class ConnTestNavigationPage

        Inherits NavigationPageTemplate

        Public Sub New()
            Form = New WiFiForm
        End Sub

        Private _rpg As RibbonPageCategory

        Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
            ' TypeOf on Nothing is False, so only the first call builds the category; later calls
            ' return the cached one and ignore ctrl.
            If TypeOf _rpg Is RibbonPageCategory Then Return _rpg
            _rpg = New RibbonPageCategory("WiFi", Color.Green)

            Dim rp As New RibbonPage("Actions")
            Dim rpg As New RibbonPageGroup("Actions") With {.ShowCaptionButton = False}

            ' Item IDs come from the manager of the control passed on that first call.
            Dim bl1 = New BarLargeButtonItem(ctrl.Manager, "Start") With {.Id = ctrl.Manager.GetNewItemId(), .Glyph = My.Resources.Play_32x32}
            AddHandler bl1.ItemClick,
                Sub(sender As Object, e As ItemClickEventArgs)
                    Console.WriteLine("B1")
                End Sub

            Dim bl2 = New BarLargeButtonItem(ctrl.Manager, "Pause") With {.Id = ctrl.Manager.GetNewItemId(), .Glyph = My.Resources.Pause_32x32}
            AddHandler bl2.ItemClick,
                Sub(sender As Object, e As ItemClickEventArgs)
                    Console.WriteLine("B2")
                End Sub

            rpg.ItemLinks.AddRange(New BarItem() {bl1, bl2})

            rp.Groups.Add(rpg)
            _rpg.Pages.Add(rp)
            Return _rpg
        End Function

    End Class


End Namespace
