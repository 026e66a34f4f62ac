Partial Class frmDayTime
    Inherits DorteTia.VB6Library.VB6Form
    Public WithEvents chkFriN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkSatN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkMonN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkTueN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkWedN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkThuN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkSunN As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtSatT As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtSatF As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtFriT As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtFriF As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtThuF As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtWedT As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtWedF As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtTueT As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtTueF As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtMonT As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtMonF As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtSunT As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtSunF As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents chkSun As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbSunF As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbSunT As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkMon As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbMonF As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbMonT As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkTue As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbTueF As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbTueT As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkWed As DorteTia.VB6Library.VB6CheckBox
End Class
