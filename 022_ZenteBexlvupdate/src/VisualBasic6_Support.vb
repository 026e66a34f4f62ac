' Written for this build: clsUpdate.New calls EnsureVB6LibraryInitialization, as 018 and 023 do from
' a VisualBasic6_Support module of their own; 022 came without one. Only the called members.
Friend Module VisualBasic6_Support
    Public Const APP6_HELPFILE As String = ""
    Public Const APP6_HELPCONTEXTID As Integer = 0

    Sub New()
        ' 022 came with no library id of its own, so it passes none: 014's check treats it as unlicensed.
        VB6SpecialMethods.InitializeLibrary(System.Windows.Forms.Application.OpenForms, My.Application.Info, APP6_HELPFILE, APP6_HELPCONTEXTID, 0)
    End Sub

    ' Touching the module runs its constructor once.
    Public Sub EnsureVB6LibraryInitialization()
    End Sub
End Module
