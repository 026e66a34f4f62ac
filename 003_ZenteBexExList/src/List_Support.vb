<VB6ControlSupport(GetType(VB6ExList))>
Public Class VB6List_Support
    Inherits VB6ObjectSupportBase

    Public Overrides Function ParseProperties(objInfo As Object) As Object

        ' Every failing step is skipped, and the function returns Nothing in all cases.
        On Error Resume Next

        Dim coreObject = CType(objInfo, ControlSupportInfo)
        Dim fGrid = CType(coreObject.Component, VB6ExList)

        Dim state = OcxHelpers.GetOcxState(coreObject.VbObjectInfo)
        Return Nothing
    End Function

    Public Overrides Function GeneratePropertyCode(objInfo As Object) As String

        ' Throws if objInfo is not a ControlSupportInfo.
        Dim coreObject = CType(objInfo, ControlSupportInfo)

        Return OcxHelpers.GenerateOcxStateCode(coreObject)
    End Function

End Class
