' Opens the manufacturer form, owned by frmMain, when Cmd equals the fixed code string, and lists
' it in More Windows. Its Label and Description are read from the form itself rather than stored
' here.
Namespace Codez
    Public Class ManufacturerScreenCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "ZKJHNR83JSALF81LF89M"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                ' The label is taken from the form's caption at each read, so changing that
                ' caption changes the label any list of codes shows.
                Return frmManufacturer.Text
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return MoreWindowsForm.GetFormName(frmManufacturer)
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            frmManufacturer.Show(1, frmMain)
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return True
        End Function
    End Class
End Namespace
