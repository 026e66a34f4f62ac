' Opens the user import form in its XLTS mode when Cmd equals XLTODBTS. The mode reaches the form
' only through its Tag, which is set to "XLTS" before the form is shown.
Namespace Codez
    Public Class XltsUserImportCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                ' XLTODB is a prefix of this code, but both Triggers compare the whole string, so
                ' neither code matches the other's command.
                Return "XLTODBTS"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "XLTS User Import"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Same 'XLT User Import', except accepts special proxcard, too."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' This uses the same form and pattern as XltUserImportCode, differing only in this Tag
            ' value and in the call used to show the form.
            frmUserImport.Tag = "XLTS"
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
