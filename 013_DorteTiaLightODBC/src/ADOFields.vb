''' <summary>
''' The columns of an open recordset, one ADOField each, taken from its DataTable or, for a
''' forward-only read-only recordset, from its data reader. Items are found by name (case
''' ignored) or zero-based position.
''' </summary>
<VB6Object("ADODB.Fields"), ComponentModel.DefaultProperty("Item")>
Public Class ADOFields
    Implements IEnumerable

    Private ReadOnly List As New List(Of ADOField)

    Friend Sub New(ByVal recordset As ADORecordset)
        If recordset.DataTable IsNot Nothing Then
            For Each column As DataColumn In recordset.DataTable.Columns
                List.Add(New ADOField(recordset, column.ColumnName, column.Ordinal))
            Next
        ElseIf recordset.DataReader IsNot Nothing AndAlso Not recordset.DataReader.IsClosed Then
            For i As Integer = 0 To recordset.DataReader.FieldCount - 1
                List.Add(New ADOField(recordset, recordset.DataReader.GetName(i), i))
            Next
        End If
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Object) As ADOField
        Get
            Dim position As Integer = IndexOf(index)
            If position < 0 Then ADOException.WrongCollectionIndex()
            Return List(position)
        End Get
    End Property

    Private Function IndexOf(ByVal index As Object) As Integer
        index = ADOHelpers.GetRealValue(index)
        If TypeOf index Is String Then
            Return List.FindIndex(Function(f) String.Compare(f.Name, CStr(index), True) = 0)
        ElseIf IsNumeric(index) Then
            Dim position As Integer = CInt(index)
            If position >= 0 AndAlso position < List.Count Then Return position
            Return -1
        End If
        ADOException.WrongArgument()
        Return -1
    End Function

    ''' <summary>
    ''' Positions of the fields named in fieldList (one name or position, or an array of them).
    ''' A missing list means every field when allIfMissing is set, else it is a wrong argument.
    ''' </summary>
    Friend Function GetFieldIndexes(ByVal fieldList As Object, ByVal allIfMissing As Boolean) As Integer()
        fieldList = ADOHelpers.GetRealValue(fieldList)
        If fieldList Is Nothing OrElse VB6VariantMethods.IsMissing6(fieldList) Then
            If Not allIfMissing Then ADOException.WrongArgument()
            Return Enumerable.Range(0, List.Count).ToArray()
        End If
        Dim items As Array = TryCast(fieldList, Array)
        If items Is Nothing Then items = New Object() {fieldList}
        Dim indexes(items.Length - 1) As Integer
        For i As Integer = 0 To items.Length - 1
            indexes(i) = IndexOf(items.GetValue(i))
            If indexes(i) < 0 Then ADOException.WrongCollectionIndex()
        Next
        Return indexes
    End Function

    Friend ReadOnly Property KeyFields As List(Of ADOField)
        Get
            Return List.FindAll(Function(f) f.IsKeyField())
        End Get
    End Property

    Friend Function ContainsNonNullableKey() As Boolean
        Return KeyFields.Exists(Function(f) Not f.IsNullable())
    End Function

    ''' <summary>
    ''' The first auto-increment field, or Nothing.
    ''' </summary>
    Friend ReadOnly Property AutoIncrementField As ADOField
        Get
            Return List.Find(Function(f) f.IsAutoincrement())
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function

End Class
