Partial Module ADOHelpers

  Friend Sub CheckIsOpen(rs As ADORecordset)
    rs.CheckIsOpen()
  End Sub

  Friend Sub CheckIsBookmarkable(rs As ADORecordset)
    rs.CheckIsBookmarkable()
  End Sub

  Friend Function IsServerCursor(rs As ADORecordset) As Boolean
    Return rs.IsServerCursor()
  End Function

  Friend Function IsForwardOnlyReadOnly(rs As ADORecordset) As Boolean
    Return rs.IsForwardOnlyReadOnly()
  End Function

  Friend Function IsOpen(conn As ADOConnection) As Boolean
    Return conn.IsOpen()
  End Function

  Friend Function IsSqlServerConnection(conn As ADOConnection) As Boolean
    Return conn.IsSqlServerConnection()
  End Function

  ''' <summary>
  ''' A database Null becomes VB6 Null, or VB6 Empty when convertNullIntoEmpty is set (a new row's
  ''' non-nullable column that has no value yet). Other values pass unchanged.
  ''' </summary>
  Friend Function ToVB6VariantType(value As Object, convertNullIntoEmpty As Boolean) As Object
    value = GetRealValue(value)
    If IsDBNull(value) Then
      If convertNullIntoEmpty Then Return VB6VariantMethods.Empty6
      Return VB6VariantMethods.Null6
    End If
    Return value
  End Function

End Module
