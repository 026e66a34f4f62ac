Imports System.Reflection
Imports VB6Events = DorteTia.VB6Library.Events

''' <summary>
''' Represents a VB6 web browser control.
''' </summary>
<ComponentModel.ToolboxItem(True)> _
<VB6Object("SHDocVwCtl.WebBrowser", TypeLibrary:="SHDocVw", TypeLibraryNamespace:="SHDocVw", IgnoreMembers:="ExtentX|ExtentY|ViewMode|AutoArrange|NoClientEdge|AlignLeft|NoWebView|HideFileNames|SingleClick|SingleSelection|NoFolders|Transparent|ViewID|Location", DefaultMember:="Application")> _
<ComponentModel.DefaultEvent("StatusTextChange")>
Public Class VB6WebBrowser
    Inherits System.Windows.Forms.WebBrowser
    Implements IVB6Control, IClassicDragDrop

    ''' <summary>
    ''' These fields only hold values for members the modern control has no counterpart for.
    ''' Nothing else in this class reads them.
    ''' </summary>
    Private m_AddressBar As Boolean = True
    Private m_FullScreen As Boolean = False
    Private m_MenuBar As Boolean = True
    Private m_Offline As Boolean = False
    Private m_RegisterAsBrowser As Boolean = False
    Private m_Resizable As Boolean = True
    Private m_StatusBar As Boolean = True
    Private m_TheaterMode As Boolean = False
    ''' <summary>
    ''' ToolBar is an Integer, unlike the other flags. Its change event treats any nonzero value
    ''' as True.
    ''' </summary>
    Private m_ToolBar As Integer = 1

    ''' <summary> 
    ''' Gets the underlying .NET component. 
    ''' </summary> 
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.WebBrowser
        Get
            ' The control already is the Windows Forms browser, so it returns itself and not a
            ' separate object.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Gets the Shell.Explorer object underlying this control.
    ''' </summary>
    ''' <returns>The AxInstance object.</returns>
    ''' <remarks>May be null, if the control has not yet been initialized.
    ''' </remarks>
    Public Shadows ReadOnly Property ActiveXInstance As Object
        Get
            ' The base ActiveXInstance stays Nothing until the browser control has been
            ' created. Assigning RegisterAsDropTarget to itself leaves the value unchanged.
            ' The write goes through the base AllowWebBrowserDrop setter, which needs the
            ' ActiveX instance and so causes it to be created. Without this line, the first
            ' read of this property can return Nothing.
            If MyBase.ActiveXInstance Is Nothing Then
                ' Enforces the initialization of the ControlBase
                Me.RegisterAsDropTarget = Me.RegisterAsDropTarget
            End If
            ' Return the Shell.Explorer object underlying this control.
            Return MyBase.ActiveXInstance
        End Get
    End Property

    ''' <summary>
    ''' Supports the AddressBar property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_AddressBar), System.Obsolete("The AddressBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AddressBar() As Boolean
        Get
            Return m_AddressBar
        End Get
        Set(value As Boolean)
            m_AddressBar = value
        End Set
    End Property

    ''' <summary>
    ''' Supports the Application property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Application), System.Obsolete("The Application property isn't supported. This replacement property always returns Nothing."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Application() As Object
        Get
            Return "Microsoft Web Browser Control"
        End Get
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Busy() As Boolean
        Get
            Return Me.IsBusy
        End Get
    End Property

    ''' <summary>
    ''' This shadows the base Document only so the translation attribute can be attached. The
    ''' value is identical to MyBase.Document.
    ''' </summary>
    <ComponentModel.Browsable(False), VB6Translate("Document6", "", VB6WarningID.None), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Document() As System.Windows.Forms.HtmlDocument
        Get
            Return MyBase.Document
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw COM document object. Document, by contrast, returns the managed
    ''' HtmlDocument wrapper.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Document6() As Object
        Get
            ' The document is read late-bound, through reflection on the COM object, so no
            ' typed reference to the HTML object model is needed here. ActiveXInstance is read
            ' twice, and the first read can create the control.
            Dim webBrowserType As System.Type = Me.ActiveXInstance.GetType()
            Return webBrowserType.InvokeMember("Document", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, Me.ActiveXInstance, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Supports the FullName property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property FullName() As String
        Get
            ' The path of the host executable, built from the application path and EXE name.
            ' For example, a path of C:\Apps and an EXE name of MyApp give C:\Apps\MyApp.exe.
            Return IO.Path.Combine(VB6Methods.App6.Path, VB6Methods.App6.EXEName & ".exe")
        End Get
    End Property

    ''' <summary>
    ''' Supports the FullScreen property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FullScreen), System.Obsolete("The FullScreen property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FullScreen() As Boolean
        Get
            Return m_FullScreen
        End Get
        Set(value As Boolean)
            ' The event is raised only when the value actually changes, so assigning the
            ' current value is silent. The field is updated before the event, so handlers that
            ' read FullScreen see the new value.
            If m_FullScreen <> value Then
                m_FullScreen = value
                ' The event name is passed as a string, so it must match the declared event
                ' OnFullScreen. Renaming the event without changing this string breaks the
                ' link.
                VB6Events.VB6BooleanEventDispatcher.Raise(Me, "OnFullScreen", value)
            End If
        End Set
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property LocationName As String
        Get
            ' LocationName is the document title and not the URL.
            Return Me.DocumentTitle
        End Get
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property LocationURL As String
        Get
            ' Url can be Nothing, so it goes through FixNullString rather than calling
            ' ToString on it.
            Return Functions.FixNullString(Me.Url)
        End Get
    End Property

    ''' <summary>
    ''' Supports the MenuBar property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_MenuBar), System.Obsolete("The MenuBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property MenuBar() As Boolean
        Get
            Return m_MenuBar
        End Get
        Set(value As Boolean)
            If m_MenuBar <> value Then
                m_MenuBar = value
                VB6Events.VB6BooleanEventDispatcher.Raise(Me, "OnMenuBar", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Supports the Offline property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Offline), System.Obsolete("The Offline property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Offline() As Boolean
        Get
            Return m_Offline
        End Get
        Set(value As Boolean)
            ' Unlike FullScreen and MenuBar, no change event is raised. The value is only
            ' stored.
            m_Offline = value
        End Set
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Path() As String
        Get
            ' This is the application's folder, not the location of the loaded document.
            Return VB6Methods.App6.Path
        End Get
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property ReadyState As SHDocVw.tagREADYSTATE
        Get
            ' CType converts by numeric value. This is correct only because
            ' WebBrowserReadyState and tagREADYSTATE both number Uninitialized, Loading,
            ' Loaded, Interactive and Complete as 0 through 4. For example, Interactive (3)
            ' comes out as READYSTATE_INTERACTIVE (3).
            Return CType(MyBase.ReadyState, SHDocVw.tagREADYSTATE)
        End Get
    End Property

    ''' <summary>
    ''' Supports the RegisterAsBrowser property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_RegisterAsBrowser), System.Obsolete("The RegisterAsBrowser property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property RegisterAsBrowser() As Boolean
        Get
            Return m_RegisterAsBrowser
        End Get
        Set(value As Boolean)
            m_RegisterAsBrowser = value
        End Set
    End Property

    ''' <summary>
    ''' Supports the RegisterAsDropTarget property, just for symmetry.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RegisterAsDropTarget() As Boolean
        Get
            ' RegisterAsDropTarget maps directly to AllowWebBrowserDrop. ActiveXInstance
            ' relies on this setter to force the control to be created.
            Return MyBase.AllowWebBrowserDrop
        End Get
        Set(ByVal value As Boolean)
            MyBase.AllowWebBrowserDrop = value
        End Set
    End Property

    ''' <summary>
    ''' Supports the Resizable property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Resizable), System.Obsolete("The Resizable property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Resizable() As Boolean
        Get
            Return m_Resizable
        End Get
        Set(value As Boolean)
            m_Resizable = value
        End Set
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Silent() As Boolean
        Get
            ' Silent maps to ScriptErrorsSuppressed, so setting it hides script error dialogs.
            Return Me.ScriptErrorsSuppressed
        End Get
        Set(value As Boolean)
            Me.ScriptErrorsSuppressed = value
        End Set
    End Property

    ''' <summary>
    ''' Supports the StatusBar property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_StatusBar), System.Obsolete("The StatusBar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property StatusBar() As Boolean
        Get
            Return m_StatusBar
        End Get
        Set(value As Boolean)
            If m_StatusBar <> value Then
                m_StatusBar = value
                VB6Events.VB6BooleanEventDispatcher.Raise(Me, "OnStatusBar", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Supports the TheaterMode property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_TheaterMode), System.Obsolete("The TheaterMode property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property TheaterMode() As Boolean
        Get
            Return m_TheaterMode
        End Get
        Set(value As Boolean)
            If m_TheaterMode <> value Then
                m_TheaterMode = value
                VB6Events.VB6BooleanEventDispatcher.Raise(Me, "OnTheaterMode", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Supports the ToolBar property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Toolbar), System.Obsolete("The Toolbar property isn't supported. This replacement property retains the value assigned to it, but has no effect."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ToolBar() As Integer
        Get
            Return m_ToolBar
        End Get
        Set(value As Integer)
            If m_ToolBar <> value Then
                m_ToolBar = value
                ' The event carries a Boolean, while the property keeps the full Integer. Any
                ' nonzero value counts as True. A change from 1 to 2 therefore still raises
                ' OnToolBar with True, even though the Boolean state is the same. A change
                ' from 1 to 0 raises it with False.
                VB6Events.VB6BooleanEventDispatcher.Raise(Me, "OnToolBar", value <> 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Supports the TopLevelContainer property, which isn't available for this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property TopLevelContainer() As Boolean
        Get
            ' There is no top-level container concept here, so the value is always False.
            Return False
        End Get
    End Property

    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Type() As String
        Get
            Return Me.DocumentType
        End Get
    End Property
    Public Sub Navigate(ByVal url As String, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing, Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
        ' This goes through the shadowed ActiveXInstance, so a call made before the control
        ' exists still reaches a created instance. The optional arguments are passed on as
        ' given, including Nothing.
        Functions.InvokeMethod(ActiveXInstance, "Navigate", url, Flags, TargetFrameName, PostData, Headers)
    End Sub
    Public Sub Navigate2(ByVal URL As Object, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing, Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
        Functions.InvokeMethod(ActiveXInstance, "Navigate2", URL, Flags, TargetFrameName, PostData, Headers)
    End Sub
    Public Function GetProperty(ByVal prop As String) As Object
        ' The property is looked up by name on the ActiveX instance and called late-bound.
        Return Functions.InvokeMethod(ActiveXInstance, "GetProperty", prop)
    End Function
    Public Sub PutProperty(ByVal prop As String, ByVal Value As Object)
        Functions.InvokeMethod(ActiveXInstance, "PutProperty", prop, Value)
    End Sub
    Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT, Optional ByVal pvaIn As Object = Nothing, Optional ByRef pvaOut As Object = Nothing)
        ' The arguments go in as one array so a value the call writes back into the fourth
        ' slot can be copied into pvaOut afterwards. The index 3 must stay in step with the
        ' position of pvaOut in this array.
        Dim ActParams() As Object = New Object() {cmdID, cmdexecopt, pvaIn, pvaOut}
        Functions.InvokeMethod(ActiveXInstance, "ExecWB", ActParams)
        ' If nothing is written back, pvaOut keeps whatever the caller passed in.
        pvaOut = ActParams(3)
    End Sub
    Public Function QueryStatusWB(ByVal cmdID As SHDocVw.OLECMDID) As SHDocVw.OLECMDF
        ' The late-bound result comes back as Object and is converted to the OLECMDF flag
        ' type.
        Return CType(Functions.InvokeMethod(ActiveXInstance, "QueryStatusWB", cmdID), SHDocVw.OLECMDF)
    End Function
    Public Sub Refresh2(Optional Level As Object = Nothing)
        ' A missing Level gives a plain refresh. Any other value is converted numerically to
        ' WebBrowserRefreshOption. For example, 3 becomes Completely.
        If Level Is Nothing Then
            MyBase.Refresh()
        Else
            Me.Refresh(CType(Level, WebBrowserRefreshOption))
        End If
    End Sub
    Public Sub ClientToWindow(ByRef pcx As Integer, ByRef pcy As Integer)
        ' The input is treated as screen coordinates and converted to this control's client
        ' coordinates. If the client origin is at screen (100, 50), then (130, 70) becomes
        ' (30, 20). Both ByRef arguments are overwritten.
        Dim Pnt As System.Drawing.Point = Me.PointToClient(New Point(pcx, pcy))
        pcx = Pnt.X
        pcy = Pnt.Y
    End Sub
    Public Sub Quit()
        ' Quit only raises OnQuit. The control is neither closed nor disposed.
        VB6Events.VB6EventDispatcher.Raise(Me, "OnQuit")
    End Sub
    Public Sub ShowBrowserBar(ByVal pvaClsid As Object, Optional ByVal pvarShow As Object = Nothing, Optional ByVal pvarSize As Object = Nothing)
        Functions.InvokeMethod(ActiveXInstance, "ShowBrowserBar", pvaClsid, pvarShow, pvarSize)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_BeforeNavigate2)> _
    Public Shadows Event BeforeNavigate2 As VB6Events.VB6BeforeNavigate2EventHandler
    Protected Overrides Sub OnNavigating(e As WebBrowserNavigatingEventArgs)
        ' The base call comes first, so .NET Navigating handlers run before BeforeNavigate2.
        ' Navigating arguments carry no flags, post data or headers. Those are therefore
        ' always 0, Nothing and Nothing. The URL is an empty string when e.Url is Nothing.
        MyBase.OnNavigating(e)
        ' Raises a BeforeNavigate2 event.
        Dim URL1 As Object = "", Flags As Object = 0, TargetFrame As Object = e.TargetFrameName, PostData As Object = Nothing, Headers As Object = Nothing
        If Not e.Url Is Nothing Then
            URL1 = e.Url.ToString()
        End If
        ' The first argument, the browser object, is always Nothing here. Handlers get only
        ' the URL and frame name from the navigation.
        VB6Events.VB6BeforeNavigate2EventDispatcher.Raise(Me, "BeforeNavigate2", Nothing, URL1, Flags, TargetFrame, PostData, Headers, e.Cancel)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NavigateComplete2)> _
    Public Shadows Event NavigateComplete2 As VB6Events.VB6DocumentCompleteEventHandler
    Protected Overrides Sub OnNavigated(e As WebBrowserNavigatedEventArgs)
        MyBase.OnNavigated(e)
        ' NavigateComplete2 reuses the DocumentComplete handler type and dispatcher because
        ' both pass a browser object and a URL. Url can be Nothing, so it goes through
        ' FixNullString instead of ToString.
        Dim URL As String = Functions.FixNullString(e.Url)
        VB6Events.VB6DocumentCompleteEventDispatcher.Raise(Me, "NavigateComplete2", Nothing, URL)
    End Sub

    ''' <summary>
    ''' This ActiveX event isn't supported if the control is hosted on a Form.
    ''' </summary>
    ''' <remarks>In VB6 this event was raised when the user selected Open in New Window, Save Target As, or Print Target from the pop-up menu and then selected a target in Internet Explorer 4.0. You could use this event in conjunction with the PostWebCrossThreadMessage API function, which enabled you to open the target in a hosted Internet Explorer control.</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents), System.Obsolete("The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form.")> _
    Public Event ClientToHostWindow As VB6Events.VB6ClientToHostWindowEventHandler
    ''' <summary>
    ''' This ActiveX event isn't supported if the control is hosted on a Form.
    ''' </summary>
    ''' <remarks>In VB6 This event was raised only when the Window Visible Property was true.</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents), System.Obsolete("The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form.")> _
    Public Event OnVisible As VB6Events.VB6BooleanEventHandler
    ''' <summary>
    ''' This ActiveX event isn't supported if the control is hosted on a Form.
    ''' </summary>
    ''' <remarks>In VB6 This event was raised when Scripts set the form height</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents), System.Obsolete("The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form.")> _
    Public Event WindowSetHeight As VB6Events.VB6IntegerEventHandler
    ''' <summary>
    ''' This ActiveX event isn't supported if the control is hosted on a Form.
    ''' </summary>
    ''' <remarks>In VB6 This event was raised when Scripts set the form left</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents), System.Obsolete("The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form.")> _
    Public Event WindowSetLeft As VB6Events.VB6IntegerEventHandler
    ''' <summary>
    ''' This ActiveX event isn't supported if the control is hosted on a Form.
    ''' </summary>
    ''' <remarks>In VB6 This event was raised when Scripts set the form top</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents), System.Obsolete("The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form.")> _
    Public Event WindowSetTop As VB6Events.VB6IntegerEventHandler
    ''' <summary>
    ''' This ActiveX event isn't supported if the control is hosted on a Form.
    ''' </summary>
    ''' <remarks>In VB6 This event was raised when Scripts set the form width</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents), System.Obsolete("The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form.")> _
    Public Event WindowSetWidth As VB6Events.VB6IntegerEventHandler
    ''' <summary>
    ''' This ActiveX event isn't supported if the control is hosted on a Form.
    ''' </summary>
    ''' <remarks></remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents), System.Obsolete("The ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, and WindowSetResizable events are never raised if the control is hosted on a .NET form.")> _
    Public Event WindowSetResizable As VB6Events.VB6BooleanEventHandler

    ''' <summary>
    ''' Occurs when the user opens an Internet Explorer window in full-screen view or returns from full-screen view to normal Window view.
    ''' </summary>
    ''' <remarks>True to display the Internet Explorer window in full screen; false to restore the Internet Explorer window to normal view.</remarks>
    Public Event OnFullScreen As VB6Events.VB6BooleanEventHandler

    ''' <summary>
    ''' Occurs when the MenuBar property is changed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnMenuBar As VB6Events.VB6BooleanEventHandler

    ''' <summary>
    ''' Occurs when a custom browser quits (Custom browsers call this event to tell Internet Explorer to release them.)
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnQuit As VB6Events.VB6EventHandler

    ''' <summary>
    ''' Occurs when the StatusBar property is changed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnStatusBar As VB6Events.VB6BooleanEventHandler

    ''' <summary>
    ''' Occurs when the user changes the value of the TheaterMode property with the F11 keyboard shortcut.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnTheaterMode As VB6Events.VB6BooleanEventHandler

    ''' <summary>
    ''' Occurs when the ToolBar property is set.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnToolBar As VB6Events.VB6BooleanEventHandler

    ''' <summary>
    ''' Occurs when there is a change in the state of the Forward and back buttons or their equivalent.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event CommandStateChange As VB6Events.VB6CommandStateChangeEventHandler
    Protected Overrides Sub OnCanGoBackChanged(e As EventArgs)
        MyBase.OnCanGoBackChanged(e)
        ' CommandStateChange uses command 2 for the back button and 1 for the forward button,
        ' the CSC_NAVIGATEBACK and CSC_NAVIGATEFORWARD values. The second argument is the new
        ' enabled state.
        VB6Events.VB6CommandStateChangeEventDispatcher.Raise(Me, "CommandStateChange", 2, Me.CanGoBack)
    End Sub
    Protected Overrides Sub OnCanGoForwardChanged(e As EventArgs)
        MyBase.OnCanGoForwardChanged(e)
        ' Forward availability is reported as command 1. Each button change produces its own
        ' event, so one history step can raise two events.
        VB6Events.VB6CommandStateChangeEventDispatcher.Raise(Me, "CommandStateChange", 1, Me.CanGoForward)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DocumentComplete)> _
    Public Shadows Event DocumentComplete As VB6Events.VB6DocumentCompleteEventHandler
    Protected Overrides Sub OnDocumentCompleted(e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        MyBase.OnDocumentCompleted(e)
        VB6Events.VB6DocumentCompleteEventDispatcher.Raise(Me, "DocumentComplete", Nothing, e.Url.ToString())
    End Sub

    ''' <summary> 
    ''' Raised when the DownloadBegin event is not supported.
    ''' </summary> 
    <System.Obsolete("The DownloadBegin event is not supported. You may use the FileDownload event however."), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DownloadBegin)> _
    Public Shadows Event DownloadBegin As VB6Events.VB6EventHandler

    ''' <summary> 
    ''' Raised when the DownloadComplete event is not supported. 
    ''' </summary> 
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DownloadComplete), System.Obsolete("The DownloadComplete event is not supported. You may use the FileDownload event however.")> _
    Public Shadows Event DownloadComplete As VB6Events.VB6EventHandler

    ''' <summary> 
    ''' Raised when the NavigateError event is not supported. 
    ''' </summary> 
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NavigateError), System.Obsolete("The NavigateError event is not supported.")> _
    Public Shadows Event NavigateError As VB6Events.VB6NavigateErrorEventHandler

    ''' <summary> 
    ''' Raised when the PrintTemplateInstantiation event is not supported. 
    ''' </summary> 
    <System.Obsolete("The PrintTemplateInstantiation event is not supported."), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrintTemplateInstantiation)> _
    Public Shadows Event PrintTemplateInstantiation As VB6Events.VB6WebBrowserObjectEventHandler

    ''' <summary> 
    ''' Raised when the PrintTemplateTeardown event is not supported. 
    ''' </summary> 
    <System.Obsolete("The PrintTemplateTeardown event is not supported."), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrintTemplateTeardown)> _
    Public Shadows Event PrintTemplateTeardown As VB6Events.VB6WebBrowserObjectEventHandler

    ''' <summary> 
    ''' Raised when the PrivacyImpactedStateChange event is not supported. 
    ''' </summary> 
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrivacyImpactedStateChange), System.Obsolete("The PrivacyImpactedStateChange event is not supported.")> _
    Public Shadows Event PrivacyImpactedStateChange As VB6Events.VB6BooleanEventHandler

    ''' <summary> 
    ''' Raised when the PropertyChange event is not supported. 
    ''' </summary> 
    <System.Obsolete("The PropertyChange event is not supported."), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PropertyChange)> _
    Public Shadows Event PropertyChange As VB6Events.VB6StringEventHandler

    ''' <summary> 
    ''' Raised when the SetPhishingFilterStatus event is not supported. 
    ''' </summary> 
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_SetPhishingFilterStatus), System.Obsolete("The SetPhishingFilterStatus event is not supported.")> _
    Public Shadows Event SetPhishingFilterStatus As VB6Events.VB6IntegerEventHandler

    ''' <summary> 
    ''' Raised when the SetSecureLockIcon event is not supported. 
    ''' </summary> 
    <System.Obsolete("The SetSecureLockIcon event is not supported."), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_SetSecureLockIcon)> _
    Public Shadows Event SetSecureLockIcon As VB6Events.VB6IntegerEventHandler

    ''' <summary> 
    ''' Raised when the TitleChange event is not supported. 
    ''' </summary> 
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_TitleChange), System.Obsolete("The TitleChange event is not supported.")> _
    Public Shadows Event TitleChange As VB6Events.VB6StringEventHandler

    ''' <summary> 
    ''' Raised when the UpdatePageStatus event is not supported. 
    ''' </summary> 
    <System.Obsolete("The UpdatePageStatus event is not supported."), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_UpdatePageStatus)> _
    Public Shadows Event UpdatePageStatus As VB6Events.VB6UpdatePageStatusEventHandler

    ''' <summary> 
    ''' Raised when the WindowClosing event is not supported. 
    ''' </summary> 
    <System.Obsolete("The WindowClosing event is not supported."), VB6Annotation(WarningID:=VB6WarningID.WebBrowser_WindowClosing)> _
    Public Shadows Event WindowClosing As VB6Events.VB6WindowClosingEventHandler

    ''' <summary>
    ''' FileDownload
    ''' </summary>
    ''' <remarks></remarks>
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FileDownload)> _
    Public Shadows Event FileDownload As VB6Events.VB6FileDownloadEventHandler
    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FileDownload)> _
    Public Shadows Event FileDownload2 As VB6Events.VB6CancelEventHandler
    Protected Overrides Sub OnFileDownload(e As System.EventArgs)
        MyBase.OnFileDownload(e)
        ' The .NET event carries no arguments, so FileDownload gets fixed values and not ones
        ' taken from e. FileDownload is raised first, then FileDownload2, each time.
        VB6Events.VB6FileDownloadEventDispatcher.Raise(Me, "FileDownload", True, False)
        VB6Events.VB6CancelEventDispatcher.Raise(Me, "FileDownload2", False)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NewWindow2)> _
    Public Shadows Event NewWindow2 As VB6Events.VB6NewWindow2EventHandler
    Protected Overrides Sub OnNewWindow(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnNewWindow(e)
        ' The browser object argument is always Nothing, so handlers cannot supply a target
        ' browser through this event.
        VB6Events.VB6NewWindow2EventDispatcher.Raise(Me, "NewWindow2", Nothing, e.Cancel)
    End Sub

    Public Shadows Event ProgressChange As VB6Events.VB6ProgressChangeEventHandler
    Protected Overrides Sub OnProgressChanged(e As System.Windows.Forms.WebBrowserProgressChangedEventArgs)
        ' The Try covers both the base call and the VB6 dispatch, so an exception from either
        ' set of handlers is discarded here. CInt also throws for progress values outside the
        ' Integer range. For example, a MaximumProgress of 3,000,000,000 is above
        ' 2,147,483,647, so the exception is caught and ProgressChange is not raised for that
        ' update.
        Try
            MyBase.OnProgressChanged(e)
            VB6Events.VB6ProgressChangeEventDispatcher.Raise(Me, "ProgressChange", CInt(e.CurrentProgress), CInt(e.MaximumProgress))
        Catch ex As Exception

        End Try
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_StatusTextChange)> _
    Public Shadows Event StatusTextChange As VB6Events.VB6StringEventHandler
    Protected Overrides Sub OnStatusTextChanged(e As EventArgs)
        MyBase.OnStatusTextChanged(e)
        ' Handlers get the control's current StatusText as the text argument.
        VB6Events.VB6StringEventDispatcher.Raise(Me, "StatusTextChange", Me.StatusText)
    End Sub

    ''' <summary>
    ''' Gets or sets the text associated with this control.
    ''' </summary>
    ''' <remarks>Can throw a VB6Exception.</remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the name of a control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the index for a control in a control array.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Raises an exception when the control isn't enclosed by a control array.</remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the Container for this control
    ''' </summary>
    ''' <remarks>Can throw a VB6Exception.</remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the parent container of the specified control.
    ''' </summary>
    ''' <value></value>
    ''' <returns>The parent container</returns>
    ''' <remarks>Doesn't throw an exception, returns Nothing on failure.</remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Gets a DataBindings object for this control.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Always Nothing.</returns>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DataBindings), System.Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
    Public ReadOnly Property DataBindings As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets the x-coordinate of this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left As Single
        Get
            ' The base value is in pixels and this property uses the container's VB6 scale.
            ' False selects position conversion, and Width passes True for size conversion.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the y-coordinate of this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top As Single
        Get
            ' Same conversion as Left but on the Y axis. The first False marks a position, not
            ' a size.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the height of this control.
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Moves a control and redraws.
    ''' </summary>
    ''' <param name="left">Required. New value for the Left property.</param>
    ''' <param name="top">Optional. New value for the Top property.</param>
    ''' <param name="width">Optional. New value for the Width property.</param>
    ''' <param name="height">Optional. New value for the Height property.</param>
    ''' <remarks>Arguments that are omitted are left unchanged.</remarks>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' preserve missing values
        If top = Single.MinValue Then top = Me.Top
        ' Single.MinValue marks an omitted argument, so a caller who passes Single.MinValue
        ' explicitly gets the current width instead.
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four values go through a single SetBounds call, so the control moves and resizes
        ' in one update. Left and width use the X conversion and top and height use the Y
        ' conversion. True marks a size and False marks a position.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Places this control at the front or back of the z-order within its container.
    ''' </summary>
    ''' <param name="position">0 (the default) to move the control to the front, 1 to move it to the back.</param>
    ''' <remarks></remarks>
    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' Moves the focus to a specified control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub [SetFocus]()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Returns a handle to the control specified.
    ''' </summary>
    ''' <value></value>
    ''' <returns>The handle to the control specified.</returns>
    ''' <remarks>Can raise an exception</remarks>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public ReadOnly Property hWnd As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Gets the underlying .NET component.
    ''' </summary>
    ''' <returns>The underlying Windows Forms component.</returns>
    ''' <remarks>This property is retained for compatibility with the UpgradeWizard tool.</remarks>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property [Object] As Object
        Get
            ' Returns the control itself, as NetObject does.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Occurs when this control loses the input focus
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Event Validate As VB6Events.VB6CancelEventHandler
    Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The base call comes first, so .NET Validating handlers run before the VB6 Validate
        ' event. Both work on the same e, so a Cancel set by either one remains.
        VB6Utils.DispatchValidate(Me, e)
    End Sub
    ''' <summary>
    ''' Gets or sets the Help context ID of this control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Category("Help"), ComponentModel.DefaultValue(0), ComponentModel.Localizable(True)> _
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Dim m_HelpContextID As Integer

    ''' <summary>
    ''' Gets or sets the ContextID to display a pop-up window of context-sensitive Help when an object is clicked with the What's This Help pointer. Integer.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComponentModel.Category("Help"), ComponentModel.DefaultValue(0), ComponentModel.Localizable(True)> _
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Dim m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Processes a pop-up window of context-sensitive Help when an object is clicked with the What's this pointer.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowWhatsThis()
        ' This uses the application's help file with both IDs. HelpContextID and
        ' WhatsThisHelpID are only stored by their properties and are read here and in
        ' OnHelpRequested.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Base help handling, including .NET HelpRequested handlers, runs only when ShowHelp
        ' returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' Gets or sets the icon to be displayed as the pointer in a drag-and-drop operation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Required. Variant</remarks>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), ComponentModel.DefaultValue(GetType(Icon), Nothing)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return Me.m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            Me.m_DragIcon = value
        End Set
    End Property
    Dim m_DragIcon As Bitmap = Nothing

    ''' <summary>
    ''' Gets or sets a value indicating if the control can be manually or automatically dragged
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>DragNode object</remarks>
    <System.ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0")> Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return Me.m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' m_DragMode is not assigned in this setter. SetDragMode receives the field
            ' together with the mouse-move handler used for automatic dragging.
            VB6Utils.SetDragMode(Me, value, Me.m_DragMode, AddressOf Me.Control_MouseMoveDD)
        End Set
    End Property
    Dim m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    ''' <summary>
    ''' Begins a dragging operation.
    ''' </summary>
    ''' <param name="action">Optional. One of the vbDragConstants values specifying the action to be taken. If action is omitted, the default action is begin dragging.</param>
    ''' <remarks>This method can also be called to terminate a manual dragging operation, moving the control if action is 2.</remarks>
    Public Overloads Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Occurs when a manual or automatic drag-and-drop operation is completed on a control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Event DragDrop As VB6Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    ''' <summary>
    ''' Occurs when a drag-and-drop operation is in progress.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Event DragOver As VB6Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' This is called on mouse moves once automatic drag mode has been set up through
        ' SetDragMode.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Occurs when a form or control receives the focus.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Event GotFocus As VB6Events.VB6EventHandler
    Protected Overrides Sub OnEnter(e As EventArgs)
        MyBase.OnEnter(e)
        ' The VB6 GotFocus event is raised from OnEnter, after the base Enter handling. The
        ' base GotFocus event name is shadowed by the VB6 event.
        VB6Events.VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' Occurs when a form or control loses the focus.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Event LostFocus As VB6Events.VB6EventHandler
    Protected Overrides Sub OnLeave(e As EventArgs)
        MyBase.OnLeave(e)
        ' The VB6 LostFocus event is raised from OnLeave, after the base Leave handling.
        VB6Events.VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' Implicit conversion from VB6Variant to VB6WebBrowser
    ''' </summary>
    ''' <param name="var">Variant to be converted</param>
    ''' <returns>Converted VB6WebBrowser object</returns>
    ''' <remarks>Raises an error if the conversion isn't possible</remarks>
    Public Overloads Shared Widening Operator CType(var As VB6Variant) As VB6WebBrowser
        ' Conversion failures are raised by VB6Variant, not here.
        Return VB6Variant.ConvertToType(Of VB6WebBrowser)(var)
    End Operator
    ''' <summary>
    ''' Implicit conversion from VB6WebBrowser to VB6Variant
    ''' </summary>
    ''' <param name="obj">Object to be converted</param>
    ''' <returns>Converted VB6Variant</returns>
    ''' <remarks>Raises an error if the conversion isn't possible</remarks>
    Public Overloads Shared Widening Operator CType(obj As VB6WebBrowser) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6WebBrowser)(obj)
    End Operator

End Class
