' Maps each reader model type to one shared scanner instance, so repeated lookups return the same
' object.
Imports IxlaLix.Product
Imports ZenteBex.LockView.Models.RfidScanner

Namespace Helpers
Public Module HardwareHelper

    Public ReadOnly NarcIdToRfidScanner As New Dictionary(Of Type, IRfidScanner) From {
        {GetType(NarcId), New ImpinjRs2000()},
        {GetType(NarcIdEagle), New ImpinjFsGs704()},
        {GetType(NarcIdCsu900), New ImpinjR700()}
    }

End Module
End Namespace
