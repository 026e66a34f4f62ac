' Navigation page that hosts a form template instead of showing it as a window. When its handle is
' created it runs the form's load and shown steps and adopts the form's layout control. When the
' handle is destroyed it runs the form's close step. Form must be set before the handle exists.
Imports System.ComponentModel

Namespace View.Forms.FormTemplates
    <DesignerCategory("")>
    Public MustInherit Class NavigationPageTemplate
        Inherits DevExpress.XtraBars.Navigation.NavigationPage
        Implements INavigationPageTemplate

#Region "Imports"
        Public MustOverride Function MainActionGroup(ctrl As DevExpress.XtraBars.Ribbon.RibbonControl) As DevExpress.XtraBars.Ribbon.RibbonPageCategory _
           Implements INavigationPageTemplate.MainActionGroup
#End Region

#Region "Properties"
        Public Property Form As INavigationPageFormTemplate Implements INavigationPageTemplate.Form
#End Region

#Region "Methods"
        Private Sub MeHandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
            Form.OnLoad()
            Form.OnShown()
            ' Added after OnShown, so the layout control has already been filled by SetupLayout
            ' and moves into this page.
            Controls.Add(Form.GetLayoutControl())
        End Sub

        Private Sub MeHandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
            Form.OnFormClosed()
        End Sub
#End Region
    End Class
End Namespace
