' Wraps the Visual Basic runtime Err object in one class of shared members, so callers can read,
' set, clear and raise the current error through a single type. The properties and Clear read and
' write Err directly, while Raise throws through Err.Raise. The three GetException overloads
' behave differently. The first returns the exception for whatever Err already holds. The second
' raises under On Error Resume Next to load Err, then reads back the resulting exception. The
' third fills Err by hand from a number, using a table of standard messages when no description is
' given, and returns the caller's exception unchanged. Because all state lives in Err, order
' matters: Clear, Raise and the last two GetException overloads each replace what the other
' members read next.
Imports System.ComponentModel
Imports System.Collections
Imports System.Runtime.InteropServices

''' <summary>
''' Every member is shared and passes straight through to Microsoft.VisualBasic.Err, so this class
''' has no state of its own. A value set here is what On Error handlers and Err in other Visual
''' Basic code see, and the reverse is also true.
''' </summary>
Public Class VB6Error

    ' Note: All members should be shared to simulate the static Err object.

#Region "Properties"

    ''' <summary>
    ''' Reads and writes the same Err.Number that On Error handlers test, where zero means no error
    ''' is recorded.
    ''' </summary>
    Public Shared Property Number() As Integer
        Get
            Return Microsoft.VisualBasic.Err.Number
        End Get
        Set(ByVal value As Integer)
            ' Assigning the number here only stores it on Err and throws nothing; use Raise when
            ' control should actually jump to a handler.
            Microsoft.VisualBasic.Err.Number = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the description from the most recent Raise, property assignment or third
    ''' GetException overload, whichever ran last.
    ''' </summary>
    Public Shared Property Description() As String
        Get
            Return Microsoft.VisualBasic.Err.Description
        End Get
        Set(ByVal value As String)
            Microsoft.VisualBasic.Err.Description = value
        End Set
    End Property
    ''' <summary>
    ''' Source is stored as the caller gives it; neither Raise nor the third GetException overload
    ''' fills it in when an empty string is passed.
    ''' </summary>
    Public Shared Property Source() As String
        Get
            Return Microsoft.VisualBasic.Err.Source
        End Get
        Set(ByVal value As String)
            Microsoft.VisualBasic.Err.Source = value
        End Set
    End Property
    ''' <summary>
    ''' The second and third GetException overloads default this to Nothing, while Raise defaults it
    ''' to an empty string, so the value read back depends on which path last set Err.
    ''' </summary>
    Public Shared Property HelpFile() As String
        Get
            Return Microsoft.VisualBasic.Err.HelpFile
        End Get
        Set(ByVal value As String)
            Microsoft.VisualBasic.Err.HelpFile = value
        End Set
    End Property
    ''' <summary>
    ''' HelpContext is an Integer here, but the Raise and GetException overloads take it as an
    ''' Object; the third overload converts it with CInt.
    ''' </summary>
    Public Shared Property HelpContext() As Integer
        Get
            Return Microsoft.VisualBasic.Err.HelpContext
        End Get
        Set(ByVal value As Integer)
            Microsoft.VisualBasic.Err.HelpContext = value
        End Set
    End Property

    ''' <summary>
    ''' This is the line number of the statement that raised the last error. It is only set when
    ''' that statement carries a line label.
    ''' </summary>
    Public Shared ReadOnly Property Erl() As Integer
        Get
            ' There is no setter because the runtime records this value itself when an error is
            ' raised.
            Return Microsoft.VisualBasic.Err.Erl
        End Get
    End Property

    ''' <summary>
    ''' Only read this straight after a Declare call. A later call that fails can replace the value.
    ''' </summary>
    Public Shared ReadOnly Property LastDllError() As Integer
        Get
            ' Like Erl this has no setter, since the value comes from the runtime after a Declare
            ' call rather than from code in this class.
            Return Microsoft.VisualBasic.Err.LastDllError
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' After Clear, Number reads zero. The third GetException overload calls the same Err.Clear
    ''' before it writes new values, so calling this just before that overload adds nothing.
    ''' </summary>
    Public Shared Sub Clear()
        Microsoft.VisualBasic.Err.Clear()
    End Sub

    ''' <summary>
    ''' Err.Raise throws, so code after a call to this never runs unless an On Error handler resumes
    ''' it.
    ''' </summary>
    Public Shared Sub Raise(ByVal errNumber As Integer, Optional ByVal source As String = "", Optional ByVal description As String = "", Optional ByVal helpFile As String = "", Optional ByVal helpContextID As Object = Nothing)
        ' The optional arguments are forwarded exactly as received, so an omitted source or
        ' description reaches Err.Raise as an empty string and an omitted helpContextID as
        ' Nothing, rather than being left out of the call.
        Microsoft.VisualBasic.Err.Raise(errNumber, source, description, helpFile, helpContextID)
    End Sub

    ''' <summary>
    ''' This overload only reads the current Err state and changes nothing, so it reflects whatever
    ''' Raise, the setters or the other overloads left behind.
    ''' </summary>
    Public Shared Function GetException() As Exception
        Return Microsoft.VisualBasic.Err.GetException
    End Function

    ''' <summary>
    ''' The On Error Resume Next below is scoped to this method, so it traps only the error raised
    ''' here and does not change error handling in the caller. The number goes to Err.Raise
    ''' unchecked.
    ''' </summary>
    Public Shared Function GetException(ByVal number As Integer, Optional ByVal source As String = "", Optional ByVal description As String = "", Optional ByVal helpFile As String = Nothing, Optional ByVal helpContextID As Object = Nothing) As Exception
        ' Resume Next traps the exception that Raise throws, so this overload returns instead of
        ' throwing. Err keeps the raised number, source and description, and GetException then
        ' hands back the exception built from them. As a side effect, this replaces whatever error
        ' Err held before the call.
        On Error Resume Next
        Microsoft.VisualBasic.Err.Raise(number, source, description, helpFile, helpContextID)
        Return Microsoft.VisualBasic.Err.GetException
    End Function

    ''' <summary>
    ''' The passed exception is returned as it is; it is not wrapped or copied. Only the Err state
    ''' is rewritten, so its Message and Err.Description can disagree. A description that is passed
    ''' in always wins, even when the number has a standard message.
    ''' </summary>
    Public Shared Function GetException(ByVal exception As Exception, ByVal number As Integer, Optional ByVal source As String = "", Optional ByVal description As String = "", Optional ByVal helpFile As String = Nothing, Optional ByVal helpContextID As Object = Nothing) As Exception
        ' Both Nothing and an empty string count as no description. For example, number 5 with
        ' description "" becomes "Invalid procedure call", while number 5 with "Bad input" keeps
        ' "Bad input" and the table is skipped.
        If String.IsNullOrEmpty(description) Then
            ' The standard message is looked up only when no description was given. For example,
            ' number 11 gives "Division by zero" and number 12, which is not listed, gives
            ' "(Unknown error description)". Each number appears once, so the order of the cases
            ' does not change the result. A new number can go anywhere, but repeating a number
            ' would leave the second case unreachable.
            Select Case number
                Case 3 : description = "Return without GoSub"
                Case 5 : description = "Invalid procedure call"
                Case 6 : description = "Overflow"
                Case 7 : description = "Out of memory"
                Case 9 : description = "Subscript out of range"
                Case 10 : description = "This array is fixed or temporarily locked"
                Case 11 : description = "Division by zero"
                Case 13 : description = "Type mismatch"
                Case 14 : description = "Out of string space"
                Case 16 : description = "Expression too complex"
                Case 17 : description = "Can't perform requested operation"
                Case 18 : description = "User interrupt occurred"
                Case 20 : description = "Resume without error"
                Case 28 : description = "Out of stack space"
                Case 35 : description = "Sub, Function, or Property not defined"
                Case 47 : description = "Too many DLL application clients"
                Case 48 : description = "Error in loading DLL"
                Case 49 : description = "Bad DLL calling convention"
                Case 51 : description = "Internal error"
                Case 52 : description = "Bad file name or number"
                Case 53 : description = "File not found"
                Case 54 : description = "Bad file mode"
                Case 55 : description = "File already open"
                Case 57 : description = "Device I/O error"
                Case 58 : description = "File already exists"
                Case 59 : description = "Bad record length"
                Case 61 : description = "Disk full"
                Case 62 : description = "Input past end of file"
                Case 63 : description = "Bad record number"
                Case 67 : description = "Too many files"
                Case 68 : description = "Device unavailable"
                Case 70 : description = "Permission denied"
                Case 71 : description = "Disk not ready"
                Case 74 : description = "Can't rename with different drive"
                Case 75 : description = "Path/File access error"
                Case 76 : description = "Path not found"
                Case 91 : description = "Object variable or With block variable not set"
                Case 92 : description = "For loop not initialized"
                Case 93 : description = "Invalid pattern string"
                Case 94 : description = "Invalid use of Null"
                Case 97 : description = "Can't call Friend procedure on an object that is not an instance of the defining class"
                Case 98 : description = "A property or method call cannot include a reference to a private object, either as an argument or as a return value"
                Case 298 : description = "System DLL could not be loaded"
                Case 320 : description = "Can't use character device names in specified file names"
                Case 321 : description = "Invalid file format"
                Case 322 : description = "Cant create necessary temporary file"
                Case 325 : description = "Invalid format in resource file"
                Case 327 : description = "Data value named not found"
                Case 328 : description = "Illegal parameter; can't write arrays"
                Case 335 : description = "Could not access system registry"
                Case 336 : description = "Component not correctly registered"
                Case 337 : description = "Component not found"
                Case 338 : description = "Component did not run correctly"
                Case 360 : description = "Object already loaded"
                Case 361 : description = "Can't load or unload this object"
                Case 363 : description = "Control specified not found"
                Case 364 : description = "Object was unloaded"
                Case 365 : description = "Unable to unload within this context"
                Case 368 : description = "The specified file is out of date. This program requires a later version"
                Case 371 : description = "The specified object can't be used as an owner form for Show"
                Case 380 : description = "Invalid property value"
                Case 381 : description = "Invalid property-array index"
                Case 382 : description = "Property Set can't be executed at run time"
                Case 383 : description = "Property Set can't be used with a read-only property"
                Case 385 : description = "Need property-array index"
                Case 387 : description = "Property Set not permitted"
                Case 393 : description = "Property Get can't be executed at run time"
                Case 394 : description = "Property Get can't be executed on write-only property"
                Case 400 : description = "Form already displayed; can't show modally"
                Case 402 : description = "Code must close topmost modal form first"
                Case 419 : description = "Permission to use object denied"
                Case 422 : description = "Property not found"
                Case 423 : description = "Property or method not found"
                Case 424 : description = "Object required"
                Case 425 : description = "Invalid object use"
                Case 429 : description = "Component can't create object or return reference to this object"
                Case 430 : description = "Class doesn't support Automation"
                Case 432 : description = "File name or class name not found during Automation operation"
                Case 438 : description = "Object doesn't support this property or method"
                Case 440 : description = "Automation error"
                Case 442 : description = "Connection to type library or object library for remote process has been lost"
                Case 443 : description = "Automation object doesn't have a default value"
                Case 445 : description = "Object doesn't support this action"
                Case 446 : description = "Object doesn't support named arguments"
                Case 447 : description = "Object doesn't support current locale setting"
                Case 448 : description = "Named argument not found"
                Case 449 : description = "Argument not optional or invalid property assignment"
                Case 450 : description = "Wrong number of arguments or invalid property assignment"
                Case 451 : description = "Object not a collection"
                Case 452 : description = "Invalid ordinal"
                Case 453 : description = "Specified not found"
                Case 454 : description = "Code resource not found"
                Case 455 : description = "Code resource lock error"
                Case 457 : description = "This key is already associated with an element of this collection"
                Case 458 : description = "Variable uses a type not supported in Visual Basic"
                Case 459 : description = "This component doesn't support the set of events"
                Case 460 : description = "Invalid Clipboard format"
                Case 461 : description = "Method or data member not found"
                Case 462 : description = "The remote server machine does not exist or is unavailable"
                Case 463 : description = "Class not registered on local machine"
                Case 480 : description = "Can't create AutoRedraw image"
                Case 481 : description = "Invalid picture"
                Case 482 : description = "Printer error"
                Case 483 : description = "Printer driver does not support specified property"
                Case 484 : description = "Problem getting printer information from the system. Make sure the printer is set up correctly"
                Case 485 : description = "Invalid picture type"
                Case 486 : description = "Can't print form image to this type of printer"
                Case 520 : description = "Can't empty Clipboard"
                Case 521 : description = "Can't open Clipboard"
                Case 735 : description = "Can't save file to TEMP directory"
                Case 744 : description = "Search text not found"
                Case 746 : description = "Replacements too long"
                ' From here on the numbers start again from low values. This is harmless because
                ' Select Case tests every case until one matches.
                Case 260 : description = "No timer available"
                ' Numbers 282 to 297 are the DDE messages; 260 just above and 298 earlier are the
                ' only other entries in the 200s.
                Case 282 : description = "No foreign application responded to a DDE initiate"
                Case 285 : description = "Foreign application won't perform DDE method or operation"
                Case 286 : description = "Timeout while waiting for DDE response"
                Case 287 : description = "User pressed Escape key during DDE operation"
                Case 288 : description = "Destination is busy"
                Case 290 : description = "Data in wrong format"
                Case 293 : description = "DDE Method invoked with no channel open"
                Case 294 : description = "Invalid DDE Link format"
                Case 295 : description = "Message queue filled; DDE message lost"
                Case 296 : description = "PasteLink already performed on this control"
                Case 297 : description = "Can't set LinkMode; invalid LinkTopic"
                ' The word 'item' in these messages is literal text. Nothing here replaces it with
                ' a real name.
                Case 326 : description = "Resource with identifier 'item' not found"
                Case 339 : description = "Object server 'item' not correctly registered or not found (Error 339)"
                Case 340 : description = "Control array element 'item' doesn't exist"
                Case 341 : description = "Invalid control array index"
                Case 342 : description = "Not enough room to allocate control array 'item'"
                Case 343 : description = "Object not an array"
                Case 344 : description = "Must specify index for object array"
                Case 345 : description = "Reached limit: cannot create any more controls on this form"
                Case 362 : description = "Can't unload controls created at design time"
                Case 366 : description = "No MDI form available to load"
                Case 367 : description = "Can't load (or register) ActiveX control: 'item'"
                Case 369 : description = "Operation not valid in a DLL"
                Case 370 : description = "The ActiveX Designer's Type Information does not match what was saved. Unable to Load"
                Case 378 : description = "'item' cannot be set while loading"
                Case 379 : description = "You can't put a Default or Cancel button on a Property Page"
                Case 384 : description = "A form can't be moved or sized while minimized or maximized"
                Case 388 : description = "Can't set Visible property from a parent menu"
                Case 389 : description = "Invalid key"
                Case 395 : description = "Cannot use separator bar as menu name for this control"
                Case 396 : description = "'Item' property cannot be set within a page"
                Case 397 : description = "Can't load, unload, or set Visible property for top level menus while they are merged"
                Case 398 : description = "Client Site not available"
                Case 399 : description = "You can't put a Default or Cancel button on a User Control unless its DefaultCancel property is set"
                Case 401 : description = "Can't show non-modal form when modal form is displayed"
                Case 403 : description = "MDI forms cannot be shown modally"
                Case 404 : description = "MDI child forms cannot be shown modally"
                Case 405 : description = "Unable to show modal form within this context"
                Case 406 : description = "Non-modal forms cannot be displayed in this host application from an ActiveX DLL"
                Case 426 : description = "Only one MDI Form allowed"
                Case 427 : description = "Invalid object type; Menu control required"
                Case 428 : description = "Popup menu must have at least one submenu"
                Case 444 : description = "Method not applicable in this context"
                Case 490 : description = "Top-level or invalid menu specified as PopupMenu default"
                Case 523 : description = "The data binding DLL, 'item', could not be loaded"
                ' For 524 the whole message is the literal text 'item', so Err.Description is just
                ' that word in quotes.
                Case 524 : description = "'item'"
                Case 525 : description = "Data Access Error"
                Case 527 : description = "The given bookmark was invalid"
                Case 536 : description = "Could not lock the database"
                Case 537 : description = "Could not access the desired Column"
                ' 536 and 541 map to the same text, so the description alone cannot tell these two
                ' numbers apart; check Number instead.
                Case 541 : description = "Could not lock the database"
                Case 542 : description = "The row has been deleted since the update was started"
                Case 545 : description = "Unable to bind to field: 'item'"
                Case 672 : description = "DataObject formats list may not be cleared or expanded outside of the OLEStartDrag event"
                Case 673 : description = "Expected at least one argument"
                Case 674 : description = "Illegal recursive invocation of OLE drag and drop"
                Case 675 : description = "Non-intrinsic OLE drag and drop formats used with SetData require Byte array data. GetData may return more bytes than were given to SetData"
                Case 676 : description = "Requested data was not supplied to the DataObject during the OLESetData event"
                Case 688 : description = "Failure in AsyncRead"
                Case 689 : description = "PropertyName parameter conflicts with the PropertyName of an AsyncRead in progress"
                Case 690 : description = "Can't find or load the required file urlmon.dll"
                Case 693 : description = "An unknown protocol was specified in Target parameter"
                ' Any number not listed, including 0, negatives and values above 746 such as 1000,
                ' lands here. So once this block runs, description is never empty when it reaches
                ' Err.
                Case Else : description = "(Unknown error description)"
            End Select
        End If

        ' Clear runs first so that no property from an earlier error, such as HelpFile or
        ' HelpContext, stays on the Err object next to the new number.
        Microsoft.VisualBasic.Err.Clear()
        ' Writing the fields one by one, instead of calling Raise as the second overload does,
        ' throws nothing and needs no On Error handler in this method.
        Microsoft.VisualBasic.Err.Number = number
        ' Source is written even when it is the empty default, so a Source left from an earlier
        ' error would not survive here even without the Clear above.
        Microsoft.VisualBasic.Err.Source = source
        Microsoft.VisualBasic.Err.Description = description
        ' With the default of Nothing, HelpFile is set to Nothing rather than to an empty string.
        Microsoft.VisualBasic.Err.HelpFile = helpFile
        ' HelpContext is written only when an ID was passed; otherwise it keeps the value Clear
        ' gave it. CInt follows normal Visual Basic conversion: the string "42" becomes 42, and
        ' 3.5 rounds to even, giving 4. A value that cannot convert throws before this method
        ' returns, leaving Number, Source, Description and HelpFile already written.
        If helpContextID IsNot Nothing Then Microsoft.VisualBasic.Err.HelpContext = CInt(helpContextID)
        ' The exception argument is never read or checked, so a Nothing passed in comes back as
        ' Nothing while Err still holds the new number and description.
        Return exception
    End Function

#End Region

End Class
