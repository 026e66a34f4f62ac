Public Module ColsHelper

    ''' <summary>
    ''' Hides future date filters in the filter popup of a date column.
    ''' </summary>
    ''' <param name="sender">Grid view popup date filter.</param>
    ''' <param name="e">Filter event arguments.</param>
    Public Sub PriralixHideFutureDateFilters(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.FilterPopupDateEventArgs)
        ' Acts only on a list of exactly 14 entries, keeping the first and dropping the six at
        ' indexes 1 to 6. Other lists stay unchanged.
        If e.Column.FieldName.Contains("Date") AndAlso e.List.Count = 14 Then e.List.RemoveRange(1, 6)
    End Sub

    Public Sub PriralixDate(ByRef col As DevExpress.XtraGrid.Columns.GridColumn)
        col.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        col.DisplayFormat.FormatString = String.Format("{0} {1}", DISPLAY_DATEFORMAT, DISPLAY_TIMEFORMAT)
    End Sub

End Module
