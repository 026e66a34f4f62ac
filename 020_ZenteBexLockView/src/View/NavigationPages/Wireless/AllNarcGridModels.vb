' Plain data rows for grids: per lock with count and date, and per type with count.
Namespace View.NavigationPages.Wireless

    Public Class NarcGridPartial

        Public Property LockName As String
        Public Property LockSN As String

        Public Property NarcCount As Int32

        ''' <summary>
        ''' May be Nothing when no date exists.
        ''' </summary>
        Public Property ReportDate As Nullable(Of Date)
        Public Property LockIs As String

    End Class

    Public Class NarcOverviewPartial

        Public Property NarcType As String
        Public Property NarcCount As Int32

    End Class


End Namespace
