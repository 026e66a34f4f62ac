' Wraps a late-bound Winsock COM object so it can be used as a designer component with VB6-style
' members. The constructor creates an event dispatcher for this instance, then creates the COM
' object and passes it the dispatcher. Properties and methods forward to that object, which is
' held in Control and shared by every member. GetData, PeekData and SendData(Object) check the
' runtime type of the value and call the matching typed member of the COM object. Dispose releases
' the object, and any member used after Dispose runs against Nothing.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

<VB6Object("MSWinsockLib.Winsock", AlternateName:="MSWinsock.Winsock.1", TranslateEvents:="Close=CloseEvent6,Connect=ConnectEvent6", DependsOnComClasses:="VB6SupportLib.Winsock", IgnoreMembers:="Left|Top", DefaultMember:="RemoteHost")>
<DefaultEvent("Error")>
<ToolboxItem(True)>
Public Class VB6Winsock
    Inherits VB6Component

    ''' <summary>
    ''' Typed As Object, so every call through it is late-bound and resolved at run time. A
    ''' misspelled member such as Close_ fails only when it is called.
    ''' </summary>
    Private Control As Object
    Private EventDispatcher As VB6OcxEventDispatcher

    Public Sub New()
        MyBase.New()

        ' The dispatcher must exist before the COM object is created, because Initialize receives
        ' it as its argument.
        EventDispatcher = New VB6OcxEventDispatcher(Me)
        Control = CreateObject6("VB6SupportLib.Winsock")
        Control.Initialize(EventDispatcher)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' A failure here is swallowed. On a second Dispose, Control is already Nothing, so the
            ' late-bound call throws and is also caught.
            Control.Dispose()
        Catch e As Exception
            ' ignore
        Finally
            ' Runs whether or not Control.Dispose threw, so the references are always dropped
            ' before the base class disposes.
            Control = Nothing
            EventDispatcher = Nothing
        End Try
        MyBase.Dispose(disposing)
    End Sub

    <DefaultValue(0)>
    <Category("Behavior")>
    Public Property LocalPort() As Integer
        Get
            Return Control.LocalPort
        End Get
        Set(ByVal Value As Integer)
            Control.LocalPort = Value
        End Set
    End Property

    ''' <summary>
    ''' The "0" string is converted to ProtocolConstants, so the designer treats protocol value 0 as
    ''' the default and does not serialize it.
    ''' </summary>
    <DefaultValue(GetType(MSWinsockLib.ProtocolConstants), "0")>
    <Category("Behavior")>
    Public Property Protocol() As MSWinsockLib.ProtocolConstants
        Get
            Return Control.Protocol
        End Get
        Set(ByVal Value As MSWinsockLib.ProtocolConstants)
            Control.Protocol = Value
        End Set
    End Property

    <DefaultValue("")>
    <Category("Behavior")>
    Public Property RemoteHost() As String
        Get
            Return Control.RemoteHost
        End Get
        Set(ByVal Value As String)
            Control.RemoteHost = Value
        End Set
    End Property

    <DefaultValue(0)>
    <Category("Behavior")>
    Public Property RemotePort() As Integer
        Get
            Return Control.RemotePort
        End Get
        Set(ByVal Value As Integer)
            Control.RemotePort = Value
        End Set
    End Property

    ''' <summary>
    ''' These read-only runtime values are hidden from the property grid and are never written by
    ''' the designer serializer.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property BytesReceived() As Integer
        Get
            Return Control.BytesReceived
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property LocalHostName() As String
        Get
            Return Control.LocalHostName
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property LocalIP() As String
        Get
            Return Control.LocalIP
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property RemoteHostIP() As String
        Get
            Return Control.RemoteHostIP
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property SocketHandle() As Integer
        Get
            Return Control.SocketHandle
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property State() As Short
        Get
            Return Control.State
        End Get
    End Property

    Public Sub AboutBox()
        Control.AboutBox()
    End Sub

    Public Sub Accept(ByVal requestID As Integer)
        Control.Accept(requestID)
    End Sub

    ''' <summary>
    ''' Both optional values are sent to the COM object as Integer -1 when omitted. The overload
    ''' below passes LocalIP as a String instead.
    ''' </summary>
    Public Sub Bind(Optional ByVal LocalPort As Integer = -1, Optional ByVal LocalIP As Integer = -1)
        Control.Bind(LocalPort, LocalIP)
    End Sub

    Public Sub Bind(ByVal LocalPort As Integer, ByVal LocalIP As String)
        Control.Bind(LocalPort, LocalIP)
    End Sub

    Public Sub Close()
        ' The COM member is called Close_ rather than Close. The matching event is exposed as
        ' CloseEvent6.
        Control.Close_()
    End Sub

    Public Sub Connect(Optional ByVal RemoteHost As String = "", Optional ByVal RemotePort As Integer = -1)
        Control.Connect(RemoteHost, RemotePort)
    End Sub

    ''' <summary>
    ''' The data argument serves as both a type selector and the output slot. The caller must first
    ''' put a value of the wanted type in it. For example, Dim d As Object = 0 selects GetData_Lng,
    ''' and d comes back as a boxed Integer holding the received value. typ and maxLen are passed
    ''' through unchanged.
    ''' </summary>
    Public Sub GetData(ByRef data As Object,
                       Optional ByVal typ As Short = -1,
                       Optional ByVal maxLen As Integer = -1)

        ' Byte is tested before Byte(). A boxed scalar never matches an array test, so the branch
        ' order does not change which branch is taken.
        If TypeOf data Is Byte Then
            Dim dataByte As Byte = CType(data, Byte)
            Control.GetData_Byte(dataByte, typ, maxLen)
            ' The typed call fills a local variable, so the result only reaches the caller through
            ' this assignment back into the ByRef argument.
            data = dataByte
        ElseIf TypeOf data Is Byte() Then
            Dim dataByteArr As Byte() = CType(data, Byte())
            Control.GetData_ByteArr(dataByteArr, typ, maxLen)
            data = dataByteArr
        ElseIf TypeOf data Is Short Then
            Dim dataInt As Short = CType(data, Short)
            Control.GetData_Int(dataInt, typ, maxLen)
            data = dataInt
        ElseIf TypeOf data Is Integer Then
            Dim dataLng As Integer = CType(data, Integer)
            Control.GetData_Lng(dataLng, typ, maxLen)
            data = dataLng
        ElseIf TypeOf data Is Single Then
            Dim dataSng As Single = CType(data, Single)
            Control.GetData_Sng(dataSng, typ, maxLen)
            data = dataSng
        ElseIf TypeOf data Is Double Then
            Dim dataDbl As Double = CType(data, Double)
            Control.GetData_Dbl(dataDbl, typ, maxLen)
            data = dataDbl
        ElseIf TypeOf data Is Date Then
            Dim dataDate As Date = CType(data, Date)
            Control.GetData_Date(dataDate, typ, maxLen)
            data = dataDate
        ElseIf TypeOf data Is String Then
            Dim dataStr As String = CType(data, String)
            Control.GetData_Str(dataStr, typ, maxLen)
            data = dataStr
        Else
            ' Nothing fails every TypeOf test and ends up here, as does any unlisted type such as
            ' Long or Decimal.
            Throw New ArgumentException("Unsupported data type")
        End If

    End Sub

    Public Sub Listen()
        Control.Listen()
    End Sub

    ''' <summary>
    ''' Uses the same type-driven dispatch and write-back as GetData, but calls the PeekData_
    ''' members of the COM object.
    ''' </summary>
    Public Sub PeekData(ByRef data As Object,
                        Optional ByVal typ As Short = -1,
                        Optional ByVal maxLen As Integer = -1)

        If TypeOf data Is Byte Then
            Dim dataByte As Byte = CType(data, Byte)
            Control.PeekData_Byte(dataByte, typ, maxLen)
            data = dataByte
        ElseIf TypeOf data Is Byte() Then
            Dim dataByteArr As Byte() = CType(data, Byte())
            Control.PeekData_ByteArr(dataByteArr, typ, maxLen)
            data = dataByteArr
        ElseIf TypeOf data Is Short Then
            Dim dataInt As Short = CType(data, Short)
            Control.PeekData_Int(dataInt, typ, maxLen)
            data = dataInt
        ElseIf TypeOf data Is Integer Then
            Dim dataLng As Integer = CType(data, Integer)
            Control.PeekData_Lng(dataLng, typ, maxLen)
            data = dataLng
        ElseIf TypeOf data Is Single Then
            Dim dataSng As Single = CType(data, Single)
            Control.PeekData_Sng(dataSng, typ, maxLen)
            data = dataSng
        ElseIf TypeOf data Is Double Then
            Dim dataDbl As Double = CType(data, Double)
            Control.PeekData_Dbl(dataDbl, typ, maxLen)
            data = dataDbl
        ElseIf TypeOf data Is Date Then
            Dim dataDate As Date = CType(data, Date)
            Control.PeekData_Date(dataDate, typ, maxLen)
            data = dataDate
        ElseIf TypeOf data Is String Then
            Dim dataStr As String = CType(data, String)
            Control.PeekData_Str(dataStr, typ, maxLen)
            data = dataStr
        Else
            ' Nothing, Long, Decimal and any other unlisted type raise this exception.
            Throw New ArgumentException("Unsupported data type")
        End If

    End Sub

    ''' <summary>
    ''' Overload resolution selects this version only when the argument's compile-time type is
    ''' Object. Statically typed arguments go directly to the matching overloads below.
    ''' </summary>
    Public Sub SendData(ByVal data As Object)

        If TypeOf data Is Byte Then
            Dim dataByte As Byte = CType(data, Byte)
            Control.SendData_Byte(dataByte)
        ElseIf TypeOf data Is Short Then
            Dim dataInt As Short = CType(data, Short)
            Control.SendData_Int(dataInt)
        ElseIf TypeOf data Is Integer Then
            Dim dataLng As Integer = CType(data, Integer)
            Control.SendData_Lng(dataLng)
        ElseIf TypeOf data Is Single Then
            Dim dataSng As Single = CType(data, Single)
            Control.SendData_Sng(dataSng)
        ElseIf TypeOf data Is Double Then
            Dim dataDbl As Double = CType(data, Double)
            Control.SendData_Dbl(dataDbl)
        ElseIf TypeOf data Is Date Then
            Dim dataDate As Date = CType(data, Date)
            Control.SendData_Date(dataDate)
        ElseIf TypeOf data Is String Then
            Dim dataStr As String = CType(data, String)
            Control.SendData_Str(dataStr)
        ElseIf TypeOf data Is Byte() Then
            Dim dataByteArr As Byte() = CType(data, Byte())
            Control.SendData_ByteArr(dataByteArr)
        Else
            ' A Nothing argument typed as Object fails every test and reaches this line.
            Throw New ArgumentException("Unsupported data type")
        End If

    End Sub

    ''' <summary>
    ''' Called for a statically typed Byte. It maps to the same COM member as the Byte branch of
    ''' SendData(Object), but skips the type tests.
    ''' </summary>
    Public Sub SendData(ByVal data As Byte)
        Control.SendData_Byte(data)
    End Sub

    ''' <summary>
    ''' Short maps to the Int member and Integer maps to the Lng member, keeping VB6's 16-bit
    ''' Integer and 32-bit Long naming.
    ''' </summary>
    Public Sub SendData(ByVal data As Short)
        Control.SendData_Int(data)
    End Sub

    Public Sub SendData(ByVal data As Integer)
        Control.SendData_Lng(data)
    End Sub

    Public Sub SendData(ByVal data As Single)
        Control.SendData_Sng(data)
    End Sub

    Public Sub SendData(ByVal data As Double)
        Control.SendData_Dbl(data)
    End Sub

    Public Sub SendData(ByVal data As Date)
        Control.SendData_Date(data)
    End Sub

    ''' <summary>
    ''' A String argument of Nothing is passed through to SendData_Str as is.
    ''' </summary>
    Public Sub SendData(ByVal data As String)
        Control.SendData_Str(data)
    End Sub

    Public Sub SendData(ByVal data As Byte())
        Control.SendData_ByteArr(data)
    End Sub

    ''' <summary>
    ''' The names end in 6 so they do not clash with the Close and Connect methods, because a class
    ''' cannot have an event and a method with the same name. The class attribute's TranslateEvents
    ''' pairs Close with CloseEvent6 and Connect with ConnectEvent6.
    ''' </summary>
    Public Event CloseEvent6 As VB6EventHandler
    Public Event ConnectEvent6 As VB6EventHandler
    Public Event ConnectionRequest As VB6IntegerEventHandler
    Public Event DataArrival As VB6IntegerEventHandler
    ''' <summary>
    ''' Brackets let the reserved word Error be used as the event name. This is also the name given
    ''' in DefaultEvent.
    ''' </summary>
    Public Event [Error] As VB6WinsockErrorEventHandler
    Public Event SendComplete As VB6EventHandler
    Public Event SendProgress As VB6WinsockSendProgressEventHandler

    ''' <summary>
    ''' Unboxes a VB6Variant holding this component through the generic ConvertToType helper.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Winsock
        Return VB6Variant.ConvertToType(Of VB6Winsock)(var)
    End Operator

    ''' <summary>
    ''' Wraps this component in a VB6Variant. It is declared Widening, so the conversion can happen
    ''' implicitly.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6Winsock) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Winsock)(obj)
    End Operator

End Class
