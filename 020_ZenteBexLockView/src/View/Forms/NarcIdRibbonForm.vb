' Builds a single-page ribbon window whose buttons switch a navigation frame between feature
' pages, plus a refresh action and an export action. The constructor only creates the ribbon, its
' three groups, nine buttons and the status bar. The pages, the click handlers and the first page
' selection are all set up later in MeShown. Because of that, any button-to-page lookup depends on
' MeShown having filled the frame. Export reads whichever page is selected at click time.
Option Explicit On

Imports System.Windows.Forms
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.NavigationPages.Wireless
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraBars.Ribbon
Imports System.ComponentModel
Imports ZenteBex.LockView.Helpers
Imports DevExpress.XtraLayout
Imports System.Collections

Namespace View.Forms
    <DesignerCategory("")>
    Public Class NarcIdRibbonForm
        Inherits RibbonForm

        ''' <summary>
        ''' Controls created once in the constructor; the ribbon's Manager also owns every button
        ''' below.
        ''' </summary>
        Private ReadOnly _rb As RibbonControl
        Private ReadOnly _nav As NavigationFrame
        Private ReadOnly _gr1 As RibbonPageGroup
        Private ReadOnly _gr2 As RibbonPageGroup
        Private ReadOnly _gr3 As RibbonPageGroup
        Private ReadOnly _pg1 As RibbonPage

        ''' <summary>
        ''' Nine ribbon buttons whose click behaviour is attached only in MeShown, not here.
        ''' </summary>
        Private ReadOnly _btn1 As BarLargeButtonItem
        Private ReadOnly _btn2 As BarLargeButtonItem
        Private ReadOnly _btn3 As BarLargeButtonItem
        Private ReadOnly _btn4 As BarLargeButtonItem
        Private ReadOnly _btn5 As BarLargeButtonItem
        Private ReadOnly _btn6 As BarLargeButtonItem
        Private ReadOnly _btn7 As BarLargeButtonItem
        Private ReadOnly _btn8 As BarLargeButtonItem
        Private ReadOnly _btn9 As BarLargeButtonItem
        Private ReadOnly _rbs As RibbonStatusBar

        Public Sub New()
            ' Hides the application button, the expand/collapse button and the quick access
            ' toolbar, leaving just the page tabs and groups.
            _rb = New RibbonControl With {.ApplicationCaption = "LockView5", .ShowApplicationButton = DefaultBoolean.False, .ShowExpandCollapseButton = DefaultBoolean.False, .ToolbarLocation = RibbonQuickAccessToolbarLocation.Hidden, .RibbonStyle = RibbonControlStyle.MacOffice}
            ' Transitions are turned off, so a button click swaps the page at once; the frame
            ' fills whatever client area the ribbon and status bar leave.
            _nav = New NavigationFrame With {.AllowTransitionAnimation = DefaultBoolean.False, .Dock = DockStyle.Fill}
            _gr1 = New RibbonPageGroup("Edit") With {.ShowCaptionButton = False}
            _gr2 = New RibbonPageGroup("View") With {.ShowCaptionButton = False}
            _gr3 = New RibbonPageGroup("Actions") With {.ShowCaptionButton = False}

            _pg1 = New RibbonPage("NarcID")
            ' Each button is created against the ribbon's own bar manager and takes the next free
            ' item id from it, so ids stay unique within that manager.
            _btn1 = New BarLargeButtonItem(_rb.Manager, "Dashboard") With {.Id = _rb.Manager.GetNewItemId}
            _btn1.Glyph = My.Resources.Resources.Home_32x32
            _btn2 = New BarLargeButtonItem(_rb.Manager, "Tags") With {.Id = _rb.Manager.GetNewItemId}
            _btn2.Glyph = My.Resources.Resources.Tag_32x32
            _btn3 = New BarLargeButtonItem(_rb.Manager, "Audit Trail") With {.Id = _rb.Manager.GetNewItemId}
            _btn3.Glyph = My.Resources.Resources.BOChangeHistory_32x32
            _btn4 = New BarLargeButtonItem(_rb.Manager, "Incidents") With {.Id = _rb.Manager.GetNewItemId}
            _btn4.Glyph = My.Resources.Resources.Warning_32x32
            _btn5 = New BarLargeButtonItem(_rb.Manager, "Box Inventory") With {.Id = _rb.Manager.GetNewItemId}
            _btn5.Glyph = My.Resources.Resources.Column2_32x32
            _btn6 = New BarLargeButtonItem(_rb.Manager, "Consumption Report") With {.Id = _rb.Manager.GetNewItemId}
            _btn6.Glyph = My.Resources.Resources.Information_32x32
            _btn7 = New BarLargeButtonItem(_rb.Manager, "Settings") With {.Id = _rb.Manager.GetNewItemId}
            _btn7.Glyph = My.Resources.Resources.Properties_32x32
            _btn8 = New BarLargeButtonItem(_rb.Manager, "Refresh Lock") With {.Id = _rb.Manager.GetNewItemId}
            _btn8.Glyph = My.Resources.Resources.Refresh_32x32
            _btn9 = New BarLargeButtonItem(_rb.Manager, "Export Page") With {.Id = _rb.Manager.GetNewItemId}
            _btn9.Glyph = My.Resources.Resources.Export_32x32

            ' Binding the status bar to the ribbon makes it part of the ribbon form's chrome.
            _rbs = New RibbonStatusBar With {
                .Ribbon = _rb,
                .Parent = Me
            }

            ShowIcon = False
            ShowMdiChildCaptionInParentTitle = True
            Size = New Drawing.Size(1000, 600)

            ' One caption-less static item, so the status bar shows an empty area.
            _rbs.ItemLinks.Add(New BarStaticItem)

            ' Edit gets Tags, Incidents and Settings; View gets Dashboard, Audit Trail, Box
            ' Inventory and Consumption Report; Actions gets Refresh Lock and Export Page.
            _gr1.ItemLinks.AddRange({_btn2, _btn4, _btn7})
            _gr2.ItemLinks.AddRange({_btn1, _btn3, _btn5, _btn6})
            _gr3.ItemLinks.AddRange({_btn8, _btn9})

            _pg1.Groups.AddRange({_gr1, _gr2, _gr3})

            _rb.Pages.AddRange({_pg1})
            ' The fill-docked frame comes first in the collection, so WinForms lays it out last
            ' and it takes only the space the ribbon and status bar leave.
            Controls.AddRange({_nav, _rb, _rbs})
        End Sub

        ''' <summary>
        ''' Repaints the ribbon each time the frame's selected page changes.
        ''' </summary>
        Private Sub OnSelectedPageChanged(sender As Object, e As EventArgs)
            _rb.Refresh()
        End Sub

        Public Sub MeShown() Handles Me.Shown
            ' Pages are created here rather than in the constructor, so they exist only once the
            ' form is shown. Every lookup below finds its page by type, not by position.
            _nav.Pages.AddRange(New NavigationPageBase() {
                                New AuditTrailNavigationPage,
                                New ConsumptionReportNavigationPage,
                                New DrugNavigationPage,
                                New DrugNavigationPage,
                                New IncidentNavigationPage,
                                New InventoryNavigationPage,
                                New NarcIdSettingsNavigationPage,
                                New SystemNavigationPage})
            AddHandler _nav.SelectedPageChanged, AddressOf OnSelectedPageChanged

            AddHandler _btn1.ItemClick, Sub(ByVal a, b)
                                            ' Dashboard opens the same System page that is
                                            ' selected by default at the end of this method.
                                            _nav.SelectedPage = _nav.Pages.OfType(Of SystemNavigationPage).First
                                        End Sub
            AddHandler _btn2.ItemClick, Sub(ByVal a, b)
                                            ' DrugNavigationPage is in the list twice; First
                                            ' returns the earlier instance, so Tags always opens
                                            ' that one.
                                            _nav.SelectedPage = _nav.Pages.OfType(Of DrugNavigationPage).First
                                        End Sub
            AddHandler _btn3.ItemClick, Sub(ByVal a, b)
                                            _nav.SelectedPage = _nav.Pages.OfType(Of AuditTrailNavigationPage).First
                                        End Sub
            AddHandler _btn4.ItemClick, Sub(ByVal a, b)
                                            _nav.SelectedPage = _nav.Pages.OfType(Of IncidentNavigationPage).First
                                        End Sub
            AddHandler _btn5.ItemClick, Sub(ByVal a, b)
                                            _nav.SelectedPage = _nav.Pages.OfType(Of InventoryNavigationPage).First
                                        End Sub
            AddHandler _btn6.ItemClick, Sub(ByVal a, b)
                                            _nav.SelectedPage = _nav.Pages.OfType(Of ConsumptionReportNavigationPage).First
                                        End Sub
            AddHandler _btn7.ItemClick, Sub(ByVal a, b)
                                            _nav.SelectedPage = _nav.Pages.OfType(Of NarcIdSettingsNavigationPage).First
                                        End Sub
            AddHandler _btn8.ItemClick, Sub(ByVal a, b)
                                            ' Refresh Lock leaves the selected page as it is and
                                            ' calls modLockServ with fixed arguments.
                                            modLockServ.UpdateConnectedLock(True, 12)
                                        End Sub
            AddHandler _btn9.ItemClick, Sub(ByVal s, e)
                                            PrintMe()
                                        End Sub

            ' Runs last, after SelectedPageChanged is already hooked, so the opening page goes
            ' through the same path as a later button click.
            _nav.SelectedPage = _nav.Pages.OfType(Of SystemNavigationPage).First
        End Sub

        ''' <summary>
        ''' Exports the page that is currently shown. It casts the page to NavigationPageTemplate,
        ''' takes its hosted form's layout control and that control's child collection, and hands
        ''' both to PrintHelper.
        ''' </summary>
        Private Sub PrintMe()
            Dim form As NavigationPageTemplate = TryCast(_nav.SelectedPage, NavigationPageTemplate)
            Dim lcCtrl As LayoutControl = form.Form.GetLayoutControl
            Dim lcCon As ICollection = form.Form.GetLayoutControl.Controls
            PrintHelper.SendToPrintExport(lcCtrl, lcCon, "")
        End Sub

    End Class
End Namespace
