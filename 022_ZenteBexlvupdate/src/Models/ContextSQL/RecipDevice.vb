' Maps each row of the RecipDevice table for Entity Framework, keyed by recipient ID plus device
' type, and exposes its column names as string constants.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("RecipDevice")>
Public Class RecipDevice
    ''' <summary>
    ''' Column order makes RecipID the first part of the composite key, and None means callers must
    ''' set it themselves.
    ''' </summary>
    <Key, Column(Order:=0), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property RecipID As Integer
    <Key, Column(Order:=1)> <StringLength(20)>
    Public Property DeviceType As String
    <Required> <StringLength(50)>
    Public Property DeviceNumber As String
    Public Property DeviceActive As Boolean
#Region "Column Name Constants"
    Public Const ColDeviceActive As String = "DeviceActive"
    Public Const ColDeviceNumber As String = "DeviceNumber"
    Public Const ColDeviceType As String = "DeviceType"
    Public Const ColRecipID As String = "RecipID"
#End Region
End Class
End Namespace
