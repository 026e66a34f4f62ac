' Holds the ordered ADOError entries for one connection in a VB Collection, whose positions start
' at 1, while Item takes 0-based integral indexes. Entries arrive through Add or through
' FillFromDBException, which walks each OdbcError of an OdbcException and hands it to
' AddDatabaseError. AddDatabaseError picks the error number from the message text and reorders the
' end of the list when the last entry carries native error 3261.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library
Imports System.Data.Odbc

<ProgId("ADOLibrary.Errors"), VB6ObjectAttribute("ADODB.Errors"), DefaultProperty("Item")> Public Class ADOErrors

    Implements IEnumerable

    Private ReadOnly Parent As ADOConnection

    Friend Sub New(ByVal parent As ADOConnection)
        Me.Parent = parent
    End Sub

    Private Collection As New Collection

    Friend Function Add(ByVal number As Integer, Optional ByVal description As String = "", Optional ByVal source As String = "") As ADOError

        Dim err As New ADOError(number, description, source)
        Collection.Add(err)
        Return err

    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Collection.Count
        End Get
    End Property

    <DispId(0)> Default Public ReadOnly Property Item(ByVal index As Object) As ADOError
        Get
            index = ADOHelpers.GetRealValue(index)
            ' Byte, Short and Integer indexes are treated as 0-based and shifted by one for the
            ' Collection, so Item(0) is the first entry; any other value, such as a string key,
            ' passes through unchanged.
            If TypeOf index Is Byte Or TypeOf index Is Short Or TypeOf index Is Integer Then index = CInt(index) + 1

            Return CType(Collection(index), ADOError)
        End Get
    End Property

    Public Sub Clear()
        Collection.Clear()
    End Sub

    Public Sub Refresh()
    End Sub

    Friend Sub RemoveAt(ByVal index As Integer)
        Collection.Remove(index)
    End Sub

    Friend Sub FillFromDBException(ByVal ex As Exception)

        If TypeOf ex Is OdbcException Then

            ' Each provider error becomes its own entry, in the order the OdbcException lists
            ' them; any other exception type is rejected with an ArgumentException.
            For Each err As OdbcError In DirectCast(ex, OdbcException).Errors
                AddDatabaseError(ex, err.Message, err.Source, err.NativeError)
            Next

        Else
            Throw New ArgumentException("Unsupported exception type")
        End If

    End Sub

    Friend Function AddDatabaseError(ByVal ex As Exception, ByVal description As String, ByVal source As String, ByVal nativeError As Integer) As ADOError

        Dim number = DBMessageToErrorNumber(description)
        Dim err As New ADOError(number, description, source) With {.NativeError = nativeError}
        ' When the last entry has native error 3261 it is taken off and put back after the new
        ' one, unless the new one also has 3261, in which case the older one is dropped. Example:
        ' [A(3261)] plus B(547) gives [B, A]; plus C(3261) instead gives [C]. Item(Count - 1) and
        ' Remove(Count) both hit the last entry because Item adds one to integral indexes.
        If Me.Count > 0 AndAlso Me.Item(Me.Count - 1).NativeError = 3261 Then
            Dim prevErr = Me.Item(Me.Count - 1)
            Me.Collection.Remove(Me.Count)
            Me.Collection.Add(err)
            If nativeError <> 3261 Then Me.Collection.Add(prevErr)
        Else
            Me.Collection.Add(err)
        End If

        Return err

    End Function

    Private Function DBMessageToErrorNumber(ByVal msg As String) As Integer

        Const DB_E_CONCURRENCYVIOLATION As Integer = &H80040E38
        Const DB_E_INTEGRITYVIOLATION As Integer = &H80040E2F

        ' Messages starting with "Concurrency violation:" get the concurrency code; every other
        ' message gets the integrity code.
        If msg.StartsWith("Concurrency violation:") Then
            Return DB_E_CONCURRENCYVIOLATION
        ElseIf msg.Contains("The UPDATE statement conflicted with the FOREIGN KEY constraint") Then
            Return DB_E_INTEGRITYVIOLATION
        Else
            Return DB_E_INTEGRITYVIOLATION
        End If

    End Function

    Public Function GetEnumerator() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
        Return Collection.GetEnumerator()
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As ADOErrors
        Return VB6Variant.ConvertToType(Of ADOErrors)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOErrors) As VB6Variant
        Return VB6Variant.ConvertFromType(Of ADOErrors)(obj)
    End Operator

End Class
