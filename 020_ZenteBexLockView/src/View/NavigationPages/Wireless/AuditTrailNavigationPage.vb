' A navigation page that shows a new NarcIdAuditTrailForm and supplies no main action group for
' the ribbon.
Imports DevExpress.XtraBars.Ribbon
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.LockView.View.Forms.FormTemplates

Namespace View.NavigationPages.Wireless
  ''' <summary>
  ''' An empty designer category keeps Visual Studio from opening this class in the designer.
  ''' </summary>
  <System.ComponentModel.DesignerCategory("")>
  Public Class AuditTrailNavigationPage
        Inherits NavigationPageTemplate

        Public Sub New()
            Form = New NarcIdAuditTrailForm
        End Sub

        Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
            Return Nothing
        End Function

    End Class

End Namespace
