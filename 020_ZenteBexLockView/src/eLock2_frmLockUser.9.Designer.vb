Partial Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

    Friend WithEvents chkAutoDST As DevExpress.XtraEditors.CheckEdit
    Public WithEvents cmdReSync As DorteTia.VB6Library.VB6CommandButton
    Friend WithEvents chkFCUser As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chk33B As DevExpress.XtraEditors.CheckEdit
    Public WithEvents fraIxreraOrSRVSpecific As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtIxreraOrSRVRelockWarning As DorteTia.VB6Library.VB6TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents btnAdv As DorteTia.VB6Library.VB6CommandButton
End Class
