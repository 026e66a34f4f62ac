' Entity mapped to the AccessRightsGroup table, keyed jointly by GroupID and LatchID with both
' values supplied by the caller, linking a latch and a lock with status flags.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("AccessRightsGroup")>
Public Class AccessRightsGroup

    <Key()>
    <Column(Order:=0)>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property GroupID As Integer

    <Key()>
    <Column(Order:=1)>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property LatchID As Integer

    <StringLength(50)>
    Public Property LockSN As String

    Public Property Deleted As Boolean

    Public Property Completed As Boolean

    Public Property Changed As Boolean

    Public Overridable Property Latch As Latch


    Public Overridable Property Lock As Lock


    ''' <summary>
    ''' The returned lambda reads the flags when it is invoked, yielding True only while both
    ''' Completed and Deleted are False.
    ''' </summary>
    Public Function GetTest()
        Return Function() Completed = False And Deleted = False
    End Function

End Class
