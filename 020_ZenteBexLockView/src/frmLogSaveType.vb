' Lets the user pick a log save format and records it in chosenDocType, which stays None unless
' Save is clicked. Load and Cancel set None, Save sets CSV, Excel or Text, and every path ends by
' closing the form.
Imports DorteTia.VB6Library

Friend Class frmLogSaveType

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

#Region "Command Buttons"

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        'set selection to nothing
        chosenDocType = Doctype.None
        Me.Close()
    End Sub

    Private Sub cmdSave_Click() Handles cmdSave.Click
        'set doc type and then close

        If optCSV.Value Then
            chosenDocType = Doctype.Csv
        ElseIf optExcel.Value Then
            chosenDocType = Doctype.Xls
        Else
            chosenDocType = Doctype.Text
        End If

        Me.Close()
    End Sub

#End Region

#Region "Form Handlers"

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Unload6(Me)
    End Sub

#End Region

#Region "Option Buttons"

    ''' <summary>
    ''' Each option handler clears the other two, keeping exactly one format selected.
    ''' </summary>
    Private Sub optExcel_Click() Handles optExcel.Click
        optText.Value = False
        optCSV.Value = False
    End Sub

    Private Sub optText_Click() Handles optText.Click
        optExcel.Value = False
        optCSV.Value = False
    End Sub

#End Region

#Region "VB Functions"

    ''' <summary>
    ''' Closing through the window frame skips both buttons, so this reset is what leaves None.
    ''' </summary>
    Private Sub frmLogSaveType_Load() Handles MyBase.Load
        'on load, reset the chosen document type
        chosenDocType = Doctype.None
    End Sub

#End Region

    Private Sub optCSV_Click() Handles optCSV.Click
        optExcel.Value = False
        optText.Value = False
    End Sub
End Class
