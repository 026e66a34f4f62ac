''' <summary>
''' Keyed collection behind the VB6 collection objects (Printers, Drives, Files, Folders, Matches,
''' SubMatches, SelectedControls): callers read Count, Item by 0-based index or by key, and For
''' Each; only the owning class fills it.
''' </summary>
Public Class VB6ReadOnlyCollection(Of T)
    Implements IEnumerable(Of T)

    Private ReadOnly m_Keys As New List(Of String)
    Private ReadOnly m_Items As New List(Of T)
    Private ReadOnly m_Comparer As StringComparer

    Public Sub New()
        Me.New(StringComparer.Ordinal)
    End Sub

    Protected Sub New(ByVal keyComparer As StringComparer)
        m_Comparer = keyComparer
    End Sub

    Protected Sub Add(ByVal key As String, ByVal item As T)
        ' VB6 error 457: this key is already associated with an element of this collection
        If IndexOfKey(key) >= 0 Then Err.Raise(457)
        m_Keys.Add(key)
        m_Items.Add(item)
    End Sub

    Protected Sub Clear()
        m_Keys.Clear()
        m_Items.Clear()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As T
        Get
            ' VB6 error 9: subscript out of range
            If index < 0 OrElse index >= m_Items.Count Then Err.Raise(9)
            Return m_Items(index)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal key As String) As T
        Get
            Dim index As Integer = IndexOfKey(key)
            ' VB6 error 5: invalid procedure call or argument
            If index < 0 Then Err.Raise(5)
            Return m_Items(index)
        End Get
    End Property

    Public Function Exists(ByVal key As String) As Boolean
        Return IndexOfKey(key) >= 0
    End Function

    Private Function IndexOfKey(ByVal key As String) As Integer
        For i As Integer = 0 To m_Keys.Count - 1
            If m_Comparer.Equals(m_Keys(i), key) Then Return i
        Next
        Return -1
    End Function

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return m_Items.GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Items.GetEnumerator()
    End Function
End Class

''' <summary>
''' The same collection with keys compared without regard to case, as file, folder and drive
''' names are.
''' </summary>
Public Class VB6CaseInsensitiveReadOnlyCollection(Of T)
    Inherits VB6ReadOnlyCollection(Of T)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub
End Class
