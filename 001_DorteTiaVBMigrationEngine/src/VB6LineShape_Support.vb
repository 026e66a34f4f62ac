' For shape and line controls, parsing records the container's .NET name when that container's
' type does not implement IVB6ComponentContainer. For shapes only, it also rescales Left, Top,
' Width and Height whenever the container's ScaleMode is not twips. No companion components are
' created.
Imports DorteTia.VB6Library

' Support line and shape control
<VB6ControlSupport(GetType(VB6Shape))> _
<VB6ControlSupport(GetType(VB6Line))> _
Public Class VB6LineShape_Support : Inherits VB6ControlSupportBase

    Public Overrides Function ParseProperties(ByVal info As ControlSupportInfo) As VBComponent()
        Dim vb6Component As VBComponent = info.Component

        ' Set container
        If Not GetType(IVB6ComponentContainer).IsAssignableFrom(vb6Component.Container.NetType) Then
            vb6Component.Properties.Add("Container", vb6Component.Container.NetName)
        End If

        ' Adjust the position and size of the VB6Shape components to normalize for the ContainerScaleMode
        If vb6Component.NetType Is GetType(VB6Shape) Then
            ' A container without a ScaleMode property defaults to twips, so its shapes skip
            ' conversion.
            Dim scale = vb6Component.Container.GetPropertyValue(Of VBRUN.ScaleModeConstants)("ScaleMode", VBRUN.ScaleModeConstants.vbTwips)
            If scale <> VBRUN.ScaleModeConstants.vbTwips Then ' no scale conversion required if scale is in twips
                ' Each value is divided by the twips ratio and multiplied by the container scale's
                ' ratio, so Left 300 becomes 300 / twipsRatio * scaleRatio. Left and Width use the
                ' horizontal ratio (True); Top and Height use the vertical one (False).
                vb6Component.Properties("Left") = vb6Component.GetPropertyValue(Of Single)("Left", 0) / VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True) * VB6Utils.UnitToPixelRatio(scale, True)
                vb6Component.Properties("Top") = vb6Component.GetPropertyValue(Of Single)("Top", 0) / VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False) * VB6Utils.UnitToPixelRatio(scale, False)
                vb6Component.Properties("Width") = vb6Component.GetPropertyValue(Of Single)("Width", 0) / VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True) * VB6Utils.UnitToPixelRatio(scale, True)
                vb6Component.Properties("Height") = vb6Component.GetPropertyValue(Of Single)("Height", 0) / VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False) * VB6Utils.UnitToPixelRatio(scale, False)
            End If
        End If
        ' Nothing means these controls add no extra components.
        Return Nothing
    End Function

End Class
