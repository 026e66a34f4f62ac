' String-keyed dictionary whose keys compare ordinally, ignoring case.
Imports system.collections.generic

Friend Class qdictionary(Of T, U)
    Inherits Dictionary(Of String, U)
    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub
End Class
