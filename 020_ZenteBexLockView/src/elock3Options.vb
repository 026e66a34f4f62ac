' A form for editing the temperature settings of locks whose stored jcObject is flagged as a
' temperature lock. Each activation fills lstLocks from the Locks table. Clicking a name loads
' that lock's serial and jCollection into _selectedObject and shows its values. Edits set
' _changesMade. OK validates the form, writes it into _selectedObject, stores it by serial and
' updates the connected lock. Close, unload and switching locks all ask LoseChangesOk first,
' passing the dirty flag.
Option Explicit On

Imports ZenteBex.LockView.Helpers

Partial Friend Class elock3Options

  ''' <summary>
  ''' The jCollection of the lock selected in lstLocks. It is replaced on each confirmed list click,
  ''' saved by cmdOK and ZAPped when the form unloads.
  ''' </summary>
  Private _selectedObject As New JColDLL.jCollection
  Private _selectedLockSn As String = ""
  ''' <summary>
  ''' Dirty flag. Edit handlers set it, and it is cleared after load, activation, a confirmed lock
  ''' switch or a successful save.
  ''' </summary>
  Private _changesMade As Boolean
  ''' <summary>
  ''' Guard that makes lstLocks_Click ignore the click raised when the previous name is reselected
  ''' in code.
  ''' </summary>
  Private _doNotListClick As Boolean
  Private _selectedLockName As String = ""

  Public txtSL As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
  Public chkSU As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)
  Public lblPermType As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
  Public Label10 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)

#Region " CONSTRUCTION "

  ''' <summary>
  ''' Runs once per type, before any instance, so the VB6 support library is ready before controls
  ''' are built.
  ''' </summary>
  Shared Sub New()

    VisualBasic6_Support.EnsureVB6LibraryInitialization()

  End Sub

  ''' <summary>
  ''' InitializeComponents builds the designer controls and wraps the numbered ones into the public
  ''' control arrays, in the order listed, with ObjectIsInitializing raised during the build.
  ''' </summary>
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Sub New()

    InitializeComponents()

  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub InitializeComponents()

    Me.ObjectIsInitializing = True
    InitializeComponent()
    txtSL = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtSL_006, txtSL_005, txtSL_004, txtSL_003, txtSL_002, txtSL_001, txtSL_000})
    chkSU = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {chkSU_000})
    lblPermType = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblPermType_006, lblPermType_005, lblPermType_004, lblPermType_003, lblPermType_002, lblPermType_001, lblPermType_000})
    Label10 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label10_001, Label10_000})
    Me.ObjectIsInitializing = False

  End Sub

#End Region

#Region " INTERNAL EVENT HANDLERS "

  ''' <summary>
  ''' Every edit handler below only marks the form dirty.
  ''' </summary>
  Private Sub chkAlarm_Click() Handles chkAlarm.Click

    _changesMade = True

  End Sub

  Private Sub cmbAlVolume_Click() Handles cmbAlVolume.Click

    _changesMade = True

  End Sub

  Private Sub cmdClose_Click() Handles cmdClose.Click

    ' The form closes only when LoseChangesOk returns 6, the VB message-box Yes value.
    If LoseChangesOk(_changesMade) = 6 Then Me.Close()

  End Sub

  Private Sub cmdOK_Click() Handles cmdOK.Click

    ' If you need to persist a change to a Jcollection object...
    '
    ' Step 1) Write new values to the .Net Framework proxy Object 
    ' Step 2) Save .Net Framework proxy Object to JCollection Object
    ' Step 3) Update the current lock with the updated .Net Framework proxy Object 
    ' Step 4) Notify the user of success

    Try

      ' The wait cursor and disabled buttons cover the whole save, and the Finally block restores
      ' them even when a step throws.
      Me.Cursor = Cursors.WaitCursor
      DisableAllButtons(Me, True)

      ' Read and store all the values from the form controls to the jILockProxy 
      ' Parameters, Validate the values, Save the changes to the Proxy Object.
      Dim status As Boolean = ValidateTemp(Me)

      ' The save runs only when validation returns True.
      If status Then

        ' save all the values from the form controls to the selected jcObject
        SaveFrmTempConfigToLockObject(Me, _selectedObject)

        ' Co-ordinates with jcObject to record in the database, then updates the connected lock if any
        lvupdate.Controllers.LocksController.UpdateJcObjectNow(_selectedObject.dumpString, _selectedLockSn)

        ' Updates the connected lock if it happens to be the one selected 
        UpdateConnectedLock(False, 12)

        FormHelper.ModalMsgInfo("Temperature Parameters Saved")

        ' Cleared only after every step succeeded, so a failed validation or exception keeps the
        ' unsaved-changes prompt.
        _changesMade = False
      End If

    Catch ex As Exception
      ' Any failure in validation, saving or the lock update is shown to the user and not
      ' rethrown.
      FormHelper.ModalMsgError(ex)
    Finally
      DisableAllButtons(Me, False)
      Me.Cursor = Cursors.Default
    End Try

  End Sub

  Private Sub Form_QueryUnload(ByRef cancel As Short, _
                               ByRef unloadMode As Short) Handles MyBase.QueryUnload

    ' A result of 7, the message-box No value, cancels the unload, and any other result lets it
    ' proceed.
    If LoseChangesOk(_changesMade) = 7 Then cancel = 1

  End Sub

  Private Sub Form_Unload(ByRef cancel As Short) Handles MyBase.Unload

    ' Errors from ZAP are ignored so the reference is still released.
    On Error Resume Next
    _selectedObject.ZAP()
    _selectedObject = Nothing

  End Sub

  Private Sub Form_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    ' Passes the .NET close to the VB6 library's unload routine.
    DorteTia.VB6Library.VB6Methods.Unload6(Me)

  End Sub

  Private Sub lstLocks_Click() Handles lstLocks.Click

    If Not _doNotListClick Then
      ' After confirmation the name, serial and object are loaded in that order, because each
      ' depends on the one before it.
      If LoseChangesOk(_changesMade) = 6 Then
        _selectedLockName = lstLocks.Text
        _selectedLockSn = GetLsnFromName(_selectedLockName)
        _selectedObject = GetJcObjectFromLocksProxy(_selectedLockSn)
        ShowTempLockParams(Me, _selectedObject)
        _changesMade = False
      Else
        ' The user kept the current lock, so its name is reselected while the guard is set,
        ' preventing a nested prompt.
        _doNotListClick = True
        SelectNameInListbox(lstLocks, _selectedLockName)
        _doNotListClick = False
      End If
    End If

  End Sub

  Private Sub Form_Activate() Handles MyBase.Activate

    ' Pending messages are processed first. Each activation then rebuilds the list and clears the
    ' dirty flag.
    DorteTia.VB6Library.VB6Methods.DoEvents6()
    LocksRefresh()

    _changesMade = False

  End Sub

  Private Sub Form_Load() Handles MyBase.Load

    LoadTempCheckBoxes(Me)
    _changesMade = False

  End Sub

  Private Sub cmdTempGraph_Click() Handles cmdTempGraph.Click

    ' The graph dialog gets the serial of the listed lock through its Tag and is shown modally.
    elock3_TGraph.Tag = GetLsnFromName(lstLocks.Text)
    elock3_TGraph.Show(1, Nothing)

  End Sub

  Private Sub LocksRefresh()

    ' A single jCollection is reused for every row, and ZAP empties it before each import.
    Dim rsLoad As New DorteTia.LightODBC.ADORecordset
    Dim objLoadCol As New JColDLL.jCollection

    Try

      Me.Cursor = Cursors.WaitCursor

      lstLocks.Clear()

      ' A static, read-only cursor is used, which gives RecordCount for sizing the progress bar.
      rsLoad.Open("SELECT LockName, jcObject FROM Locks", db, DorteTia.LightODBC.ADOCursorTypeEnum.adOpenStatic, DorteTia.LightODBC.ADOLockTypeEnum.adLockReadOnly, -1)

      If Not rsLoad.EOF Then

        InitPBar(rsLoad.RecordCount, "Fill Lock List ...")

        While Not rsLoad.EOF
          objLoadCol.ZAP()
          objLoadCol.importString(CStr(rsLoad.Fields("JCObject").Value), Nothing)
          ' A row is listed only when the first integer of its TempLock entry equals 1. Any other
          ' value leaves the lock out.
          If objLoadCol.qi("TempLock").ii(0) = 1 Then lstLocks.AddItem(CStr(rsLoad.Fields("lockname").Value), -1)
          rsLoad.MoveNext()
          SetPBar(-91)
        End While

        ClosePBar()
        ' Reselects the lock named in the form's Tag, if the caller set one.
        SelectNameInListbox(lstLocks, CType(Me.Tag, String))

      End If

      rsLoad.Close()

    Catch ex As Exception
      FormHelper.ModalMsgError(ex)
    Finally
      Me.Cursor = Cursors.Default
    End Try

  End Sub

  ''' <summary>
  ''' Shared handling for the chkSU array. The index is passed on to chkSU_Clicked, and the form is
  ''' marked dirty.
  ''' </summary>
  Private Sub chkSU_Click(ByRef index As Short)

    chkSU_Clicked(Me, index)
    _changesMade = True

  End Sub

  Private Sub optC_Click() Handles optC.Click

    Dim updater As New lvupdate.clsUpdate
    ' An empty or lone "-" box is left unconverted.
    Dim minVal, maxVal As Single
    ' Each box is converted from Fahrenheit to Celsius on its own and then formatted to tenths.
    If Single.TryParse(txtMin.Text, minVal) Then txtMin.Text = updater.FormatToTenths(ConvertTempFromTo(minVal, "F", "C"))
    If Single.TryParse(txtMax.Text, maxVal) Then txtMax.Text = updater.FormatToTenths(ConvertTempFromTo(maxVal, "F", "C"))
    _changesMade = True
    updater = Nothing

  End Sub

  Private Sub optF_Click() Handles optF.Click

    Dim updater As New lvupdate.clsUpdate
    Dim minVal, maxVal As Single
    ' The mirror of optC_Click, converting parseable values from Celsius to Fahrenheit.
    If Single.TryParse(txtMin.Text, minVal) Then txtMin.Text = updater.FormatToTenths(ConvertTempFromTo(minVal, "C", "F"))
    If Single.TryParse(txtMax.Text, maxVal) Then txtMax.Text = updater.FormatToTenths(ConvertTempFromTo(maxVal, "C", "F"))
    _changesMade = True
    updater = Nothing

  End Sub

  Private Sub txtAlDelay_KeyPress(ByRef keyAscii As Short) Handles txtAlDelay.KeyPress

    ' Setting keyAscii to 0 drops the keystroke. Only keys accepted by AscIsNumeric mark the form
    ' dirty.
    If Not modGlobal.AscIsNumeric(keyAscii) Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

  Private Sub txtAlTime_KeyPress(ByRef keyAscii As Short) Handles txtAlTime.KeyPress

    If Not modGlobal.AscIsNumeric(keyAscii) Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

  Private Sub txtLogfInHH_KeyPress(ByRef keyAscii As Short) Handles txtLogfInHH.KeyPress

    If Not modGlobal.AscIsNumeric(keyAscii) Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

  Private Sub txtLogfOutHH_KeyPress(ByRef keyAscii As Short) Handles txtLogfOutHH.KeyPress

    If Not modGlobal.AscIsNumeric(keyAscii) Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

  Private Sub txtLogfInMM_KeyPress(ByRef keyAscii As Short) Handles txtLogfInMM.KeyPress

    If Not modGlobal.AscIsNumeric(keyAscii) Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

  Private Sub txtLogfOutMM_KeyPress(ByRef keyAscii As Short) Handles txtLogfOutMM.KeyPress

    If Not modGlobal.AscIsNumeric(keyAscii) Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

  Private Sub txtMax_KeyPress(ByRef keyAscii As Short) Handles txtMax.KeyPress

    ' A key passes if AscIsDecimal accepts it against the current text, or if it is "-", which is
    ' allowed at any position.
    If Not modGlobal.AscIsDecimal(keyAscii, txtMax.Text) And Chr(keyAscii) <> "-" Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

  Private Sub txtMin_KeyPress(ByRef keyAscii As Short) Handles txtMin.KeyPress

    ' Same filter as txtMax, which allows negative minimum temperatures.
    If Not modGlobal.AscIsDecimal(keyAscii, txtMin.Text) And Chr(keyAscii) <> "-" Then
      keyAscii = 0
    Else
      _changesMade = True
    End If

  End Sub

#End Region

End Class
