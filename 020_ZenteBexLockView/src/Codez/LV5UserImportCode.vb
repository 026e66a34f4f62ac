' Registers the command code LV5MDBUSERSTOSQL, which opens the user import form in its MDB-to-SQL
' mode when Cmd equals that code exactly. The form receives its mode only through its Tag, which
' is set just before the form is shown.
Namespace Codez
    Public Class LV5UserImportCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "LV5MDBUSERSTOSQL"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "LockView5 MDB to SQL DB"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Transfers user data from a LockView5 MDB into a LockView5 SQL DB."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' This Tag value is what separates this import from XLTODB ("XL") and XLTODBTS
            ' ("XLTS"), which open the same form.
            frmUserImport.Tag = "5to5"
            frmUserImport.Show(1, Nothing)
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
