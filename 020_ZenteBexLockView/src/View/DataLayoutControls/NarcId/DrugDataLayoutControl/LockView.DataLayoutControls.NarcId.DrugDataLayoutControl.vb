' Generates a DevExpress data layout from Person's properties, currently only LastName, without
' loading any record.
Imports System.Windows.Forms
Imports DevExpress.XtraDataLayout
Imports ZenteBex.LockView.Models.BindableModelPart

' ReSharper disable once CheckNamespace
Namespace View.DataLayoutControls.NarcId.DrugDataLayoutControl
<System.ComponentModel.DesignerCategory("")>
Public Class DrugDataLayoutControl
    Inherits DataLayoutControl

    Public Sub New()
        Dim source = New Windows.Forms.BindingSource
        ' Setting a Type gives the binding source Person's schema with an empty list.
        source.DataSource = GetType(Person)
        Me.DataSource = source

        RetrieveFields()
    End Sub
End Class

Public Class Person
    Public Property LastName As String

End Class
End Namespace
