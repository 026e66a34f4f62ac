Imports DorteTia.VB6Library

' Define bookmark for a given data row
Public Class VB6Bookmark
  Implements IComparable

  ' Save the bookmark on a weak reference basis in case of reconfiguration or removal of items
  Private wr As System.WeakReference

  ' Public constructors
  Public Sub New(ByVal dvr As System.Data.DataRow)
    Me.wr = New System.WeakReference(dvr)
  End Sub

  Public ReadOnly Property DataRow() As System.Data.DataRow
    Get
      If Me.wr IsNot Nothing Then
        Return TryCast(Me.wr.Target, System.Data.DataRow)
      Else
        Return Nothing
      End If
    End Get
  End Property

  ' Public methods

  Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
    Return CompareTo(obj) = 0
  End Function

  Public Overloads Function CompareTo(ByVal other As Object) As Integer Implements IComparable.CompareTo

    ' Return 0 if equal
    Dim dvrComp As System.Data.DataRow = Me.DataRow
    ' Unwraps a VB6 variant so a wrapped bookmark compares like a bare one.
    other = VB6VariantMethods.GetVB6VariantValue(other)
    Dim dvrOther As System.Data.DataRow = Nothing
    If (other IsNot Nothing) AndAlso TypeOf other Is VB6Bookmark Then
      dvrOther = DirectCast(other, VB6Bookmark).DataRow
    End If
    ' Rows are compared by reference, so two bookmarks whose rows are both gone compare equal.
    If dvrComp Is dvrOther Then
      Return 0
    ElseIf dvrComp Is Nothing Then
      Return -1
    ElseIf dvrOther Is Nothing Then
      Return 1
    End If
    ' Hash codes give an arbitrary order, not row order. Distinct rows with equal hash codes
    ' never compare as 0, so they do not count as Equal.
    Dim result As Integer = dvrComp.GetHashCode.CompareTo(dvrOther.GetHashCode)
    If result <> 0 Then Return result
    Return 1

  End Function

  Public Shared Operator =(ByVal bm1 As VB6Bookmark, ByVal bm2 As VB6Bookmark) As Boolean
    ' When bm1 is Nothing, the comparison is made from bm2.
    If bm1 Is Nothing Then Return (bm2 Is Nothing) OrElse (bm2.CompareTo(bm1) = 0)
    Return (bm1.CompareTo(bm2) = 0)
  End Operator

  Public Shared Operator <>(ByVal bm1 As VB6Bookmark, ByVal bm2 As VB6Bookmark) As Boolean
    Return Not bm1 = bm2
  End Operator

End Class
