' Two classes made only of properties: one holds a lock's details with a narc count and an
' optional report date, the other holds a count for each narc type.
Imports DevExpress.XtraEditors.Repository
Imports ZenteBex.LockView.Model

Namespace View.NavigationPages.NarcId

    Public Class NarcGridPartial

        Public Property LockName As String

        Public Property LockSN As String
        Public Property NarcCount As Integer
        ''' <summary>
        ''' This is nullable, so a row may have no report date.
        ''' </summary>
        Public Property ReportDate As Date?
        Public Property LockIs As String

    End Class

    Public Class NarcOverviewPartial

        Public Property NarcType As String
        Public Property NarcCount As Integer
    End Class


End Namespace
