' Thin wrappers that create a new zzjcGlobals on each call and pass their arguments unchanged to
' its union or diff.
Imports ZenteBex.JColDLL

Module modJcProxy
    Public Function jcUnionLVU(jc1 As jCollection, jc2 As JColDLL.jCollection) As jCollection
        jcUnionLVU = New JColDLL.zzjcGlobals().union(jc1, jc2)
    End Function

    Public Function jcDiffLVU(priority As jCollection, other As jCollection, diffType As Short) As jCollection
        jcDiffLVU = New JColDLL.zzjcGlobals().diff(priority, other, diffType)
    End Function
End Module
