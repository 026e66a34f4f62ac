' Stand-in for DAO (Microsoft Jet database engine, COM), the members that LockView (020) calls:
' DBEngine.CompactDatabase and OpenDatabase(...).TableDefs(table).Fields(column).DefaultValue.
' There is no Jet engine here: CompactDatabase copies the database file to its new name (DAO's
' rule that the destination must not exist is kept), and a Database reads its table definitions
' through the ODBC driver for Access files ("Microsoft Access Driver (*.mdb)"), which here is SQLite's
' (see stubs/AccessOdbcSetup): it takes the file under Database.
Namespace dao
    Public Interface DBEngine
        Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing,
                            Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing)
        Function OpenDatabase(Name As String, Optional Options As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                              Optional Connect As Object = Nothing) As Database
    End Interface

    Public Class DBEngineClass
        Implements DBEngine

        Public Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing,
                                   Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing) Implements DBEngine.CompactDatabase
            If IO.File.Exists(DstName) Then Throw New IO.IOException("Database '" & DstName & "' already exists.")
            IO.File.Copy(SrcName, DstName)
        End Sub

        Public Function OpenDatabase(Name As String, Optional Options As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                                     Optional Connect As Object = Nothing) As Database Implements DBEngine.OpenDatabase
            If Not IO.File.Exists(Name) Then Throw New IO.FileNotFoundException("Could not find file '" & Name & "'.", Name)
            Dim pwd As String = ""
            For Each part In CStr(If(Connect, "")).Split(";"c)
                If part.StartsWith("PWD=", StringComparison.OrdinalIgnoreCase) Then pwd = part.Substring(4)
            Next
            Return New Database(New OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};Database=" & Name & ";Pwd=" & pwd))
        End Function
    End Class

    Public Class Database
        Private ReadOnly _conn As OdbcConnection

        Friend Sub New(conn As OdbcConnection)
            _conn = conn
            _conn.Open()
        End Sub

        Public ReadOnly Property TableDefs(name As String) As TableDef
            Get
                Return New TableDef(_conn, name)
            End Get
        End Property

        Public Sub Close()
            _conn.Close()
        End Sub
    End Class

    Public Class TableDef
        Private ReadOnly _conn As OdbcConnection
        Private ReadOnly _name As String

        Friend Sub New(conn As OdbcConnection, name As String)
            _conn = conn
            _name = name
        End Sub

        Public ReadOnly Property Fields(name As String) As Field
            Get
                Dim cols = _conn.GetSchema("Columns", {Nothing, Nothing, _name, name})
                If cols.Rows.Count = 0 Then Throw New IndexOutOfRangeException("Item not found in this collection: " & name)
                Dim def = If(cols.Columns.Contains("COLUMN_DEF"), cols.Rows(0)("COLUMN_DEF"), DBNull.Value)
                Return New Field With {.DefaultValue = If(IsDBNull(def), "", CStr(def))}
            End Get
        End Property
    End Class

    Public Class Field
        Public Property DefaultValue As String
    End Class
End Namespace
