Partial Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents cmdPRIRALIXToolTip As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtSuperLabel As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkSuper As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdSearch As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraAccessTypeUser As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents optCACUser As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optPCuser As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optPBuser As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optMSuser As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optBCuser As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents cmdReportNewUsers As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraDual As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtDual As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtDualRetype As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label11 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label17 As DorteTia.VB6Library.VB6Label
    Public WithEvents txtSuper As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdMsgUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdProxEntry As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents chkUserPassage As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkDual As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtPINRetype As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdDayTime As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdRecycleBinUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdGenerate As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdUserEditCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdUserEditOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEditUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdDelUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtPIN As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtCompany As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtFullName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtUserName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lstUserEdit As DorteTia.VB6Library.VB6ListBox
    Public WithEvents cmdAddUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblUserMsgTotal As DorteTia.VB6Library.VB6Label
    Public WithEvents Label33 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblReType As DorteTia.VB6Library.VB6Label
    Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCredDescription As DorteTia.VB6Library.VB6Label
End Class
