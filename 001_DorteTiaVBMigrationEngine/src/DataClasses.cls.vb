' Declares an empty DataSource class whose only content is its attributes.
Imports DorteTia.VB6Library

Public Class Mirror_MSDATASRC
    <VB6Object("MSDATASRC.DataSource"), VB6Translate("Object", VB6WarningID.None)> Public Class DataSource
    End Class
End Class
