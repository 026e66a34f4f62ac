' Runs a guided temperature-probe calibration on a connected lock and uploads three correction
' factors. cmdAccept_Click validates and ranks the target points, puts the lock in mode M8 and
' starts tmrLiveTemp, which polls a 35-character reading through GetZstring and GetTemp and flags
' stability. Each cmdTarget_Click stores an averaged raw reading with the applied temperature for
' one ranked point. cmdSave_Click then runs RecalcCFs, which nudges iBase, iScale and iSquare one
' unit at a time until CalcK meets every target, and sends the factors. DoAbort is shared state:
' HitCFLimit sets it, it stops every adjust loop, and Form_QueryUnload skips its prompt when it is
' set.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Friend Class frmTempCalibrator
  Inherits VB6Form

  ' Calibration Types:
  Private CalType As Short

  ''' <summary>
  ''' iProbeType only chooses the default target temperatures in UpdateForm; TempUnit below is 0 for
  ''' Fahrenheit and 1 for Celsius.
  ''' </summary>
  Private iProbeType As Short
  ' Temperature Units:
  Private TempUnit As Short
  ''' <summary>
  ''' Last reply read by GetZstring; it is empty or a failed read unless its length is exactly 35.
  ''' </summary>
  Private sZstring As String = ""

  'Calibration selections:
  Private iRawHigh As Integer
  ''' <summary>
  ''' Each point keeps the averaged raw reading and its applied temperature in hundredths of a
  ''' kelvin; GetCalcError compares CalcK of the raw value against the target.
  ''' </summary>
  Private iRawMid As Integer
  Private iRawLow As Integer
  Private iTargetKHigh As Integer
  Private iTargetKMid As Integer
  Private iTargetKLow As Integer
  ''' <summary>
  ''' The three factors that CalcK combines and SetCalFactors uploads; cmdAccept_Click gives them
  ''' starting values before any adjustment.
  ''' </summary>
  Private iBase As Integer
  Private iScale As Integer
  Private iSquare As Integer
  Private iRaw As Integer
  ''' <summary>
  ''' Set by MakeRawTempAvg; -1 means a sample read failed.
  ''' </summary>
  Private iRawAvg As Integer
  Private iK100 As Integer
  ''' <summary>
  ''' Maps rank (0 = lowest temperature) to text-box index; PointsOK fills and sorts it, and
  ''' cmdTarget_Click reads it.
  ''' </summary>
  Private iReindex(2) As Short
  Public optTempUnit As VB6ControlArray(Of VB6OptionButton)
  Public optProbeType As VB6ControlArray(Of VB6OptionButton)
  Public cmdTarget As VB6ControlArray(Of VB6CommandButton)
  Public txtTarget As VB6ControlArray(Of VB6TextBox)
  Public lblTarget As VB6ControlArray(Of VB6Label)
  Public optCalPoints As VB6ControlArray(Of VB6OptionButton)

  Shared Sub New()
    VisualBasic6_Support.EnsureVB6LibraryInitialization()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Sub New()
    MyBase.New()
    InitializeComponents()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub InitializeComponents()
    Me.ObjectIsInitializing = True
    InitializeComponent()
    optTempUnit = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optTempUnit_001, optTempUnit_000})
    optProbeType = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optProbeType_001, optProbeType_000})
    cmdTarget = New VB6ControlArray(Of VB6CommandButton)(New VB6CommandButton() {cmdTarget_002, cmdTarget_001, cmdTarget_000})
    txtTarget = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtTarget_002, txtTarget_001, txtTarget_000})
    lblTarget = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblTarget_002, lblTarget_001, lblTarget_000})
    optCalPoints = New VB6ControlArray(Of VB6OptionButton)(New VB6OptionButton() {optCalPoints_002, optCalPoints_001, optCalPoints_000})
    Me.ObjectIsInitializing = False
  End Sub

  ''' <summary>
  ''' Checks the visible targets and ranks them in iReindex; any failure shows a message and returns
  ''' False before ranking is complete.
  ''' </summary>
  Private Function PointsOK() As Boolean
    Dim i, j, iTemp As Short

    Dim targetArr() As Single

    ReDim targetArr(2)

    ' Only indices 0..CalType are read, so hidden boxes are ignored; a non-numeric entry makes the
    ' CType conversion throw, which cmdAccept_Click catches.
    For i = 0 To CalType
      If TempUnit = 1 Then
        targetArr(i) = CType(txtTarget(i).Text, Single)
      Else
        targetArr(i) = ConvertTempFromTo(CType(txtTarget(i).Text, Single), "F", "C") ' convert to C
      End If
      ' Limits are checked in Celsius after conversion, so the Fahrenheit message quotes the same
      ' range as +212F and -148F.
      If targetArr(i) > 100.0 Or targetArr(i) < -100.0 Then
        If TempUnit = 1 Then
          FormHelper.ModalMsgError("Target temperature points must be between +100C and -100C")
        Else
          FormHelper.ModalMsgError("Target temperature points must be between +212F and -148F")
        End If
        PointsOK = False
        Exit Function
      End If
      iReindex(i) = i
    Next

    If CalType = 1 Then 'For 2 pt calibration, must be at least 20.0C apart
      ' The 19.999 and 14.999 thresholds leave slack for float error from the F-to-C conversion,
      ' so exactly 36F or 27F apart still passes.
      If Abs6(targetArr(0) - targetArr(1)) < 19.999 Then
        If TempUnit = 1 Then
          FormHelper.ModalMsgError("Target temperature points must be at least 20C apart")
        Else
          FormHelper.ModalMsgError("Target temperature points must be at least 36F apart")
        End If
        PointsOK = False
        Exit Function
      End If
      ' For two points a single swap is enough: targets 20 and -20 give iReindex = {1, 0}.
      If targetArr(0) > targetArr(1) Then 'Reorder points...
        iReindex(0) = 1 'Low should be points(0), High should point to points(0)
        iReindex(1) = 0
      End If
    ElseIf CalType = 2 Then 'For 3 point cal types, check for minimum distance of 15C
      If Abs6(targetArr(0) - targetArr(1)) < 14.999 Then
        If TempUnit = 1 Then
          FormHelper.ModalMsgError("Target temperature points must be at least 15C apart")
        Else
          FormHelper.ModalMsgError("Target temperature points must be at least 27F apart")
        End If
        PointsOK = False
        Exit Function
      End If
      If Abs6(targetArr(2) - targetArr(1)) < 14.999 Then
        If TempUnit = 1 Then
          FormHelper.ModalMsgError("Target temperature points must be at least 15C apart")
        Else
          FormHelper.ModalMsgError("Target temperature points must be at least 27F apart")
        End If
        PointsOK = False
        Exit Function
      End If
      If Abs6(targetArr(0) - targetArr(2)) < 14.999 Then
        If TempUnit = 1 Then
          FormHelper.ModalMsgError("Target temperature points must be at least 15C apart")
        Else
          FormHelper.ModalMsgError("Target temperature points must be at least 27F apart")
        End If
        PointsOK = False
        Exit Function
      End If
      ' Bubble sort on the indices, not the values. Targets 20, -20, 0 start as {0,1,2}; pass one
      ' swaps twice to {1,2,0}, pass two swaps nothing, so low = box 1, mid = box 2, high = box 0.
      Dim needSort As Boolean = True
      Dim totalElem As Short = 2
      i = 0
      While needSort
        needSort = False
        For j = 0 To totalElem - 1
          If targetArr(iReindex(j)) > targetArr(iReindex(j + 1)) Then 'Reorder points...
            needSort = True
            iTemp = iReindex(j) 'Array will correrspond to the correct order
            iReindex(j) = iReindex(j + 1)
            iReindex(j + 1) = iTemp
          End If
        Next
        totalElem -= 1
      End While
    End If
    PointsOK = True
  End Function

  ''' <summary>
  ''' Hiding the button blocks a second click while the lock is contacted; every failure path shows
  ''' it again.
  ''' </summary>
  Private Sub cmdAccept_Click() Handles cmdAccept.Click
    cmdAccept.Visible = False
    Try
      If Not PointsOK() Then
        cmdAccept.Visible = True
        Exit Sub
      End If
      If GetConnectedLsn("Multiple locks are connected.", True) = "" Then Throw New Exception("Check that the USB cable is connected and that the lock is in calibrate mode.")
      ' The lock must be switched to mode M8 before GetZstring can succeed; an exception from any
      ' step lands in the Catch below.
      SendModeRequest("M8", "", 9, False)
      If Not GetZstring() Then Throw New Exception("Failed to establish communication with the lock!" & vbNewLine & vbNewLine & "Ensure lock is connected and in calibrate mode.")
      txtTarget(0).Locked = True
      txtTarget(1).Locked = True
      txtTarget(2).Locked = True

      fraCalControls.Visible = True
      ' Target boxes and option frames are frozen so CalType, TempUnit and iReindex cannot change
      ' after ranking.
      EnableMyFrame(Me, fraCalType, False, False)
      EnableMyFrame(Me, fraProbetype, False, False)
      EnableMyFrame(Me, fraTempUnit, False, False)

      rtbInstructions.Text = "For each calibration point:" & vbNewLine & vbNewLine _
      & "1) Apply the target temperature to the probe." & vbNewLine & vbNewLine _
      & "2) Wait for the probe temperature to stabilize." & vbNewLine & vbNewLine _
      & "3) Click the appropriate 'Stable Temperature' button; you will then be asked to enter the exact applied temperature." & vbNewLine & vbNewLine _
      & "4) Repeat steps 1-3 until all points are complete."

      ' Starting factors; each lies inside the HitCFLimit bounds for its range, so the first
      ' adjustment step does not abort.
      iBase = 2686
      iScale = 47320
      iSquare = 3876
      ' A non-zero interval starts polling; the first tick then widens it to 5000 ms.
      tmrLiveTemp.Interval = 500
    Catch ex As Exception
      cmdAccept.Visible = True
      FormHelper.ModalMsgError(ex.Message)
    End Try
  End Sub

  Private Sub cmdExit_Click() Handles cmdExit.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Stops polling, computes and uploads the factors, saves an optional note, and returns the lock
  ''' to mode M0.
  ''' </summary>
  Private Sub cmdSave_Click() Handles cmdSave.Click
    cmdSave.Enabled = False
    tmrLiveTemp.Interval = 0
    ' Setting this lets the branch below tell a HitCFLimit abort apart from a communication
    ' failure.
    DoAbort = False ' So that we can tell whether or not the cal was aborted on it's own, OR...whether the user canceled with no changes.

    If SetCalFactors() Then
      SaveCalNotes()
      FormHelper.ModalMsgInfo("Lock has been successfully calibrated." & vbNewLine & vbNewLine & _
                                      "Please disconnect the USB cable from the lock and take the lock out of Calibrate Mode.")
      SendModeRequest("M0", "", 9, False)
      ' Set after a successful save so Form_QueryUnload closes without asking.
      DoAbort = True
      Me.Close()
    ElseIf DoAbort Then ' Somehow the user was able to close without saving...
      ' Here the factor search was aborted, and HitCFLimit has already told the user.
      Me.Close()
    Else
      FormHelper.ModalMsgInfo("Failed to update lock calibration factors!" & vbNewLine & vbNewLine _
                                      & "Ensure lock is connected and in Calibrate Mode, then try again.")
      cmdSave.Enabled = True
    End If
  End Sub
  ''' <summary>
  ''' Asks for an optional note of at most 40 characters and writes it to the lock; declining or
  ''' entering nothing sends nothing.
  ''' </summary>
  Private Sub SaveCalNotes()
    Dim custNote As String = "" 'Notes customer entered
    Dim sResult As String = ""

asknocal:
    If FormHelper.ModalYesNo("Would you like to add a note to this calibration?") = System.Windows.Forms.DialogResult.Yes Then
      custNote = InputBox6("Enter calibration note below:" & vbNewLine & "(Limited to 40 characters)", "Calibration Notes", custNote, -1, -1)
    Else
      custNote = ""
    End If
    If Len6(custNote) > 40 Then
      FormHelper.ModalMsgInfo("Your note exceeds 40 characters.")
      ' Loops back to the yes/no question until the note fits or the user declines.
      GoTo asknocal
    End If
    If custNote = "" Then Exit Sub
    Dim toSend As String
    toSend = "Z:327C000000" & ConvertStrToSqlSafeHexAscii(custNote)
    If SendTCPmsg(toSend, "%Z", Nothing, 15) Then
      If GoodResponse(Me, "", 15) Then
        sResult = CType(Me.Tag, String)
      Else
        sResult = "No Response"
      End If
    Else
      sResult = "No Send"
    End If
    ' Any reply without FC at characters 6-7, including the No Send and No Response markers,
    ' counts as a failed save.
    If Mid(sResult, 6, 2) <> "FC" Then
      sResult = "Error Response"
      FormHelper.ModalMsgError("The calibration note was not saved to the lock.")
    End If

  End Sub
  ''' <summary>
  ''' Returns True only if the factors converge and the lock's reply has E3 at characters 6-7; any
  ''' other reply or send failure gives False.
  ''' </summary>
  Private Function SetCalFactors() As Boolean
    Dim sResult As String
    sResult = ""
    If GetConnectedLsn("Multiple locks are connected.", True) = "" Then Return False
    If RecalcCFs() Then
      Dim toSend As String
      ' The payload order is base, scale, square, each turned into hex by
      ' IntegerToLittleEndianHex.
      toSend = "Z:32630000" & IntegerToLittleEndianHex(iBase) & IntegerToLittleEndianHex(iScale) & IntegerToLittleEndianHex(iSquare)
      If SendTCPmsg(toSend, "%Z", Nothing, 15) Then
        If GoodResponse(Me, "", 15) Then
          sResult = CType(Me.Tag, String)
        Else
          sResult = "No Response"
        End If
      Else
        sResult = "No Send"
      End If
      If Mid(sResult, 6, 2) = "E3" Then
        Return True 'SAVED OK!
      Else
        Return False 'Something went wrong
      End If
    Else
      Return False
    End If

  End Function

  ''' <summary>
  ''' Repeats the adjust routines until every point error is within tolerance, or until DoAbort is
  ''' set by HitCFLimit; it returns False on abort.
  ''' </summary>
  Private Function RecalcCFs() As Boolean
    Dim iEH, iEM, iEL As Integer
    Dim lmh As String
    lmh = "H"
    iEH = Abs6(GetCalcError(lmh))
    Dim acceptableError As Integer = 0
    lmh = "M"
    iEM = Abs6(GetCalcError(lmh))
    lmh = "L"
    iEL = Abs6(GetCalcError(lmh))

    ' Tolerance is 0 for one- and two-point calibrations and 2 for three-point ones. Errors for
    ' unused points are always 0, so they never hold the loop open.
    If CalType = 2 Then
      acceptableError = 2
    End If

    XLog("Initial CFs- iBase:" & iBase & " iScale:" & iScale & " iSquare:" & iSquare, "", "DEBUG")
    XLog("Initial errors: L:" & iEL & " M:" & iEM & " H:" & iEH, "", "DEBUG")

    Dim bAdjHigh As Boolean

    ' Errors inside the loop are stored signed, so the condition applies Abs6 again.
    Do While (Abs6(iEM) > acceptableError Or Abs6(iEH) > acceptableError Or Abs6(iEL) > acceptableError) And Not DoAbort
      If CalType = 0 Then 'One Pt cal, just adjust base...
        AdjustBaseOnePoint()
        lmh = "L"
        iEL = GetCalcError(lmh)
      ElseIf CalType = 1 Then
        'Adjust Scale...
        AdjustScale()
        'Adjust Base...
        AdjustBaseMultiPoint()
        lmh = "M"
        iEM = GetCalcError(lmh)
        lmh = "L"
        iEL = GetCalcError(lmh)
      Else
        ' For three points, scale and base are fitted first because bAdjHigh starts False; the
        ' next pass adjusts only the curvature, and then the two alternate.
        If bAdjHigh Then
          AdjustSquare()
          bAdjHigh = False
        Else
          'Adjust Scale...
          AdjustScale()
          'Adjust Base...
          AdjustBaseMultiPoint()
          bAdjHigh = True
        End If
        lmh = "H"
        iEH = GetCalcError(lmh)
        lmh = "M"
        iEM = GetCalcError(lmh)
        lmh = "L"
        iEL = GetCalcError(lmh)
      End If
    Loop 'Keep adjusting until all errors within acceptable range

    If DoAbort Then
      XLog("CAL ABORTED", "", "DEBUG")
      RecalcCFs = False
    Else
      RecalcCFs = True
    End If
    XLog("Final CFs- iBase:" & iBase & " iScale:" & iScale & " iSquare:" & iSquare, "", "DEBUG")
    XLog("Final errors: L:" & iEL & " M:" & iEM & " H:" & iEH, "", "DEBUG")
  End Function

  ''' <summary>
  ''' The fixed-point curve is K = (raw*iScale + (raw*raw\65536)*iSquare)\65536 + iBase. With the
  ''' starting factors, raw 16384 gives iTemp 4096, sum 791166976, quotient 12072, so K = 14758.
  ''' iBase is added after the division, so each unit of iBase shifts K by exactly 1.
  ''' </summary>
  Private Function CalcK(ByVal raw As Integer) As Integer
    Dim iTemp As Integer
    iTemp = (raw * raw) \ 65536
    CalcK = (((raw * iScale) + (iTemp * iSquare)) \ 65536) + iBase
  End Function

  ''' <summary>
  ''' Returns CalcK minus target for the named point, or 0 for a point the current CalType does not
  ''' use or once DoAbort is set. Any letter other than L or M means the high point.
  ''' </summary>
  Private Function GetCalcError(ByRef lmh As String) As Integer
    If DoAbort Then
      GetCalcError = 0
      Exit Function
    End If
    ' lmh is ByRef, so the caller's string is upper-cased in place.
    lmh = UCase(lmh)
    If lmh = "L" Then
      GetCalcError = CalcK(iRawLow) - iTargetKLow
    ElseIf lmh = "M" Then
      If CalType = 0 Then
        GetCalcError = 0
      Else
        GetCalcError = CalcK(iRawMid) - iTargetKMid
      End If
    Else
      If CalType = 2 Then
        GetCalcError = CalcK(iRawHigh) - iTargetKHigh
      Else
        GetCalcError = 0
      End If
    End If
  End Function

  ''' <summary>
  ''' Steps iBase by ±1 toward the low target. Since one base unit moves K by 1, a calculated 29310
  ''' against a target 29315 takes five steps. It stops at zero error, when the error grows, or at
  ''' the base limit.
  ''' </summary>
  Private Sub AdjustBaseOnePoint()
    If DoAbort Then Exit Sub
    'Adjust base based on error at LOW point...
    Dim iError, iLastError, iDirOfError As Integer
    Dim lmh As String
    'Which way are we off?
    lmh = "L"
    iError = Abs6(GetCalcError(lmh))
    iLastError = iError
    If iTargetKLow > CalcK(iRawLow) Then iDirOfError = 1 Else iDirOfError = -1
    While iError > 0
      If HitCFLimit(iBase, 0) Then Exit While
      iBase += iDirOfError
      lmh = "L"
      iError = Abs6(GetCalcError(lmh))
      If iError > iLastError Then
        Exit While
      Else
        iLastError = iError
      End If
    End While 'Loop until we've reached 0 error or hit cal factor limit
  End Sub

  ''' <summary>
  ''' Moving iBase shifts the low and mid errors equally, so the aim is the low error (ELow-EMid)\2
  ''' that leaves them equal and opposite. With ELow 6 and EMid -2, iDelta is 4, the direction is
  ''' -1, and two steps give errors 4 and -4.
  ''' </summary>
  Private Sub AdjustBaseMultiPoint()
    If DoAbort Then Exit Sub
    Dim iELow, iEMid, iDelta, iDirOfError, iLastError As Integer
    Dim lmh As String
    'What is the calc error at the low point and mid points...
    lmh = "L"
    iELow = GetCalcError(lmh)
    lmh = "M"
    iEMid = GetCalcError(lmh)

    'Set "Delta" to be the value we've "calced" iBase to move...
    iDelta = (iELow - iEMid) \ 2 'This should be halfway between
    If iDelta > iELow Then iDirOfError = 1 Else iDirOfError = -1

    iLastError = iELow
    XLog("IBase, Delta: " & iBase & ", " & iDelta, "", "DEBUG")
    XLog("ELow, iEMid: " & iELow & ", " & iEMid, "", "DEBUG")
    XLog("iDirOfError: " & iDirOfError, "", "DEBUG")
    Do While iDelta <> iELow
      If HitCFLimit(iBase, 0) Then Exit Do
      iBase += iDirOfError
      lmh = "L"
      iELow = GetCalcError(lmh)
      ' Because of this check, one step that moves the low error away from zero (for example ELow
      ' 0 with EMid 4) ends the loop after that single step.
      If Abs6(iELow) > Abs6(iLastError) Then Exit Do 'We're moving away from zero error! Stop.
      iLastError = iELow
    Loop
  End Sub

  ''' <summary>
  ''' Changes iScale by one unit per step until the upper point error (mid for two points, high for
  ''' three) equals the low error. The direction is fixed by the sign of the first difference, and
  ''' the loop stops as soon as that sign flips, so it never steps back through the crossing.
  ''' </summary>
  Private Sub AdjustScale()
    Dim bDone As Boolean
    If DoAbort Then Exit Sub
    Dim iEMid As Integer
    Dim iELow, iDelta As Integer
    Dim lmh As String = ""
    If CalType = 1 Then 'Only 2 points...
      lmh = "M"
    Else
      lmh = "H"
    End If
    iEMid = GetCalcError(lmh)
    'What is the calc error at the low point...
    Dim lmhLow As String = "L"
    iELow = GetCalcError(lmhLow)
    iDelta = iEMid - iELow
    Dim increaseScale As Boolean 'This will keep us from stepping through zero error
    If iDelta > 0 Then 'Was error increasing or decreasing with each CF change?
      increaseScale = False 'We are decreasing scale
    Else
      increaseScale = True 'We are increasing scale
    End If
    Do While iDelta <> 0 And Not bDone
      ' Exit Sub here leaves iScale at its last in-range value with DoAbort set.
      If HitCFLimit(iScale, 1) Then Exit Sub
      If iDelta > 0 Then
        If increaseScale Then
          bDone = True
        Else
          iScale -= 1
        End If
      Else
        If increaseScale Then
          iScale += 1
        Else
          bDone = True 'Don't keep decreasing scale
        End If
      End If
      iEMid = GetCalcError(lmh) 'Redefine these values so they are current
      lmhLow = "L"
      iELow = GetCalcError(lmhLow)
      iDelta = iEMid - iELow
    Loop
  End Sub

  ''' <summary>
  ''' Steps iSquare until the high error is halved rather than zeroed, since base and scale are
  ''' refitted on alternate passes. An error of -9 gives a half of -4 (integer division truncates
  ''' toward zero) and direction +1.
  ''' </summary>
  Private Sub AdjustSquare()
    If DoAbort Then Exit Sub
    Dim iEHigh, iHalfError As Integer
    Dim iDirOfError As Short
    Dim lmh As String = "H"
    iEHigh = GetCalcError(lmh)
    iHalfError = iEHigh \ 2
    If iEHigh < 0 Then
      iDirOfError = 1
    Else
      iDirOfError = -1
    End If
    Do While iEHigh <> iHalfError And Abs6(iEHigh) > Abs6(iHalfError)
      If HitCFLimit(iSquare, 2) Then Exit Sub
      iSquare += iDirOfError
      lmh = "H"
      iEHigh = GetCalcError(lmh)
    Loop
  End Sub

  ''' <summary>
  ''' Valid values lie strictly between the bounds: base 1401-3799, scale 40001-53999, square
  ''' 1-7199. The current value is tested before each step, so reaching a bound aborts the whole
  ''' calibration.
  ''' </summary>
  Private Function HitCFLimit(cf As Integer, ByVal range As Short) As Boolean
    Dim iTooLow, iTooHigh As Integer
    If range = 0 Then
      iTooLow = 1400
      iTooHigh = 3800
    ElseIf range = 1 Then
      iTooLow = 40000
      iTooHigh = 54000
    Else
      iTooLow = 0
      iTooHigh = 7200
    End If
    ' Besides returning True this sets DoAbort, which makes GetCalcError return 0 and ends every
    ' adjust loop.
    If cf <= iTooLow Or cf >= iTooHigh Then
      FormHelper.ModalMsgError("Cal Factor out of range! Please repeat the calibration process." & vbNewLine & vbNewLine & "If this problem persists the unit may require service." & vbNewLine & vbNewLine & "The unit was NOT adjusted.")
      DoAbort = True
      HitCFLimit = True
    Else
      HitCFLimit = False
    End If
  End Function

  ''' <summary>
  ''' Calls must be paired: False snapshots the three enabled states into a Static array and
  ''' disables all, and True restores that snapshot. Calling True first would restore the all-False
  ''' default.
  ''' </summary>
  Private Sub EnableCmdTarget(Optional ByVal enable As Boolean = True)
    Static saveState(2) As Boolean
    Dim i As Short
    For i = 0 To 2
      If enable = True Then
        cmdTarget(i).Enabled = saveState(i)
      Else
        saveState(i) = cmdTarget(i).Enabled
        cmdTarget(i).Enabled = False
      End If
    Next
  End Sub
  ''' <summary>
  ''' Records one calibration point for the ranked slot that button idx maps to. Every cancel path
  ''' restores the buttons and restarts polling.
  ''' </summary>
  Private Sub cmdTarget_Click(ByRef idx As Short)
    Dim i As Short
    Dim sTempUnit, sTarget As String
    Dim iApplTemp As Integer

    sTempUnit = ""
    sTarget = ""

    ' Disabled before the snapshot, so a successful restore leaves this button off, which marks
    ' its point as done.
    cmdTarget(idx).Enabled = False
    EnableCmdTarget(False)
    tmrLiveTemp.Interval = 0
    If rtbTempState.Text <> "Stable" Then
      If FormHelper.ModalYesNo("The lock is not indicating temperature 'Stable';" & vbNewLine & _
        "Are you sure you want to continue?") = System.Windows.Forms.DialogResult.No Then

        EnableCmdTarget(True)
        cmdTarget(idx).Enabled = True
        tmrLiveTemp.Interval = 500
        Exit Sub
      End If
    End If
    ' Four samples at about 1.1 s each block the form for several seconds.
    MakeRawTempAvg(4)
    If iRawAvg < 0 Then
      FormHelper.ModalMsgError("Please ensure lock is still connected and is in Calibrate Mode, then try again.")
      EnableCmdTarget(True)
      cmdTarget(idx).Enabled = True
      tmrLiveTemp.Interval = 500
      Exit Sub
    End If
    Dim minTarget, maxTarget As Single
    If TempUnit = 0 Then
      sTempUnit = "(F)"
      minTarget = 1.0
      maxTarget = 4.0
    Else
      sTempUnit = "(C)"
      minTarget = 0.5
      maxTarget = 2.0
    End If
    sTarget = InputBox6("Applied Temperature " & sTempUnit & ":", "Enter Exact Applied Temperature", txtTarget(idx).Text, -1, -1)
    If sTarget = "" Then
      EnableCmdTarget(True)
      cmdTarget(idx).Enabled = True
      tmrLiveTemp.Interval = 500
      Exit Sub
    End If
    ' The applied value may differ from the box target by at most 2C or 4F; minTarget (0.5C or 1F)
    ' only triggers a confirmation against the live reading.
    If Abs6(Val(txtTarget(idx).Text) - Val(sTarget)) > maxTarget Then
      FormHelper.ModalMsgError("The difference between the applied temperature and the" & vbNewLine & "target temperature cannot exceed " & maxTarget & " degrees.")
      EnableCmdTarget(True)
      cmdTarget(idx).Enabled = True
      tmrLiveTemp.Interval = 500
      Exit Sub
    End If

    If Abs6(Val(rtbCurrTemp.Text) - Val(sTarget)) > minTarget Then
      If FormHelper.ModalYesNo("It is unusual for the difference between the lock's measured temperature and the" & vbNewLine & "applied temperature to exceed " & minTarget & " degrees." & vbNewLine & vbNewLine & "Are you sure this is correct and you want to continue?") = System.Windows.Forms.DialogResult.No Then
        EnableCmdTarget(True)
        cmdTarget(idx).Enabled = True
        tmrLiveTemp.Interval = 500
        Exit Sub
      End If
    End If

    ' Stored in hundredths of a kelvin: 20.00C becomes 2000 + 27315 = 29315.
    If TempUnit = 1 Then
      iApplTemp = CInt(CType(sTarget, Single) * 100) + 27315
    Else
      iApplTemp = CInt(ConvertTempFromTo(CType(sTarget, Single), "F", "C") * 100) + 27315
    End If

    ' iReindex is indexed by rank, as PointsOK sorts it, so the rank holding the clicked button is
    ' looked up here.
    If iReindex(0) = idx Then 'LOW temperature, based on iReindex array storing where the lowest temperature index is, in this case it's 0
      iRawLow = iRawAvg
      iTargetKLow = iApplTemp
      XLog("RawLow: " & iRawLow, "", "DEBUG")
    ElseIf iReindex(1) = idx Then 'MID temperature, based on iReindex array storing where the lowest temperature index is, can be 1 or 2
      iRawMid = iRawAvg
      iTargetKMid = iApplTemp
      XLog("RawMid: " & iRawMid, "", "DEBUG")
    Else 'HIGH temperature, based on iReindex array storing where the lowest temperature index is
      iRawHigh = iRawAvg
      iTargetKHigh = iApplTemp
      XLog("RawHigh: " & iRawHigh, "", "DEBUG")
    End If
    Dim allDone As Boolean = True
    EnableCmdTarget(True)
    For i = 0 To 2
      ' Hidden buttons are forced off so that only the points in use decide allDone.
      If cmdTarget(i).Visible = False Then
        cmdTarget(i).Enabled = False
      End If
      If cmdTarget(i).Enabled Then allDone = False
    Next
    If allDone Then 'Check if every temperature point stored in calibration data is completed
      rtbInstructions.Text = "Ready to save calibration factors..." & vbNewLine & vbNewLine & "Click 'Save Cal Data to Lock' to upload the new calibration factors."
      fraCalControls.Visible = False
      cmdSave.Visible = True
    Else
      FormHelper.ModalMsgInfo("Cal Point " & idx + 1 & " completed. Ready to proceed to next temperature point.")
      ' Resetting stability makes the next point start as Unstable until fresh readings settle.
      CheckTempStability(True)
      tmrLiveTemp.Interval = 500
    End If
  End Sub

  ''' <summary>
  ''' Defaults are a three-point calibration, probe type 0 and Celsius.
  ''' </summary>
  Private Sub Form_Load() Handles MyBase.Load
    CalibratorOpen = True
    iProbeType = 0
    CalType = 2
    TempUnit = 1
    rtbInstructions.Text = "1) Place the lock into calibration mode." & vbNewLine & vbNewLine & _
      "2) Connect the PC to the lock through a USB cable." & vbNewLine & vbNewLine & _
      "3) Set the options for the calibration type, probe type and temperature unit as required." & vbNewLine & vbNewLine & _
      "4) Recommended calibration target temperatures are displayed; if necessary, you may modify these values; click 'Accept Target points' when ready to begin the adjustment process"
  End Sub

  ''' <summary>
  ''' When DoAbort is set (after a save or a factor-limit abort), the form closes without asking;
  ''' otherwise Cancel = 1 keeps it open.
  ''' </summary>
  Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
    If DoAbort Then Exit Sub
    If FormHelper.ModalYesNo("You have not saved calibration data;" & vbNewLine & vbNewLine & "Do you want to exit and leave the lock unchanged?") = System.Windows.Forms.DialogResult.No Then
      Cancel = 1
      Exit Sub
    End If
  End Sub

  ''' <summary>
  ''' idx indexes the option array; the new state is applied at once, and UpdateForm overwrites any
  ''' edited targets with defaults.
  ''' </summary>
  Private Sub optCalPoints_Click(ByRef idx As Short)
    CalType = idx
    UpdateForm()
  End Sub

  Private Sub optProbeType_Click(ByRef idx As Short)
    iProbeType = idx
    UpdateForm()
  End Sub

  Private Sub optTempUnit_Click(ByRef idx As Short)
    TempUnit = idx
    UpdateForm()
  End Sub

  ''' <summary>
  ''' Shows the target rows that CalType needs and fills them with Celsius defaults for the probe
  ''' type, converted for display by FormatTempUnit.
  ''' </summary>
  Private Sub UpdateForm()

    Dim i As Short

    If CalType = 0 Then
      For i = 1 To 2
        lblTarget(i).Visible = False
        txtTarget(i).Visible = False
        cmdTarget(i).Visible = False
      Next
      If iProbeType = 0 Then
        txtTarget(0).Text = FormatTempUnit("0")
      Else
        txtTarget(0).Text = FormatTempUnit("-50")
      End If
    ElseIf CalType = 1 Then
      lblTarget(2).Visible = False
      txtTarget(2).Visible = False
      cmdTarget(2).Visible = False

      lblTarget(1).Visible = True
      txtTarget(1).Visible = True
      cmdTarget(1).Visible = True
      If iProbeType = 0 Then
        txtTarget(0).Text = FormatTempUnit("-20")
        txtTarget(1).Text = FormatTempUnit("20")
      Else
        txtTarget(0).Text = FormatTempUnit("-100")
        txtTarget(1).Text = FormatTempUnit("0")
      End If
    Else
      For i = 1 To 2
        lblTarget(i).Visible = True
        txtTarget(i).Visible = True
        cmdTarget(i).Visible = True
      Next
      If iProbeType = 0 Then
        txtTarget(0).Text = FormatTempUnit("-20")
        txtTarget(1).Text = FormatTempUnit("0")
        txtTarget(2).Text = FormatTempUnit("20")
      Else
        txtTarget(0).Text = FormatTempUnit("-100")
        txtTarget(1).Text = FormatTempUnit("-50")
        txtTarget(2).Text = FormatTempUnit("0")
      End If
    End If

    If TempUnit = 0 Then
      lblTempUnit.Caption = "Temperatures in Fahrenheit"
    Else
      lblTempUnit.Caption = "Temperatures in Celsius"
    End If
  End Sub

  ''' <summary>
  ''' Fahrenheit output is rounded to whole degrees: -20 gives -4, 20 gives 68, and -100 gives -148.
  ''' </summary>
  Private Function FormatTempUnit(ByVal sTempC As String) As String
    'sTempC is the temperature Celsius string to convert if necessary (we want Celsius, but default shown to user is often in Fahrenheit)
    If TempUnit = 1 Then
      FormatTempUnit = sTempC
    Else
      FormatTempUnit = Format6(ConvertTempFromTo(CType(sTempC, Single), "C", "F"), "0", 0, 0)
    End If
  End Function

  ''' <summary>
  ''' A reply is valid only when it is exactly 35 characters. After a failure it sends an M8 mode
  ''' request and returns False. The Static flag makes the next failure skip that request, so
  ''' repeated failures alternate between resending and not.
  ''' </summary>
  Private Function GetZstring() As Boolean
    Static bLastCallFailed As Boolean
    Dim toSend, sResult As String
    toSend = "Z:32230000"
    sZstring = ""
    sResult = "%Z"
    If SendTCPmsg(toSend, sResult, Nothing, 15) Then
      If GoodResponse(Me, "", 15) Then
        sZstring = CType(Me.Tag, String)
      End If
    End If
    If Len6(sZstring) = 35 Then
      GetZstring = True
      bLastCallFailed = False
      Exit Function
    Else
      If bLastCallFailed Then
        bLastCallFailed = False
        GetZstring = False
        Exit Function
      Else
        SendModeRequest("M8", "", 9, False)
        bLastCallFailed = True
      End If
    End If
  End Function

  ''' <summary>
  ''' An interval of 0 marks polling as stopped, so a late tick does nothing.
  ''' </summary>
  Private Sub tmrLiveTemp_Timer() Handles tmrLiveTemp.Timer
    If tmrLiveTemp.Interval = 0 Then Exit Sub
    ' Later ticks come every 5 s; callers set 500 to get the next reading soon.
    tmrLiveTemp.Interval = 5000
    If GetZstring() Then
      GetTemp()
      CheckTempStability()
    End If
  End Sub

  Private Sub GetTemp()
    Dim Z As String
    Z = sZstring
    If Len6(Z) <> 35 Then Exit Sub
    ' The first 11 characters are dropped. In the full 35-character reply the temperature field is
    ' characters 24-27 and the raw field is the last four, 32-35.
    Z = Mid(Z, 12)
    iK100 = GetRevHexVal(Mid(Z, 13, 4))
    iRaw = GetRevHexVal(Mid(Z, 21, 4))
    If TempUnit = 1 Then
      rtbCurrTemp.Text = Format6(HexKtoFloatC(Mid(Z, 13, 4)), "0.00", 0, 0)
    Else
      rtbCurrTemp.Text = Format6(HexKtoFloatF(Mid(Z, 13, 4)), "0.00", 0, 0)
    End If
  End Sub

  ''' <summary>
  ''' Works on iK100 values. A reading within 4 of the previous one extends a run; the state is
  ''' Stable after more than three such readings in a row, as long as the drift from the run's
  ''' anchor is under 7.
  ''' </summary>
  Private Sub CheckTempStability(Optional ByVal reset As Boolean = False)
    Static iLastTemp As Integer
    Static iStableCnt As Short
    Static iStableTemp As Integer

    If reset Then
      iLastTemp = 0
      iStableCnt = 0
      iStableTemp = 0
    End If

    Dim iNewTemp As Integer = iK100

    If Abs6(iNewTemp - iLastTemp) > 4 Then
      iStableCnt = 0
    Else
      If iStableCnt = 0 Then
        ' The anchor is the reading just before the run began.
        iStableTemp = iLastTemp
      End If
      iStableCnt = iStableCnt + 1
    End If

    iLastTemp = iNewTemp

    If iStableCnt > 3 And Abs6(iLastTemp - iStableTemp) < 7 Then
      rtbTempState.Text = "Stable"
      ' Clamping at 3 means one more close reading keeps Stable, while one jump of more than 4
      ' resets it.
      iStableCnt = 3
    Else
      rtbTempState.Text = "Unstable"
    End If

  End Sub

  ''' <summary>
  ''' Sums iRaw over iSamples successful reads and averages them; any failed read sets iRawAvg to -1
  ''' and stops early.
  ''' </summary>
  Private Sub MakeRawTempAvg(Optional ByVal iSamples As Short = 2)
    Dim iRam As Integer
    Dim i As Short
    Dim bGotError As Boolean = False
    lblStatus.Caption = "Wait while averaging..."
    Cursor = Cursors.WaitCursor
    While i < iSamples And Not bGotError
      If GetZstring() Then
        GetTemp()
        iRam = iRam + iRaw
        System.Threading.Thread.Sleep(1100)
      Else
        bGotError = True
      End If
      i += 1
    End While
    If bGotError Then
      iRawAvg = -1
    Else
      ' Floating division then CInt rounding: raws 100, 101, 101, 101 give 403/4 = 100.75, stored
      ' as 101.
      iRawAvg = CInt(iRam / iSamples)
    End If

    lblStatus.Caption = ""
    Cursor = Cursors.Default
  End Sub

End Class
