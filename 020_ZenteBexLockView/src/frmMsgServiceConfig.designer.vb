Partial Friend Class frmMsgServiceConfig
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
    Me.optEmailSvc = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {Me.optEmailSvc_000, Me.optEmailSvc_001})
    Me.chktypeFormat = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {Me.chktypeFormat_000, Me.chkTypeFormat_001, Me.chkTypeFormat_002, Me.chkTypeFormat_003, Me.chkTypeFormat_004, Me.chkTypeFormat_005, Me.chkTypeFormat_006, Me.chkTypeFormat_007, Me.chkTypeFormat_008, Me.chkTypeFormat_009})
    Me.optFreq = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6OptionButton)(New DorteTia.VB6Library.VB6OptionButton() {Me.optFreq_000, Me.optFreq_001, Me.optFreq_002})
    Me.txtAlertRepeatMins = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {Me.txtAlertRepeatMins_002, Me.txtAlertRepeatMins_001, Me.txtAlertRepeatMins_000})
    Me.txtAlertRepeatTimes = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {Me.txtAlertRepeatTimes_002, Me.txtAlertRepeatTimes_001, Me.txtAlertRepeatTimes_000})
    Me.Label8 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label8_009, Me.Label8_010, Me.Label8_011, Me.Label8_007, Me.Label8_008, Me.Label8_012, Me.Label8_013, Me.Label8_006, Me.Label8_004, Me.Label8_002, Me.Label8_005, Me.Label8_001, Me.Label8_000, Me.Label8_003})
    Me.Label13 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label13_002, Me.Label13_001, Me.Label13_000})
    Me.chkEscalate = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {Me.chkEscalate_002, Me.chkEscalate_001})
    Me.Label14 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label14_001, Me.Label14_000})
    Me.Label12 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label12_000})
    Me.Label7 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label7_002, Me.Label7_001, Me.Label7_000})
    Me.Label5 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label5_001, Me.Label5_000})
    Me.Label1 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label1_005, Me.Label1_000, Me.Label1_003, Me.Label1_002, Me.Label1_001, Me.Label1_004})
    Me.Label2 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label2_002, Me.Label2_000, Me.Label2_001, Me.Label2_004, Me.Label2_003})
    Me.Label3 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label3_000})
    Me.Label16 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {Me.Label16_001, Me.Label16_000})
        Me.ObjectIsInitializing = False
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public WithEvents cmdDashboard As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdExit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents fraRecipList As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents chkLVR As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdSquelch As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAssign As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdTestDevice As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEditResponder As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAddResponder As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdDeleteResponder As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lstRecipients As DorteTia.VB6Library.VB6ListBox
    Public WithEvents lblCol3 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCol2 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCol1 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents cmdEditGlobal As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents chkAuxAlerts As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraAlertRepeat As DorteTia.VB6Library.VB6Frame
    Public WithEvents fraAlertRepeat3 As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents txtAlertRepeatMins_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlertRepeatTimes_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_009 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_010 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label13_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_011 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraAlertRepeat2 As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents txtAlertRepeatMins_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlertRepeatTimes_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_007 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_008 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label13_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_012 As DorteTia.VB6Library.VB6Label
    Public WithEvents chkEscalate_002 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkEscalate_001 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtAlertRepeatTimes_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlertRepeatMins_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_013 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label14_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label14_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label13_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_006 As DorteTia.VB6Library.VB6Label

#End Region
End Class
