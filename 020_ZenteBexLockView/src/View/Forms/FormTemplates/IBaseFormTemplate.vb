' Contract for forms that expose a title, a starting size and a layout setup step.
Imports DevExpress.XtraLayout

Namespace View.Forms.FormTemplates

Public Interface IBaseFormTemplate

    ReadOnly Property Title() As String

    ReadOnly Property InitSize() As Size

    Sub SetupLayout()

End Interface

End Namespace
