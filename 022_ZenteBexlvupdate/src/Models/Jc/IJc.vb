' Contract for types that load from an ADOField and export a jCollection.
Imports DorteTia.LightODBC
Imports ZenteBex.JColDLL

Namespace Models.Jc
Public Interface IJc
	Sub JcFrom(from As ADOField)
	Function JcTo() As jCollection
End Interface
End Namespace
