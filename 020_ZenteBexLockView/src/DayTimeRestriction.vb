' Entity holding one row of day and time restriction values, an F and a T string for each weekday
' from Sunday to Saturday, keyed by DTRID.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class DayTimeRestriction

    <Key()>
    Public Property DTRID As Integer

    ''' <summary>
    ''' Each value is free text limited only to 50 characters; nothing here checks its format or how
    ''' the F and T of a day relate.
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
