' Tree-list column that always reports a minimum width of zero, while assigned values still pass
' to the base column.
Imports DevExpress.XtraTreeList.Columns

Public Class Column
    Inherits TreeListColumn

    Public Overrides Property MinWidth As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            MyBase.MinWidth = value
        End Set
    End Property
End Class
