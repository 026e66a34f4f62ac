' Four navigation pages for the NarcId area. Each constructor binds one form to the template's
' Form property, and each MainActionGroup returns a new empty ribbon group, so no page adds ribbon
' actions. Only the drug page adds a helper, GetView, which reaches into its form's grid.
Imports DevExpress.XtraBars.Ribbon
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports DevExpress.XtraGrid.Views.Grid

Namespace View.NavigationPages.NarcId
<System.ComponentModel.DesignerCategory("")>
Public Class DrugNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        Form = New Forms.NarcIdDrugForm()
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageGroup
        ' Builds a new empty group on every call.
        Return New RibbonPageGroup()
    End Function

    Public Function GetView() As GridView
        ' This works only while Form is a NarcIdDrugForm; otherwise TryCast yields Nothing and
        ' reading Gc1 throws NullReferenceException. CType throws InvalidCastException if Gc1's
        ' main view is not a GridView.
        Return CType(TryCast(Form, Forms.NarcIdDrugForm).Gc1.MainView, GridView)
    End Function
End Class


<System.ComponentModel.DesignerCategory("")>
Public Class SystemNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        ' Same pattern as the drug page, but the system page has no grid helper.
        Form = New Forms.NarcIdSystemForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageGroup
        Return New RibbonPageGroup
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class NarcIdSettingsNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        Form = New Forms.NarcIdSettingsForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageGroup
        Return New RibbonPageGroup
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class IncidentNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        Form = New Forms.NarcIdIncidentsForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageGroup
        Return New RibbonPageGroup
    End Function
End Class
End Namespace
