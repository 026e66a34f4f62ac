' Maps one row of the AccessRightsGroup table, linking a group to a latch with Deleted, Completed
' and Changed flags per row. The Col constants give column names as strings, and GetTest builds a
' predicate over the flags.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema


Namespace Models.ContextSQL
  <Table("AccessRightsGroup")>
  Public Class AccessRightsGroup

    Public Sub New()

    End Sub

    ''' <summary>
    ''' GroupID and LatchID form a composite key in that order, and the database generates neither,
    ''' so both must be set before insert.
    ''' </summary>
    <Key, Column(Order := 0), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property GroupID As Int32

    <Key, Column(Order := 1), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property LatchID As Int32

    <StringLength(50)>
    Public Property LockSN As String

    Public Property Deleted As Boolean

    Public Property Completed As Boolean

    Public Property Changed As Boolean

    Public Const ColChanged As String = "Changed"

    Public Const ColCompleted As String = "Completed"

    Public Const ColDeleted As String = "Deleted"

    Public Const ColLatchId As String = "LatchID"

    Public Overridable Property Latch As Latch

    Public Overridable Property Lock As Lock

    Public Function GetTest()
      ' The lambda reads Me when it is invoked, so it reflects the flags at that moment; it is
      ' true only when both flags are False.
      Return Function() Me.Completed = False And Me.Deleted = False
    End Function
  End Class
End Namespace
