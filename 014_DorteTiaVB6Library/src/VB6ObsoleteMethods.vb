Option Strict On
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Text

Public Module VB6ObsoleteMethods

    ' ''''''''''''''''''''''''
    ' Support for obsolete keywords

	<Obsolete("The IMEStatus function isn't supported. The IMEStatus6 replacement method always returns 0. In .NET, this functionality is replaced by the DefaultImeMode property of most controls and by the ImeMode enumeration, both in the System.Windows.Forms namespace.")> _
	Public Function IMEStatus6() As Integer
		' The result is a constant; there is no parameter and no query of any input-method state
		' behind it.
		Return 0
	End Function

	<Obsolete("The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception.")> _
	Public Property Calendar6() As Integer
		Get
			' Every read gives 0, the Gregorian value named in the attribute text, so code that
			' only reads the calendar always sees Gregorian.
			Return 0
		End Get
		Set(ByVal value As Integer)
			' Assigning 0 is accepted silently and changes nothing; only a non-zero value reaches
			' UnsupportedMember.
			If value <> 0 Then VB6Errors.UnsupportedMember( _
				Nothing, "The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception.")
		End Set
	End Property

    ' ''''''''''''''''''''''''
    ' Support for byte-level string functions 

    Public Function AscB6(ByVal text As String) As Byte
		' this code works only as long as text is a valid, non-Null string matched against a valid, non-Null character
		If VB6VariantMethods.IsNull6(text) Then VB6Errors.InvalidUseOfNull(Nothing)
		' Rejects both an empty string and Nothing, because indexing byte 0 below needs at least
		' one encoded character.
		If String.IsNullOrEmpty(text) Then VB6Errors.InvalidProcedureCall(Nothing)
		' Encoding.Unicode is little-endian, so this is the low byte of the first UTF-16 code
		' unit: "A" (U+0041) gives 65, while U+0100 gives 0, and the high byte is never returned.
		Return Encoding.Unicode.GetBytes(text)(0)
	End Function

	Public Function ChrB6(ByVal code As Byte) As String
		' Pairs the byte with a zero high byte, so the result is the single character whose code
		' equals the byte: 65 yields "A", and codes above 255 can never be produced.
		Return Encoding.Unicode.GetString(New Byte() {code, &H0})
	End Function

	Public Function InstrB6(ByVal text As String, ByVal search As String, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Integer
		' Without an explicit start, the search begins at byte 1, which is the first byte of the
		' first character.
		Return InstrB6_Core(1, text, search, compare)
	End Function

	Public Function InstrB6(ByVal start As Integer, ByVal text As String, ByVal search As String, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Integer
		Return InstrB6_Core(start, text, search, compare)
	End Function

	Private Function InstrB6_Core(ByVal start As Integer, ByVal text As String, ByVal search As String, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Integer

		' Byte positions are 1-based, so a start of 0 or below is rejected before any search.
		If start < 1 Then VB6Errors.InvalidProcedureCall(Nothing)

		' manage special cases
		If String.IsNullOrEmpty(text) Then Return 0
		' As in VB Instr, an empty search matches at the start position. The empty-text check runs
		' first, so an empty text returns 0 even when the search is also empty.
		If String.IsNullOrEmpty(search) Then Return start
		' Text comparison is approximated by lower-casing both strings with the current culture
		' before encoding, so the byte search itself stays an exact comparison.
		If compare = CompareMethod.Text Then
			text = text.ToLower()
			search = search.ToLower()
		End If

		Dim bytes(), searchBytes() As Byte
		Dim index As Integer

		' Example: for text "ab" and search "b", bytes is 61 00 62 00 and searchBytes is 62 00.
		' IndexOf finds 62 at index 2, then byte index 3 holds 00 and matches, so the result is 2
		' + 1 = 3, the 1-based byte position. When there is no match, index ends at -1 and the
		' function returns 0.
		bytes = Encoding.Unicode.GetBytes(text)
		searchBytes = Encoding.Unicode.GetBytes(search)
		' Converts start to a 0-based byte index. A start more than one past the last byte makes
		' Array.IndexOf throw ArgumentOutOfRangeException.
		index = Array.IndexOf(bytes, searchBytes(0), start - 1)
		' Each pass tests the candidate at index; -1 means there is no further occurrence of the
		' first search byte, and the loop ends with no match.
		Do While index <> -1
			' check if the rest of the string matches
			For i As Integer = 1 To searchBytes.Length - 1
				' The bounds check stops a partial match from running off the end of text.
				' Matching is byte-wise, so a hit can begin at an odd offset and straddle two
				' characters.
				If index + i < bytes.Length AndAlso bytes(index + i) = searchBytes(i) Then
					' we matched one more byte
					' check if this is the last one
					If i = searchBytes.Length - 1 Then Exit Do
				Else
					' fail to match this string at this position; move forward and repeat
					index = Array.IndexOf(bytes, searchBytes(0), index + 1)
					' Exits only the For loop; the Do loop then retries from the next candidate,
					' or stops if IndexOf returned -1.
					Exit For
				End If
			Next
		Loop
		' convert the index to base 1
		Return index + 1
	End Function

	<Obsolete("The LeftB function isn't supported. The LeftB6 replacement method behaves like Left, except it takes the length in bytes instead of characters.")> _
	Public Function LeftB6(ByVal text As String, ByVal length As Integer) As String
		' Integer division drops an odd byte: 5 bytes gives 2 characters, and 1 byte gives an
		' empty string.
		Return Left(text, length \ 2)
	End Function
	<Obsolete("The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments).")> _
	Public Function LenB6(ByVal text As String) As Integer
		' Len of Nothing is 0, so a Nothing string reports 0 bytes; otherwise each UTF-16
		' character counts as 2.
		Return Len(text) * 2
	End Function

	<Obsolete("The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments).")> _
	Public Function LenB6(ByVal struct As Object) As Integer
		' A string passed as Object is counted the same way as in the String overload. Anything
		' else, Nothing included, goes to Marshal.SizeOf.
		If struct IsNot Nothing AndAlso TypeOf struct Is String Then
			Return Len(struct.ToString()) * 2
		Else
			' Marshal.SizeOf gives the unmanaged, marshalled size of the value's type and throws
			' ArgumentNullException for Nothing.
			Return Marshal.SizeOf(struct)
		End If
	End Function

	<Obsolete("The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters.")> _
	Public Function MidB6(ByVal text As String, ByVal start As Integer) As String
		' (start + 1) \ 2 maps a 1-based byte position to the character that holds it: bytes 1 and
		' 2 give character 1, bytes 3 and 4 give character 2. A start of 0 maps to 0, which Mid
		' rejects.
		Return Mid(text, (start + 1) \ 2)
	End Function
	<Obsolete("The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters.")> _
	Public Function MidB6(ByVal text As String, ByVal start As Integer, ByVal length As Integer) As String
		' The length is halved with truncation, so MidB6("abcd", 3, 4) becomes Mid("abcd", 2, 2)
		' and returns "bc".
		Return Mid(text, (start + 1) \ 2, length \ 2)
	End Function

	<Obsolete("The RightB function isn't supported. The RightB6 replacement method behaves like Right, except it takes the length in bytes instead of characters.")> _
	Public Function RightB6(ByVal text As String, ByVal length As Integer) As String
		' As in LeftB6, an odd byte count loses its last byte: RightB6("abc", 3) becomes
		' Right("abc", 1) and returns "c".
		Return Right(text, length \ 2)
	End Function

	<Obsolete("The InputB function isn't supported. The InputB6 replacement method behave like InputString, except it takes the length in bytes instead of characters.")> _
	Public Function InputB6(ByVal number As Integer, ByVal filenum As Integer) As String
		' InputString takes the file number first, so the arguments appear in the opposite order
		' from this signature, and the byte count is halved to characters.
		Return InputString(filenum, number \ 2)
	End Function

    ' ''''''''''''''''''''''''
    ' Support for pointer functions

#Region " VarPtr, StrPtr, and ObjPtr replacement functions "

    ''' <summary>
    ''' Each VarPtr6 value-type overload has a matching CallWindowProc declaration, so each type is
    ''' passed ByRef with its own marshalling. That reference fills the window-handle slot, and the
    ''' three trailing integers fill the message and parameter slots.
    ''' </summary>
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Byte, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As SByte, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Short, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As UShort, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Integer, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As UInteger, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Long, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As ULong, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Single, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Double, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Decimal, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    Private Declare Ansi Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Date, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer
    ''' <summary>
    ''' The Char overload is declared Unicode, so the character is marshalled as a two-byte UTF-16
    ''' value rather than being converted to a single ANSI byte.
    ''' </summary>
    Private Declare Unicode Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal wndProc As VarPtrCallbackDelegate, ByRef var As Char, _
		ByVal unused1 As Integer, ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer

    ''' <summary>
    ''' Matches the window-procedure shape that CallWindowProc invokes: four 32-bit values, the
    ''' first of which receives whatever was passed in the window-handle slot.
    ''' </summary>
    Private Delegate Function VarPtrCallbackDelegate(ByVal address As Integer, ByVal unused1 As Integer, _
		ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer

	' this callback never gets called
	Private Function VarPtrCallback(ByVal address As Integer, ByVal unused1 As Integer, _
		ByVal unused2 As Integer, ByVal unused3 As Integer) As Integer

		' If this is invoked, returning the first argument makes CallWindowProc's result equal to
		' the pointer it forwarded for var.
		Return address
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByRef var As Byte) As Integer
		' The same message text appears in the Obsolete attribute and in this call, so the
		' compile-time warning and the run-time error read alike; keep the two in step when
		' editing any overload.
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        ' Nothing converts to 0 for each of the three Integer arguments.
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

    <Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
    Public Function VarPtr6(ByRef var As SByte) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByRef var As Short) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

    <Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
    Public Function VarPtr6(ByRef var As UShort) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByRef var As Integer) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

    <Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
    Public Function VarPtr6(ByRef var As UInteger) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByRef var As Long) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

    <Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
    Public Function VarPtr6(ByRef var As ULong) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByRef var As Single) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

    <Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
    Public Function VarPtr6(ByRef var As Double) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByRef var As Decimal) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

    <Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
    Public Function VarPtr6(ByRef var As Date) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByRef var As Char) As Integer
		VB6Errors.UnsupportedMember(Nothing, "The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")
        Return CallWindowProc(AddressOf VarPtrCallback, var, Nothing, Nothing, Nothing)
    End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")> _
	Public Function VarPtr6(ByVal var As Object) As Integer
		' An Object argument takes the shared VarPtr_Core path instead of UnsupportedMember, so it
		' surfaces as a NotSupportedException.
		Return VarPtr_Core(var)
	End Function

	Friend Function VarPtr_Core(ByVal var As Object) As Integer
		' Throws unconditionally without inspecting the argument, so Nothing behaves like any
		' other value.
		Throw New System.NotSupportedException("The VarPtr function isn't supported.")
	End Function
	Friend Function StrPtr_Core(ByVal var As Object) As Integer
		' Throws for every input, mirroring VarPtr_Core, with its own message.
		Throw New System.NotSupportedException("The StrPtr function isn't supported.")
	End Function
	Friend Function ObjPtr_Core(ByVal var As Object) As Integer
		' Throws for every input, with the same message that ObjPtr6 uses.
		Throw New System.NotSupportedException("The ObjPtr function isn't supported.")
	End Function

	<Obsolete("The StrPtr function isn't supported. The StrPtr6 replacement method always throws an exception.")> _
	Public Function StrPtr6(ByVal var As String) As Integer
		' Throws directly rather than through StrPtr_Core, using the same message, so the two
		' texts must be kept aligned.
		Throw New System.NotSupportedException("The StrPtr function isn't supported.")
	End Function

	<Obsolete("The ObjPtr function isn't supported. The ObjPtr6 replacement method always throws an exception.")> _
	Public Function ObjPtr6(ByVal var As Object) As Integer
		' Throws directly rather than through ObjPtr_Core, using the same message as that
		' function.
		Throw New System.NotSupportedException("The ObjPtr function isn't supported.")
	End Function

#End Region

End Module
