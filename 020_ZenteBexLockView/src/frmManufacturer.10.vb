' Gets a label for the serial number in txtSN: the NameLabel of the first lock product whose Ssn
' matches, or else the result of GetTypeNameFromOther.
Imports DorteTia.VB6Library
Imports JCOLLib
Imports IxlaLix.Product
Imports IxlaLix.Helper
Imports lvupdate.Helper
Partial Friend Class frmManufacturer
    Inherits VB6Form

    #Region "Public Properties"

    #End Region

    #Region "Public Methods"
    Private Function GetLockTypeLabelName() As String
        Dim ssn = modGlobal.GetSsnIdFromLsn(txtSN.Text)
        Dim lock As ILock = ProductHelper.LockProducts.Where(Function(l) l.Ssn = ssn).FirstOrDefault
        If lock Is Nothing Then
            ' Reached when no lock product has a matching Ssn; if several match, only the first
            ' one is used.
            Return GetTypeNameFromOther()
        End If
        Return lock.NameLabel
    End Function

    #End Region

    End Class
