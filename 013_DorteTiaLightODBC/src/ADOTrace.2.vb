Partial Public Class ADOTrace

  ''' <summary>
  ''' How a value appears in the trace: library objects by type name and ID, strings quoted.
  ''' </summary>
  Private Shared Function GetObjectName(ByVal obj As Object) As String
    If obj Is Nothing Then Return "Nothing"
    If TypeOf obj Is ADOElementBase Then Return obj.GetType().Name & GetObjectID(obj)
    If TypeOf obj Is String Then Return """" & CStr(obj).Replace("""", """""") & """"
    Return obj.ToString()
  End Function

End Class
