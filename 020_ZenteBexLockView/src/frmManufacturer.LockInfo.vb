Partial Friend Class frmManufacturer
    Partial Public Class LockInfo
        ''' <summary>The lock-type byte of this product (its IxlaLix LockType bits); 0 for an unknown Ssn.</summary>
        Public Function byLT() As Byte
            Return CByte(If(IxlaLix.Helper.ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = Ssn)?.Type, 0))
        End Function
    End Class
End Class
