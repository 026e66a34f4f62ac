Partial Class frmMsgServiceConfig
	Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
	Public WithEvents Label8_004 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label12_000 As DorteTia.VB6Library.VB6Label
	Public WithEvents fraAux As DorteTia.VB6Library.VB6Frame
	Public WithEvents chkBreakin As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkAjar As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtAjar As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_002 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label8_005 As DorteTia.VB6Library.VB6Label
	Public WithEvents fraTemperature As DorteTia.VB6Library.VB6Frame
    Public WithEvents chkTemp As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraBattery As DorteTia.VB6Library.VB6Frame
	Public WithEvents chkLowBat As DorteTia.VB6Library.VB6CheckBox
	Public WithEvents cmbBatteryState As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents Label8_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraOverdue As DorteTia.VB6Library.VB6Frame
    Public WithEvents chkOverdue As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtOverdue As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblAlertRepInstruct As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2_003 As DorteTia.VB6Library.VB6Label
	Public WithEvents SSTab1_TabPage1_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line1 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents cmdEFIConfiguration As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEditTech As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraSendEmail As DorteTia.VB6Library.VB6FrameNoBorder
	Public WithEvents optEmailSvc_000 As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents optEmailSvc_001 As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents Label11 As DorteTia.VB6Library.VB6Label
	Public WithEvents fraMsgConfig As DorteTia.VB6Library.VB6Frame
	Public WithEvents txtLoginPW As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLoginName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtURL As DorteTia.VB6Library.VB6TextBox
	Public WithEvents Label7_002 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label7_001 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label7_000 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label10 As DorteTia.VB6Library.VB6Label
	Public WithEvents fraSMTP As DorteTia.VB6Library.VB6Frame
	Public WithEvents fraServerAdvanced As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmbSmtpAuthMethod As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmdAdvOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmbSmtpTimeout As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbSmtpEncryption As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents Label5_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label5_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
	Public WithEvents fraServer As DorteTia.VB6Library.VB6Frame
	Public WithEvents cmdAdv As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtSmtpPort As DorteTia.VB6Library.VB6TextBox
#End Region
End Class
