' Declares the main navigation pages. Each constructor sets the inherited Form to the page's own
' form, and each MainActionGroup returns Nothing rather than a ribbon category.
Imports DevExpress.XtraBars.Ribbon
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.LockView.View.Forms.FormTemplates

Namespace View.NavigationPages.Main
''' <summary>
''' An empty DesignerCategory stops Visual Studio from opening these code-only classes in the
''' designer.
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class ReadWriteNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        MyBase.New()

        Form = New ReadWriteForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
        Return Nothing
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class InterfaceUsersNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        MyBase.New()

        Form = New OperatorEditorForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
        Return Nothing
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class AccessControlNavigationPage
    Inherits NavigationPageTemplate

    ''' <summary>
    ''' There is no explicit MyBase.New here, but Visual Basic calls the parameterless base
    ''' constructor implicitly, so this page starts the same way as the others.
    ''' </summary>
    Public Sub New()
        Form = New AccessControlForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
        Return Nothing
    End Function
End Class

<System.ComponentModel.DesignerCategory("")>
Public Class SettingsNavigationPage
    Inherits NavigationPageTemplate

    Public Sub New()
        MyBase.New()

        Form = New AppSettingsForm
    End Sub

    Public Overrides Function MainActionGroup(ctrl As RibbonControl) As RibbonPageCategory
        Return Nothing
    End Function
End Class
End Namespace
