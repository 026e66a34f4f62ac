Partial Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
    Public WithEvents chkNoPIN As DorteTia.VB6Library.VB6CheckBox
	Public WithEvents chkLockPassage As DorteTia.VB6Library.VB6CheckBox
	Public WithEvents lblOpenTime As DorteTia.VB6Library.VB6Label
	Public WithEvents cmdSaveRecord As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents txtFWFlag As DorteTia.VB6Library.VB6TextBox
	Public WithEvents fraFeatures As DorteTia.VB6Library.VB6Frame
	Public WithEvents cmbTempOnOff As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents cmbNetOnOff As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents fraElockCmb As DorteTia.VB6Library.VB6FrameNoBorder
	Public WithEvents chkNoLowBatUnlk As DorteTia.VB6Library.VB6CheckBox
	Public WithEvents cmbPwrSave As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents cmbBeepVolume As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents lblLCD As DorteTia.VB6Library.VB6Label
	Public WithEvents lblBeep As DorteTia.VB6Library.VB6Label
	Public WithEvents fraLatchVolt As DorteTia.VB6Library.VB6FrameNoBorder
	Public WithEvents cmdLatchConfig As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents opt6V As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents opt12V As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents opt9V As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents lbl18 As DorteTia.VB6Library.VB6Label
	Public WithEvents fraLANTimes As DorteTia.VB6Library.VB6Frame
	Public WithEvents chkDisableLAN As DorteTia.VB6Library.VB6CheckBox
	Public WithEvents txtSuccessRepeat As DorteTia.VB6Library.VB6TextBox
	Public WithEvents txtRetryRepeat As DorteTia.VB6Library.VB6TextBox
	Public WithEvents txtRetryCount As DorteTia.VB6Library.VB6TextBox
	Public WithEvents txtFailureRepeat As DorteTia.VB6Library.VB6TextBox
	Public WithEvents lblMAC As DorteTia.VB6Library.VB6Label
	Public WithEvents labelMAC As DorteTia.VB6Library.VB6Label
	Public WithEvents lblUpdateInterval As DorteTia.VB6Library.VB6Label
	Public WithEvents Label101 As DorteTia.VB6Library.VB6Label
	Public WithEvents lblRetryInterval As DorteTia.VB6Library.VB6Label
	Public WithEvents Label102_000 As DorteTia.VB6Library.VB6Label
	Public WithEvents lblRetryCount As DorteTia.VB6Library.VB6Label
	Public WithEvents lblFailureInterval As DorteTia.VB6Library.VB6Label
	Public WithEvents Label104 As DorteTia.VB6Library.VB6Label
	Public WithEvents lblTimeS_001 As DorteTia.VB6Library.VB6Label
	Public WithEvents framPresets As DorteTia.VB6Library.VB6Frame
	Public WithEvents cmdAdminUsers As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdDelCanx As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdSaveOrEditPreset As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmbPresets As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents txtDateModified As DorteTia.VB6Library.VB6TextBox
	Public WithEvents txtDescription As DorteTia.VB6Library.VB6TextBox
	Public WithEvents cmdAdminLogin As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents lblMode As DorteTia.VB6Library.VB6Label
	Public WithEvents lblDateModified As DorteTia.VB6Library.VB6Label
	Public WithEvents lblDescription As DorteTia.VB6Library.VB6Label
	Public WithEvents cmdAutoFetch As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents mPrintName As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents fraPrintMode As DorteTia.VB6Library.VB6Frame
	Public WithEvents pmHelp As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents mpm_printWhat As DorteTia.VB6Library.VB6TextBox
	Public WithEvents mpm_custom As DorteTia.VB6Library.VB6OptionButton
#End Region 
End Class
