' A class that cannot be created, whose shared Handle method takes an ILock and does nothing.
Imports IxlaLix.Product
Imports ZenteBex.lvupdate.Models.ContextSQL

Public NotInheritable Class LockSyncController
    Private Sub New()
        Throw New Exception("Can't initialize this class.")
    End Sub

    Private Shared Sub Handle(ByVal product As ILock)
    End Sub
End Class
