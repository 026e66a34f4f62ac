Partial Class frmDayTime
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents cmbWedF As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbWedT As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkThu As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbThuF As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkFri As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbFriF As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbFriT As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkSat As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbSatF As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmbSatT As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents lblSUN As DorteTia.VB6Library.VB6Label
    Public WithEvents lblSAT As DorteTia.VB6Library.VB6Label
    Public WithEvents lblFRI As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTHU As DorteTia.VB6Library.VB6Label
    Public WithEvents lblWED As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTUE As DorteTia.VB6Library.VB6Label
    Public WithEvents lblMON As DorteTia.VB6Library.VB6Label
    Public WithEvents lblSunNo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblFriNo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblThuNo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblWedNo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblTueNo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblMonNo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblSatNo As DorteTia.VB6Library.VB6Label
    Public WithEvents lblAllDay As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl17 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl16 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl15 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraIndRest_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line12 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line11 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line10 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line9 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line8 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line5 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents optNoRes As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
End Class
