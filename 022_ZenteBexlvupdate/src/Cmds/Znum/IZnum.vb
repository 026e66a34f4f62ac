' Contract for a command that exposes its ZnumRequest array and a base response, with methods to
' check a reply string, store it as the response, and test whether a response is present.
Namespace Cmds.Znum
Public Interface IZnum
	ReadOnly Property Requests() As ZnumRequest()
	Property BaseResponse() As ZnumResponse
	Function IsResponseValid(str As String) As Boolean
	Function HasResponse() As Boolean
	Sub SetResponse(str As String)
End Interface
End Namespace
