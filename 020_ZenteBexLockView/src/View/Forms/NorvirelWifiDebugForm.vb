' Two forms built on the shared form templates. The first runs a cancellable detection sequence
' for a NorviRel radio module. Its Start and Stop buttons are dialog-result buttons that
' FormClosing intercepts. A CancellationTokenSource created for each run carries the Stop request
' to the running sequence. The second form shows two property grids for application and NarcID
' settings on tabs. SetupLayout must run before the buttons are looked up, because it creates
' them.
Imports System.Threading
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.Subs
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts


Namespace View.Forms
<System.ComponentModel.DesignerCategory("")>
Public Class NorvirelWifiDebugForm : Inherits BaseFormTemplate
#Region "Data & Constructor"

    ''' <summary>
    ''' A new source is made each time TestStart runs. Stop cancels it, but the running sequence
    ''' only notices at its ThrowIfCancellationRequested checkpoints between awaited steps.
    ''' </summary>
    Private _cts As CancellationTokenSource

    Dim _btnStart As BaseButton
    Dim _btnStop As BaseButton
    ''' <summary>
    ''' This bar is shown in the status bar. Its position is 10 while a run is active and is reset
    ''' to 0 when the run ends.
    ''' </summary>
    Dim ReadOnly _prog As ProgressBarControl = FormHelper.PriralixProgressBar(14, 0)
    Dim _tst As ListBoxControl = FormHelper.PriralixListBoxControl(Nothing)
    ''' <summary>
    ''' Each key becomes a row label in the "Steps" group, and each value starts with "-" as its
    ''' text.
    ''' </summary>
    Dim ReadOnly _group1 As New Dictionary(Of String, Control) From {
        {"USB", FormHelper.PriralixTextControl("-", True)},
        {"SSID", FormHelper.PriralixTextControl("-", True)},
        {"IP", FormHelper.PriralixTextControl("-", True)},
        {"Lock Server", FormHelper.PriralixTextControl("-", True)},
        {"Database", FormHelper.PriralixTextControl("-", True)}
    }
    ''' <summary>
    ''' This group holds only the list box, under the key "_".
    ''' </summary>
    Dim ReadOnly _group2 As New Dictionary(Of String, Control) From {
        {"_", _tst}
    }
    Dim ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
        {"Steps", _group1},
        {"NorviRel Communication Details", _group2}
    }
#End Region

#Region "IFormTemplate"
    Public Overrides ReadOnly Property Title As String
        Get
            Return "Connection Debugger"
        End Get
    End Property
    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return New Size(500, 500)
        End Get
    End Property

    Public Overrides Sub SetupLayout()
        ' Add progress bar to status bar
        Dim statusBar As New DevExpress.XtraBars.Bar(Me.Bar)
        ' The bar item reuses the progress bar's repository item, so the status bar shows that
        ' same editor. AutoFillWidth stretches it across the bar.
        statusBar.AddItem(New DevExpress.XtraBars.BarEditItem(Me.Bar, CType(_prog.Properties, RepositoryItem)) With {
            .AutoFillWidth = True
        })
        Me.Bar.StatusBar = statusBar

        ' Add items to layout control
        TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

        ' Add buttons
        TopDownFillGroupLayout.AssignButtons(Lc, New DialogResult() {DialogResult.No, DialogResult.Yes, DialogResult.None})

        Me.Controls.Add(Lc)

        ' Controls.Find searches child controls recursively by control name. First throws if
        ' nothing is named "Yes", so this lookup depends on AssignButtons and Controls.Add(Lc)
        ' having run.
        _btnStart = TryCast(Me.Controls.Find("Yes", True).First, BaseButton)
        _btnStart.Text = "Start"

        _btnStop = TryCast(Me.Controls.Find("No", True).First, BaseButton)
        _btnStop.Text = "Stop"
        ' Stop starts disabled because no run exists yet.
        _btnStop.Enabled = False

        ' The button tied to DialogResult.None is repurposed for printing. A None result doesn't
        ' take part in the FormClosing logic below.
        Dim btnPrint As Control = TryCast(Me.Controls.Find("None", True).First, BaseButton)
        btnPrint.Text = "Print/Export"
        AddHandler btnPrint.Click, AddressOf btnPrint_Click

    End Sub
#End Region


#Region "Form Event Handling"
    ''' <summary>
    ''' Clicking a Yes or No dialog button starts a close. This handler turns those clicks into
    ''' Start and Stop, and sets e.Cancel so the window stays open.
    ''' </summary>
    Private Sub MeFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult = DialogResult.Yes Then
            TestStart()
            e.Cancel = True
        End If
        If Me.DialogResult = DialogResult.No Then
            ' Signals the current run's token, and the sequence stops at its next checkpoint.
            _cts.Cancel
            e.Cancel = True
        End If
    End Sub
    Private Sub MeDestroyed() Handles Me.Closed
    End Sub
    Private Sub btnPrint_Click(sender As Object, e As EventArgs)
        PrintHelper.SendToPrintExport(Lc, Controls, Title)
    End Sub
#End Region

    ''' <summary>
    ''' The async lambda returns a Task, and Task.Run unwraps it so the awaited result is the
    ''' Boolean itself.
    ''' </summary>
    Public Async Function Step1IsUsb() As Task(Of Boolean)
        Return Await Task.Run(Async Function() modNorviRel.IsNorviRelRadio)
    End Function

    ''' <summary>
    ''' Calls IsNorviRelRadio on a thread-pool thread so the form stays responsive while it runs.
    ''' </summary>
    Public Async Function Step2IsRp() As Task(Of Boolean)
        Return Await Task.Run(Function() modNorviRel.IsNorviRelRadio)
    End Function

    ''' <summary>
    ''' Always completes with True.
    ''' </summary>
    Public Async Function ProcessData2() As Task(Of Boolean)
        Return Await Task.Run(Function() True)
    End Function

    ''' <summary>
    ''' As an Async Sub, it returns to FormClosing at the first Await. All of its errors are handled
    ''' here.
    ''' </summary>
    Private Async Sub TestStart()
        Try
            _cts = New CancellationTokenSource

            _btnStart.Enabled = False
            _btnStop.Enabled = True
            _prog.Position = 10

            ' A False result raises an exception, and its message is shown in the info dialog.
            ' Cancellation is checked after each step.
            If Not Await Step2IsRp() Then Throw New Exception("No Norvirel module detected.")
            _cts.Token.ThrowIfCancellationRequested()
            If Not Await Step2IsRp() Then Throw New Exception("No Norvirel module detected.")
            _cts.Token.ThrowIfCancellationRequested()
        Catch ex As OperationCanceledException

        Catch ex As Exception
            ' The OperationCanceledException block must come first, because that type derives from
            ' Exception. A user cancel therefore ends silently, and only other failures reach this
            ' dialog.
            FormHelper.ModalMsgInfo(ex.Message)
        Finally
            ' Restores the idle state whether the run succeeded, failed or was cancelled.
            _btnStart.Enabled = True
            _btnStop.Enabled = False
            _prog.Position = 0
        End Try

    End Sub

End Class

''' <summary>
''' Shows application settings and NarcID settings in two tabs, each holding a PropertyGrid.
''' </summary>
<System.ComponentModel.DesignerCategory("")>
Public Class AppSettingsForm : Inherits NavigationPageFormTemplate

#Region "Data & Constructor"
    ''' <summary>
    ''' Each grid edits a fresh settings instance created when the form is constructed.
    ''' </summary>
    Dim ReadOnly _pg1 As New PropertyGrid With {.SelectedObject = New AppSettings}
    Dim ReadOnly _pg2 As New PropertyGrid With {.SelectedObject = New NarcIdSettings}
    Public Overrides Property OleDb As Data.OleDb.OleDbConnection
    Public Overrides Property SqlDb As lvupdate.Models.ContextSQL.ContextSql
    ''' <summary>
    ''' Both Access and SQL Server support flags are off for this form.
    ''' </summary>
    Public Overrides Property Facts As FormTemplates.FormFacts = New FormTemplates.FormFacts With {.HasAccessSupport = False, .HasMsSqlSupport = False}

    Dim ReadOnly _group1 As New Dictionary(Of String, Control) From {
        {"_set1", _pg1}
    }
    Dim ReadOnly _group2 As New Dictionary(Of String, Control) From {
        {"_set2", _pg2}
    }
    Dim ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
        {"General", _group1},
        {"NarcID", _group2}
    }
#End Region

#Region "IFormTemplate"
    Public Overrides ReadOnly Property Title As String
        Get
            Return "App Settings"
        End Get
    End Property

    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return New Size(400, 600)
        End Get
    End Property
    Public Overrides Sub SetupLayout()
        ' Each outer key of _groups becomes a tab label.
        TabbedSimpleLayout.Init(Lc, _groups)
        Me.Controls.Add(Lc)
    End Sub
#End Region

#Region "Form Event Handling"
    ''' <summary>
    ''' Forwards the event to the template's OnLoad hook. The Shown and FormClosed handlers below do
    ''' the same with their hooks.
    ''' </summary>
    Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
        OnLoad()
    End Sub
    Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
        OnShown()
    End Sub
    Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        OnFormClosed()
    End Sub
    Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub
#End Region

#Region "HandleDataConnection"

    Public Overrides Sub InitOleDb()
    End Sub
    ''' <summary>
    ''' This is the only data hook here with a body: it creates a new SQL context.
    ''' </summary>
    Public Overrides Sub InitSqlDb()
        Me.SqlDb = New lvupdate.Models.ContextSQL.ContextSql
    End Sub
    Public Overrides Sub ShownOleDb()
    End Sub
    Public Overrides Sub ShownSqlDb()
    End Sub
    Public Overrides Sub ClosedOleDb()
    End Sub
    Public Overrides Sub ClosedSqlDb()
    End Sub

    Public Overrides Sub SaveOleDb()
    End Sub
    Public Overrides Sub SaveSqlDb()
    End Sub

#End Region

End Class
End Namespace
