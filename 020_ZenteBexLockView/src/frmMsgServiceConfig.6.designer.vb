Partial Friend Class frmMsgServiceConfig
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents fraNarcUnusualUse As DorteTia.VB6Library.VB6Frame
    Public WithEvents fraNarcAbsent As DorteTia.VB6Library.VB6Frame
    Public WithEvents fraNarcExpired As DorteTia.VB6Library.VB6Frame
    Friend WithEvents spinDaysNotice As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblDaysNotice As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkSendAsOne As CheckBox
End Class
