Partial Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents lblNoAccess As DorteTia.VB6Library.VB6Label
    Public WithEvents lblAccess As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage2_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Shape2 As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents Shape1 As DorteTia.VBPowerPack.VB6ShapePP
    Public WithEvents SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents lblUsers As DorteTia.VB6Library.VB6Label
    Public WithEvents Label24 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label23 As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdShowGroupUsers As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtGroupname As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdGroupOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdGroupCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAddGroup As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lstGroupEdit As DorteTia.VB6Library.VB6ListBox
    Public WithEvents cmdDeleteGroup As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEditGroup As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents optNoRes As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraGroupRestrict As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdChkAllDay As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdChkAllTimes As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtToTime_000 As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents txtFromTime_000 As DorteTia.VB6Library.VB6MaskEdBox
    Public WithEvents cmbFromTime_000 As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkSetTime_000 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbToTime_000 As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents chkAllDay_000 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents lblDayAfter_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl26 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl25 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl23 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl24 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblNotAvail_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraGroupRestrict_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents LinePRIRALIX_000 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents optRes As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents cmdPrintGroupUsers As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdAssign As DorteTia.VB6Library.VB6CommandButton
End Class
