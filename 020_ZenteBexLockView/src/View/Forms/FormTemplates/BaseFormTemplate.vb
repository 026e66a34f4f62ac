' Base form that sizes, titles and centres itself when it loads, and builds its layout only once,
' the first time it is shown. Subclasses supply Title, InitSize and SetupLayout. The Load handler
' uses the first two, and the Shown handler calls SetupLayout while Initialized is still false.
' The DevExpress components are created with each instance for subclasses to place; the bar
' manager is bound to this form when it is created.
Imports System.ComponentModel

Namespace View.Forms.FormTemplates
    <DesignerCategory("")>
    Public MustInherit Class BaseFormTemplate
        Inherits DevExpress.XtraEditors.XtraForm
        Implements IBaseFormTemplate

#Region "Imports"
        Public MustOverride ReadOnly Property Title As String Implements IBaseFormTemplate.Title
        Public MustOverride ReadOnly Property InitSize As Size Implements IBaseFormTemplate.InitSize
        Public MustOverride Sub SetupLayout() Implements IBaseFormTemplate.SetupLayout
#End Region

#Region "Properties"
        Public ReadOnly Bar As New DevExpress.XtraBars.BarManager With {.Form = Me}
        Public ReadOnly Bm As New DevExpress.Utils.Behaviors.BehaviorManager
        Public ReadOnly Ex As New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
        Public ReadOnly Lc As New DevExpress.XtraLayout.LayoutControl
        Public ReadOnly Nav As New DevExpress.XtraBars.Navigation.NavigationFrame() With {.AllowTransitionAnimation = DevExpress.Utils.DefaultBoolean.False, .Dock = DockStyle.Fill}
        Public ReadOnly Rb As New DevExpress.XtraBars.Ribbon.RibbonControl() With {
            .ApplicationCaption = "LockView5",
            .ShowApplicationButton = DevExpress.Utils.DefaultBoolean.False,
            .ShowExpandCollapseButton = DevExpress.Utils.DefaultBoolean.False,
            .ToolbarLocation = DevExpress.XtraBars.Ribbon.RibbonQuickAccessToolbarLocation.Hidden,
            .RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.Office2013
        }

        ''' <summary>
        ''' Guards SetupLayout so that later Shown calls, direct or through OnShownA, do not build
        ''' the layout a second time. It is public, so code outside the class can also read or set
        ''' it.
        ''' </summary>
        Public Initialized As Boolean
#End Region

#Region "Methods"
        Public Sub New()
        End Sub

        Public Sub OnLoadA() Handles Me.Load
            ' Using InitSize as the minimum stops the user from shrinking the form below its
            ' starting size. For example, with 800x600 the form opens at 800x600 and cannot be
            ' made smaller.
            MinimumSize = InitSize
            ShowIcon = False
            Size = InitSize
            Text = Title
            CenterToParent()
        End Sub

        Public Sub OnShownA() Handles Me.Shown
            ' The flag is set after SetupLayout returns. If SetupLayout throws, the flag stays
            ' false and the next Shown tries the layout again.
            If Not Initialized Then SetupLayout()

            Initialized = True
        End Sub
#End Region
    End Class
End Namespace
