' Navigation page that shows the NarcId audit trail form, with a ribbon action group that holds no
' items.
Imports ZenteBex.LockView.View.Documents
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.NavigationPages.Narc
Imports DevExpress.XtraBars.Ribbon

Namespace View.NavigationPages.NarcId

    <System.ComponentModel.DesignerCategory("")>
    Public Class AuditTrailNavigationPage : Inherits NavigationPageTemplate


        Public Sub New()
            MyBase.New

            ' Each page instance creates its own new form when it is constructed.
            Form = New Global.ZenteBex.LockView.View.Forms.NarcIdAuditTrailForm
        End Sub


        Public Overrides Function MainActionGroup(ctrl As RibbonControl) As DevExpress.XtraBars.Ribbon.RibbonPageGroup
            ' A fresh, empty group is returned on each call.
            Return New DevExpress.XtraBars.Ribbon.RibbonPageGroup
        End Function


    End Class

End Namespace
