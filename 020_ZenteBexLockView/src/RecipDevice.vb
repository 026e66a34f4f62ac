' Maps one row of the RecipDevice table, holding a device number and an active flag for a
' recipient and device type.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("RecipDevice")>
Public Class RecipDevice
    ''' <summary>
    ''' RecipID and DeviceType together form the key, in Column Order; RecipID is never generated by
    ''' the database, so the caller must supply it.
    ''' </summary>
    <Key>
    <Column(Order:=0)>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property RecipID As Integer
    <Key>
    <Column(Order:=1)>
    <StringLength(20)>
    Public Property DeviceType As String
    <Required>
    <StringLength(50)>
    Public Property DeviceNumber As String
    Public Property DeviceActive As Boolean

End Class
