Namespace View.NavigationPages.Wireless
    ''' <summary>
    ''' The NARC iD consumption report page (its class was missing): the drug tags whose consumption
    ''' (waste) was recorded in the tag editor, with the details, who and when.
    ''' </summary>
    <System.ComponentModel.DesignerCategory("")>
    Public Class ConsumptionReportNavigationPage
        Inherits Forms.FormTemplates.NavigationPageTemplate

        Public Sub New()
            Form = New Forms.NarcIdConsumptionReportForm
        End Sub

        Public Overrides Function MainActionGroup(ctrl As DevExpress.XtraBars.Ribbon.RibbonControl) As DevExpress.XtraBars.Ribbon.RibbonPageCategory
            Return Nothing
        End Function
    End Class
End Namespace

Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Public Class NarcIdConsumptionReportForm
        Inherits FormTemplates.NavigationPageFormTemplate

        Private ReadOnly _gc1 As DevExpress.XtraGrid.GridControl = Helpers.FormHelper.PriralixDataControl(Nothing, True)

        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection
        Public Overrides Property SqlDb As ZenteBex.lvupdate.Models.ContextSQL.ContextSql
        Public Overrides Property Facts As FormTemplates.FormFacts = New FormTemplates.FormFacts With {.HasAccessSupport = False, .HasMsSqlSupport = True}

        Public Overrides ReadOnly Property Title As String
            Get
                Return "NarcID Consumption Report"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(400, 600)
            End Get
        End Property

        Public Overrides Sub SetupLayout()
            Layouts.TopDownFillGroupLayout.Init(Lc, New Dictionary(Of String, Dictionary(Of String, Control)) From {
                {"Consumption Report", New Dictionary(Of String, Control) From {{"Grid", _gc1}}}}, Nothing, False)
            Controls.Add(Lc)
        End Sub

        Public Overrides Sub InitSqlDb()
            SqlDb = New ZenteBex.lvupdate.Models.ContextSQL.ContextSql()
        End Sub

        Public Overrides Sub ShownSqlDb()
            _gc1.DataSource = (From w In SqlDb.DrugWastes Where Not w.Deleted Order By w.AddDate Descending
                               Select w.TagNumber, w.Details, w.AddBy, w.AddDate, w.ModifyBy, w.ModifyDate).ToList()
        End Sub

        Public Overrides Sub ClosedSqlDb()
            SqlDb.Dispose()
        End Sub

        Public Overrides Sub InitOleDb()
        End Sub
        Public Overrides Sub ShownOleDb()
        End Sub
        Public Overrides Sub ClosedOleDb()
        End Sub
        Public Overrides Sub SaveOleDb()
        End Sub
        Public Overrides Sub SaveSqlDb()
        End Sub
    End Class
End Namespace
