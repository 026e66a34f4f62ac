''' <summary>
''' One database connection with one command built up in pieces (jSQLdb over SqlClient, jSQLodbc
''' over ODBC); modMisc.newJSQL hands one out.
''' </summary>
Public Interface jsql
    Inherits IDisposable
    Sub startCommand(st As String)
    Sub append(st As String)
    Sub addParam(name As String, value As Object)
    Function insertParam(value As Object) As String
    Function insertParamNoComma(value As Object) As String
    Function doCmd(Optional st As String = Nothing) As Integer
    Function doObjScalar(Optional st As String = Nothing) As Object
    Function doReader(Optional st As String = Nothing) As IDataReader
    ReadOnly Property sqlCon As SqlClient.SqlConnection
    ReadOnly Property myParamCount As Integer
End Interface
