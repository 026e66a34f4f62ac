' Provides a DevExpress ribbon form for batch-programming locks. A tabbed edit layout collects
' lock type, serial, unlock and setup codes, assembly and dates, and a grid view lists stored lock
' records from the ORMBcp context. Any change in the settings or option controls calls Tick, which
' revalidates the inputs through typed exceptions into the error provider and uses the critical
' errors to enable the Program and Print buttons. Pressing Enter in the serial field pads it to 16
' characters and can fill random codes; Program then reads the attached lock's serial over ModTCP,
' confirms duplicates and overwrites, and saves a LockBcp row asynchronously. Load and FormClosed
' pair the global USB counter changes and the status event subscription, and Shown sets the serial
' prefix and database context before use.
Imports DevExpress.Data.Linq
Imports DevExpress.LookAndFeel
Imports DevExpress.Skins
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Public Class BcpForm : Inherits BaseFormTemplate

        ''' <summary>
        ''' _ac1 is Program and _ac2 is Print Barcode; Tick toggles only these two. _ac3 and _ac4
        ''' switch views, and _ac5 opens the special functions dialog.
        ''' </summary>
        Private _ac1, _ac2, _ac3, _ac4, _ac5 As BarLargeButtonItem
        ''' <summary>
        ''' _lc1 receives the tabbed edit layout in SetupLayout and is the home view that SetVisible
        ''' shows or hides.
        ''' </summary>
        Private _lc1, _lc2 As New LayoutControl
        Private ReadOnly _ctrlAs As TextEdit = FormHelper.PriralixTextControl("", False)
        Private ReadOnly _ctrlDb As GridControl = FormHelper.PriralixDataControl("", False)
        Private ReadOnly _ctrlDbConn As ButtonEdit = FormHelper.PriralixButtonEditControl(True)
        ''' <summary>
        ''' Field initializers run in declaration order, so _ctrlDb is already created when its
        ''' MainView is cast here.
        ''' </summary>
        Private ReadOnly _ctrlDbView As GridView = CType(_ctrlDb.MainView, GridView)
        Private ReadOnly _ctrlDtFw As DateEdit = FormHelper.PriralixDateControl("d")
        Private ReadOnly _ctrlDtMf As DateEdit = FormHelper.PriralixDateControl("d")
        ''' <summary>
        ''' The combo items are sorted alphabetically by Label. LockTypeBcp.ToString returns Label,
        ''' so the combo displays labels, and OnActionProgram matches on that text.
        ''' </summary>
        Private ReadOnly _ctrlLt As ComboBoxEdit = FormHelper.PriralixComboControl(BcpForm.LockTypesBcp.OrderBy(Function(e) e.Label).ToList)
        Private ReadOnly _ctrlLtDesc As TextEdit = FormHelper.PriralixTextControl("", True)
        Private ReadOnly _ctrlPrint As CheckEdit = FormHelper.PriralixCheckboxControl("Print Label", True)
        Private ReadOnly _ctrlSc As TextEdit = FormHelper.PriralixTextControl("", False)
        Private ReadOnly _ctrlScClear As CheckEdit = FormHelper.PriralixCheckboxControl("Setup Code: Clear after Programming", True)
        Private ReadOnly _ctrlScRand As CheckEdit = FormHelper.PriralixCheckboxControl("Setup Code: Random", True)
        Private ReadOnly _ctrlSn As TextEdit = FormHelper.PriralixTextControl("", False)
        Private ReadOnly _ctrlUc As TextEdit = FormHelper.PriralixTextControl("", False)
        Private ReadOnly _ctrlUcClear As CheckEdit = FormHelper.PriralixCheckboxControl("Unlock Code: Clear after Programming", True)
        Private ReadOnly _ctrlUcRand As CheckEdit = FormHelper.PriralixCheckboxControl("Unlock Code: Random", True)
        Private _rb As RibbonControl
        Private _rbs As RibbonStatusBar
        ''' <summary>
        ''' 0 selects the edit layout and 1 selects the database grid; SetVisible reads it.
        ''' </summary>
        Private _activeView As Integer = 0
        ''' <summary>
        ''' Created in MeCreated on Load and disposed in MeFormClosed.
        ''' </summary>
        Private _cts As System.Threading.CancellationTokenSource
        ''' <summary>
        ''' Assigned only by SetDb. Tick, WorkSerialNumber and OnActionProgram query Locks through
        ''' it.
        ''' </summary>
        Private _db As ORMBcp
        ''' <summary>
        ''' Tick writes errors into this provider. WorkSerialNumber and the button enabling at the
        ''' end of Tick read them back.
        ''' </summary>
        Private _ex As New DXErrorProvider
        ''' <summary>
        ''' The keys are the captions that the layout shows next to each editor. The values of this
        ''' group and _group2 are the controls registered with Tick for change notification.
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"Lock Type:", _ctrlLt},
            {"Lock Description:", _ctrlLtDesc},
            {"Serial Number:", _ctrlSn},
            {"Unlock Code:", _ctrlUc},
            {"Setup Code:", _ctrlSc},
            {"Assembly:", _ctrlAs},
            {"Manufacture Date:", _ctrlDtMf},
            {"Firmware Date:", _ctrlDtFw}
        }
        Private ReadOnly _group2 As New Dictionary(Of String, Control) From {
            {1, _ctrlUcRand},
            {2, _ctrlScRand},
            {3, _ctrlUcClear},
            {4, _ctrlScClear},
            {5, _ctrlPrint}
        }
        Private ReadOnly _group3 As New Dictionary(Of String, Control) From {
            {"Connection String:", _ctrlDbConn}
        }
        ''' <summary>
        ''' Set in OnShownA. Tick requires an 8-character serial to start with this prefix.
        ''' </summary>
        Private _snPrefix As String
        ''' <summary>
        ''' Maps tab names to their field groups. SetupLayout passes it together with the list {2,
        ''' 1, 1}, which has one entry per tab.
        ''' </summary>
        Private ReadOnly _tabGroup1 As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Settings", _group1},
            {"Options", _group2},
            {"Database", _group3}
        }
        ''' <summary>
        ''' Holds the serial read from the attached lock during Program, normalized to 16
        ''' characters.
        ''' </summary>
        Private _thisSn As String

        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(1000, 600)
            End Get
        End Property

        Public Overrides ReadOnly Property Title As String
            Get
                Return "Batch Code Programmer"
            End Get
        End Property

        Public Overrides Sub SetupLayout()
            TopDownFillGroupLayout.Init(_lc1, _tabGroup1, New List(Of Integer)({2, 1, 1}), True)
            Controls.Add(_lc1)

            ' Only the settings and option controls trigger Tick. The connection editor is handled
            ' separately by DbChanged through its button.
            Dim changeControls = _group1.Values.Union(_group2.Values).ToList
            FormHelper.OnChangeRegister(changeControls, AddressOf Me.Tick)

            AddHandler _ctrlDb.DataSourceChanged, AddressOf Me.OnDataSourceChanged
            AddHandler _ctrlDbConn.ButtonPressed, AddressOf Me.DbChanged
            AddHandler _ctrlSn.KeyPress, AddressOf Me.WorkSerialNumber

            ' rb
            _rb = New RibbonControl With {.ToolbarLocation = RibbonQuickAccessToolbarLocation.Hidden}
            ' The BarStaticItem added next is the first item link of the status bar.
            ' OnStatusUpdate writes its caption, and OnActionProgram hands the same link to
            ' BcpArgs.Status.
            _rbs = New DevExpress.XtraBars.Ribbon.RibbonStatusBar With {.Ribbon = _rb, .Parent = Me}
            _rbs.ItemLinks.Add(New BarStaticItem)
            ' <> rb
            Dim bcHome = New RibbonPage("Home")
            Dim bcHomeAction = New RibbonPageGroup("Action")
            ' Each ribbon item is created through the ribbon's manager with a fresh Id from
            ' GetNewItemId.
            _ac1 = New BarLargeButtonItem(_rb.Manager, "Program") With {
                .Id = _rb.Manager.GetNewItemId(),
                .Glyph = My.Resources.CheckBox_32x32
            }
            AddHandler _ac1.ItemClick, AddressOf Me.OnActionProgram
            _ac2 = New BarLargeButtonItem(_rb.Manager, "Print Barcode") With {
                .Id = _rb.Manager.GetNewItemId(),
                .Glyph = My.Resources.Barcode_32x32
            }
            AddHandler _ac2.ItemClick, AddressOf Me.OnActionPrintLabel
            bcHomeAction.ItemLinks.AddRange(New BarItem() {_ac1, _ac2})
            Dim bcHomeNav = New RibbonPageGroup("View")
            _ac3 = New BarLargeButtonItem(_rb.Manager, "Home") With {.Id = _rb.Manager.GetNewItemId(), .Glyph = My.Resources.Home_32x32}
            AddHandler _ac3.ItemClick, AddressOf Me.ShowHomeView
            _ac4 = New BarLargeButtonItem(_rb.Manager, "Database") With {.Id = _rb.Manager.GetNewItemId(), .Glyph = My.Resources.Database_32x32}
            AddHandler _ac4.ItemClick, AddressOf Me.ShowDatabaseView
            bcHomeNav.ItemLinks.AddRange(New BarItem() {_ac3, _ac4})
            Dim bcHomeOther = New RibbonPageGroup("Other")
            _ac5 = New BarLargeButtonItem(_rb.Manager, "Special Functions") With {.Id = _rb.Manager.GetNewItemId(), .Glyph = My.Resources.FunctionSum_32x32}
            AddHandler _ac5.ItemClick, AddressOf Me.ShowSpecialFunctions
            bcHomeOther.ItemLinks.AddRange(New BarItem() {_ac5})
            bcHome.Groups.AddRange(New RibbonPageGroup() {bcHomeAction, bcHomeNav, bcHomeOther})
            _rb.Pages.Add(bcHome)
            ' </> rb
            Controls.AddRange(New Control() {_ctrlDb, _rb})
        End Sub

        ''' <summary>
        ''' Refreshes the connection text from settings and makes each code read-only while its
        ''' Random option is checked, then validates. Each rule throws, so one pass flags only the
        ''' first failing rule. For example, serial "1234" with an empty unlock code marks only the
        ''' serial. The duplicate lookup runs only after every field rule has passed.
        ''' </summary>
        Public Sub Tick()
            _ctrlDbConn.Text = My.Settings.connStrBcp
            _ctrlUc.ReadOnly = _ctrlUcRand.Checked
            _ctrlSc.ReadOnly = _ctrlScRand.Checked
            Try
                _ex.ClearErrors()

                ' Shows the description of the selected lock type next to the combo.
                _ctrlLtDesc.Text = TryCast(_ctrlLt.SelectedItem, LockTypeBcp).Description
                ' Sn, Uc, Sc
                If _ctrlSn.Text.Count <> 8 AndAlso _ctrlSn.Text.Count <> 16 Then Throw New ControlCriticalException(_ctrlSn, "Must be 8 digit in length")
                ' The prefix applies only to the 8-character form. With prefix "7", "71234567"
                ' passes and "81234567" fails; a 16-character serial skips this check.
                If _ctrlSn.Text.Count = 8 AndAlso Not _ctrlSn.Text.StartsWith(_snPrefix) Then Throw New ControlCriticalException(_ctrlSn, "The serial number must begin with: " & _snPrefix)
                If _ctrlUc.Text.Count <> 16 Then Throw New ControlCriticalException(_ctrlUc, "The unlock code must be 16 digit in length.")
                If _ctrlSc.Text.Count <> 8 Then Throw New ControlCriticalException(_ctrlSc, "The setup code must be 8 digit in length")
                ' As
                If _ctrlAs.Text.Count > 0 Then
                    ' The assembly is optional. When it is present it must be "ASSE-" followed by
                    ' four digits, for example "ASSE-0042".
                    If Not System.Text.RegularExpressions.Regex.IsMatch(_ctrlAs.Text, "^ASSE-[0-9]{4}$") Then
                        Throw New ControlCriticalException(_ctrlAs, "The assembly must be empty or match pattern")
                    End If
                End If
                ' Dup
                Dim r = (From f In _db.Locks Where f.SerialNumber = _ctrlSn.Text).Count
                If r > 0 Then
                    Throw New ControlInfoException(_ctrlSn, $"Duplicate Count: {r}")
                End If
            Catch ex As ControlCriticalException
                _ex.SetError(ex.Control, ex.Message, ErrorType.Critical)
                _ex.SetIconAlignment(ex.Control, ErrorIconAlignment.MiddleRight)
            Catch ex As ControlInfoException
                _ex.SetError(ex.Control, ex.Message, ErrorType.Information)
                _ex.SetIconAlignment(ex.Control, ErrorIconAlignment.MiddleRight)
            End Try
            ' Program requires no critical error on any control. Print only needs the serial and
            ' assembly to be free of critical errors, so it works while, for example, the unlock
            ' code is still empty.
            _ac1.Enabled = Not _ex.HasErrorsOfType(ErrorType.Critical)
            _ac2.Enabled = (Not (_ex.GetControlsWithError(ErrorType.Critical).Contains(_ctrlSn) OrElse _ex.GetControlsWithError(ErrorType.Critical).Contains(_ctrlAs)))
        End Sub


        ''' <summary>
        ''' Prompts for a connection, rebuilds the context, then calls Tick, which copies the
        ''' connection string from settings back into the editor.
        ''' </summary>
        Private Sub DbChanged(sender As Object, e As EventArgs)
            BcpController.DbConnPrompt()
            SetDb()
            Tick()
        End Sub

        ''' <summary>
        ''' Answering No cancels the close, so the form stays open.
        ''' </summary>
        Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            If FormHelper.ModalYesNo("Did you disconnect all locks?") = DialogResult.No Then e.Cancel = True
        End Sub

        ''' <summary>
        ''' Reverses each step of MeCreated: it unsubscribes from status, disposes resources and
        ''' decrements the same global counters.
        ''' </summary>
        Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            RemoveHandler ModTCP.BcpStatusChanged, AddressOf OnStatusUpdate
            If _db IsNot Nothing Then _db.Dispose()
            _cts.Dispose()
            modGlobal.DecrProhibitUsbUpdate()
            modGlobal.DecrKillUSBTimer()
            modGlobal.IsBcpOpen = False
        End Sub

        ''' <summary>
        ''' Every increment here must be matched by the decrement in MeFormClosed, or the global USB
        ''' state stays blocked after the form closes.
        ''' </summary>
        Private Sub MeCreated() Handles Me.Load
            AddHandler ModTCP.BcpStatusChanged, AddressOf OnStatusUpdate
            _cts = New System.Threading.CancellationTokenSource
            modGlobal.IncrProhibitUsbUpdate()
            modGlobal.IncrKillUSBTimer()
            modGlobal.IsBcpOpen = True
        End Sub

        ''' <summary>
        ''' Runs each time LoadData assigns a new server-mode source. It hides ID and sorts by it in
        ''' descending order, so the highest ID appears first. The Begin and End calls batch these
        ''' view changes into one refresh.
        ''' </summary>
        Private Sub OnDataSourceChanged(sender As GridControl, e As EventArgs)
            _ctrlDbView.BeginDataUpdate()
            Dim c = _ctrlDbView.Columns("ID")
            If c IsNot Nothing Then
                c.Visible = False
                _ctrlDbView.ClearSorting()
                _ctrlDbView.SortInfo.ClearAndAddRange(New GridColumnSortInfo() {New GridColumnSortInfo(c, DevExpress.Data.ColumnSortOrder.Descending)})
            End If
            _ctrlDbView.OptionsBehavior.Editable = False
            _ctrlDbView.OptionsView.ColumnAutoWidth = False
            _ctrlDbView.BestFitColumns()
            _ctrlDbView.EndDataUpdate()
        End Sub

        ''' <summary>
        ''' Runs after the form is first shown. It prompts for a connection only when none is
        ''' stored, then always builds the context.
        ''' </summary>
        Private Sub OnShownA() Handles Me.Shown
            ' The prefix is "9" when IsPriralix is true. Otherwise it comes from the registry value
            ' "SNPRE", defaulting to "7".
            _snPrefix = If(EnvHelper.IsPriralix(), "9", lvSysParamUtil.clsSysParamUtil.GetRegistry("SNPRE", "7"))
            If StrHelper.IsNothingOrEmpty(My.Settings.connStrBcp) Then BcpController.DbConnPrompt()
            SetDb()
        End Sub

        Private Sub OnActionPrintLabel(sender As Object, e As EventArgs)
            ' Prints using the current serial and assembly, the same call Program makes when Print
            ' Label is checked.
            frmBatchCodeProgrammer_Gen3.PrintThisLabel(_ctrlSn.Text, _ctrlAs.Text)
        End Sub

        ''' <summary>
        ''' Handles ModTCP.BcpStatusChanged by showing the status text in the first status bar item.
        ''' </summary>
        Private Sub OnStatusUpdate(status As String)
            _rbs.ItemLinks.First.Caption = status
        End Sub

        ''' <summary>
        ''' If creating the context throws, the message is shown and _db keeps its previous value,
        ''' which is Nothing on first use.
        ''' </summary>
        Private Sub SetDb()
            Try
                _db = New ORMBcp
            Catch ex As Exception
                FormHelper.ModalMsgError(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The server-mode source queries _db.Locks on demand, keyed by ID. Each switch to the
        ''' database view builds a new source, which raises DataSourceChanged.
        ''' </summary>
        Private Sub LoadData()
            _ctrlDb.DataSource = New EntityServerModeSource With {
                .ElementType = GetType(LockBcp),
                .KeyExpression = "ID",
                .QueryableSource = _db.Locks
            }

        End Sub

        ''' <summary>
        ''' Hides both views, then shows the selected one. The database view reloads its data every
        ''' time it is shown.
        ''' </summary>
        Public Sub SetVisible()
            _lc1.Visible = False
            _ctrlDb.Visible = False
            Select Case _activeView
                Case 0
                    _lc1.Visible = True
                Case 1
                    LoadData()
                    _ctrlDb.Visible = True

            End Select
        End Sub

        ''' <summary>
        ''' Acts only on Enter. It returns early while the serial has any error, critical or
        ''' informational, so a duplicate warning also blocks code generation.
        ''' </summary>
        Private Sub WorkSerialNumber(sender As TextEdit, e As KeyPressEventArgs)
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                Try
                    If _ex.GetControlsWithError.Contains(sender) Then Exit Sub
                    ' sn
                    _ctrlSn.Text = modGlobal.PadString(sender.Text, 16, "0", 0)
                    ' uc
                    If _ctrlUcRand.Checked Then
                        _ctrlUc.Text = modGlobal.GetRandom(16)
                    End If
                    ' sc
                    If _ctrlScRand.Checked Then
                        ' Draws random 8-character setup codes until no stored ALL_Reset equals
                        ' the code plus "PB", the same form OnActionProgram saves. For example,
                        ' code ABCD1234 is checked as "ABCD1234PB". dupCount starts at 1, so at
                        ' least one code is always drawn.
                        Dim sc As String
                        Dim dupCount As Integer = 1
                        Do While dupCount > 0
                            sc = modGlobal.GetRandom(8)
                            Dim reset As String = String.Format("{0}PB", sc)
                            dupCount = (From f In _db.Locks Where f.ALL_Reset = reset).Count
                        Loop
                        _ctrlSc.Text = sc
                    End If
                Catch ex As Exception
                    FormHelper.ModalMsgError(ex)
                End Try
            End If
        End Sub



        ''' <summary>
        ''' A combo item describing one lock type. ToString returns Label, which the combo displays
        ''' and Program matches on.
        ''' </summary>
        Public Class LockTypeBcp
            Public Property CheckBootloader As Boolean
            Public Property Description As String
            Public Property Fw As String
            Public Property HasNewMemory As Boolean
            Public Property Label As String
            Public Property Lt As Short
            Public Property LtName As String
            Public Property MaybeHub As Boolean

            Public Overrides Function ToString() As String
                Return Me.Label
            End Function
        End Class

        ''' <summary>
        ''' Several entries share the same Lt and Fw values, for example four entries with Lt 32.
        ''' Label is the field that tells them apart in the combo and in OnActionProgram, while
        ''' LtName is what gets stored as LockType.
        ''' </summary>
        Public Shared ReadOnly LockTypesBcp As New List(Of LockTypeBcp) From {
            New LockTypeBcp With {
                .Fw = "UEL3",
                .LtName = "Elock4",
                .Lt = 1,
                .CheckBootloader = False,
                .HasNewMemory = False,
                .MaybeHub = False,
                .Description = "Refrigerator, eLock4",
                .Label = "eLock4"
            },
            New LockTypeBcp With {
                .Fw = "AMEF",
                .LtName = "Galletec",
                .Lt = 2,
                .CheckBootloader = True,
                .HasNewMemory = True,
                .MaybeHub = True,
                .Description = "Galletec, Galletec Hub",
                .Label = "Galletec"
            },
            New LockTypeBcp With {
                .Fw = "SNX5",
                .LtName = "DortaTro-Gen3",
                .Lt = 4,
                .CheckBootloader = False,
                .HasNewMemory = False,
                .MaybeHub = False,
                .Description = "DortaTro Gen3",
                .Label = "DortaTro"
            },
            New LockTypeBcp With {
                .Fw = "OEM1",
                .LtName = "OEM Lock",
                .Lt = 8,
                .CheckBootloader = True,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "OEM 200/300 series",
                .Label = "OEM"
            },
            New LockTypeBcp With {
                .Fw = "CAB1",
                .LtName = "Cabinet Lock",
                .Lt = 16,
                .CheckBootloader = True,
                .HasNewMemory = True,
                .MaybeHub = True,
                .Description = "Cabinet 200/300 series, Cabinet Hub",
                .Label = "Cabinet"
            },
            New LockTypeBcp With {
                .Fw = "E150",
                .LtName = "e150 Lock",
                .Lt = 32,
                .CheckBootloader = False,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "150 series, e150; original red board",
                .Label = "e150_original"
            },
            New LockTypeBcp With {
                .Fw = "O150",
                .LtName = "Metro 150 Lock",
                .Lt = 32,
                .CheckBootloader = False,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "Metro 150 series; Dravebex/Flexline/Lionville (Daltry/Nugent)",
                .Label = "Metro_150"
            },
            New LockTypeBcp With {
                .Fw = "SRVFm",
                .LtName = "Flex/Lion",
                .Lt = 16,
                .CheckBootloader = True,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "Flexline and Lionville 200/300 series (SRV)",
                .Label = "Flex_Lion"
            },
            New LockTypeBcp With {
                .Fw = "LEMM",
                .LtName = "NarcID",
                .Lt = 16,
                .CheckBootloader = False,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "NarcID (Lemmy)",
                .Label = "NarcId"
            },
            New LockTypeBcp With {
                .Fw = "O150",
                .LtName = "New e150 Lock",
                .Lt = 32,
                .CheckBootloader = False,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "e150 - new, blue board (Slash)",
                .Label = "e150_new"
            },
            New LockTypeBcp With {
                .Fw = "O150",
                .LtName = "OEM 150 Lock",
                .Lt = 32,
                .CheckBootloader = False,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "OEM 150 series (Dylan)",
                .Label = "OEM_150"
            },
            New LockTypeBcp With {
                .Fw = "OEM1",
                .LtName = "OEM Lock",
                .Lt = 8,
                .CheckBootloader = True,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "Dravebex 200/300 series (Jimi)",
                .Label = "Star_x00"
            },
            New LockTypeBcp With {
                .Fw = "SRVFm",
                .LtName = "Flex/Lion",
                .Lt = 16,
                .CheckBootloader = True,
                .HasNewMemory = True,
                .MaybeHub = False,
                .Description = "Matrix 2.0 (Flexline and Lionville 200/300 series (SRV))",
                .Label = "Matrix_Two"
            }
        }

        ''' <summary>
        ''' Disables the whole form for the run. Finally re-enables it and calls Tick, so the button
        ''' states reflect any fields changed here. Any exception stops the remaining steps and is
        ''' shown in a modal.
        ''' </summary>
        Private Async Sub OnActionProgram(sender As Object, e As EventArgs)
            Try
                Enabled = False
                Select Case _ctrlLt.SelectedItem.ToString
                    Case "e150_new"
                        ' For e150_new the serial becomes "0000" & "32" & "00" & its last eight
                        ' characters. For example, "0000000012345678" becomes "0000320012345678".
                        ' Substring(8, 8) needs at least 16 characters; a shorter serial throws
                        ' and is reported by the Catch.
                        _ctrlSn.Text = "0000" & "32" & "00" & _ctrlSn.Text.Substring(8, 8)
                End Select

                ' Stops before any database work when no USB lock is attached.
                If Not modGlobal.IsUsbAttached() Then Throw New Exception("No lock detected. Check driver and connections. Make sure LS is running.")

                ' Reads the serial of the connected lock through ModTCP; an empty result aborts
                ' the run.
                _thisSn = ModTCP.GetConnectedLsn("Multiple locks are connected.", False)
                If StrHelper.IsNothingOrEmpty(_thisSn) Then
                    Throw New Exception("Failed to obtain current SN from lock.")
                End If

                ' Pads the lock's serial to 16 characters so it can be compared with the
                ' fixed-width values below.
                If _thisSn.Count <> 16 Then
                    _thisSn = modGlobal.PadString(_thisSn, 16, "0", 0)
                End If

                ' Duplicate check.
                If (From f In _db.Locks Where f.SerialNumber = _ctrlSn.Text).Count > 0 Then
                    ' For a duplicate, the user must retype the serial. The input is padded the
                    ' same way as in WorkSerialNumber and must equal the field exactly, otherwise
                    ' the run aborts.
                    If Not modGlobal.PadString(FormHelper.ModalInput("DUPLICATE SERIAL NUMBER! RE-ENTER THE 8-DIGIT SERIAL NUMBER BELOW TO CONTINUE.", ""), 16, "0", 0) = _ctrlSn.Text Then
                        Throw New Exception("Serial number mismatch.")
                    End If
                End If

                ' Check to see if there is already a serial number.
                Dim _snalreadyexists As Boolean = False
                ' A serial starting with "0000" counts as already programmed, except for the two
                ' values in _bl, which are treated as unprogrammed and skip the overwrite prompt.
                If Strings.Left(_thisSn, 4) = "0000" Then _snalreadyexists = True
                Dim _bl As New List(Of String)({"0000270099990002", "0000320000000000"})
                If _bl.Contains(_thisSn) Then _snalreadyexists = False
                ' UI prompt
                If _snalreadyexists Then
                    If FormHelper.ModalYesNo($"This lock already has a serial number: {_thisSn}. Do you want to overwrite?") = DialogResult.No Then
                        Throw New Exception("User aborted.")
                    End If
                End If

                ' Start programming lock.
                Dim _args As New BcpArgs
                With _args
                    .Sn = _ctrlSn.Text
                    .Uc = _ctrlUc.Text
                    .Sc = _ctrlSc.Text
                    .Lt = _ctrlLt.SelectedItem.ToString
                    .ThisSn = _thisSn
                    .Status = _rbs.ItemLinks.First
                End With

                ' Builds the record from the form fields. Dates are stored as "yyyy-MM-dd
                ' HH:mm:ss" strings, the assembly goes into FirmwareState, and ALL_Reset uses the
                ' setup code plus "PB", the form WorkSerialNumber checks for uniqueness.
                Dim lock = New LockBcp With {
                    .ALL_Reset = $"{_ctrlSc.Text}PB",
                    .FirmwareDate = _ctrlDtFw.DateTime.ToString("yyyy-MM-dd HH:mm:ss"),
                    .FirmwareState = _ctrlAs.Text,
                    .LockType = TryCast(_ctrlLt.SelectedItem, LockTypeBcp).LtName,
                    .ManufactureDate = _ctrlDtMf.DateTime.ToString("yyyy-MM-dd HH:mm:ss"),
                    .PassCode = _ctrlUc.Text,
                    .PasscodeDate = Now.ToString("yyyy-MM-dd HH:mm:ss"),
                    .SerialNumber = _ctrlSn.Text
                    }
                _db.Locks.Add(lock)
                ' If saving throws, printing and clearing are skipped, the entered codes remain,
                ' and the error is shown.
                Await _db.SaveChangesAsync()

                If _ctrlPrint.Checked Then
                    frmBatchCodeProgrammer_Gen3.PrintThisLabel(_ctrlSn.Text, _ctrlAs.Text)
                End If
                ' Clearing a code makes Tick flag it as critical, which keeps Program disabled
                ' until a new code is entered.
                If _ctrlUcClear.Checked Then _ctrlUc.Text = ""
                If _ctrlScClear.Checked Then _ctrlSc.Text = ""
            Catch ex As Exception
                FormHelper.ModalMsgError(ex)
            Finally
                Enabled = True
                Tick()
            End Try

        End Sub

        ''' <summary>
        ''' Switches to the edit layout.
        ''' </summary>
        Private Sub ShowHomeView()
            _activeView = 0
            SetVisible()
        End Sub

        ''' <summary>
        ''' Switches to the grid, which reloads its data source.
        ''' </summary>
        Private Sub ShowDatabaseView()
            _activeView = 1
            SetVisible()
        End Sub

        Private Sub ShowSpecialFunctions()
            ' Opens the special functions dialog modally, owned by this form, through the My.Forms
            ' default instance.
            My.Forms.BcpSpecialFunctionsForm.ShowDialog(Me)
        End Sub
    End Class
End Namespace
