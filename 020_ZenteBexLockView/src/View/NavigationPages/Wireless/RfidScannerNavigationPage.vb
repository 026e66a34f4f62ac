' Supplies a navigation page that hosts a RfidScannerForm and contributes a green "Impinj" ribbon
' category. Its one "Actions" page has a Settings group with Read and Save and a Scan group with
' Init and Report. Each button is wired straight to a handler on the hosted form. The category is
' built once, on the first MainActionGroup call, and then cached.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.LockView.View.Forms.FormTemplates

Namespace View.NavigationPages.Wireless

    <System.ComponentModel.DesignerCategory("")>
    Public Class RfidScannerNavigationPage

        Inherits NavigationPageTemplate

        Public Sub New()
            ' The ribbon buttons call methods on the form created here, so MainActionGroup relies
            ' on Form being a RfidScannerForm.
            Form = New RfidScannerForm
        End Sub

        Private _rpg As RibbonPageCategory

        Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
            If TypeOf _rpg Is RibbonPageCategory Then Return _rpg
            _rpg = New RibbonPageCategory("Impinj", Color.Green)

            Dim rp As New RibbonPage("Actions")

            Dim rpgg As New RibbonPageGroup("Settings") With {.ShowCaptionButton = False}
            Dim rpgk As New RibbonPageGroup("Scan") With {.ShowCaptionButton = False}

            Dim blb1 = New BarLargeButtonItem(ctrl.Manager, "Read") With {.Id = ctrl.Manager.GetNewItemId(), .Glyph = My.Resources.Info_32x32}
            ' AddressOf binds to the form instance present at the first build, so replacing Form
            ' afterwards does not rewire the cached buttons.
            AddHandler blb1.ItemClick, AddressOf TryCast(Form, RfidScannerForm).OnReadAlias1
            Dim blb11 = New BarLargeButtonItem(ctrl.Manager, "Save") With {.Id = ctrl.Manager.GetNewItemId(), .Glyph = My.Resources.Save_32x32}
            AddHandler blb11.ItemClick, AddressOf TryCast(Form, RfidScannerForm).OnSaveAlias1

            Dim blb2 = New BarLargeButtonItem(ctrl.Manager, "Init") With {.Id = ctrl.Manager.GetNewItemId(), .Glyph = My.Resources.Play_32x32}
            AddHandler blb2.ItemClick, AddressOf TryCast(Form, RfidScannerForm).OnScan
            Dim blb3 = New BarLargeButtonItem(ctrl.Manager, "Report") With {.Id = ctrl.Manager.GetNewItemId(), .Glyph = My.Resources.Info_32x32}
            AddHandler blb3.ItemClick, AddressOf TryCast(Form, RfidScannerForm).OnScanResults


            rpgg.ItemLinks.AddRange(New BarItem() {blb1, blb11})
            rpgk.ItemLinks.AddRange(New BarItem() {blb2, blb3})

            rp.Groups.AddRange(New RibbonPageGroup() {rpgg, rpgk})
            _rpg.Pages.Add(rp)
            Return _rpg
        End Function

    End Class


End Namespace
