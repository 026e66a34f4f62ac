''' <summary>
''' Ordered list of key/value pairs used like a dictionary. Add appends without checking, so
''' duplicate keys can coexist, and every lookup is a linear scan with Key.Equals that stops at the
''' first match. The indexer getter and Remove throw a plain Exception for a missing key, while
''' ContainsKey and TryGetValue return False. The setter overwrites the first matching pair at its
''' position, or appends when none matches.
''' </summary>
Public Class KeyValuePairList(Of K, V)
    Inherits List(Of KeyValuePair(Of K, V))

    Public Overloads Sub Add(key As K, value As V)
        Dim kvp As New KeyValuePair(Of K, V)(key, value)
        MyBase.Add(kvp)
    End Sub

    Public Overloads Sub Remove(key As K)
        RemoveAt(GetIndex(key, True))
    End Sub

    Default Public Property Item(key As K) As V
        Get
            Return MyBase.Item(GetIndex(key, True)).Value
        End Get
        Set(value As V)
            Dim index As Integer = GetIndex(key, False)
            If index >= 0 Then
                RemoveAt(index)
                Insert(index, New KeyValuePair(Of K, V)(key, value))
            Else
                Add(key, value)
            End If
        End Set
    End Property

    Public Overloads Function ContainsKey(key As K) As Boolean
        Return GetIndex(key, False) >= 0
    End Function

    Public Overloads Function TryGetValue(key As K, ByRef value As V) As Boolean
        Dim index As Integer = GetIndex(key, False)
        If index >= 0 Then
            value = MyBase.Item(index).Value
            Return True
        End If
        Return False
    End Function

    Private Function GetIndex(key As K, throwIfNotFound As Boolean) As Integer
        For i As Integer = 0 To Count - 1
            If MyBase.Item(i).Key.Equals(key) Then Return i
        Next
        If throwIfNotFound Then Throw New Exception()
        Return -1
    End Function

End Class
