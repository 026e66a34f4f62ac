''' <summary>
''' Used during migration to adjust the properties of converted grid controls.
''' </summary>
<VB6ControlSupport(GetType(VB6MSHFlexGrid))>
Public Class VB6MSHFlexGrid_Support
    Inherits VB6ObjectSupportBase

    Public Overrides Function ParseProperties(objInfo As Object) As Object
        ' Any failing step is skipped and the remaining removals still run. The function
        ' always returns Nothing.
        On Error Resume Next
        With CType(objInfo, ControlSupportInfo)
            Dim vbComp As VBComponent = .Component
            vbComp.RemoveProperty("HighLight")
            vbComp.RemoveProperty("FocusRect")
            vbComp.RemoveProperty("ScrollTrack")
            vbComp.RemoveProperty("FillStyle")
            vbComp.RemoveProperty("SelectionMode")
            ' FixedCols is read-only here, so an assignment carried over from a migrated form
            ' would not compile.
            vbComp.RemoveProperty("FixedCols")
        End With
        Return Nothing
    End Function

    Public Overrides Function GeneratePropertyCode(objInfo As Object) As String
        Dim info As ControlSupportInfo = CType(objInfo, ControlSupportInfo)
        Return OcxHelpers.GenerateOcxStateCode(info)
    End Function

End Class
