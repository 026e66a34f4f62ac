' Lets a user set, for each weekday, whether access is allowed and within which time window. Each
' day has an allow check box (chkSun and so on), a no-restriction check box (chkSunN and so on), a
' from/to masked text pair (txtSunF/txtSunT) and a pair of combos that fill those texts with a
' chosen time. The allow and no-restriction handlers switch between showing the time controls and
' showing the day's status label, and the no-restriction path also erases that day's times.
' SafeDateDiff compares a from/to pair and shows a given label only when the second time is later
' than the first.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Partial Friend Class frmDayTime
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses, such as the one on cmbThuT_Click, can bind to
    ''' these controls' events.
    ''' </summary>
    Public WithEvents lbl1 As VB6Label
    Public WithEvents cmbThuT As VB6ComboBox

    ''' <summary>
    ''' Text of a time box whose mask has not been filled in yet; SafeDateDiff treats any box
    ''' containing it as unfinished and skips the comparison.
    ''' </summary>
    Dim MaskTime As Object = "__:__ __"

    ''' <summary>
    ''' Runs once, before the first frmDayTime is built, so the VB6 support library is ready before
    ''' InitializeComponent creates any of its controls.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    ''' <summary>
    ''' Builds the form's controls through InitializeComponents, which marks the form as
    ''' initializing while the designer code runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        MyBase.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Disposes the designer component container only on an explicit Dispose call, not during
    ''' finalization.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In the Finally block so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chosen Sunday start time into txtSunF. The two special list entries are turned
    ''' into clock text: "12:00 noon" becomes "12:00 PM" and "12:00 mid" becomes "12:00 AM". Any
    ''' other entry is copied unchanged, and focus then moves to the text box so the user can adjust
    ''' it.
    ''' </summary>
    Private Sub cmbSunF_Click() Handles cmbSunF.Click

        ' Any run-time error here, for example from moving focus, is skipped and execution
        ' continues with the next statement, so a click never raises an error out of the handler.
        On Error Resume Next

        Select Case cmbSunF.Text

            Case "12:00 noon"
                txtSunF.Text = "12:00 PM"

            Case "12:00 mid"
                txtSunF.Text = "12:00 AM"

            Case Else
                txtSunF.Text = cmbSunF.Text

        End Select

        ' Focus goes to the filled box after the assignment, whichever branch ran.
        txtSunF.SetFocus()

    End Sub

    ''' <summary>
    ''' Same mapping as cmbSunF_Click, but it fills the Sunday end time; picking "12:00 mid" leaves
    ''' "12:00 AM" in txtSunT.
    ''' </summary>
    Private Sub cmbSunT_Click() Handles cmbSunT.Click

        On Error Resume Next

        Select Case cmbSunT.Text

            Case "12:00 noon"
                txtSunT.Text = "12:00 PM"

            Case "12:00 mid"
                txtSunT.Text = "12:00 AM"

            Case Else
                txtSunT.Text = cmbSunT.Text

        End Select

        txtSunT.SetFocus()

    End Sub

    ''' <summary>
    ''' Monday start time, with the same special-entry translation and focus step.
    ''' </summary>
    Private Sub cmbMonF_Click() Handles cmbMonF.Click

        On Error Resume Next

        Select Case cmbMonF.Text

            Case "12:00 noon"
                txtMonF.Text = "12:00 PM"

            Case "12:00 mid"
                txtMonF.Text = "12:00 AM"

            Case Else
                txtMonF.Text = cmbMonF.Text

        End Select

        txtMonF.SetFocus()

    End Sub

    ''' <summary>
    ''' Monday end time. Every combo handler repeats the same two special cases, so a change to
    ''' those entries must be made in all fourteen.
    ''' </summary>
    Private Sub cmbMonT_Click() Handles cmbMonT.Click

        On Error Resume Next

        Select Case cmbMonT.Text

            Case "12:00 noon"
                txtMonT.Text = "12:00 PM"

            Case "12:00 mid"
                txtMonT.Text = "12:00 AM"

            Case Else
                txtMonT.Text = cmbMonT.Text

        End Select

        txtMonT.SetFocus()

    End Sub

    ''' <summary>
    ''' Tuesday start time, filled into txtTueF.
    ''' </summary>
    Private Sub cmbTueF_Click() Handles cmbTueF.Click

        On Error Resume Next

        Select Case cmbTueF.Text

            Case "12:00 noon"
                txtTueF.Text = "12:00 PM"

            Case "12:00 mid"
                txtTueF.Text = "12:00 AM"

            Case Else
                txtTueF.Text = cmbTueF.Text

        End Select

        txtTueF.SetFocus()

    End Sub

    ''' <summary>
    ''' Tuesday end time, filled into txtTueT.
    ''' </summary>
    Private Sub cmbTueT_Click() Handles cmbTueT.Click

        On Error Resume Next

        Select Case cmbTueT.Text

            Case "12:00 noon"
                txtTueT.Text = "12:00 PM"

            Case "12:00 mid"
                txtTueT.Text = "12:00 AM"

            Case Else
                txtTueT.Text = cmbTueT.Text

        End Select

        txtTueT.SetFocus()

    End Sub

    ''' <summary>
    ''' Wednesday start time, filled into txtWedF.
    ''' </summary>
    Private Sub cmbWedF_Click() Handles cmbWedF.Click

        On Error Resume Next

        Select Case cmbWedF.Text

            Case "12:00 noon"
                txtWedF.Text = "12:00 PM"

            Case "12:00 mid"
                txtWedF.Text = "12:00 AM"

            Case Else
                txtWedF.Text = cmbWedF.Text

        End Select

        txtWedF.SetFocus()

    End Sub

    ''' <summary>
    ''' Wednesday end time. This is the only route by which a user can change txtWedT, because its
    ''' KeyPress handler discards typing.
    ''' </summary>
    Private Sub cmbWedT_Click() Handles cmbWedT.Click

        On Error Resume Next

        Select Case cmbWedT.Text

            Case "12:00 noon"
                txtWedT.Text = "12:00 PM"

            Case "12:00 mid"
                txtWedT.Text = "12:00 AM"

            Case Else
                txtWedT.Text = cmbWedT.Text

        End Select

        txtWedT.SetFocus()

    End Sub

    ''' <summary>
    ''' Thursday start time, filled into txtThuF.
    ''' </summary>
    Private Sub cmbThuF_Click() Handles cmbThuF.Click

        On Error Resume Next

        Select Case cmbThuF.Text

            Case "12:00 noon"
                txtThuF.Text = "12:00 PM"

            Case "12:00 mid"
                txtThuF.Text = "12:00 AM"

            Case Else
                txtThuF.Text = cmbThuF.Text

        End Select

        txtThuF.SetFocus()

    End Sub

    ''' <summary>
    ''' Thursday end time, filled into txtThuT.
    ''' </summary>
    Private Sub cmbThuT_Click() Handles cmbThuT.Click

        On Error Resume Next

        Select Case cmbThuT.Text

            Case "12:00 noon"
                txtThuT.Text = "12:00 PM"

            Case "12:00 mid"
                txtThuT.Text = "12:00 AM"

            Case Else
                txtThuT.Text = cmbThuT.Text

        End Select

        txtThuT.SetFocus()

    End Sub

    ''' <summary>
    ''' Friday start time, filled into txtFriF.
    ''' </summary>
    Private Sub cmbFriF_Click() Handles cmbFriF.Click

        On Error Resume Next

        Select Case cmbFriF.Text

            Case "12:00 noon"
                txtFriF.Text = "12:00 PM"

            Case "12:00 mid"
                txtFriF.Text = "12:00 AM"

            Case Else
                txtFriF.Text = cmbFriF.Text

        End Select

        txtFriF.SetFocus()

    End Sub

    ''' <summary>
    ''' Friday end time, filled into txtFriT.
    ''' </summary>
    Private Sub cmbFriT_Click() Handles cmbFriT.Click

        On Error Resume Next

        Select Case cmbFriT.Text

            Case "12:00 noon"
                txtFriT.Text = "12:00 PM"

            Case "12:00 mid"
                txtFriT.Text = "12:00 AM"

            Case Else
                txtFriT.Text = cmbFriT.Text

        End Select

        txtFriT.SetFocus()

    End Sub

    ''' <summary>
    ''' Saturday start time, filled into txtSatF.
    ''' </summary>
    Private Sub cmbSatF_Click() Handles cmbSatF.Click

        On Error Resume Next

        Select Case cmbSatF.Text

            Case "12:00 noon"
                txtSatF.Text = "12:00 PM"

            Case "12:00 mid"
                txtSatF.Text = "12:00 AM"

            Case Else
                txtSatF.Text = cmbSatF.Text

        End Select

        txtSatF.SetFocus()

    End Sub

    ''' <summary>
    ''' Saturday end time, filled into txtSatT.
    ''' </summary>
    Private Sub cmbSatT_Click() Handles cmbSatT.Click

        On Error Resume Next

        Select Case cmbSatT.Text

            Case "12:00 noon"
                txtSatT.Text = "12:00 PM"

            Case "12:00 mid"
                txtSatT.Text = "12:00 AM"

            Case Else
                txtSatT.Text = cmbSatT.Text

        End Select

        txtSatT.SetFocus()

    End Sub

    ''' <summary>
    ''' Sunday allow box. Checking it shows the from/to boxes and combos and hides lblSunNo.
    ''' Unchecking it hides them and shows lblSunNo reading "No Access".
    ''' </summary>
    Private Sub chkSun_Click() Handles chkSun.Click


        ' Each allow and no-restriction handler first hides one fixed day label. For Sunday that
        ' label is lblMON, and each later day hides the following day's label, ending with
        ' Saturday hiding lblSUN.
        lblMON.Visible = False

        If chkSun.Checked = True Then

            ' If the day is already marked unrestricted, the early return leaves the time controls
            ' hidden and the "No Restrictions" label showing.
            If chkSunN.Checked = True Then Return

            txtSunF.Visible = True
            txtSunT.Visible = True
            cmbSunF.Visible = True
            cmbSunT.Visible = True
            lblSunNo.Visible = False

        Else

            ' A day with no access cannot also be unrestricted, so that flag is cleared before the
            ' "No Access" state is shown.
            chkSunN.Checked = False

            txtSunF.Visible = False
            txtSunT.Visible = False
            cmbSunF.Visible = False
            cmbSunT.Visible = False
            lblSunNo.Visible = True

            ' The caption is set here because lblSunNo is shared with the "No Restrictions" state.
            lblSunNo.Caption = "No Access"

        End If

    End Sub

    ''' <summary>
    ''' Monday allow box; same show/hide rules as chkSun_Click, using the Monday controls and
    ''' lblMonNo.
    ''' </summary>
    Private Sub chkMon_Click() Handles chkMon.Click

        lblTUE.Visible = False

        If chkMon.Checked = True Then

            If chkMonN.Checked = True Then Return

            txtMonF.Visible = True
            txtMonT.Visible = True
            cmbMonF.Visible = True
            cmbMonT.Visible = True
            lblMonNo.Visible = False

        Else

            chkMonN.Checked = False

            txtMonF.Visible = False
            txtMonT.Visible = False
            cmbMonF.Visible = False
            cmbMonT.Visible = False
            lblMonNo.Visible = True

            lblMonNo.Caption = "No Access"

        End If

    End Sub

    ''' <summary>
    ''' Tuesday allow box; same rules, using the Tuesday controls and lblTueNo.
    ''' </summary>
    Private Sub chkTue_Click() Handles chkTue.Click


        lblWED.Visible = False

        If chkTue.Checked = True Then

            If chkTueN.Checked = True Then Return

            txtTueF.Visible = True
            txtTueT.Visible = True
            cmbTueF.Visible = True
            cmbTueT.Visible = True
            lblTueNo.Visible = False

        Else

            chkTueN.Checked = False

            txtTueF.Visible = False
            txtTueT.Visible = False
            cmbTueF.Visible = False
            cmbTueT.Visible = False
            lblTueNo.Visible = True

            lblTueNo.Caption = "No Access"

        End If

    End Sub

    ''' <summary>
    ''' Wednesday allow box; same rules, using the Wednesday controls and lblWedNo.
    ''' </summary>
    Private Sub chkWed_Click() Handles chkWed.Click


        lblTHU.Visible = False

        If chkWed.Checked = True Then

            If chkWedN.Checked = True Then Return

            txtWedF.Visible = True
            txtWedT.Visible = True
            cmbWedF.Visible = True
            cmbWedT.Visible = True
            lblWedNo.Visible = False

        Else

            chkWedN.Checked = False

            txtWedF.Visible = False
            txtWedT.Visible = False
            cmbWedF.Visible = False
            cmbWedT.Visible = False
            lblWedNo.Visible = True

            lblWedNo.Caption = "No Access"

        End If

    End Sub

    ''' <summary>
    ''' Thursday allow box; same rules, using the Thursday controls and lblThuNo.
    ''' </summary>
    Private Sub chkThu_Click() Handles chkThu.Click


        lblFRI.Visible = False

        If chkThu.Checked = True Then

            If chkThuN.Checked = True Then Return

            txtThuF.Visible = True
            txtThuT.Visible = True
            cmbThuF.Visible = True
            cmbThuT.Visible = True
            lblThuNo.Visible = False

        Else

            chkThuN.Checked = False

            txtThuF.Visible = False
            txtThuT.Visible = False
            cmbThuF.Visible = False
            cmbThuT.Visible = False
            lblThuNo.Visible = True

            lblThuNo.Caption = "No Access"
        End If

    End Sub

    ''' <summary>
    ''' Friday allow box; same rules, using the Friday controls and lblFriNo.
    ''' </summary>
    Private Sub chkFri_Click() Handles chkFri.Click


        lblSAT.Visible = False

        If chkFri.Checked = True Then

            If chkFriN.Checked = True Then Return

            txtFriF.Visible = True
            txtFriT.Visible = True
            cmbFriF.Visible = True
            cmbFriT.Visible = True
            lblFriNo.Visible = False

        Else

            chkFriN.Checked = False

            txtFriF.Visible = False
            txtFriT.Visible = False
            cmbFriF.Visible = False
            cmbFriT.Visible = False
            lblFriNo.Visible = True

            lblFriNo.Caption = "No Access"

        End If

    End Sub

    ''' <summary>
    ''' Saturday allow box; same rules, using the Saturday controls and lblSatNo.
    ''' </summary>
    Private Sub chkSat_Click() Handles chkSat.Click


        lblSUN.Visible = False

        If chkSat.Checked = True Then

            If chkSatN.Checked = True Then Return
            txtSatF.Visible = True
            txtSatT.Visible = True
            cmbSatF.Visible = True
            cmbSatT.Visible = True
            lblSatNo.Visible = False

        Else

            chkSatN.Checked = False
            txtSatF.Visible = False
            txtSatT.Visible = False
            cmbSatF.Visible = False
            cmbSatT.Visible = False
            lblSatNo.Visible = True


            lblSatNo.Caption = "No Access"

        End If

    End Sub

    ''' <summary>
    ''' Sunday no-restriction box. Checking it turns the allow box on, erases both times, hides the
    ''' time controls and shows "No Restrictions". Unchecking it shows the time controls again, now
    ''' empty, and hides the label. The allow box stays checked in that case.
    ''' </summary>
    Private Sub chkSunN_Click() Handles chkSunN.Click

        lblMON.Visible = False
        If chkSunN.Checked Then
            ' Being unrestricted implies being allowed, so the allow box is forced on to match.
            chkSun.Checked = True
            ' The times are cleared so that no old window stays behind a day marked unrestricted.
            txtSunF.Clear()
            txtSunT.Clear()
            txtSunF.Visible = False
            txtSunT.Visible = False
            cmbSunF.Visible = False
            cmbSunT.Visible = False
            lblSunNo.Visible = True
            lblSunNo.Caption = "No Restrictions"
        Else
            ' The boxes come back empty, so the user has to pick a new from/to pair for the day.
            txtSunF.Visible = True
            txtSunT.Visible = True
            cmbSunF.Visible = True
            cmbSunT.Visible = True
            lblSunNo.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Monday no-restriction box; same behaviour as chkSunN_Click, using the Monday controls.
    ''' </summary>
    Private Sub chkMonN_Click() Handles chkMonN.Click


        lblTUE.Visible = False

        If chkMonN.Checked = True Then
            chkMon.Checked = True
            txtMonF.Clear()
            txtMonT.Clear()
            txtMonF.Visible = False
            txtMonT.Visible = False
            cmbMonF.Visible = False
            cmbMonT.Visible = False
            lblMonNo.Visible = True
            lblMonNo.Caption = "No Restrictions"
        Else
            txtMonF.Visible = True
            txtMonT.Visible = True
            cmbMonF.Visible = True
            cmbMonT.Visible = True
            lblMonNo.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Tuesday no-restriction box; same behaviour, using the Tuesday controls.
    ''' </summary>
    Private Sub chkTueN_Click() Handles chkTueN.Click


        lblWED.Visible = False

        If chkTueN.Checked = True Then

            chkTue.Checked = True
            txtTueF.Clear()
            txtTueT.Clear()
            txtTueF.Visible = False
            txtTueT.Visible = False
            cmbTueF.Visible = False
            cmbTueT.Visible = False
            lblTueNo.Visible = True
            lblTueNo.Caption = "No Restrictions"

        Else

            txtTueF.Visible = True
            txtTueT.Visible = True
            cmbTueF.Visible = True
            cmbTueT.Visible = True
            lblTueNo.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Wednesday no-restriction box; same behaviour, using the Wednesday controls.
    ''' </summary>
    Private Sub chkWedN_Click() Handles chkWedN.Click


        lblTHU.Visible = False
        If chkWedN.Checked = True Then

            chkWed.Checked = True
            txtWedF.Clear()
            txtWedT.Clear()
            txtWedF.Visible = False
            txtWedT.Visible = False
            cmbWedF.Visible = False
            cmbWedT.Visible = False
            lblWedNo.Visible = True
            lblWedNo.Caption = "No Restrictions"

        Else

            txtWedF.Visible = True
            txtWedT.Visible = True
            cmbWedF.Visible = True
            cmbWedT.Visible = True
            lblWedNo.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Thursday no-restriction box; same behaviour, using the Thursday controls.
    ''' </summary>
    Private Sub chkThuN_Click() Handles chkThuN.Click


        lblFRI.Visible = False

        If chkThuN.Checked = True Then
            chkThu.Checked = True
            txtThuF.Clear()
            txtThuT.Clear()
            txtThuF.Visible = False
            txtThuT.Visible = False
            cmbThuF.Visible = False
            cmbThuT.Visible = False
            lblThuNo.Visible = True
            lblThuNo.Caption = "No Restrictions"
        Else
            txtThuF.Visible = True
            txtThuT.Visible = True
            cmbThuF.Visible = True
            cmbThuT.Visible = True
            lblThuNo.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Friday no-restriction box; same behaviour, using the Friday controls.
    ''' </summary>
    Private Sub chkFriN_Click() Handles chkFriN.Click

        lblSAT.Visible = False

        If chkFriN.Checked Then
            chkFri.Checked = True
            txtFriF.Clear()
            txtFriT.Clear()
            txtFriF.Visible = False
            txtFriT.Visible = False
            cmbFriF.Visible = False
            cmbFriT.Visible = False
            lblFriNo.Visible = True
            lblFriNo.Caption = "No Restrictions"
        Else
            txtFriF.Visible = True
            txtFriT.Visible = True
            cmbFriF.Visible = True
            cmbFriT.Visible = True
            lblFriNo.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Saturday no-restriction box; same behaviour, using the Saturday controls.
    ''' </summary>
    Private Sub chkSatN_Click() Handles chkSatN.Click

        lblSUN.Visible = False
        If chkSatN.Checked = True Then

            chkSat.Checked = True
            txtSatF.Clear()
            txtSatT.Clear()
            txtSatF.Visible = False
            txtSatT.Visible = False
            cmbSatF.Visible = False
            cmbSatT.Visible = False
            lblSatNo.Visible = True
            lblSatNo.Caption = "No Restrictions"
        Else
            txtSatF.Visible = True
            txtSatT.Visible = True
            cmbSatF.Visible = True
            cmbSatT.Visible = True
            lblSatNo.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Replacing every typed character with 0 discards it, so txtWedT changes only through code
    ''' such as cmbWedT_Click.
    ''' </summary>
    Private Sub txtWedT_KeyPress(ByRef KeyAscii As Short) Handles txtWedT.KeyPress

        KeyAscii = 0

    End Sub

    ''' <summary>
    ''' Shows lbl when the time in dt2 is later than the time in dt1 and hides it when the two are
    ''' equal or dt2 is earlier. If either box is unfinished or does not parse as a time, lbl is
    ''' left as it was.
    ''' </summary>
    Public Sub SafeDateDiff(ByVal dt1 As VB6MaskEdBox, ByVal dt2 As VB6MaskEdBox,
                            ByVal lbl As VB6Label)

        ' The boxes are checked for the blank mask text; a box the user has not filled in still
        ' contains it.
        Dim date1Time = dt1.Text.Contains(MaskTime)
        Dim date2Time = dt2.Text.Contains(MaskTime)

        ' A blank mask in either box means a time is still being entered, so the method leaves
        ' quietly, with no message and no change to lbl.
        If date1Time = True Or date2Time = True Then Exit Sub

        ' IsDate confirms that each text parses as a date or time before any difference is taken.
        Dim IsFromValid = IsDate(dt1.Text)
        Dim IsToValid = IsDate(dt2.Text)

        ' A time that cannot be parsed brings up a modal error and returns without touching lbl;
        ' the from box is checked before the to box.
        If IsFromValid = False Then
            FormHelper.ModalMsgError("Invalid to time format")
            Exit Sub
        End If

        If IsToValid = False Then
            FormHelper.ModalMsgError("Invalid from time format")
            Exit Sub
        End If

        ' The "n" interval gives the difference in minutes, counted from dt1 to dt2. The week
        ' settings only affect week intervals. For example, "09:00 AM" to "05:00 PM" gives 480.
        Dim diff = DorteTia.VB6Library.VB6VariantMethods.DateDiff6("n",
                                                                         dt1.Text, dt2.Text, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

        ' A positive difference means dt2 is later, so 480 shows lbl. "05:00 PM" to "09:00 AM"
        ' gives -480 and equal times give 0, and both of these hide lbl.
        If diff > 0 Then
            lbl.Visible = True
        Else
            lbl.Visible = False
        End If

    End Sub

End Class
