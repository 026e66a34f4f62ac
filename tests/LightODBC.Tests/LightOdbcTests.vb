''' <summary>
''' Runs the library through the ODBC DSN LockView5-Main (driver "SQL Server") against the SQL
''' Server stand-in that .ci/run starts. LIGHTODBC_TEST_CS overrides the connection string.
''' </summary>
Public Class LightOdbcTests
    Implements IDisposable

    Private Shared ReadOnly ConnStr As String =
        If(Environment.GetEnvironmentVariable("LIGHTODBC_TEST_CS"),
           "DSN=LockView5-Main;UID=lockview;PWD=lockview")

    Private ReadOnly conn As New ADOConnection(ADOLibraryKind.Odbc)

    Public Sub New()
        conn.Open(ConnStr)
        conn.Execute("DROP TABLE IF EXISTS items")
        conn.Execute("CREATE TABLE items (id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, name NVARCHAR(50) NOT NULL, qty INT NULL)")
        conn.Execute("INSERT INTO items (name, qty) VALUES ('bolt', 5), ('nut', NULL), ('washer', 12)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        conn.Dispose()
    End Sub

    Private Function Names() As String
        Dim result As New List(Of String)
        Using rs = conn.Execute("SELECT name FROM items ORDER BY id")
            Do Until rs.EOF
                result.Add(CStr(rs.Fields("name").Value))
                rs.MoveNext()
            Loop
        End Using
        Return String.Join(",", result)
    End Function

    <Fact>
    Public Sub RecordsetReadsRowsAndFields()
        Using rs = conn.Execute("SELECT id, name, qty FROM items ORDER BY id")
            Assert.Equal(3, rs.RecordCount)
            Assert.Equal("bolt", rs.Fields("name").Value)
            Assert.Equal(5, CInt(rs("qty").Value))
            rs.MoveNext()
            Assert.True(VB6VariantMethods.IsNull6(rs.Fields(2).Value))
            rs.MoveNext()
            rs.MoveNext()
            Assert.True(rs.EOF)
        End Using
    End Sub

    <Fact>
    Public Sub RecordsetAddsAndUpdatesRows()
        Dim rs As New ADORecordset(ADOLibraryKind.Odbc)
        rs.Open("SELECT id, name, qty FROM items ORDER BY id", conn, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockOptimistic)
        rs.Fields("name").Value = "big bolt"
        rs.Update()
        rs.AddNew()
        rs.Fields("name").Value = "screw"
        rs.Fields("qty").Value = 7
        rs.Update()
        rs.Close()
        Assert.Equal("big bolt,nut,washer,screw", Names())
    End Sub

    <Fact>
    Public Sub GroupDeleteRemovesEveryFilteredRow()
        Dim rs As New ADORecordset(ADOLibraryKind.Odbc)
        rs.Open("SELECT id, name, qty FROM items ORDER BY id", conn, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockBatchOptimistic)
        rs.Filter = "qty > 0"
        rs.Delete(ADOAffectEnum.adAffectGroup)
        rs.UpdateBatch()
        rs.Close()
        Assert.Equal("nut", Names())
    End Sub

    <Fact>
    Public Sub CommandBindsParameters()
        Dim cmd As New ADOCommand(ADOLibraryKind.Odbc) With {.ActiveConnection = conn, .CommandText = "INSERT INTO items (name, qty) VALUES (?, ?)"}
        Dim affected As Object = Nothing
        cmd.Execute(affected, New Object() {"pin", 3})
        Assert.Equal(1, CInt(affected))
        cmd.CommandText = "SELECT qty FROM items WHERE name = ?"
        Using rs = cmd.Execute(Nothing, "pin")
            Assert.Equal(3, CInt(rs.Fields(0).Value))
        End Using
    End Sub

    <Fact>
    Public Sub FailingStatementRaisesTheAdoError()
        Dim ex = Assert.Throws(Of ADOException)(Sub() conn.Execute("SELECT * FROM no_such_table"))
        Assert.Equal(-2147217900, ex.Number)
        Assert.Contains("no_such_table", ex.Description)
        Assert.True(conn.Errors.Count > 0)
    End Sub

    <Fact>
    Public Sub OpenWithUnknownDataSourceRaisesUnspecifiedError()
        Dim other As New ADOConnection(ADOLibraryKind.Odbc)
        Dim ex = Assert.Throws(Of ADOException)(Sub() other.Open("NoSuchDsn"))
        Assert.Equal(-2147467259, ex.Number)
    End Sub

    <Fact>
    Public Sub ReadingPastTheEndNeedsACurrentRecord()
        Using rs = conn.Execute("SELECT name FROM items WHERE id < 0")
            Assert.True(rs.EOF AndAlso rs.BOF)
            Assert.Equal(3021, Assert.Throws(Of ADOException)(Function() rs.Fields("name").Value).Number)
        End Using
    End Sub

    <Fact>
    Public Sub ReadOnlyRecordsetRefusesUpdates()
        Using rs = conn.Execute("SELECT name FROM items ORDER BY id")
            Assert.Equal(3251, Assert.Throws(Of ADOException)(Sub() rs.Fields("name").Value = "x").Number)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownFieldNameIsNotInTheCollection()
        Using rs = conn.Execute("SELECT name FROM items")
            Assert.Equal(3265, Assert.Throws(Of ADOException)(Function() rs.Fields("nosuch")).Number)
        End Using
    End Sub

    <Fact>
    Public Sub SavedRecordsetFileReadsBackOnlyWhatSaveWrites()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".rs")
        Try
            Dim rs As New ADORecordset(ADOLibraryKind.Odbc)
            rs.Open("SELECT id, name, qty FROM items ORDER BY id", conn, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockBatchOptimistic)
            rs.Save(file)
            rs.Close()
            Dim copy As New ADORecordset(ADOLibraryKind.Odbc)
            copy.Open(file)
            Assert.Equal(3, copy.RecordCount)
            Assert.Equal("bolt", copy.Fields("name").Value)
            copy.Close()

            ' The same layout with a list where the filter belongs: not something Save writes.
            Dim table As New DataTable("items")
            table.Columns.Add("name", GetType(String))
            IO.File.Delete(file)
            Using stream As New IO.FileStream(file, IO.FileMode.Create)
                Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                formatter.Serialize(stream, table)
                formatter.Serialize(stream, table)
                formatter.Serialize(stream, New ArrayList From {"bolt", "nut"})
                formatter.Serialize(stream, "")
            End Using
            Dim other As New ADORecordset(ADOLibraryKind.Odbc)
            Assert.Throws(Of Runtime.Serialization.SerializationException)(Sub() other.Open(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ConnectionInTransactionCannotClose()
        conn.BeginTrans()
        conn.Execute("DELETE FROM items")
        Assert.Equal(3246, Assert.Throws(Of ADOException)(Sub() conn.Close()).Number)
        conn.RollbackTrans()
        Assert.Equal("bolt,nut,washer", Names())
    End Sub

End Class
