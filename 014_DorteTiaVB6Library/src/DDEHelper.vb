' Links VB6-style forms and controls across windows by sending serialized DDEData messages with
' WM_COPYDATA. A form registers as the source (server) by putting a named window property on its
' handle; a control registers as a client by finding that property with EnumWindows and sending
' Register. While a link is active, the helper is attached to its control's handle as a
' NativeWindow, so WndProc receives incoming WM_COPYDATA messages and dispatches them by command.
' The server keeps one DDEClient per client window handle, and each DDEClient forwards changes of
' its source control back to that client. SendMessage is synchronous, so the receiver's m.Result
' comes back as the send result, and Integer.MinValue in that result means refusal.
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports DorteTia.VB6Library.Events

Partial Friend Class DDEHelper
Inherits NativeWindow
Implements IDisposable

    Friend Const WM_COPYDATA As Integer = &H4A
    Friend Const WM_DESTROY = &H2

    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure COPYDATASTRUCT
        ''' <summary>
        ''' Sequential layout mirrors the Win32 COPYDATASTRUCT: a pointer-sized tag, a byte count
        ''' and a pointer to the bytes.
        ''' </summary>
        Dim dwData As IntPtr
        Dim cbData As Integer
        Dim lpData As IntPtr
    End Structure

    Private Delegate Function EnumWindowsProc(ByVal hwnd As IntPtr, ByVal lParam As Integer) As Integer
    Private Declare Function GetProp Lib "user32.dll" Alias "GetPropA" (ByVal hwnd As IntPtr, ByVal lpString As String) As Integer
    Private Declare Function SetProp Lib "user32.dll" Alias "SetPropA" (ByVal hwnd As IntPtr, ByVal lpString As String, ByVal hData As IntPtr) As Integer
    Private Declare Function RemoveProp Lib "user32.dll" Alias "RemovePropA" (ByVal hwnd As IntPtr, ByVal lpString As String) As Integer
    Private Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' The COPYDATASTRUCT is passed ByRef, so the receiver gets a pointer to it in LParam; the
    ''' return value is the receiver's m.Result.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As Integer

    ''' <summary>
    ''' Values start at 1, so a zero command never matches any case in ProcessCopyDataMessage.
    ''' </summary>
    Friend Enum DDECommand
        [Register] = 1
        [UnRegister]
        [Notify]
        [Execute]
        [Request]
        [SetValue]
        [PokeValue]
        [HandleChanged]
        [SourceClosed]
    End Enum

    <Serializable()> _
    Public Class DDEData
        Implements IDisposable

        ''' <summary>
        ''' Sender, Number and Text are meaning-dependent per command: for Register, Number carries
        ''' the link mode and Text the link item. The unmanaged buffer is built last, after all
        ''' fields are set, because CopyToStructure serializes Me.
        ''' </summary>
        Public Sub New(command As DDECommand, sender As IntPtr, number As Integer, text As String, Optional image As Image = Nothing)
            Me.Command = command
            Me.Sender = sender
            Me.Number = number
            Me.Text = text

            If Not image Is Nothing Then
                'convert image to byte array
                Dim ms As New System.IO.MemoryStream()
                ' The image travels as BMP bytes and is rebuilt by Picture on the receiving side.
                image.Save(ms, Imaging.ImageFormat.Bmp)
                Bytes = ms.GetBuffer
            End If

            CDS = CopyToStructure()
        End Sub

        Public ReadOnly Command As DDECommand
        Public ReadOnly Sender As IntPtr
        Public ReadOnly Number As Integer
        Public ReadOnly Text As String
        Public ReadOnly Bytes() As Byte

        'further sends use the same structure, if it hasn't been disposed
        <NonSerialized()> _
        Private CDS As COPYDATASTRUCT

        Public ReadOnly Property Picture As Image
            Get
                ' A new Image is decoded from Bytes on every read; messages built without an image
                ' return Nothing.
                If Bytes Is Nothing Then Return Nothing
                Dim ms As New System.IO.MemoryStream(Bytes)
                Return Image.FromStream(ms)
            End Get
        End Property

        Private Function CopyToStructure() As COPYDATASTRUCT
            Dim formatter As New BinaryFormatter
            Dim ms As New System.IO.MemoryStream
            ' CDS is marked NonSerialized, so only the public fields end up in the payload.
            formatter.Serialize(ms, Me)
            ms.Flush()

            Dim data As Byte() = ms.GetBuffer()
            Dim dataSize As Integer = data.Length

            'create an unmanaged copy of the data - make sure it is freed when disposing
            Dim dataPtr As IntPtr = Marshal.AllocCoTaskMem(dataSize)
            Marshal.Copy(data, 0, dataPtr, dataSize)

            Dim CDS As New COPYDATASTRUCT With {
                .dwData = IntPtr.Zero,  'we use our own BinaryFormatter
                .cbData = dataSize,
                .lpData = dataPtr
            }

            Return CDS
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Zeroing lpData makes a second Dispose do nothing.
            If Not CDS.lpData.Equals(IntPtr.Zero) Then
                Marshal.FreeCoTaskMem(CDS.lpData)
                CDS.lpData = IntPtr.Zero
            End If
        End Sub

        Public Function Send(targetWindow As IntPtr, senderWindow As IntPtr) As Integer
            Return SendMessage(targetWindow, WM_COPYDATA, senderWindow, CDS)
        End Function

        Public Shared Function CreateFromPointer(ptr As IntPtr) As DDEData
            ' LParam of a WM_COPYDATA message points at the sender's COPYDATASTRUCT, which is
            ' valid only while the message is being handled, hence the immediate copy into managed
            ' memory.
            Dim o As Object = Marshal.PtrToStructure(ptr, GetType(COPYDATASTRUCT))
            Dim CDS As COPYDATASTRUCT = If(o Is Nothing, Nothing, DirectCast(o, COPYDATASTRUCT))

            Dim length As Integer = CDS.cbData
            Dim Data(length - 1) As Byte
            Marshal.Copy(CDS.lpData, Data, 0, length)

            Dim ms As New System.IO.MemoryStream(Data)
            Dim fm As New BinaryFormatter
            fm.Binder = New DDEDataBinder()
            Dim dde As DDEData
            Try
                ' Returns Nothing both when the binder rejects a type and when the payload is not
                ' a DDEData, so ProcessCopyDataMessage then leaves the message to the base window
                ' procedure.
                dde = TryCast(fm.Deserialize(ms), DDEData)
            Catch ex As SerializationException
                Return Nothing
            End Try
            Return dde
        End Function
    End Class

    'only the types that make up a DDEData message may be deserialized
    Private NotInheritable Class DDEDataBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            ' Matching is on the full type name only; the assembly name is ignored, so the same
            ' types resolve even if the sending process names its assembly differently.
            Dim allowed As Type() = {GetType(DDEData), GetType(DDECommand), GetType(IntPtr), GetType(Byte())}
            For Each t As Type In allowed
                If t.FullName = typeName Then Return t
            Next
            Throw New SerializationException("Unexpected type in DDE data: " & typeName)
        End Function
    End Class

    ''' <summary>
    ''' Server-side record of one registered client window: which control it is linked to and in
    ''' which mode. With LinkItem "*" SourceControl stays Nothing, and the record then only serves
    ''' Register, UnRegister and Execute.
    ''' </summary>
    Private Class DDEClient
        Implements IDisposable

        Public ReadOnly Owner As DDEHelper
        ''' <summary>
        ''' Window handle of the client, also the key under which the server stores this record.
        ''' </summary>
        Public Handle As IntPtr
        Public ReadOnly SourceControl As Control
        Public ReadOnly LinkMode As VBRUN.LinkModeConstants
        Private ChangeHandler As VB6EventHandler

        Public Sub New(owner As DDEHelper, handle As IntPtr, sourceControl As Control, linkMode As VBRUN.LinkModeConstants)
            Me.Owner = owner
            Me.Handle = handle
            Me.SourceControl = sourceControl
            Me.LinkMode = linkMode

            If sourceControl Is Nothing Then Return

            'hook up the change event only when needed
            If linkMode = VBRUN.LinkModeConstants.vbLinkSource OrElse _
            linkMode = VBRUN.LinkModeConstants.vbLinkNotify Then
                ChangeHandler = AddressOf Control_Changed
                If TypeOf sourceControl Is VB6TextBox Then
                    AddHandler DirectCast(sourceControl, VB6TextBox).Change, ChangeHandler
                ElseIf TypeOf sourceControl Is VB6Label Then
                    AddHandler DirectCast(sourceControl, VB6Label).Change, ChangeHandler
                ElseIf TypeOf sourceControl Is VB6PictureBox Then
                    AddHandler DirectCast(sourceControl, VB6PictureBox).Change, ChangeHandler
                End If
            End If
        End Sub

        ''' <summary>
        ''' Pushes to the client on every Change of the source control: a Notify mode client only
        ''' gets a data-less Notify, any other mode gets SetValue with the current text or picture.
        ''' The server form's handle is passed as the sender.
        ''' </summary>
        Private Sub Control_Changed()
            Dim dde As DDEData
            If LinkMode = VBRUN.LinkModeConstants.vbLinkNotify Then
                dde = GetDDEData(DDECommand.Notify, False)
            Else
                dde = GetDDEData(DDECommand.SetValue, True)
            End If
            If dde Is Nothing Then Return

            dde.Send(Handle, Owner.ControlHandle)
            dde.Dispose()
        End Sub

        Public Function GetDDEData(command As DDECommand, includeData As Boolean) As DDEData
            If SourceControl Is Nothing Then Return Nothing
            ' Notify messages carry no value, so no image or text is serialized.
            If Not includeData Then Return New DDEData(command, Nothing, 0, "")

            If IsTextBoxOrLabel(SourceControl) Then
                Return New DDEData(command, Nothing, 0, SourceControl.Text)
            Else
                ' Any source control that is not a text box or label is treated as a picture box;
                ' RegisterClient accepts any control found by name.
                Dim pic As VB6PictureBox = DirectCast(SourceControl, VB6PictureBox)
                Return New DDEData(command, Nothing, 0, "", pic.Picture)
            End If
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only handlers that the constructor actually attached are removed, matching its mode
            ' and type checks.
            If ChangeHandler Is Nothing OrElse SourceControl Is Nothing Then Return
            If TypeOf SourceControl Is VB6TextBox Then
                RemoveHandler DirectCast(SourceControl, VB6TextBox).Change, ChangeHandler
            ElseIf TypeOf SourceControl Is VB6Label Then
                RemoveHandler DirectCast(SourceControl, VB6Label).Change, ChangeHandler
            ElseIf TypeOf SourceControl Is VB6PictureBox Then
                RemoveHandler DirectCast(SourceControl, VB6PictureBox).Change, ChangeHandler
            End If
        End Sub
    End Class

    ''' <summary>
    ''' True while a link or server registration is in place and the helper is attached to the
    ''' control handle; every public Link method and the message processing check it.
    ''' </summary>
    Private Active As Boolean
    Private ReadOnly Control As Control
    ''' <summary>
    ''' The handle the client registered with, sent as Sender on UnRegister so the server finds its
    ''' dictionary key.
    ''' </summary>
    Private OriginalHandle As IntPtr
    Private WindowPropertyName As String = ""
    Private DDEClients As Dictionary(Of IntPtr, DDEClient)
    ''' <summary>
    ''' Window of the source form found at registration; target of Execute, Poke, Request and
    ''' UnRegister.
    ''' </summary>
    Private DDEServer As IntPtr
    Private m_LinkMode As VBRUN.LinkModeConstants = VBRUN.LinkModeConstants.vbLinkNone
    Private m_LinkTopic As String = ""
    Private m_LinkItem As String = ""
    Private m_LinkTimeout As Short = 50

    Public Sub New(control As Control)
        Me.Control = control
        AddHandler control.Disposed, AddressOf Control_Disposed
        ' Only a form acts as server, so only a form ever holds clients; LinkSend and the server
        ' handlers rely on this dictionary existing on the form's helper.
        If IsDDEServer Then DDEClients = New Dictionary(Of IntPtr, DDEClient)() 'make sure DDEClients is not Nothing
    End Sub

    Private Sub Control_Disposed(sender As Object, e As System.EventArgs)
        Dispose()
    End Sub

    Private Sub Form_Closed(sender As Object, e As System.EventArgs)
    End Sub

    Private ReadOnly Property IsDDEServer As Boolean
        Get
            Return TypeOf Control Is VB6Form
        End Get
    End Property

    Private ReadOnly Property ControlHandle As IntPtr
        Get
            Return Control.Handle
        End Get
    End Property

    Private ReadOnly Property IVB6Control As IVB6Control
        Get
            Return TryCast(Control, IVB6Control)
        End Get
    End Property

    Private ReadOnly Property VB6Form As VB6Form
        Get
            Return TryCast(Control, VB6Form)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Inactive helpers have no property, handle or clients to release.
        If Not Active Then Return

        If IsDDEServer Then
            UnregisterAsServer()
        Else
            UnregisterAsClient()
        End If
    End Sub

    Public Property LinkMode As VBRUN.LinkModeConstants
        Get
            Return m_LinkMode
        End Get
        Set(value As VBRUN.LinkModeConstants)
            ' Accepts only the range vbLinkNone to vbLinkNotify; other values raise the invalid
            ' property value error.
            If value < VBRUN.LinkModeConstants.vbLinkNone OrElse value > VBRUN.LinkModeConstants.vbLinkNotify Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            'for a source, we don't check linksource validation
            If value <> VBRUN.LinkModeConstants.vbLinkNone AndAlso IsDDEServer Then
                ' While designing or while the form is being built, the mode is only stored;
                ' registration then waits for a later change through SetModeTopicItem.
                If VB6Utils.IsDesignMode OrElse VB6Form.ObjectIsInitializing Then
                    m_LinkMode = value
                    Return
                End If

                If LinkTopic.Length = 0 Then
                    Err.Raise(297,, "Can't set LinkMode; invalid LinkTopic")
                End If
            End If

            ' Uses the stored topic and item, so the link state is recomputed with the new mode
            ' before it is stored.
            SetModeTopicItem(value, LinkTopic, LinkItem)

            'setmodetopicitem doesn't set the mode to 0 when no active link could be registered, so do it now
            If value <> VBRUN.LinkModeConstants.vbLinkNone AndAlso Not Active Then value = VBRUN.LinkModeConstants.vbLinkNone

            ' Example: a text box with topic "App|Form1" but empty LinkItem set to vbLinkSource is
            ' not registered by SetModeTopicItem, Active stays False, and the stored mode becomes
            ' vbLinkNone.
            m_LinkMode = value
        End Set
    End Property

    Public Property LinkTopic As String
        Get
            Return m_LinkTopic
        End Get
        Set(value As String)
            value = Functions.FixNullString(value)
            ' A client topic must name application and topic separated by "|", for example
            ' "App|Form1"; a server topic has no such rule.
            If Not IsDDEServer AndAlso value.Length > 0 AndAlso Not value.Contains("|") Then VB6Errors.InvalidPropertyValue(Nothing)

            ' The new value is passed before it is stored, because SetModeTopicItem would
            ' otherwise still see the old topic.
            SetModeTopicItem(LinkMode, value, LinkItem)
            m_LinkTopic = value
        End Set
    End Property

    Public Property LinkItem As String
        Get
            Return m_LinkItem
        End Get
        Set(value As String)
            SetModeTopicItem(LinkMode, LinkTopic, value)
            m_LinkItem = value
        End Set
    End Property

    Public Property LinkTimeout As Short
        Get
            Return m_LinkTimeout
        End Get
        Set(value As Short)
            m_LinkTimeout = value
        End Set
    End Property

    Public Sub LinkExecute(command As String)
        CheckIsActive()
        Dim dde As DDEData = New DDEData(DDECommand.Execute, ControlHandle, 0, command)
        ' A receiving form returns Integer.MinValue unless its LinkExecute handler cleared the
        ' flag, which is turned into error 285 here.
        Dim rslt As Integer = dde.Send(DDEServer, ControlHandle)
        dde.Dispose()
        If rslt = Integer.MinValue Then Err.Raise(285,, "Foreign application won't perform DDE method or operation")
    End Sub

    Public Sub LinkPoke()
        CheckIsActive()
        Dim dde As DDEData = Nothing
        ' A text box or label sends its Text; any other control is cast to a picture box and sends
        ' its picture.
        If IsTextBoxOrLabel(Control) Then
            dde = New DDEData(DDECommand.PokeValue, ControlHandle, 0, Control.Text)
        Else
            Dim pic As VB6PictureBox = DirectCast(Control, VB6PictureBox)
            dde = New DDEData(DDECommand.PokeValue, ControlHandle, 0, "", pic.Picture)
        End If
        dde.Send(DDEServer, ControlHandle)
        dde.Dispose()
    End Sub

    Public Sub LinkRequest()
        CheckIsActive()
        ' Asks the server for the current value; the answer arrives later as a separate SetValue
        ' message handled by SetValue.
        Dim dde As DDEData = New DDEData(DDECommand.Request, ControlHandle, 0, "")
        dde.Send(DDEServer, ControlHandle)
        dde.Dispose()
    End Sub

    Public Sub LinkSend()
        ' Controls other than picture boxes may only call LinkSend when the configuration allows
        ' it.
        If Not TypeOf Control Is PictureBox AndAlso Not VB6Config.DDEAllowLinkSend Then VB6Errors.ObjectDoesntSupportPropertyOrMethod(Nothing)

        Dim Form As VB6Form = TryCast(Control.Parent, VB6Form)
        If Form Is Nothing Then Return

        ' Scans the parent form's client records and pushes the current value to each client
        ' linked to this control, with the form's handle as sender.
        For Each client As DDEClient In Form.DDEHelper.DDEClients.Values
            If client.SourceControl IsNot Control Then Continue For
            Dim dde = client.GetDDEData(DDECommand.SetValue, True)
            If dde Is Nothing Then Continue For
            dde.Send(client.Handle, Form.Handle)
            dde.Dispose()
        Next
    End Sub

    Private Sub CheckIsActive()
        If Not Active Then Err.Raise(293,, "DDE Method invoked with no channel open")
    End Sub

#Region "Server/Client registration"

    Private GetWindowByProperty_PropName As String
    Private GetWindowByProperty_RetVal As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' EnumWindows is called with lParam 0, so the searched name and the result are passed to the
    ''' callback through the two fields above. Returns IntPtr.Zero when no top-level window has the
    ''' property.
    ''' </summary>
    Friend Function GetWindowByProperty(propName As String) As IntPtr
        GetWindowByProperty_RetVal = IntPtr.Zero
        GetWindowByProperty_PropName = propName
        EnumWindows(AddressOf EnumWindow_CBK, 0)
        Return GetWindowByProperty_RetVal
    End Function

    Private Function EnumWindow_CBK(hwnd As IntPtr, lParam As Integer) As Integer
        ' A registered server stores its own handle as the property value, so a match yields a
        ' nonzero value; returning 0 stops the enumeration at the first match.
        If GetProp(hwnd, GetWindowByProperty_PropName) Then
            GetWindowByProperty_RetVal = hwnd
            Return 0
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Both sides lower-case the name, so they meet regardless of case. Example: a server with
    ''' title "MyApp" and topic "Form1" sets "DDESourceWindow=myapp|form1", and a client with topic
    ''' "MyApp|Form1" builds the same string from its topic alone.
    ''' </summary>
    Private Function GetSourceWindowPropertyName(appTitle As String, Optional linkTopic As String = "") As String
        Dim PropName As String = "DDESourceWindow=" + appTitle.ToLower
        If linkTopic.Length > 0 Then PropName += "|" + linkTopic.ToLower
        Return PropName
    End Function

    Private Shared Function IsTextBoxOrLabel(ctrl As Object) As Boolean
        Return TypeOf ctrl Is VB6TextBox OrElse TypeOf ctrl Is VB6Label
    End Function

    ''' <summary>
    ''' Registers or unregisters only when the wanted state differs from Active. A server wants mode
    ''' vbLinkSource with a topic; a client wants any mode but vbLinkNone plus a topic and an item.
    ''' Changing topic or item while already active therefore keeps the existing registration.
    ''' </summary>
    Private Sub SetModeTopicItem(linkMode As VBRUN.LinkModeConstants, linkTopic As String, linkItem As String)
        If VB6Utils.IsDesignMode Then Return
        If IsDDEServer Then
            If VB6Form.ObjectIsInitializing Then Return
            Dim server As Boolean = linkMode = VBRUN.LinkModeConstants.vbLinkSource AndAlso linkTopic <> ""
            If server = Active Then Return

            If server Then RegisterAsServer(linkTopic) Else UnregisterAsServer()
        Else
            Dim client As Boolean = linkMode <> VBRUN.LinkModeConstants.vbLinkNone AndAlso linkTopic <> "" AndAlso linkItem <> ""
            If client = Active Then Return

            If client Then RegisterAsClient(linkMode, linkTopic, linkItem) Else UnregisterAsClient()
        End If
    End Sub

#End Region

#Region "Window Procedure"

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' A processed WM_COPYDATA is not passed on to the control's own window procedure.
        If ProcessCopyDataMessage(m) Then Return
        MyBase.WndProc(m)
    End Sub

    Friend Function ProcessCopyDataMessage(ByRef m As Message) As Boolean
        ' Messages that are not WM_COPYDATA, or that arrive while the link is inactive, go to the
        ' normal window procedure.
        If m.Msg <> WM_COPYDATA OrElse Not Active Then Return False

        'retrieves the DDE command info data
        Dim DDE As DDEData = DDEData.CreateFromPointer(m.LParam)
        If DDE Is Nothing Then Return False

        'assume handled until proven otherwise
        m.Result = New IntPtr(1)

        Select Case DDE.Command
            Case DDECommand.Register
                'receiver
                If RegisterClient(DDE) Then m.Result = New IntPtr(Integer.MinValue)
            Case DDECommand.UnRegister
                'receiver
                UnregisterClient(DDE)
            Case DDECommand.Notify
                'receiver (client)
                NotifyClient(DDE)
            Case DDECommand.Execute
                'receiver
                If ExecuteCommand(DDE) Then m.Result = New IntPtr(Integer.MinValue)
            Case DDECommand.Request
                'receiver (source)
                RequestValue(DDE)
            Case DDECommand.SetValue
                'receiver (client)
                SetValue(DDE)
            Case DDECommand.PokeValue
                'receiver (source)
                PokeValue(DDE)
            Case DDECommand.HandleChanged
                HandleChanged(DDE)
            Case DDECommand.SourceClosed
                'receiver (client)
                SourceClosed(DDE)
        End Select

        ' Any successfully deserialized DDEData counts as processed, including commands with no
        ' matching case.
        Return True
    End Function

#End Region

#Region "Server"

    Private Sub RegisterAsServer(linkTopic As String)
        ' The property marks this form's window so clients can find it by application title and
        ' topic.
        WindowPropertyName = GetSourceWindowPropertyName(VB6Config.DDEAppTitle, linkTopic)
        SetProp(ControlHandle, WindowPropertyName, ControlHandle)
        ' Attaching to the form's handle is what routes incoming WM_COPYDATA messages to WndProc.
        AssignHandle(ControlHandle)
        Active = True
    End Sub

    Private Sub UnregisterAsServer()
        If Not Active Then Return

        ' Each client gets SourceClosed and its change handlers are detached before the records
        ' are dropped; the form raises LinkClose once per client.
        For Each dClient As DDEClient In DDEClients.Values
            VB6Utils.DispatchEvent(VB6Form, "LinkClose")
            Dim dde As DDEData = New DDEData(DDECommand.SourceClosed, Nothing, 0, "")
            If dde IsNot Nothing Then
                dde.Send(dClient.Handle, Handle)
                dde.Dispose()
                dClient.Dispose()
            End If
        Next
        DDEClients.Clear()

        ' Handle is the attached window here, so this must happen before ReleaseHandle.
        RemoveProp(Handle, WindowPropertyName)
        ReleaseHandle()
        Active = False
    End Sub

#End Region

#Region "Client"

    Private Sub RegisterAsClient(linkMode As VBRUN.LinkModeConstants, linkTopic As String, linkItem As String)
        'LinkOpen is only called for the client
        Dim cancel As Short = 0
        ' A nonzero cancel from the LinkOpen handler leaves the control unlinked and Active False.
        VB6ByrefShortEventDispatcher.Raise(IVB6Control, "LinkOpen", cancel)
        If cancel Then Return

        ' The client topic is passed as the application title, since it already holds "app|topic".
        Dim propName As String = GetSourceWindowPropertyName(linkTopic)
        DDEServer = GetWindowByProperty(propName)
        If DDEServer.Equals(IntPtr.Zero) Then Err.Raise(282,, "No foreign application responded to DDE Initiate")

        ' The link mode travels in Number and the item name in Text, as RegisterClient reads them.
        Dim dde As DDEData = New DDEData(DDECommand.Register, ControlHandle, CShort(linkMode), linkItem)
        Dim rslt As Integer = dde.Send(DDEServer, ControlHandle)
        dde.Dispose()
        If rslt = Integer.MinValue Then Return

        AssignHandle(ControlHandle)
        Active = True
        OriginalHandle = ControlHandle

        ' A mode vbLinkSource client fetches the current value once right after linking; later
        ' values come through the source's Change events.
        If linkMode = VBRUN.LinkModeConstants.vbLinkSource Then LinkRequest()
    End Sub

    Private Sub UnregisterAsClient()
        Dim dde As DDEData = New DDEData(DDECommand.UnRegister, OriginalHandle, 0, "")
        ' Sent before ReleaseHandle, while Handle still refers to the control's window.
        dde.Send(DDEServer, Handle)
        dde.Dispose()
        Active = False
        ReleaseHandle()

        VB6Utils.DispatchEvent(IVB6Control, "LinkClose")
    End Sub

#End Region

#Region "Client things"

    Private Function RegisterClient(dde As DDEData) As Boolean
        ' The LinkOpen handler can set the first array element to a nonzero value to refuse the
        ' link.
        Dim params = New Object() {CShort(0)}
        VB6Utils.DispatchEvent(VB6Form, "LinkOpen", params)
        If CShort(params(0)) Then
            VB6Utils.DispatchEvent(VB6Form, "LinkClose")
            Return True
        End If

        Dim Handle = dde.Sender
        ' A second Register from the same window replaces the earlier record, raising LinkClose
        ' for it first.
        If DDEClients.ContainsKey(Handle) Then UnregisterClient(dde)

        Dim linkMode As VBRUN.LinkModeConstants = dde.Number
        Dim linkItem As String = dde.Text
        Dim sourceControl As Control = Nothing
        If linkItem <> "*" Then
            ' The item names a control on this form; an unknown name refuses the link.
            sourceControl = VB6Utils.GetControlFromName(Control, linkItem)
            If sourceControl Is Nothing Then Return True
        End If
        Dim client As DDEClient = New DDEClient(Me, Handle, sourceControl, linkMode)
        DDEClients.Add(Handle, client)

        Return False
    End Function

    Private Sub UnregisterClient(dde As DDEData)
        Dim Handle As IntPtr = dde.Sender
        If Not DDEClients.ContainsKey(Handle) Then Return

        VB6Utils.DispatchEvent(VB6Form, "LinkClose")
        DDEClients.Item(Handle).Dispose()
        DDEClients.Remove(Handle)
    End Sub

    ''' <summary>
    ''' Runs on the client. In Notify mode only the LinkNotify event is raised; in vbLinkSource mode
    ''' the message's text or picture is applied to the control.
    ''' </summary>
    Private Sub NotifyClient(dde As DDEData)
        If LinkMode = VBRUN.LinkModeConstants.vbLinkNotify Then
            VB6Utils.DispatchEvent(IVB6Control, "LinkNotify")
        ElseIf LinkMode = VBRUN.LinkModeConstants.vbLinkSource Then
            If IsTextBoxOrLabel(Control) Then
                Control.Text = dde.Text
            Else
                DirectCast(Control, VB6PictureBox).Picture = dde.Picture
            End If
        End If
    End Sub

    Private Function ExecuteCommand(dde As DDEData) As Boolean
        Dim Form As VB6Form = DirectCast(Control, VB6Form)
        'executes actions on form
        Dim command As String = dde.Text
        ' Starts as refused; the LinkExecute handler must set it to 0 to accept the command,
        ' otherwise the sender receives Integer.MinValue and raises error 285.
        Dim exitFlag As Short = -1
        VB6LinkExecuteEventDispatcher.Raise(Form, "LinkExecute", command, exitFlag)

        Return exitFlag <> 0
    End Function

    Private Sub RequestValue(dde As DDEData)
        'computes a value and pass it to the client
        Dim client As DDEClient = Nothing
        ' Requests from windows that never registered are ignored.
        If Not DDEClients.TryGetValue(dde.Sender, client) Then Return

        Dim sdde = client.GetDDEData(DDECommand.SetValue, True)
        If sdde Is Nothing Then Exit Sub
        ' The reply goes to the requesting window as SetValue, where SetValue stores it.
        sdde.Send(dde.Sender, ControlHandle)
        sdde.Dispose()
    End Sub

#End Region

#Region "Server things"

    ''' <summary>
    ''' Runs on the client: a text box or label takes the text, any other control is treated as a
    ''' picture box and takes the picture.
    ''' </summary>
    Private Sub SetValue(dde As DDEData)
        'gets a value from the source
        If IsTextBoxOrLabel(Control) Then
            Control.Text = dde.Text
        Else
            DirectCast(Control, VB6PictureBox).Picture = dde.Picture
        End If
    End Sub

    Private Sub PokeValue(dde As DDEData)
        'stores a value in the source control
        'notify has no effect on source
        Dim DDEClient As DDEClient = Nothing
        ' Pokes are applied only for registered clients that are linked to a control; a "*" link
        ' has nothing to store into.
        If Not DDEClients.TryGetValue(dde.Sender, DDEClient) Then Return
        If DDEClient.SourceControl Is Nothing Then Return

        If IsTextBoxOrLabel(DDEClient.SourceControl) Then
            DDEClient.SourceControl.Text = dde.Text
        Else
            Dim Pic As VB6PictureBox = DirectCast(DDEClient.SourceControl, VB6PictureBox)
            Pic.Picture = dde.Picture
        End If
    End Sub

    Private Sub SourceClosed(dde As DDEData)
        ' Runs on the client after the source shut down; no UnRegister is sent back, the link is
        ' just dropped locally.
        Active = False
        ReleaseHandle()
        VB6EventDispatcher.Raise(IVB6Control, "LinkClose")
    End Sub

    ' the source control got a new window: later requests and pokes go there
    Private Sub HandleChanged(dde As DDEData)
        ' Only the stored target handle changes; Active and the client's attachment stay as they
        ' are.
        DDEServer = dde.Sender
    End Sub

#End Region

End Class
