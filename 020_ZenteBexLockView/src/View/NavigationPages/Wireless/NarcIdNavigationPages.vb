' Declares the drug, system, settings and incident navigation pages. Each constructor gives the
' inherited Form a fresh form of its own kind, and each MainActionGroup returns Nothing. Only the
' drug page exposes more: it hands out its form's grid view.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.LockView.View.Forms.FormTemplates

Namespace View.NavigationPages.Wireless
''' <summary>
''' An empty DesignerCategory keeps the designer from opening these code-only classes.
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class DrugNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        Form = New NarcIdDrugForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As DevExpress.XtraBars.Ribbon.RibbonControl) As DevExpress.XtraBars.Ribbon.RibbonPageCategory
        Return Nothing
    End Function

    ''' <summary>
    ''' TryCast yields Nothing if Form has been replaced by another type, and the member access then
    ''' throws NullReferenceException. DirectCast throws InvalidCastException if the grid's main
    ''' view is not a GridView.
    ''' </summary>
    Public Function GetView() As GridView
        Return DirectCast(TryCast(Form, NarcIdDrugForm).Gc1.MainView, GridView)
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class SystemNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        Form = New NarcIdSystemForm()
    End Sub

    Public Overrides Function MainActionGroup(ctrl As DevExpress.XtraBars.Ribbon.RibbonControl) As DevExpress.XtraBars.Ribbon.RibbonPageCategory
        Return Nothing
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class NarcIdSettingsNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        Form = New NarcIdSettingsForm()
    End Sub

    Public Overrides Function MainActionGroup(ctrl As DevExpress.XtraBars.Ribbon.RibbonControl) As DevExpress.XtraBars.Ribbon.RibbonPageCategory
        Return Nothing
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class IncidentNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        Form = New NarcIdIncidentsForm()
    End Sub

    Public Overrides Function MainActionGroup(ctrl As DevExpress.XtraBars.Ribbon.RibbonControl) As DevExpress.XtraBars.Ribbon.RibbonPageCategory
        Return Nothing
    End Function
End Class
End Namespace
