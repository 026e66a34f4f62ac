' Entity for the lsLockBin table, which stores up to 6000 characters of Data per row under a
' composite key of lock serial, subID, Page and ChangeCount.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema


<Table("lsLockBin")>
Public Class lsLockBin
    Public Sub New()

    End Sub

    <Key()>
    <Column(Order:=0)>
    <StringLength(50)>
    Public Property LockSN As String
    ''' <summary>
    ''' With DatabaseGenerated None, the caller must assign subID and Page.
    ''' </summary>
    <Key()>
    <Column(Order:=1)>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property subID As Int16
    <Key()>
    <Column(Order:=2)>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property Page As Int32
    ''' <summary>
    ''' A Double key part, so lookups depend on exact floating-point equality.
    ''' </summary>
    <Key()>
    <Column(Order:=3)>
    Public Property ChangeCount As Double
    <StringLength(6000)>
    Public Property Data As String
End Class
