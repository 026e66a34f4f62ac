Partial Class eLock2_frmReadWrite
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents lvLocks_Column1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lvLocks_Column2 As System.Windows.Forms.ColumnHeader
End Class
