''' <summary>
''' An object's ADO Properties collection: the entries its RefreshProperties adds, read and written
''' by name (case ignored) or by zero-based position.
''' </summary>
<VB6Object("ADODB.Properties"), ComponentModel.DefaultProperty("Item")>
Public Class ADOProperties
    Implements IEnumerable

    Private ReadOnly Parent As ADOElementBase
    Private Loaded As Boolean
    Private ReadOnly List As New List(Of ADOProperty)

    ''' <summary>
    ''' With loaded False the parent's RefreshProperties fills the collection on first use; a
    ''' collection made loaded starts empty and is filled by its maker.
    ''' </summary>
    Friend Sub New(ByVal parent As ADOElementBase, Optional ByVal loaded As Boolean = False)
        Me.Parent = parent
        Me.Loaded = loaded
    End Sub

    Private Sub EnsureLoaded()
        If Loaded Then Return
        Loaded = True
        Parent.RefreshProperties(Me)
    End Sub

    Friend Function Add(ByVal name As String, ByVal type As ADODataTypeEnum, ByVal attributes As Integer, ByVal value As Object) As ADOProperty
        Dim prop As New ADOProperty(name, type, attributes, value)
        List.Add(prop)
        Return prop
    End Function

    Public ReadOnly Property Count As Integer
        Get
            EnsureLoaded()
            Return List.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Object) As ADOProperty
        Get
            EnsureLoaded()
            index = ADOHelpers.GetRealValue(index)
            If TypeOf index Is String Then
                For Each prop As ADOProperty In List
                    If String.Compare(prop.Name, CStr(index), True) = 0 Then Return prop
                Next
            ElseIf IsNumeric(index) AndAlso CInt(index) >= 0 AndAlso CInt(index) < List.Count Then
                Return List(CInt(index))
            End If
            ADOException.WrongCollectionIndex()
            Return Nothing
        End Get
    End Property

    Public Sub Clear()
        EnsureLoaded()
        List.Clear()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        EnsureLoaded()
        Return List.GetEnumerator()
    End Function

End Class

<VB6Object("ADODB.Property"), ComponentModel.DefaultProperty("Value")>
Public Class ADOProperty

    Friend Sub New(ByVal name As String, ByVal type As ADODataTypeEnum, ByVal attributes As Integer, ByVal value As Object)
        Me.Name = name
        Me.Type = type
        Me.Attributes = attributes
        Me.Value = value
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property Type As ADODataTypeEnum
    Public Property Attributes As Integer
    Public Property Value As Object

End Class
