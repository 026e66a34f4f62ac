' Opens the user import form to take users from a spreadsheet into a LockView5 database when Cmd
' equals XLTODB. The mode is handed over by setting the form's Tag to "XL" before the form is
' shown.
Namespace Codez
    Public Class XltUserImportCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "XLTODB"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "XLT User Import"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Takes user data from a spreadsheet, puts into a LockView5 DB."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            frmUserImport.Tag = "XL"
            ' Unlike the LV5 and XLTS imports, which call Show(1, Nothing), this one opens the
            ' form with ShowDialog.
            frmUserImport.ShowDialog()
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return False
        End Function
    End Class
End Namespace
