' Stand-in for DevExpress.Data, DevExpress.Data.Linq and DevExpress.Data.Filtering (DevExpress is
' not to be had): data-source helpers and a small criteria language (parse, visit, evaluate).

Namespace DevExpress.Data
    Public Enum UnboundColumnType
        Bound
        [Integer]
        [Decimal]
        [DateTime]
        [String]
        [Boolean]
        [Object]
    End Enum
    Public Enum SummaryItemType
        Sum
        Min
        Max
        Count
        Average
        Custom
        None
    End Enum
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum

    Public Class RowDeletedEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, row As Object)
            Me.RowHandle = rowHandle
            Me.Row = row
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Row As Object
    End Class
    Public Delegate Sub RowDeletedEventHandler(sender As Object, e As RowDeletedEventArgs)

    Public Class RowDeletingEventArgs
        Inherits CancelEventArgs
        Public Sub New(rowHandle As Integer, row As Object)
            Me.RowHandle = rowHandle
            Me.Row = row
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Row As Object
    End Class
    Public Delegate Sub RowDeletingEventHandler(sender As Object, e As RowDeletingEventArgs)

    ''' <summary>Turns any data source a control accepts into the list of its rows.</summary>
    Public Module DataHelper
        Public Function GetRows(source As Object, Optional member As String = "") As IList
            If source Is Nothing Then Return New ArrayList()
            Dim ds = TryCast(source, Linq.IListSourceProvider)
            If ds IsNot Nothing Then Return ds.GetRows()
            Dim l = ListBindingHelper.GetList(source, If(member, ""))
            If TypeOf l Is IList Then Return DirectCast(l, IList)
            If TypeOf l Is IEnumerable Then Return New ArrayList(DirectCast(l, IEnumerable).Cast(Of Object)().ToList())
            Return New ArrayList()
        End Function

        ''' <summary>A row of a list of simple values (strings, numbers, dates) is its one field "Column".</summary>
        Friend Function IsSimple(t As Type) As Boolean
            Return t IsNot Nothing AndAlso (t.IsPrimitive OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(Date))
        End Function

        ''' <summary>A field of a row: DataRowView/DataRow column, property, or list index.</summary>
        Public Function GetField(row As Object, field As String) As Object
            If row Is Nothing OrElse String.IsNullOrEmpty(field) Then Return Nothing
            If field = "Column" AndAlso IsSimple(row.GetType()) Then Return row
            If TypeOf row Is DataRowView Then
                Dim drv = DirectCast(row, DataRowView)
                If drv.Row.Table.Columns.Contains(field) Then Return drv(field)
                Return Nothing
            End If
            If TypeOf row Is DataRow Then
                Dim dr = DirectCast(row, DataRow)
                If dr.Table.Columns.Contains(field) Then Return dr(field)
                Return Nothing
            End If
            Dim pd = TypeDescriptor.GetProperties(row).Find(field, True)
            If pd IsNot Nothing Then Return pd.GetValue(row)
            Return Nothing
        End Function

        Public Function HasField(row As Object, field As String) As Boolean
            If TypeOf row Is DataRowView Then Return DirectCast(row, DataRowView).Row.Table.Columns.Contains(field)
            If TypeOf row Is DataRow Then Return DirectCast(row, DataRow).Table.Columns.Contains(field)
            If row IsNot Nothing AndAlso field = "Column" AndAlso IsSimple(row.GetType()) Then Return True
            Return row IsNot Nothing AndAlso TypeDescriptor.GetProperties(row).Find(field, True) IsNot Nothing
        End Function

        Public Sub SetField(row As Object, field As String, value As Object)
            If row Is Nothing OrElse String.IsNullOrEmpty(field) Then Return
            If TypeOf row Is DataRowView Then
                Dim drv = DirectCast(row, DataRowView)
                drv(field) = ConvertTo(value, drv.Row.Table.Columns(field).DataType)
                drv.EndEdit()
                Return
            End If
            If TypeOf row Is DataRow Then
                Dim dr = DirectCast(row, DataRow)
                dr(field) = ConvertTo(value, dr.Table.Columns(field).DataType)
                Return
            End If
            Dim pd = TypeDescriptor.GetProperties(row).Find(field, True)
            If pd Is Nothing OrElse pd.IsReadOnly Then Return
            ' An object's property takes no DBNull: empty is Nothing there.
            Dim v = ConvertTo(value, pd.PropertyType)
            pd.SetValue(row, If(TypeOf v Is DBNull, Nothing, v))
        End Sub

        Friend Function ConvertTo(value As Object, t As Type) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                Return If(t Is GetType(String) OrElse Not t.IsValueType, CObj(DBNull.Value), Nothing)
            End If
            Dim u = If(Nullable.GetUnderlyingType(t), t)
            If u.IsInstanceOfType(value) Then Return value
            If TypeOf value Is String AndAlso DirectCast(value, String) = "" AndAlso u IsNot GetType(String) Then Return DBNull.Value
            Return System.Convert.ChangeType(value, u, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>The field names of a source's rows.</summary>
        Public Function GetFieldNames(source As Object, rows As IList) As List(Of String)
            Dim names As New List(Of String)
            Dim dv As DataView = Nothing
            If TypeOf source Is DataTable Then dv = DirectCast(source, DataTable).DefaultView
            If TypeOf source Is DataView Then dv = DirectCast(source, DataView)
            If dv IsNot Nothing Then
                For Each c As DataColumn In dv.Table.Columns
                    names.Add(c.ColumnName)
                Next
                Return names
            End If
            If IsSimple(If(rows.Count > 0 AndAlso rows(0) IsNot Nothing, rows(0).GetType(), ListBindingHelper.GetListItemType(source))) Then Return New List(Of String) From {"Column"}
            Dim props As PropertyDescriptorCollection = Nothing
            If rows.Count > 0 AndAlso rows(0) IsNot Nothing Then
                props = TypeDescriptor.GetProperties(rows(0))
            ElseIf source IsNot Nothing Then
                props = ListBindingHelper.GetListItemProperties(source)
            End If
            If props IsNot Nothing Then
                For Each p As PropertyDescriptor In props
                    If p.PropertyType Is GetType(String) OrElse Not GetType(IEnumerable).IsAssignableFrom(p.PropertyType) Then names.Add(p.Name)
                Next
            End If
            Return names
        End Function
    End Module
End Namespace

Namespace DevExpress.Data.Linq
    Public Interface IListSourceProvider
        Function GetRows() As IList
    End Interface

    Public Class GetQueryableEventArgs
        Inherits EventArgs
        Public Property QueryableSource As IQueryable
        Public Property KeyExpression As String
        Public Property Tag As Object
    End Class

    ''' <summary>Lists what GetQueryable hands over, then lets DismissQueryable free it.</summary>
    Public Class EntityInstantFeedbackSource
        Inherits Component
        Implements IListSource, IListSourceProvider
        Public Property KeyExpression As String
        Public Event GetQueryable As EventHandler(Of GetQueryableEventArgs)
        Public Event DismissQueryable As EventHandler(Of GetQueryableEventArgs)
        Public Sub New()
        End Sub
        Public Sub New(getQueryable As EventHandler(Of GetQueryableEventArgs), dismissQueryable As EventHandler(Of GetQueryableEventArgs))
            AddHandler Me.GetQueryable, getQueryable
            If dismissQueryable IsNot Nothing Then AddHandler Me.DismissQueryable, dismissQueryable
        End Sub
        Public Function GetRows() As IList Implements IListSourceProvider.GetRows
            Dim e As New GetQueryableEventArgs With {.KeyExpression = KeyExpression}
            RaiseEvent GetQueryable(Me, e)
            Dim rows As New ArrayList()
            If e.QueryableSource IsNot Nothing Then
                For Each r In e.QueryableSource
                    rows.Add(r)
                Next
            End If
            RaiseEvent DismissQueryable(Me, e)
            Return rows
        End Function
        Public Sub Refresh()
        End Sub
        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property
        Public Function GetList() As IList Implements IListSource.GetList
            Return GetRows()
        End Function
    End Class

    ''' <summary>Lists the rows of QueryableSource.</summary>
    Public Class EntityServerModeSource
        Inherits Component
        Implements IListSource, IListSourceProvider
        Public Property KeyExpression As String
        Public Property QueryableSource As IQueryable
        Public Property ElementType As Type
        Public Function GetRows() As IList Implements IListSourceProvider.GetRows
            Dim rows As New ArrayList()
            If QueryableSource IsNot Nothing Then
                For Each r In QueryableSource
                    rows.Add(r)
                Next
            End If
            Return rows
        End Function
        Public Sub Reload()
        End Sub
        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property
        Public Function GetList() As IList Implements IListSource.GetList
            Return GetRows()
        End Function
    End Class
End Namespace
