Partial Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        Label34 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label34_000})
        Label10 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label10_000, Label10_001})
        txtSL = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtSL_000, txtSL_001, txtSL_002, txtSL_003, txtSL_004, txtSL_005, txtSL_006})
        chkSU = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {chkSU_000})
        lblPermType = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblPermType_000, lblPermType_001, lblPermType_002, lblPermType_003, lblPermType_004, lblPermType_005, lblPermType_006})
        Label5 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label5_001, Label5_000})
        Label6 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label6_000, Label6_001})
        Label9 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label9_002, Label9_001, Label9_000})
        opt = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {opt_004, opt_003, opt_002, opt_001, opt_000})
        cmdSumEdit = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CommandButton)(New DorteTia.VB6Library.VB6CommandButton() {cmdSumEdit_000})
        lblSumDescr = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblSumDescr_000})
        lblSumVal = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblSumVal_000})
        lbl10 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lbl10_000, lbl10_001, lbl10_002})
        cmdFraLst = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CommandButton)(New DorteTia.VB6Library.VB6CommandButton() {cmdFraLst_002, cmdFraLst_001, cmdFraLst_000})
        lbl8 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lbl8_000, lbl8_001})
        txtLanTimeMM = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtLanTimeMM_000})
        txtLanTimeHH = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtLanTimeHH_000})
        lblLanTimes = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblLanTimes_000})
        lblLanMins = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblLanMins_000})
        lblC = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblC_000})
        chkAllDay = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {chkAllDay_006, chkAllDay_005, chkAllDay_004, chkAllDay_003, chkAllDay_002, chkAllDay_001, chkAllDay_000})
        chkSetTime = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {chkSetTime_000, chkSetTime_001, chkSetTime_002, chkSetTime_003, chkSetTime_004, chkSetTime_005, chkSetTime_006})
        txtToTime = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6MaskEdBox)(New DorteTia.VB6Library.VB6MaskEdBox() {txtToTime_004, txtToTime_006, txtToTime_005, txtToTime_003, txtToTime_002, txtToTime_001, txtToTime_000})
        txtFromTime = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6MaskEdBox)(New DorteTia.VB6Library.VB6MaskEdBox() {txtFromTime_006, txtFromTime_005, txtFromTime_004, txtFromTime_003, txtFromTime_002, txtFromTime_001, txtFromTime_000})
        cmbToTime = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6ComboBox)(New DorteTia.VB6Library.VB6ComboBox() {cmbToTime_000, cmbToTime_006, cmbToTime_005, cmbToTime_003, cmbToTime_002, cmbToTime_001, cmbToTime_004})
        cmbFromTime = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6ComboBox)(New DorteTia.VB6Library.VB6ComboBox() {cmbFromTime_000, cmbFromTime_006, cmbFromTime_005, cmbFromTime_004, cmbFromTime_003, cmbFromTime_002, cmbFromTime_001})
        lblDayAfter = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblDayAfter_006, lblDayAfter_005, lblDayAfter_004, lblDayAfter_003, lblDayAfter_002, lblDayAfter_001, lblDayAfter_000})
        lblNotAvail = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblNotAvail_000, lblNotAvail_005, lblNotAvail_004, lblNotAvail_003, lblNotAvail_002, lblNotAvail_001, lblNotAvail_006})
        txt = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txt_003, txt_002, txt_001, txt_000})
        lblRt = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblRt_003, lblRt_002, lblRt_001, lblRt_000})
        lblLt = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblLt_003, lblLt_002, lblLt_001, lblLt_000})
        Label7 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Label7_001, Label7_000})
        cmb = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6ComboBox)(New DorteTia.VB6Library.VB6ComboBox() {cmb_002, cmb_001, cmb_000})
        lblCmb = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblCmb_002, lblCmb_001, lblCmb_000})
        cmd = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CommandButton)(New DorteTia.VB6Library.VB6CommandButton() {cmd_003, cmd_000, cmd_001, cmd_002})
        lblCmd = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblCmd_003, lblCmd_002, lblCmd_001, lblCmd_000})
        cmdEvent = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CommandButton)(New DorteTia.VB6Library.VB6CommandButton() {cmdEvent_003, cmdEvent_002, cmdEvent_001, cmdEvent_000})
        cmdYN = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CommandButton)(New DorteTia.VB6Library.VB6CommandButton() {cmdYN_001, cmdYN_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public WithEvents jpImgList As DorteTia.VB6Library.VB6ImageList
    Public WithEvents fraAccess As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdRemoveAll As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdRemove As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAddAll As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAdd As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents tvNoAccess As DorteTia.VB6Library.VB6TreeView
    Public WithEvents tvAccess As DorteTia.VB6Library.VB6TreeView
    Public WithEvents tvLeft As DorteTia.VB6Library.VB6TreeView
    Public WithEvents Label34_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblGroup1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblHasAccess As DorteTia.VB6Library.VB6Label
    Public WithEvents lblNoAccess As DorteTia.VB6Library.VB6Label
    Public WithEvents fraAccess_ShapeContainer As Global.Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Shape1 As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents Shape2 As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents fraTempConfig As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents FraLoggingFrequency As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtLogfOutHH As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLogfInHH As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLogfInMM As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLogfOutMM As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblWhenOut As DorteTia.VB6Library.VB6Label
    Public WithEvents lblWhenIn As DorteTia.VB6Library.VB6Label
    Public WithEvents Label10_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label10_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label11 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraPermission As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtSL_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_003 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_004 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_005 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkSU_000 As DorteTia.VB6Library.VB6CheckBox
End Class
