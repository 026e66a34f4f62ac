' Maps two lookup tables. Destination is a named target with a one-character type and an address.
' DayTimeRestriction stores a pair of string values for each day of the week under its key. Col
' constants give column names as strings.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
  <Table("Destination")>
  Public Class Destination
    Public Const ColDestId As String = "DestID"

    Public Const ColDestName As String = "DestName"

    Public Const ColDestType As String = "DestType"

    Public Const ColDestAddress As String = "DestAddress"

    <Key>
    Public Property DestID As Int32

    <Required, StringLength(30)>
    Public Property DestName As String

    ''' <summary>
    ''' Required with a maximum length of 1, so every destination carries exactly one type
    ''' character.
    ''' </summary>
    <Required, StringLength(1)>
    Public Property DestType As String

    <Required, StringLength(200)>
    Public Property DestAddress As String
  End Class


  Public Class DayTimeRestriction
    Public Const ColDtrId As String = "DTRID"
    ''' <summary>
    ''' Both presets are eight-character strings, well within the 50-character limit of each day
    ''' field.
    ''' </summary>
    Public Const DtrNoRestriction As String = "00001440"
    Public Const DtrNoAccess As String = "00000000"

    <Key>
    Public Property DTRID As Int32

    ''' <summary>
    ''' Each weekday has an F and a T field; all fourteen are optional and capped at 50 characters.
    ''' </summary>
    <StringLength(50)>
    Public Property SunF As String

    <StringLength(50)>
    Public Property SunT As String

    <StringLength(50)>
    Public Property MonF As String

    <StringLength(50)>
    Public Property MonT As String

    <StringLength(50)>
    Public Property TueF As String

    <StringLength(50)>
    Public Property TueT As String

    <StringLength(50)>
    Public Property WedF As String

    <StringLength(50)>
    Public Property WedT As String

    <StringLength(50)>
    Public Property ThuF As String

    <StringLength(50)>
    Public Property ThuT As String

    <StringLength(50)>
    Public Property FriF As String

    <StringLength(50)>
    Public Property FriT As String

    <StringLength(50)>
    Public Property SatF As String

    <StringLength(50)>
    Public Property SatT As String
  End Class
End Namespace
