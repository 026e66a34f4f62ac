''' <summary>
''' Adds a free-form Status string property on top of the Drug model.
''' </summary>
Public Class DrugEditor
    Inherits ZenteBex.lvupdate.Models.ContextSQL.Drug

#Region "Drug related"
    Public Property Status As String
#End Region
End Class
