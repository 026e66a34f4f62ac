' Exposes a COM Internet transfer object from InetCtlsObjects as a designer component. The
' constructor creates one InetClass instance held in Control, and every property, method and the
' StateChanged event forward to it. Optional arguments left as Nothing are swapped for
' Missing.Value before the COM call. The VB6Object attribute carries the type-library names and
' the default member URL. The two CType operators let the wrapper move in and out of VB6Variant
' values.
Imports System.ComponentModel
Imports InetCtlsObjects
Imports DorteTia.VB6Library.Events

<VB6Object("InetCtlsObjects.Inet", TypeLibrary:="InetCtlsObjects", AlternateName:="InetCtls.Inet.1", DefaultMember:="URL", IgnoreMembers:="Left|Top", DependsOnAssemblies:="InetCtlsObjects.dll")> _
<DefaultEvent("StateChanged"), ToolboxItem(True)> _
Public Class VB6Inet
    Inherits VB6Component

    ''' <summary>
    ''' Declared WithEvents, so Control_StateChanged follows whatever object this field holds;
    ''' assigning another object moves the handler to it.
    ''' </summary>
    Private WithEvents Control As InetCtlsObjects.Inet

    ''' <summary>
    ''' Creates the wrapped object at once, so every member below can rely on Control being set.
    ''' </summary>
    Public Sub New()
        Me.Control = New InetClass
    End Sub

    ''' <summary>
    ''' The DefaultValue on each property decides when the designer leaves it out of generated code;
    ''' a value equal to it is never written out, and the COM object's own initial value is used
    ''' instead.
    ''' </summary>
    <DefaultValue(GetType(AccessConstants), "0"), Category("Behavior")> _
    Public Property AccessType() As AccessConstants
        Get
            Return Control.AccessType
        End Get
        Set(ByVal Value As AccessConstants)
            Control.AccessType = Value
        End Set
    End Property
    <DefaultValue(""), Category("Behavior")> _
    Public Property Document() As String
        Get
            Return Control.Document
        End Get
        Set(ByVal Value As String)
            Control.Document = Value
        End Set
    End Property
    <DefaultValue(""), Category("Behavior")> _
    Public Property Password() As String
        Get
            Return Control.Password
        End Get
        Set(ByVal Value As String)
            Control.Password = Value
        End Set
    End Property
    <DefaultValue(GetType(ProtocolConstants), "1"), Category("Behavior")> _
    Public Property Protocol() As ProtocolConstants
        Get
            Return Control.Protocol
        End Get
        Set(ByVal Value As ProtocolConstants)
            Control.Protocol = Value
        End Set
    End Property
    <DefaultValue(""), Category("Behavior")> _
    Public Property Proxy() As String
        Get
            Return Control.Proxy
        End Get
        Set(ByVal Value As String)
            Control.Proxy = Value
        End Set
    End Property
    <DefaultValue(""), Category("Behavior")> _
    Public Property RemoteHost() As String
        Get
            Return Control.RemoteHost
        End Get
        Set(ByVal Value As String)
            Control.RemoteHost = Value
        End Set
    End Property
    <DefaultValue(CShort(80)), Category("Behavior")> _
    Public Property RemotePort() As Short
        Get
            Return Control.RemotePort
        End Get
        Set(ByVal Value As Short)
            Control.RemotePort = Value
        End Set
    End Property
    <DefaultValue(60), Category("Behavior")> _
    Public Property RequestTimeout() As Integer
        Get
            Return Control.RequestTimeout
        End Get
        Set(ByVal Value As Integer)
            Control.RequestTimeout = Value
        End Set
    End Property
    <DefaultValue(""), Category("Behavior"), Localizable(True)> _
    Public Property URL() As String
        Get
            Return Control.URL
        End Get
        Set(ByVal Value As String)
            Control.URL = Value
        End Set
    End Property
    <DefaultValue(""), Category("Behavior")> _
    Public Property UserName() As String
        Get
            Return Control.UserName
        End Get
        Set(ByVal Value As String)
            Control.UserName = Value
        End Set
    End Property

    ''' <summary>
    ''' The read-only status properties are hidden from the property grid and never serialized,
    ''' because they report run-time state of the COM object rather than settings.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hInternet() As Integer
        Get
            Return Control.hInternet
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ResponseCode() As Integer
        Get
            Return Control.ResponseCode
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ResponseInfo() As String
        Get
            Return Control.ResponseInfo
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property StillExecuting() As Boolean
        Get
            Return Control.StillExecuting
        End Get
    End Property

    Public Sub Cancel()
        Control.Cancel()
    End Sub
    ''' <summary>
    ''' Each argument left out arrives as Nothing and is replaced with Missing.Value, which COM
    ''' interop passes as an omitted optional parameter. Passing Nothing straight through would send
    ''' an empty variant instead. For example, Execute(, "GET") sends URL as omitted and Operation
    ''' as "GET".
    ''' </summary>
    Public Sub Execute(Optional ByVal URL As Object = Nothing, Optional ByVal Operation As Object = Nothing, Optional ByVal InputData As Object = Nothing, Optional ByVal InputHdrs As Object = Nothing)
        If URL Is Nothing Then URL = System.Reflection.Missing.Value
        If Operation Is Nothing Then Operation = System.Reflection.Missing.Value
        If InputData Is Nothing Then InputData = System.Reflection.Missing.Value
        If InputHdrs Is Nothing Then InputHdrs = System.Reflection.Missing.Value
        CType(Control, IInet).Execute(URL, Operation, InputData, InputHdrs)
    End Sub
    ''' <summary>
    ''' DataType defaults to icString, so a call without it asks for the chunk as text; Size is
    ''' passed on unchanged.
    ''' </summary>
    Public Function GetChunk(ByVal Size As Integer, Optional ByVal DataType As DataTypeConstants = DataTypeConstants.icString) As Object
        Return CType(Control, IInet).GetChunk(Size, DataType)
    End Function
    ''' <summary>
    ''' An omitted HdrName becomes Missing.Value, the same way as in Execute.
    ''' </summary>
    Public Function GetHeader(Optional ByVal HdrName As Object = Nothing) As String
        If HdrName Is Nothing Then HdrName = System.Reflection.Missing.Value
        Return CType(Control, IInet).GetHeader(HdrName)
    End Function
    ''' <summary>
    ''' The URL gets the same Missing.Value treatment; DataType defaults to icString as in GetChunk.
    ''' </summary>
    Public Function OpenURL(Optional ByVal URL As Object = Nothing, Optional ByVal DataType As DataTypeConstants = DataTypeConstants.icString) As Object
        If URL Is Nothing Then URL = System.Reflection.Missing.Value
        Return CType(Control, IInet).OpenURL(URL, DataType)
    End Function

    Public Event StateChanged As VB6ShortEventHandler
    ''' <summary>
    ''' Re-raises the COM notification through VB6ShortEventDispatcher under the name StateChanged,
    ''' with this wrapper as sender and the state value unchanged.
    ''' </summary>
    Private Sub Control_StateChanged(ByVal state As Short) Handles Control.StateChanged
        VB6ShortEventDispatcher.Raise(Me, "StateChanged", state)
    End Sub

    ''' <summary>
    ''' Both conversions delegate to VB6Variant's generic helpers, so a VB6Variant and this wrapper
    ''' can be assigned to each other.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Inet
        Return VB6Variant.ConvertToType(Of VB6Inet)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6Inet) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Inet)(obj)
    End Operator

End Class
