' Entity mapped onto the Locks table with one property per column, so ORMBcp.Locks reads and
' writes rows of the shape the Initial migration creates.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("Locks")>
Public Class LockBcp

#Region " ENTITY FIELDS "

    <Key()>
    Public Property ID As Integer
    Public Property SerialNumber As String
    Public Property PassCode As String
    Public Property REG_Reset As String
    Public Property ALL_Reset As String
    Public Property MasterKey As String
    Public Property MasterKey_Supervisor As Boolean
    Public Property ManufactureDate As String
    Public Property PasscodeDate As String
    Public Property FirmwareDate As String
    Public Property FirmwareState As String
    Public Property Company As String
    Public Property CompanyShipDate As String
    Public Property LabelID As String
    Public Property LockType As String
    ''' <summary>
    ''' Must stay in line with storeType "text" in the migration so the model and the schema
    ''' describe the same column.
    ''' </summary>
    <Column(TypeName:="text")>
    Public Property Notes As String

#End Region

End Class
