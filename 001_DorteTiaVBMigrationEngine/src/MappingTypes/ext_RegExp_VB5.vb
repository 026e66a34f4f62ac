' Declares four empty classes whose VB6Object attributes map the VBScript_RegExp_10 names RegExp,
' MatchCollection, Match and SubMatches to VB6-library classes.
Imports DorteTia.VB6Library

Namespace MappingTypes
<VB6Object("VBScript_RegExp_10.RegExp", MappingType:=GetType(VB6RegExp))> _
Public Class VB5RegExp
End Class
<VB6Object("VBScript_RegExp_10.MatchCollection", MappingType:=GetType(VB6MatchCollection))> _
Public Class VB5MatchCollection
End Class
<VB6Object("VBScript_RegExp_10.Match", MappingType:=GetType(VB6Match))> _
Public Class VB5Match
End Class
<VB6Object("VBScript_RegExp_10.SubMatches", MappingType:=GetType(VB6SubMatches))> _
Public Class VB5SubMatches
End Class
End Namespace
