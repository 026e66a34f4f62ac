#Region "Imports"
Imports System.Windows.Forms
Imports System.Drawing
Imports DorteTia.VB6Library
#End Region

Partial Friend Class frmExportFileType

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        OptFileTypeTextExcel = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {Me.OptFileTypeTextExcel_000, Me.OptFileTypeTextExcel_001})
        MyBase.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' With no control box on the form, this is the only way out without choosing.
    ''' </summary>
    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        'this is a special code for Dialog just created to
        ' avoid processing, but still with this flevel as the final root action
        My.Forms.elock3_TGraph.Tag = "canx"
        VB6Methods.Unload6(Me)
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click
        If OptFileTypeTextExcel.Item(0).Value = True Then
            My.Forms.elock3_TGraph.Tag = "txt"
        ElseIf OptFileTypeTextExcel.Item(1).Value = True Then
            My.Forms.elock3_TGraph.Tag = "csv"
        Else
            ' No option chosen: the dialog stays open and the graph's Tag is left unchanged.
            Exit Sub
        End If
        VB6Methods.Unload6(Me)
    End Sub

End Class
