''' <summary>
''' The error the library raises, in the way ADO raises its errors: Number is the ADO error code,
''' also given as HResult so that Err.Number reads it, and Description is the ADO text for it unless
''' the raiser gives its own (for example the provider's message).
''' </summary>
<Serializable()>
Public Class ADOException
    Inherits Exception

    Public Sub New(ByVal number As Integer, ByVal description As String, Optional ByVal innerException As Exception = Nothing)
        MyBase.New(GetDescription(number, description), innerException)
        HResult = number
    End Sub

    Public ReadOnly Property Number As Integer
        Get
            Return HResult
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return Message
        End Get
    End Property

    ''' <summary>
    ''' The given text when there is one, else ADO's text for the number.
    ''' </summary>
    Public Shared Function GetDescription(ByVal number As Integer, ByVal description As String) As String
        If Not String.IsNullOrEmpty(description) Then Return description
        Select Case number
            Case 3001 : Return "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another."
            Case 3002 : Return "File could not be opened."
            Case 3004 : Return "Write to file failed."
            Case 3021 : Return "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."
            Case 3219 : Return "Operation is not allowed in this context."
            Case 3246 : Return "Connection object cannot be explicitly closed while in a transaction."
            Case 3251 : Return "Object or provider is not capable of performing requested operation."
            Case 3265 : Return "Item cannot be found in the collection corresponding to the requested name or ordinal."
            Case 3704 : Return "Operation is not allowed when the object is closed."
            Case 3705 : Return "Operation is not allowed when the object is open."
            Case 3706 : Return "Provider cannot be found. It may not be properly installed."
            Case 3707 : Return "Cannot change the ActiveConnection property of a Recordset object which has a Command object as its source."
            Case 3709 : Return "The connection cannot be used to perform this operation. It is either closed or invalid in this context."
            Case 3711 : Return "Operation cannot be performed while executing asynchronously."
            Case 3712 : Return "Operation has been cancelled by the user."
            Case 3713 : Return "Operation cannot be performed while connecting asynchronously."
            Case 3745 : Return "Property is read-only."
            Case -2147467259 : Return "Unspecified error"
            Case -2147217887 : Return "Multiple-step operation generated errors. Check each status value."
            Case -2147217885 : Return "Row handle referred to a deleted row or a row marked for deletion."
            Case -2147217884 : Return "Rowset does not support fetching backward."
            Case -2147217883 : Return "Rowset does not support scrolling backward."
            Case -2147217873 : Return "Integrity violation."
            Case -2147217908 : Return "Command text was not set for the command object."
            Case -2147217842 : Return "Operation was canceled."
            Case -2147168237 : Return "Only one transaction can be active on this session."
            Case -2147168242 : Return "No transaction is active."
            Case Else : Return "Error " & number.ToString()
        End Select
    End Function

    Public Shared Sub Raise(ByVal number As Integer, ByVal description As String, ByVal innerException As Exception)
        Throw New ADOException(number, description, innerException)
    End Sub

    Friend Shared Function CreateCanceledError() As ADOError
        Return New ADOError(3712)
    End Function

    Friend Shared Function CreateOperationWasCanceledError() As ADOError
        Return New ADOError(-2147217842)
    End Function

    ''' <summary>
    ''' Raises only while ADOConfig.ThrowOnUnsupportedMembers is set; otherwise the member is ignored.
    ''' </summary>
    Friend Shared Sub UnsupportedMember(ByVal message As String)
        If ADOConfig.ThrowOnUnsupportedMembers Then Raise(3251, message, Nothing)
    End Sub

    Friend Shared Sub WrongArgument()
        Raise(3001, Nothing, Nothing)
    End Sub
    Friend Shared Sub UnsupportedFilterValue()
        Raise(3001, Nothing, Nothing)
    End Sub
    Friend Shared Sub InvalidValue(ByVal ex As Exception)
        Raise(3001, Nothing, ex)
    End Sub
    Friend Shared Sub FileCannotBeFound(ByVal fileName As String)
        Raise(3002, "File could not be opened: " & fileName, Nothing)
    End Sub
    Friend Shared Sub IncorrectFilenameSyntax()
        Raise(3002, Nothing, Nothing)
    End Sub
    Friend Shared Sub WriteToFileFailed()
        Raise(3004, Nothing, Nothing)
    End Sub
    Friend Shared Sub FileAlreadyExists()
        Raise(3004, "File already exists.", Nothing)
    End Sub
    Friend Shared Sub NoCurrentRecord()
        Raise(3021, Nothing, Nothing)
    End Sub
    Friend Shared Sub InvalidContext()
        Raise(3219, Nothing, Nothing)
    End Sub
    Friend Shared Sub RequiresSelectStatement()
        Raise(3219, "The operation requires a SELECT statement as the recordset's source.", Nothing)
    End Sub
    Friend Shared Sub ConnectionCantBeClosedWhileInTransaction()
        Raise(3246, Nothing, Nothing)
    End Sub
    Friend Shared Sub BookmarksNotSupported()
        Raise(3251, "Current Recordset does not support bookmarks. This may be a limitation of the provider or of the selected cursortype.", Nothing)
    End Sub
    Friend Shared Sub UpdateNotSupported()
        Raise(3251, "Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.", Nothing)
    End Sub
    Friend Shared Sub UnsupportedFilterAndSort()
        Raise(3251, "Current provider does not support the necessary interface for sorting or filtering.", Nothing)
    End Sub
    Friend Shared Sub ProviderNotCapableOfPerformingRequestedOperation()
        Raise(3251, Nothing, Nothing)
    End Sub
    Friend Shared Sub ProviderUnableToPerformOperation()
        Raise(3251, Nothing, Nothing)
    End Sub
    Friend Shared Sub UnsupportedServerSideFeature()
        Raise(3251, "The operation is not supported by server-side cursors.", Nothing)
    End Sub
    Friend Shared Sub ValueNotAvailable()
        Raise(3251, "The value is not available for a newly added row.", Nothing)
    End Sub
    Friend Shared Sub WrongCollectionIndex()
        Raise(3265, Nothing, Nothing)
    End Sub
    Friend Shared Sub ObjectIsClosed()
        Raise(3704, Nothing, Nothing)
    End Sub
    Friend Shared Sub ObjectIsOpen()
        Raise(3705, Nothing, Nothing)
    End Sub
    Friend Shared Sub UnsupportedLibraryKind()
        Raise(3706, Nothing, Nothing)
    End Sub
    Friend Shared Sub CannotChangeActiveConnection()
        Raise(3707, Nothing, Nothing)
    End Sub
    Friend Shared Sub InvalidConnection()
        Raise(3709, Nothing, Nothing)
    End Sub
    Friend Shared Sub MemberNotYetAvailable()
        Raise(3711, Nothing, Nothing)
    End Sub
    Friend Shared Sub CanceledByUser()
        Raise(3712, Nothing, Nothing)
    End Sub
    Friend Shared Sub ConnectingAsynchronously()
        Raise(3713, Nothing, Nothing)
    End Sub
    Friend Shared Sub ReadOnlyValueNotSet()
        Raise(3745, Nothing, Nothing)
    End Sub
    Friend Shared Sub MissingKeyFields()
        Raise(-2147467259, "Insufficient key column information for updating or refreshing.", Nothing)
    End Sub
    Friend Shared Sub MultipleStepOperation(ByVal number As Integer)
        Raise(number, Nothing, Nothing)
    End Sub
    Friend Shared Sub NonNullableColumn()
        Raise(-2147217887, Nothing, Nothing)
    End Sub
    Friend Shared Sub CurrentRowIsDeleted()
        Raise(-2147217885, Nothing, Nothing)
    End Sub
    Friend Shared Sub FetchingBackwardsNotSupported()
        Raise(-2147217884, Nothing, Nothing)
    End Sub
    Friend Shared Sub NoBackwardFetching()
        Raise(-2147217884, Nothing, Nothing)
    End Sub
    Friend Shared Sub NoBackwardScrolling()
        Raise(-2147217883, Nothing, Nothing)
    End Sub
    Friend Shared Sub OperationWasCanceled()
        Raise(-2147217842, Nothing, Nothing)
    End Sub

End Class
