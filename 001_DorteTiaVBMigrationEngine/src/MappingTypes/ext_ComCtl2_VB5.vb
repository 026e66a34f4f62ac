' Declares four empty classes whose only role is their VB6Object attribute, which links each
' ComCtl2 type name to a VB6-library class through MappingType.
Imports DorteTia.VB6Library

Namespace MappingTypes
<VB6Object("ComCtl2.Animation", MappingType:=GetType(VB6Animation))> _
Public Class VB5Animation
End Class
<VB6Object("ComCtl2.DataObject", MappingType:=GetType(VB6DataObject))> _
Public Class VB5DataObject2
End Class
<VB6Object("ComCtl2.DataObjectFiles", MappingType:=GetType(VB6DataObjectFiles))> _
Public Class VB5DataObjectFiles2
End Class
<VB6Object("ComCtl2.UpDown", MappingType:=GetType(VB6UpDown))> _
Public Class VB5UpDown
End Class

End Namespace
