' Tags VB6 VBRUN members with translation attributes; the Licenses getter, mapped to Licenses6,
' always returns Nothing.
Imports DorteTia.VB6Library

Public Class Mirror_VBRUN
    <VB6Translate("Licenses6")> Shared ReadOnly Property Licenses() As VB6Licenses
        Get
            Return Nothing
        End Get
    End Property

    <VB6Object("VBRUN.AsyncProperty")> <VB6Translate("Object")> Class AsyncProperty

    End Class
End Class
