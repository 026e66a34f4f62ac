' Hosts JColViewerForm as a navigation page and adds no ribbon category, since MainActionGroup
' returns Nothing.
Imports System.ComponentModel
Imports DevExpress.XtraBars.Ribbon
Imports ZenteBex.LockView.View.Forms.FormTemplates

Namespace View.Forms
<DesignerCategory("")>
Public Class JColViewerNavigationPage : Inherits NavigationPageTemplate
    Public Sub New()
        Form = New JColViewerForm()
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
        Return Nothing
    End Function
End Class
End Namespace
