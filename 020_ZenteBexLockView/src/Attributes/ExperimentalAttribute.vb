' Declares two attributes for classes, structures and methods: one carries no data, and one keeps
' a reason and a since value passed to its constructor.
Namespace Attributes
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.[Struct] Or AttributeTargets.Method)>
Public Class LockservAttribute : Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Class Or AttributeTargets.[Struct] Or AttributeTargets.Method)>
Public Class ExperimentalAttribute : Inherits Attribute
    Private _why As String
    Private _since As String
    Sub New(ByVal why As String, ByVal since As String)
        _why = why
        _since = since
    End Sub
End Class

End Namespace
