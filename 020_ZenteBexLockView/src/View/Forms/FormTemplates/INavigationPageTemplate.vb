' Links a navigation page to its data form and its main ribbon category.
Imports DevExpress.XtraBars.Ribbon

Namespace View.Forms.FormTemplates

Public Interface INavigationPageTemplate

    Property Form As INavigationPageFormTemplate

    Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory

End Interface

End Namespace
