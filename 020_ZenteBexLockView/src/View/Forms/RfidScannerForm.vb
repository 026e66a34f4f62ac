' Provides a screen for configuring the RFID scanner behind a lock: it reads the scanner's
' settings, edits and writes them back, starts an on-demand scan and fetches its report, and lists
' incoming TCP messages. Each device action builds a list of RecipeStep objects and runs it
' through RecipeProcessorService. Every list opens with the same "L", "T " + PickedLsn and "M1"
' steps and closes with "M0". After the run, the action-specific step's SuccessResponse is parsed.
' Two scanner objects back the grids: _toRead, shown read-only, and _toSave, editable, and both
' are rebuilt whenever the selector changes. On Shown, DoInitialRead tries to detect the scanner
' model from the device before the form is enabled.
Imports System.ComponentModel
Imports IxlaLix.Extension
Imports IxlaLix.Helper
Imports IxlaLix.Product
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Models.RfidScanner
Imports ZenteBex.LockView.Services
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace View.Forms

<System.ComponentModel.DesignerCategory("")>
Public Class RfidScannerForm
    Inherits NavigationPageFormTemplate

#Region "Fields"

    ''' <summary>
    ''' Shows _toSave on the "Settings: Save" group; edits here are what DoSave sends.
    ''' </summary>
    Private ReadOnly _pg1 As PropertyGrid = New PropertyGrid
    ''' <summary>
    ''' Shows _toRead on the "Settings: Read" group, made non-editable through the ReadOnly
    ''' attribute added to that instance.
    ''' </summary>
    Private ReadOnly _pg2 As PropertyGrid = New PropertyGrid
    Private ReadOnly _monitor As DevExpress.XtraEditors.MemoEdit = FormHelper.PriralixMemoControl(Nothing, True)
    Private ReadOnly _report As DevExpress.XtraEditors.MemoEdit = FormHelper.PriralixMemoControl(Nothing, True)
    ''' <summary>
    ''' ScannerList is Shared, so it is already filled when this instance initializer runs; the
    ''' combo's EditValue is the chosen IRfidScanner instance itself.
    ''' </summary>
    Private ReadOnly _scannerSelector As DevExpress.XtraEditors.ComboBoxEdit = FormHelper.PriralixComboControl(ScannerList)
    Private ReadOnly _debugRead As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixTextControl("", True)
    Private ReadOnly _debugSave As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixTextControl("", True)
    Private ReadOnly _general As DevExpress.XtraEditors.LabelControl = FormHelper.PriralixLabelAboutControl("", DevExpress.Utils.HorzAlignment.Center)
    Private ReadOnly _btnDefault As DevExpress.XtraEditors.BaseButton = FormHelper.PriralixButton("Show Default")
    Private ReadOnly _btnSave As DevExpress.XtraEditors.BaseButton = FormHelper.PriralixButton("Save")
    Private ReadOnly _btnRead As DevExpress.XtraEditors.BaseButton = FormHelper.PriralixButton("Read")
    Private ReadOnly _btnCopyToSave As DevExpress.XtraEditors.BaseButton = FormHelper.PriralixButton("Copy to Save")
    Private ReadOnly _btnScan As DevExpress.XtraEditors.BaseButton = FormHelper.PriralixButton("Initiate Scan")
    Private ReadOnly _btnReadReport As DevExpress.XtraEditors.BaseButton = FormHelper.PriralixButton("Read Report")
    Private ReadOnly _lbl1 As DevExpress.XtraEditors.LabelControl = FormHelper.PriralixLabelControl("")
    Private ReadOnly _lbl2 As DevExpress.XtraEditors.LabelControl = FormHelper.PriralixLabelControl("")
    Private ReadOnly _lbl3 As DevExpress.XtraEditors.LabelControl = FormHelper.PriralixLabelControl("")

    ''' <summary>
    ''' Every TcpEvent received while the handler is attached, newest at index 0; the monitor text
    ''' is rebuilt from the whole list on each message.
    ''' </summary>
    Private ReadOnly _msgs As List(Of TcpEvent) = New List(Of TcpEvent)

    ''' <summary>
    ''' These initializers use the button fields declared above, which works because VB runs field
    ''' initializers in declaration order; moving the buttons below would hand Nothing to
    ''' ActionInfo.
    ''' </summary>
    Private ReadOnly _grp1Actions As List(Of ActionInfo) _
        = New List(Of ActionInfo) From {
            New ActionInfo(_btnSave, "Save settings to connected device.", AddressOf DoSave),
            New ActionInfo(_btnDefault, "Show default settings. These are LV hardcoded settings.", AddressOf DoDefaults)
        }

    Private ReadOnly _grp2Actions As List(Of ActionInfo) _
        = New List(Of ActionInfo) From {
            New ActionInfo(_btnRead, "Read settings from connected device.", AddressOf DoRead),
            New ActionInfo(_btnCopyToSave, "Copy these settings to save tab.", AddressOf DoCopy)
        }

    Private ReadOnly _grp3Actions As List(Of ActionInfo) _
        = New List(Of ActionInfo) From {
            New ActionInfo(_btnScan, "Initiate scan.", AddressOf DoScan),
            New ActionInfo(_btnReadReport, "Read scan report from latest scan.", AddressOf DoReadReport)
        }

    ''' <summary>
    ''' Each inner dictionary holds the controls for one entry of _groups, which SetupLayout hands
    ''' to TabbedSimpleLayout.Init.
    ''' </summary>
    Private ReadOnly _group1 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
            {"_a", _lbl1},
            {"_b", FormHelper.CreateActionButtonGroup(_grp1Actions)},
            {"_c", _pg1},
            {"_d", _debugSave}
        }

    Private ReadOnly _group2 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
            {"_a", _lbl2},
            {"_b", FormHelper.CreateActionButtonGroup(_grp2Actions)},
            {"_c", _pg2},
            {"_d", _debugRead}
        }

    Private ReadOnly _group3 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
            {"_a", _lbl3},
            {"_b", FormHelper.CreateActionButtonGroup(_grp3Actions)},
            {"_c", _report}
        }

    Private ReadOnly _group4 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
            {"_", _monitor}
        }

    ''' <summary>
    ''' The outer keys are the group captions passed to TabbedSimpleLayout.Init together with their
    ''' control sets.
    ''' </summary>
    Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control)) _
        = New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Settings: Save", _group1},
            {"Settings: Read", _group2},
            {"Report: Scan", _group3},
            {"LS Monitor", _group4}
        }

    ''' <summary>
    ''' Points at the ScannerList instance after a selector change, and at the object returned by
    ''' FromHexString after a successful DoRead.
    ''' </summary>
    Private _toRead As IRfidScanner
    Private _toSave As IRfidScanner
    ''' <summary>
    ''' Set only in MeShown when detection fails; it is used there to choose a scanner model.
    ''' </summary>
    Private _product As ILock

    Private _Title As String
    Private _InitSize As Size

#End Region

#Region "Ctor"

    ''' <summary>
    ''' Facts tells the template that this form uses MS SQL support and no Access support.
    ''' </summary>
    Public Sub New()
        Facts = New FormFacts() With {.HasAccessSupport = False, .HasMsSqlSupport = True}
        _Title = "RFID Scanner Manager"
        _InitSize = New Size(800, 600)
    End Sub

    Public Sub New(obj As IRfidScanner)
        Facts = New FormFacts() With {.HasAccessSupport = False, .HasMsSqlSupport = True}
        _Title = "RFID Scanner Manager"
        _InitSize = New Size(800, 600)
    End Sub


#End Region

#Region "Overrides"

    Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection

    Public Overrides Property SqlDb As ContextSql

    Public Overrides Property Facts As FormFacts

    Public Overrides ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return _InitSize
        End Get
    End Property

    ''' <summary>
    ''' Builds the layout, wires the events and seeds the selector; the event wiring must precede
    ''' the selector assignments at the end, or ScannerChanged would not run and the grids would
    ''' stay empty.
    ''' </summary>
    Public Overrides Sub SetupLayout()
        Layouts.TabbedSimpleLayout.Init(Lc, _groups)
        Dim aboutItem = Lc.AddItem()
        aboutItem.Control = _general
        aboutItem.Move(Lc.Root.Items.First(), DevExpress.XtraLayout.Utils.InsertType.Top)
        Dim scannerItem = Lc.AddItem("RFID Scanner")
        scannerItem.Control = _scannerSelector
        ' Moving this item before the current first item places the scanner selector above the
        ' about label, which was moved to the top just before.
        scannerItem.Move(Lc.Root.Items.First(), DevExpress.XtraLayout.Utils.InsertType.Top)
        _pg1.CommandsVisibleIfAvailable = True
        _pg2.CommandsVisibleIfAvailable = True
        Controls.Add(Lc)

        ' Removed again in FormClosed; MeLoad reattaches it when the form is loaded again.
        AddHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
        AddHandler _scannerSelector.EditValueChanged, AddressOf ScannerChanged
        AddHandler _pg1.SelectedObjectsChanged, AddressOf LabelUpdate
        AddHandler _pg1.PropertyValueChanged, AddressOf LabelUpdate
        AddHandler _pg2.SelectedObjectsChanged, AddressOf LabelUpdate
        AddHandler _pg2.PropertyValueChanged, AddressOf LabelUpdate

        ' Stops typed text, so EditValue can only be one of the ScannerList objects.
        CType(_scannerSelector.Properties, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        ' Setting index 1 and then index 0 makes sure EditValueChanged fires for the first scanner
        ' even if it was already the value; this relies on ScannerList holding at least two
        ' entries.
        _scannerSelector.EditValue = ScannerList.ElementAt(1)
        _scannerSelector.EditValue = ScannerList.ElementAt(0)
    End Sub

    ''' <summary>
    ''' This form keeps no database state, so all data hooks of the template are left empty.
    ''' </summary>
    Public Overrides Sub InitOleDb()
    End Sub

    Public Overrides Sub InitSqlDb()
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

#Region "Ctrl Events"

    ''' <summary>
    ''' The form stays disabled until MeShown has finished the initial device read; the main form's
    ''' timer is paused here and resumed in FormClosed.
    ''' </summary>
    Private Sub MeLoad(sender As Object, e As System.EventArgs) Handles Me.Load
        Enabled = False
        My.Forms.frmMain.TimerPause()
        ' Shown again after a close: SetupLayout does not run again, so the monitor that
        ' FormClosed took off is put back here.
        If Initialized Then AddHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
    End Sub

    Private Sub MeUnload(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
        My.Forms.frmMain.TimerResume()
    End Sub

    Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    ''' <summary>
    ''' Handler for a bar-item click that delegates to DoRead.
    ''' </summary>
    Public Sub OnReadAlias1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        DoRead()
    End Sub

    ''' <summary>
    ''' Handler for a bar-item click that delegates to DoSave.
    ''' </summary>
    Public Sub OnSaveAlias1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        DoSave()
    End Sub

    ''' <summary>
    ''' The clone is a new instance, so the ReadOnly attribute added to _toRead does not carry over
    ''' and _pg1 stays editable; _pg1 shows whatever EnableValidation returns.
    ''' </summary>
    Private Sub DoCopy()
        _toSave = CType(_toRead.Clone(), IRfidScanner)
        _pg1.SelectedObject = _toSave.EnableValidation(True)
    End Sub

    ''' <summary>
    ''' Replaces _toSave with the object returned by SetDefault and shows it in the editable grid.
    ''' </summary>
    Private Sub DoDefaults()
        _toSave = _toSave.SetDefault()
        _pg1.SelectedObject = _toSave.EnableValidation(True)
    End Sub

    Public Sub OnScan(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
    End Sub

    Public Sub OnScanResults(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
    End Sub


#End Region

    ''' <summary>
    ''' Runs on each selector change and discards unsaved edits in _pg1. _toSave is a defaulted,
    ''' validated clone of the chosen model, and _toRead is the shared list instance itself. Setting
    ''' SelectedObject triggers LabelUpdate through the grid events, and _toRead is already assigned
    ''' by then.
    ''' </summary>
    Private Sub ScannerChanged()
        _toRead = CType(_scannerSelector.EditValue, IRfidScanner)

        _toSave = CType(_toRead.Clone(), IRfidScanner)
        _toSave.SetDefault()
        _toSave.EnableValidation(True)

        _pg1.SelectedObject = _toSave
        _pg1.Text = _toSave.ToString()

        ' Instance-level attribute, added after cloning so that only _toRead, and not _toSave,
        ' appears read-only in _pg2.
        TypeDescriptor.AddAttributes(_toRead, New ReadOnlyAttribute(True))

        _pg2.SelectedObject = _toRead
        _pg2.Text = _toRead.ToString()
    End Sub

    ''' <summary>
    ''' Called from the property grid events and after each successful device action. The three
    ''' timestamps keep their Date default until their first success, and DisplayDateOrNone formats
    ''' them. Both _toRead and _toSave must be set before this runs, because their debug strings are
    ''' shown.
    ''' </summary>
    Private Sub LabelUpdate()
        _general.Text = String.Format("Please do not unplug the lock while this screen is open, as it will not respond to device changes." +
                                      " This tool attempts to detect the relevant scanner settings. If it fails to detect the settings," +
                                      " it uses the SSN to select the appropriate RFID scanner.")

        _lbl1.Text = String.Format("Latest settings save at: {0}", DateHelper.DisplayDateOrNone(_saveAt))
        _lbl2.Text = String.Format("Latest settings read at: {0}", DateHelper.DisplayDateOrNone(_readAt))
        _lbl3.Text = String.Format("This program allows you to initiate an on-demand scan. The process involves two " +
                                   "steps: First, you need to initialize the scan. Then, wait for the scan to complete. " +
                                   "Once the scan is finished, you can press 'Read Report' to retrieve the results. This " +
                                   "Latest scan read at: {0}", DateHelper.DisplayDateOrNone(_scanAt))

        _debugRead.Text = _toRead.ToDebugString()
        _debugSave.Text = _toSave.ToDebugString()
    End Sub

    ''' <summary>
    ''' TCP events can arrive off the UI thread. The call is then re-posted through Invoke and the
    ''' current call exits, so the list and the memo are only touched on the UI thread.
    ''' </summary>
    Private Sub OnTcpMsg(arg As TcpEvent)
        If _monitor.InvokeRequired Then _monitor.Invoke(New Action(Sub() OnTcpMsg(arg))) : Exit Sub
        _msgs.Insert(0, arg)
        _monitor.Text = String.Join(Environment.NewLine, _msgs)
    End Sub


#Region "Copied"

    ''' <summary>
    ''' If detection succeeds, the selector is locked to the detected model. Otherwise it stays
    ''' editable, and the product found by PickedLsn picks the model by its type. If no product is
    ''' found, the selector keeps the first ScannerList entry set in SetupLayout.
    ''' </summary>
    Private Async Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim isDetected = Await DoInitialRead()

        Me.Enabled = True

        _scannerSelector.Enabled = Not isDetected
        If Not isDetected Then
            _product = ProductHelper.GetByLsn(PickedLsn)
            If _product IsNot Nothing Then
                _scannerSelector.EditValue = HardwareHelper.NarcIdToRfidScanner(_product.GetType())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same batch as DoRead and matches the first 8 characters after ':' in ts1's response
    ''' against each scanner's GetHeader(). Exceptions are shown to the user and give False, so
    ''' MeShown falls back to the LSN lookup.
    ''' </summary>
    Public Async Function DoInitialRead() As Task(Of Boolean)
        Try
            Const mbsNbr As Integer = 30
            Dim mbsCrc = mbsNbr.ToHexString(Endianness.BigEndian, 1)
            ' Kept in a variable because its SuccessResponse is read after the batch has run.
            Dim ts1 = New RecipeStep(
                "ZPR" & mbsCrc,
                4000,
                0,
                "%ZRP" & mbsCrc,
                "NOBODY")

            Dim batch = New List(Of RecipeStep) From {
                New RecipeStep("L", 1000, 0, "", ""),
                New RecipeStep("T " + PickedLsn, 3000, 3, "YOURS|OK", "BUSY"),
                New RecipeStep("M1", 3000, 3, "%M:1", ""),
                ts1,
                New RecipeStep("M0", 3000, 0, "", "")
            }

            Dim initRead = Await RecipeProcessorService.GetInstance.Run(batch)

            Dim responseMbs = ts1.SuccessResponse.GetAfter(":"c)

            ' The length check keeps Substring(0, 8) in range; a response of 7 characters skips
            ' the lookup and yields False.
            If initRead AndAlso responseMbs.Length > 7 Then

                ' FirstOrDefault returns Nothing when no header matches, which falls through to
                ' Return False.
                Dim check = ScannerList.FirstOrDefault(Function(e) e.GetHeader() = responseMbs.Substring(0, 8))

                If check IsNot Nothing Then
                    _scannerSelector.EditValue = check
                    Return True
                End If
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
        End Try
        Return False
    End Function

#End Region

#Region "RFID"

    Private _readAt As Date
    Private _scanAt As Date
    Private _saveAt As Date

    ''' <summary>
    ''' Shared, so every instance of this form uses the same three scanner objects, and both the
    ''' selector items and _toRead refer to them directly.
    ''' </summary>
    Private Shared ReadOnly ScannerList As List(Of IRfidScanner) = New List(Of IRfidScanner) From {
        New ImpinjFsGs704,
        New ImpinjR700,
        New ImpinjRs2000
    }

    ''' <summary>
    ''' Being Async Sub, any exception escapes to no caller, so all errors are caught here and shown
    ''' modally. The button is disabled during the run to block re-entry, and Finally re-enables it
    ''' on both success and failure.
    ''' </summary>
    Public Async Sub DoRead()
        Try
            _btnRead.Enabled = False
            Const mbsNbr As Integer = 30
            Dim mbsCrc = mbsNbr.ToHexString(Endianness.BigEndian, 1)
            Dim ts1 = New RecipeStep(
                "ZPR" & mbsCrc,
                4000,
                0,
                "%ZRP" & mbsCrc,
                "NOBODY")

            Dim batch = New List(Of RecipeStep) From {
                New RecipeStep("L", 1000, 0, "", ""),
                New RecipeStep("T " + PickedLsn, 3000, 3, "YOURS|OK", "BUSY"),
                New RecipeStep("M1", 3000, 3, "%M:1", ""),
                ts1,
                New RecipeStep("M0", 3000, 0, "", "")
            }

            Dim readSuccess = Await RecipeProcessorService.GetInstance.Run(batch)

            If readSuccess Then
                ' FromHexString returns a new object, so the ReadOnly attribute is added again
                ' because the earlier one belonged to the old instance.
                _toRead = _toRead.FromHexString(ts1.SuccessResponse.GetAfter(":"c))
                TypeDescriptor.AddAttributes(_toRead, New ReadOnlyAttribute(True))
                _pg2.SelectedObject = _toRead
                _readAt = Now
                LabelUpdate()
            Else
                Throw New Exception("Failed to read.")
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
        Finally
            _btnRead.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sends _toSave.ToHexString() inside the write step. Success only records the time, and _pg2
    ''' keeps showing the last read values until DoRead runs again.
    ''' </summary>
    Public Async Sub DoSave()
        Try
            _btnSave.Enabled = False
            Const mbsNbr As Integer = 30
            Dim mbsCrc = mbsNbr.ToHexString(Endianness.BigEndian, 1)
            Dim batch = New List(Of RecipeStep) From {
                New RecipeStep("L", 1000, 0, "", ""),
                New RecipeStep("T " + PickedLsn, 3000, 3, "YOURS|OK", "BUSY"),
                New RecipeStep("M1", 3000, 3, "%M:1", ""),
                New RecipeStep($"ZPW{mbsCrc}:{_toSave.ToHexString()}", 2000, 0, "%Z", ""),
                New RecipeStep("M0", 3000, 0, "", "")
            }

            Dim readSuccess = Await RecipeProcessorService.GetInstance.Run(batch)

            If readSuccess Then
                _saveAt = Now
                LabelUpdate()
            Else
                Throw New Exception("Failed to read.")
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
        Finally
            _btnSave.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' The scan step's second argument is 180000, far larger than the 1000 to 4000 given to every
    ''' other step.
    ''' </summary>
    Public Async Sub DoScan()
        Try
            _btnScan.Enabled = False
            Dim batch = New List(Of RecipeStep) From {
                New RecipeStep("L", 1000, 0, "", ""),
                New RecipeStep("T " + PickedLsn, 3000, 3, "YOURS|OK", "BUSY"),
                New RecipeStep("M1", 3000, 3, "%M:1", ""),
                New RecipeStep("Z:087E00003001", 180000, 0, "%Z", ""),
                New RecipeStep("M0", 3000, 0, "", "")
            }

            Dim readSuccess = Await RecipeProcessorService.GetInstance.Run(batch)

            If readSuccess Then
                _scanAt = Now
                LabelUpdate()
            Else
                Throw New Exception("Failed to read.")
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
        Finally
            _btnScan.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Parses the text after ':' in the report step's response into a ScanReport and shows its
    ''' ToString. _scanAt is also refreshed here, so the scan label shows the time of the latest
    ''' report read as well.
    ''' </summary>
    Public Async Sub DoReadReport()
        Try
            _btnReadReport.Enabled = False
            Dim ts1 = New RecipeStep("Z:087E000031", 1000, 0, "%Z", "")

            Dim batch = New List(Of RecipeStep) From {
                New RecipeStep("L", 1000, 0, "", ""),
                New RecipeStep("T " + PickedLsn, 3000, 3, "YOURS|OK", "BUSY"),
                New RecipeStep("M1", 3000, 3, "%M:1", ""),
                ts1,
                New RecipeStep("M0", 3000, 0, "", "")
            }

            Dim readSuccess = Await RecipeProcessorService.GetInstance.Run(batch)

            If readSuccess Then

                Dim response = ts1.SuccessResponse.GetAfter(":"c)
                Dim scanReport As ScanReport

                scanReport = New ScanReport(response)

                _report.Text = scanReport.ToString()
                _scanAt = Now
                LabelUpdate()
            Else
                Throw New Exception("Failed to read.")
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
        Finally
            _btnReadReport.Enabled = True
        End Try
    End Sub

#End Region

End Class
End Namespace
