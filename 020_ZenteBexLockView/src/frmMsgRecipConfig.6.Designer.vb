Partial Friend Class frmMsgRecipConfig
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents chkUnusualNarcUse As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkExpiredNarcs As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkUnaccountedFor As DorteTia.VB6Library.VB6CheckBox
End Class
