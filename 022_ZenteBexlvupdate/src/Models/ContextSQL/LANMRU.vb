' Maps the LANMRU table, whose rows hold a lock's network settings. These cover the SSID, the PSK
' or WEP key, the lock, gateway and server addresses and the subnet mask. They also cover RADIUS
' credentials, certificate and key contents, and their file names. Required and StringLength rules
' are enforced as validation and shape the column definitions.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("LANMRU")>
Public Class LANMRU
    Public Const ColWepKey = "WEPkey"
    Public Const ColWepType = "WEPtype"
    Public Const ColRadiusDomain = "RadiusDomain"

    ''' <summary>
    ''' By Entity Framework convention, an integer property named ID becomes the key and is
    ''' database-generated.
    ''' </summary>
    Public Property ID As Integer
    <StringLength(10)>
    Public Property RecordType As String
    <StringLength(160), Required>
    Public Property PSK As String
    <StringLength(66), Required>
    Public Property WEPkey As String
    <StringLength(3)>
    Public Property WPAtype As String
    <StringLength(32), Required>
    Public Property SSID As String
    ''' <summary>
    ''' ServerIP allows 21 characters, while LockIP, GatewayIP and SubnetMask allow 15.
    ''' </summary>
    <StringLength(21), Required>
    Public Property ServerIP As String
    <StringLength(15), Required>
    Public Property LockIP As String
    <StringLength(15), Required>
    Public Property GatewayIP As String
    <StringLength(1), Required>
    Public Property WEPtype As String
    <StringLength(15), Required>
    Public Property SubnetMask As String
    ''' <summary>
    ''' RadiusCA, ClientCA, ClientCA2 and ClientPrivKeyENC have no length limit, but they still must
    ''' be non-null.
    ''' </summary>
    <Required>
    Public Property RadiusCA As String
    <StringLength(128), Required>
    Public Property RadiusUname As String
    <StringLength(128), Required>
    Public Property RadiusUPW As String
    <StringLength(128), Required>
    Public Property RadiusDomain As String
    <Required>
    Public Property ClientCA As String
    <Required>
    Public Property ClientCA2 As String
    <Required>
    Public Property ClientPrivKeyENC As String
    <StringLength(256), Required>
    Public Property SharedSecretENC As String
    <StringLength(256), Required>
    Public Property RCAfilename As String
    <StringLength(256), Required>
    Public Property CCAfilename As String
    <StringLength(256), Required>
    Public Property CCA2filename As String
    <StringLength(256), Required>
    Public Property CPKfilename As String
End Class
End Namespace
